Option Strict On
Option Explicit On


Partial Public Class sld_AcuseSalidaObservaciones

    ''' <summary>
    ''' Control Form1.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Control lblTemperaturaIngreso.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents lblTemperaturaIngreso As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Control txtTemperaturaIngreso.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents txtTemperaturaIngreso As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Control lblTemperaturaSalida.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents lblTemperaturaSalida As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Control txtTemperaturaSalida.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents txtTemperaturaSalida As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Control lblNota1.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents lblNota1 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Control txtNota1.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents txtNota1 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Control lblNota2.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents lblNota2 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Control txtNota2.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents txtNota2 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Control lblObservacion.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents lblObservacion As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Control txtObservacion.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents txtObservacion As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Control cmdAceptar.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Control cmdRegresar.
    ''' </summary>
    ''' <remarks>
    ''' Campo generado automáticamente.
    ''' Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    ''' </remarks>
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
