Option Strict On
Option Explicit On


Partial Public Class ra_DesAsociaContenedor

    '''<summary>
    '''Control Devicespecific2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific2 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''Control PanelSeleccionContenedor.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelSeleccionContenedor As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Control frmSeleccionContenedor.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmSeleccionContenedor As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''Control Devicespecific6.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific6 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''Control PanelSeleccionConjunto.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelSeleccionConjunto As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Control frmSeleccionConjunto.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmSeleccionConjunto As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''Control Devicespecific9.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific9 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''Control PanelVerDetalle.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelVerDetalle As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Control frmVerDetalle.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmVerDetalle As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''Control Devicespecific4.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific4 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''Control PanelError.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelError As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Control frmError.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmError As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''Control Devicespecific5.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Devicespecific5 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''Control PanelNoAcceso.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents PanelNoAcceso As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Control frmNoAcceso.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmNoAcceso As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''Control StyleSheet1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents StyleSheet1 As Global.System.Web.UI.MobileControls.StyleSheet
End Class
