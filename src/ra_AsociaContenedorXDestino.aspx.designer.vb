Option Strict On
Option Explicit On

Partial Public Class ra_AsociaContenedorXDestino

    '''<summary>
    '''frmSelUbicacionOrigen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSelUbicacionOrigen As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelSelUbicacionOrigen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSelUbicacionOrigen As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific1 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmSelProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSelProducto As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''panelSelProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelSelProducto As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific2 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmSelDestino control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSelDestino As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelSelDestino control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSelDestino As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific3 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmSolCantidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSolCantidad As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''panelSolCantidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelSolCantidad As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific4 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmSelUbicacionDestino control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSelUbicacionDestino As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''panelSelUbicacionDestino control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelSelUbicacionDestino As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific7 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmSelContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSelContenedor As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''panelSelContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelSelContenedor As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific8 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmError As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelError As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific5 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmNoAcceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmNoAcceso As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelNoAcceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelNoAcceso As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific6 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''StyleSheet1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents StyleSheet1 As Global.System.Web.UI.MobileControls.StyleSheet
End Class
