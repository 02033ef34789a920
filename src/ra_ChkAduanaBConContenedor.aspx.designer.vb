Option Strict On
Option Explicit On

Partial Public Class ra_ChkAduanaBConContenedor
    
    '''<summary>
    '''Devicespecific5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific5 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''PanelSolicitaConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSolicitaConjunto As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmSolicitaConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSolicitaConjunto As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''frmSolicitaContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSolicitaContenedor As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Devicespecific3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific3 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''PanelVerificacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelVerificacion As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmVerificacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmVerificacion As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Devicespecific4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific4 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''PanelError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelError As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''PanelSolicitaContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSolicitaContenedor As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmError As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Devicespecific17 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific17 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''PanelNoAcceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelNoAcceso As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmNoAcceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmNoAcceso As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''StyleSheet1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents StyleSheet1 As Global.System.Web.UI.MobileControls.StyleSheet
    
    '''<summary>
    '''Devicespecific2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific2 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''PanelCancelaPallet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelCancelaPallet As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmCancelaPallet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmCancelaPallet As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Devicespecific1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific1 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''PanelValidacionProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelValidacionProducto As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmVerificaProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmVerificaProducto As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Devicespecific12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific12 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''PanelSeleccionaEstadoCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSeleccionaEstadoCalidad As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmSeleccionaEstadoCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSeleccionaEstadoCalidad As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Devicespecific6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific6 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''PanelConfiguracionIngreso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelConfiguracionIngreso As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmConfiguracionIngreso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmConfiguracionIngreso As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Devicespecific7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific7 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''frmConfirmaPreverificacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmConfirmaPreverificacion As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''PanelConfirmaPreverificacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelConfirmaPreverificacion As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''PanelVerDetalle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelVerDetalle As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''frmVerDetalle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmVerDetalle As Global.System.Web.UI.MobileControls.Form
End Class
