Option Strict On
Option Explicit On

Partial Public Class ra_ConsultaProductoUbicacion

    '''<summary>
    '''frmSeleccionProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSeleccionProducto As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelSeleccionProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSeleccionProducto As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific1 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmConsultaUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmConsultaUbicacion As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelConsultaUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelConsultaUbicacion As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific5 As Global.System.Web.UI.MobileControls.DeviceSpecific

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
    '''Devicespecific3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific3 As Global.System.Web.UI.MobileControls.DeviceSpecific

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
    '''Devicespecific4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific4 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''StyleSheet1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents StyleSheet1 As Global.System.Web.UI.MobileControls.StyleSheet
End Class
