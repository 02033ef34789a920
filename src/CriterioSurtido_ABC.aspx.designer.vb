Partial Public Class CriterioSurtido_ABC

  '''<summary>
  '''Control lblUsuario.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Control cmdRegresar3.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

  '''<summary>
  '''Control txtIDCompania.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

  '''<summary>
  '''Control txtNombreCompania.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

  '''<summary>
  '''Control ddlAplicaTipoContenedor.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlAplicaTipoContenedor As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlTipoContenedorObligatorio.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlTipoContenedorObligatorio As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlAplicaEstadoCalidad.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlAplicaEstadoCalidad As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlAplicaLote.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlAplicaLote As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlLoteObligatorio.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlLoteObligatorio As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlTipoLote.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlTipoLote As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlAplicaArmado.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlAplicaArmado As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlArmadoObligatorio.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlArmadoObligatorio As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlAplicaCaducidad.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlAplicaCaducidad As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlCaducidadObligatoria.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlCaducidadObligatoria As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control txtDiasCaducidad.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents txtDiasCaducidad As Global.System.Web.UI.WebControls.TextBox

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
  '''Control ddlGeneraMovPiezas.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlGeneraMovPiezas As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlEstadoCalidadObligatorio.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlEstadoCalidadObligatorio As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control txtIDProducto.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents txtIDProducto As Global.System.Web.UI.WebControls.TextBox

  '''<summary>
  '''Control txtNombreProducto.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents txtNombreProducto As Global.System.Web.UI.WebControls.TextBox

  '''<summary>
  '''Control cmdProducto.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents cmdProducto As Global.System.Web.UI.HtmlControls.HtmlInputButton

  '''<summary>
  '''Control ddlVerificaProductoSurtido.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlVerificaProductoSurtido As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlVerificaProductoCarga.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlVerificaProductoCarga As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlPesar.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlPesar As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control txtPorcentajeCancelacion.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents txtPorcentajeCancelacion As Global.System.Web.UI.WebControls.TextBox

  '''<summary>
  '''Control txtURL.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents txtURL As Global.System.Web.UI.WebControls.TextBox

  '''<summary>
  '''Control chkArmado.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents chkArmado As Global.System.Web.UI.WebControls.CheckBox

  '''<summary>
  '''Control Label9.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Control Label1.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Control txtPorcentajeSurtidoAdicional.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents txtPorcentajeSurtidoAdicional As Global.System.Web.UI.WebControls.TextBox

  '''<summary>
  '''Control ddlSurtidoConCajas.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlSurtidoConCajas As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlSeparaLoteSurtido.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlSeparaLoteSurtido As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlSolictaLoteSurtido.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlSolictaLoteSurtido As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlSeparaDoctoSurtido.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlSeparaDoctoSurtido As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlNumeroSerieEmpaque.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlNumeroSerieEmpaque As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlSolicitaLoteEmpaque.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlSolicitaLoteEmpaque As Global.System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Control ddlSeriesCarga.
  '''</summary>
  '''<remarks>
  '''Campo generado automáticamente.
  '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
  '''</remarks>
  Protected WithEvents ddlSeriesCarga As Global.System.Web.UI.WebControls.DropDownList
End Class
