Option Strict On
Option Explicit On


Partial Public Class Equipo_ABC

    '''<summary>
    '''Control txtIDTipoEquipo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDTipoEquipo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombre.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNumeroEconomico.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNumeroEconomico As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control lblUsuario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdTipo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdTipo As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdEstado.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdEstado As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdAceptar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdBorrar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar3.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtIDEquipo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDEquipo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtIDEstadoEquipo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDEstadoEquipo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreTipoEquipo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreTipoEquipo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreEstadoEquipo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreEstadoEquipo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNumeroSerie.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNumeroSerie As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtGarantia.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtGarantia As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtFechaVenceGarantia.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtFechaVenceGarantia As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtFechaServicioAnterior.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtFechaServicioAnterior As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtFechaServicioSiguiente.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtFechaServicioSiguiente As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdFechaVenceGarantia.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdFechaVenceGarantia As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdFechaSevicioAnterior.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdFechaSevicioAnterior As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdFechaServicioSiguiente.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdFechaServicioSiguiente As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtNombreUsuario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreUsuario As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtIDUsuario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDUsuario As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdUsuario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdUsuario As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtNumeroContenedores.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente. 
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNumeroContenedores As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Se requiere la variable del diseñador.
    '''</summary>
    Private designerPlaceholderDeclaration As System.Object

End Class
