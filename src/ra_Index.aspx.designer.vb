Option Strict On
Option Explicit On


Partial Public Class ra_Index
    
    '''<summary>
    '''Control StyleSheet1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents StyleSheet1 As Global.System.Web.UI.MobileControls.StyleSheet
    
    '''<summary>
    '''Control DeviceSpecific1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents DeviceSpecific1 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control Devicespecific2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific2 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control Devicespecific3.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific3 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control Devicespecific4.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific4 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control Devicespecific5.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific5 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control Devicespecific6.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific6 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control Devicespecific7.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific7 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control Devicespecific8.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific8 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control PanelPrincipal.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelPrincipal As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuPrincipal.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuPrincipal As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control PanelTareaAutomatica.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelTareaAutomatica As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuTareaAutomatica.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuTareaAutomatica As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control PanelConsulta.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelConsulta As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuConsulta.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuConsulta As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control PanelMovInterno.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelMovInterno As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuMovInterno.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuMovInterno As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control PanelRecepcionVerificacion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelRecepcionVerificacion As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuRecepcionVerificacion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuRecepcionVerificacion As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control PanelCargaCamion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelCargaCamion As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuCargaCamion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuCargaCamion As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control PanelTraspaso.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelTraspaso As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuTraspaso.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuTraspaso As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control PanelResurtido.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelResurtido As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuResurtido.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuResurtido As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control PanelInventario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelInventario As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuInventario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuInventario As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control Devicespecific9.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific9 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control PanelAndenPatio.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelAndenPatio As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control PanelInterleaving.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelInterleaving As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuAndenPatio.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuAndenPatio As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control Devicespecific10.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific10 As Global.System.Web.UI.MobileControls.DeviceSpecific
    
    '''<summary>
    '''Control PanelUtileria.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelUtileria As Global.System.Web.UI.MobileControls.Panel
    
    '''<summary>
    '''Control frmMenuUtileria.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmMenuUtileria As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control frmAndenPatio.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmAndenPatio As Global.System.Web.UI.MobileControls.Form
    
    '''<summary>
    '''Control frmInterleaving.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmInterleaving As Global.System.Web.UI.MobileControls.Form
End Class
