Option Strict On
Option Explicit On


Partial Public Class ent_VerificaProducto

    '''<summary>
    '''txtIDBodega control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDCompania control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblEstadoCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblEstadoCalidad As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtIDEstadoCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEstadoCalidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblLoteFabricante control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLoteFabricante As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtLoteFabricante control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLoteFabricante As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblLoteProveedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLoteProveedor As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtLoteProveedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLoteProveedor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdAceptar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDConjunto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblLoteInterno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLoteInterno As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtLoteInterno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLoteInterno As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDDocumentoIngreso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDDocumentoIngreso As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDProducto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblCajaXConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCajaXConjunto As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtUnidadXCaja control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUnidadXCaja As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCajaXConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCajaXConjunto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblUnidadXCaja control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUnidadXCaja As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblProducto As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtVerificaEstadoCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVerificaEstadoCalidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtVerificaLoteFabricante control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVerificaLoteFabricante As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtVerificaLoteProveedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVerificaLoteProveedor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtVerificaLoteInterno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVerificaLoteInterno As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtVerificaArmado control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVerificaArmado As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtVerificaProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVerificaProducto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCantidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCantidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtLoteInternoConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLoteInternoConjunto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCajaXConjuntoConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCajaXConjuntoConjunto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUnidadXCajaConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUnidadXCajaConjunto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDProductoConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDProductoConjunto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDocto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDocto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDDetalleIngreso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDDetalleIngreso As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtRegreso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRegreso As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUbicacionAutomatica control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUbicacionAutomatica As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtConfirmacionAutomatica control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConfirmacionAutomatica As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIngreso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIngreso As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCajaConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCajaConjunto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPorcentajeReciboAdicional control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPorcentajeReciboAdicional As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPesarProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPesarProducto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDTipoIngreso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDTipoIngreso As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPesar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPesar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCantidadConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCantidadConjunto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblFechaCaducidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblFechaCaducidad As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtFechaCaducidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFechaCaducidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtVerificaFechaCaducidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVerificaFechaCaducidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreProducto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDiasCaducidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDiasCaducidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPreverificacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPreverificacion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblVerificacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblVerificacion As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtAplicaPreverificacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAplicaPreverificacion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdCancelar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdCancelar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdCancelarPallet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdCancelarPallet As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
