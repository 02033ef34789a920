Partial Public Class ConfiguracionContenedor_ABC

    '''<summary>
    '''Control txtIDCompania.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreCompania.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control lblUsuario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdAceptar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdBorrar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar3.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtNombreEtiqueta.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreEtiqueta As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdEtiqueta.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdEtiqueta As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtIDBodega.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreBodega.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtIDEtiqueta.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDEtiqueta As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdBodega.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtIDTipoContenedor.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDTipoContenedor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreTipoContenedor.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreTipoContenedor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdTipoContenedor.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdTipoContenedor As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control ddlMezclarOrigen.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ddlMezclarOrigen As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Control ddlMezclarDestino.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ddlMezclarDestino As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Control ddlAsociaArmadoCompleto.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ddlAsociaArmadoCompleto As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Control ddlMezclarEstadoCalidad.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para la modificación, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ddlMezclarEstadoCalidad As Global.System.Web.UI.WebControls.DropDownList
End Class
