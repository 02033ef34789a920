Option Strict On
Option Explicit On


Partial Public Class prod_ProductividadUsuarioMovtoInterno

    '''<summary>
    '''txtIDBodega control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreBodega control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDCompania control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreCompania control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFechaInicial control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFechaInicial As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFechaFinal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFechaFinal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblUsuario control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cmdBodega control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdFechaInicio control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdFechaInicio As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdFechaFin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdFechaFin As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAplicaFiltro control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdImprimir1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdImprimir1 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdRegresar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdRegresar3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtGeneral control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtGeneral As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtGeneralU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtGeneralU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtGeneralP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtGeneralP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdGeneral control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdGeneral As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtAjusteCero control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteCero As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteCeroU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteCeroU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteCeroP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteCeroP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteMenos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteMenos As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteMenosU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteMenosU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteMenosP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteMenosP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteMas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteMas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteMasU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteMasU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteMasP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteMasP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEntraCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEntraCalidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEntraCalidadU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEntraCalidadU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEntraCalidadP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEntraCalidadP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdAjusteCero control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAjusteCero As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAjusteMenos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAjusteMenos As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAjusteMas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAjusteMas As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdEntraCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdEntraCalidad As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Textbox1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Textbox1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtSaleCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSaleCalidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtSaleCalidadU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSaleCalidadU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtSaleCalidadP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSaleCalidadP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdSaleCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdSaleCalidad As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIngresoProductoUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIngresoProductoUbicacion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIngresoProductoUbicacionU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIngresoProductoUbicacionU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIngresoProductoUbicacionP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIngresoProductoUbicacionP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdIngresoProductoUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdIngresoProductoUbicacion As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtTraspasoInterno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTraspasoInterno As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtResurtidoPasilloSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtResurtidoPasilloSurtido As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTraspasoInternoU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTraspasoInternoU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtResurtidoPasilloSurtidoU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtResurtidoPasilloSurtidoU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTraspasoInternoP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTraspasoInternoP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtResurtidoPasilloSurtidoP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtResurtidoPasilloSurtidoP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdTraspasoInterno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdTraspasoInterno As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdResurtidoPasilloSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdResurtidoPasilloSurtido As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtAjusteDiferenciaCargaCamion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteDiferenciaCargaCamion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteDiferenciaCargaCamionU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteDiferenciaCargaCamionU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAjusteDiferenciaCargaCamionP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAjusteDiferenciaCargaCamionP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdAjusteDiferenciaCargaCamion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAjusteDiferenciaCargaCamion As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtTraspasoInternoPiezas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTraspasoInternoPiezas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTraspasoInternoPiezasU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTraspasoInternoPiezasU As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTraspasoInternoPiezasP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTraspasoInternoPiezasP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdTraspasoInternoPiezas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdTraspasoInternoPiezas As Global.System.Web.UI.HtmlControls.HtmlInputButton

End Class
