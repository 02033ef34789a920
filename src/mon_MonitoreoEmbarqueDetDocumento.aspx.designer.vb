Option Strict On
Option Explicit On


Partial Public Class mon_MonitoreoEmbarqueDetDocumento

    '''<summary>
    '''txtUrl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUrl As Global.System.Web.UI.WebControls.TextBox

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
    '''txtIDRecepcion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDRecepcion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDEmbarque control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEmbarque As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDDetalleEmbarque control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDDetalleEmbarque As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDDocumentoSalida control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDDocumentoSalida As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDAnden control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDAnden As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreAnden control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreAnden As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkPaginacion1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPaginacion1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkPaginacion2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPaginacion2 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lblSort control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblUsuario control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Button3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Button3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdRegresar3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''DGDatos1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DGDatos1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''DGDatos2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DGDatos2 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtNombreEstadoEmbarque control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreEstadoEmbarque As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDEstadoEmbarque control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEstadoEmbarque As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDTipoTransporte control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDTipoTransporte As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreTipoTransporte control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreTipoTransporte As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDEdoEmbarque control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEdoEmbarque As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DGDatos3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DGDatos3 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtIDDetalleSalida control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDDetalleSalida As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSubdetalleSalida control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDSubdetalleSalida As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkPaginacion3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPaginacion3 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''cmdImprimir1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdImprimir1 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDEdoSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEdoSurtido As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDEdoCarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEdoCarga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreEstadoSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreEstadoSurtido As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDEstadoSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEstadoSurtido As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreEstadoCarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreEstadoCarga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDEstadoCarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEstadoCarga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DGDatos6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DGDatos6 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''chkPaginacion6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPaginacion6 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkTarea control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkTarea As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkRegistroSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkRegistroSurtido As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkDetalleTarea control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDetalleTarea As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkPaginacion4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPaginacion4 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkPaginacion5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPaginacion5 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkVisible2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkVisible2 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkVisible3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkVisible3 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkVisible4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkVisible4 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkVisible5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkVisible5 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkVisible6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkVisible6 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkDetalleSalida control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDetalleSalida As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkDesgloseDetalleTareaSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDesgloseDetalleTareaSurtido As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''cmdReporteSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdReporteSurtido As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAplicaFiltro control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtTotalCantidadRequeridaDTS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalCantidadRequeridaDTS As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalCantidadSurtidaRS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalCantidadSurtidaRS As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalCantidadRequerida control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalCantidadRequerida As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalCantidadSurtidaDTS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalCantidadSurtidaDTS As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalCantidadSurtida control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalCantidadSurtida As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalCantidadCargada control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalCantidadCargada As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDTarea control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDTarea As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DGDatos5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DGDatos5 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''DGDatos4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DGDatos4 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtTotalCantidadImportada control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalCantidadImportada As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalCantidadAsignada control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalCantidadAsignada As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdRevisaEstado control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdRevisaEstado As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdCancelaSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdCancelaSurtido As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdRevisaEstadoSorter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdRevisaEstadoSorter As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
