Option Strict On
Option Explicit On

Partial Public Class con_Conjunto

    '''<summary>
    '''lblTimeStamp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTimeStamp As Global.System.Web.UI.WebControls.Label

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
    '''DGDatos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid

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
    '''cmdConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdConjunto As Global.System.Web.UI.HtmlControls.HtmlInputButton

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
    '''cmdCerrar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdCerrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdCerrar2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdCerrar2 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDContenedor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdContenedor As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdUbicacion As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdConfiguracion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdConfiguracion As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtNombreColumnas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreColumnas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPosiciones control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPosiciones As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreReporte control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreReporte As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreTipoContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreTipoContenedor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDTipoContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDTipoContenedor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdTipoContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdTipoContenedor As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtNombreEstadoCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreEstadoCalidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDEstadoCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDEstadoCalidad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdEstadoCalidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdEstadoCalidad As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
