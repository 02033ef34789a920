Option Strict On
Option Explicit On

Partial Public Class cit_DoctosEntradaEnCita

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
    '''txtAplicaModuloPatios control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAplicaModuloPatios As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkPaginacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''DGDatos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid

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
    '''txtIDCitaTransporte control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDCitaTransporte As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreCompania control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDCompania control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreAnden control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreAnden As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDAnden control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDAnden As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDTipoTransporte control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDTipoTransporte As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDTipoRecepcion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDTipoRecepcion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDRecepcion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDRecepcion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdAplicaFiltro control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAnden control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAnden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIngresoIncumplida control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIngresoIncumplida As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDEstadoCita control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEstadoCita As Global.System.Web.UI.WebControls.TextBox
End Class
