Option Strict On
Option Explicit On

Partial Public Class mon_MonitoreoGeneralTareas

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
    '''cmdBodega control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAplicaFiltro control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton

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
    '''txtTareasPorSurtir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTareasPorSurtir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAndenesPorSurtir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAndenesPorSurtir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdTareasPorSurtir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdTareasPorSurtir As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAndenesPorSurtir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAndenesPorSurtir As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtConjuntosPorVerificar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConjuntosPorVerificar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAndenesPorVerificar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAndenesPorVerificar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtConjuntosPorUbicar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConjuntosPorUbicar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAndenesPorUbicar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAndenesPorUbicar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdConjuntoPorVerificar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdConjuntoPorVerificar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAndenesPorVerificar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAndenesPorVerificar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdConjuntosPorUbicar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdConjuntosPorUbicar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAndenesPorUbicar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAndenesPorUbicar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtConjuntosPorConfirmar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConjuntosPorConfirmar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtConjuntosPorSubir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConjuntosPorSubir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdConjuntosPorConfirmar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdConjuntosPorConfirmar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdConjuntosPorSubir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdConjuntosPorSubir As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtUbicacionesPorConfirmar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUbicacionesPorConfirmar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUbicacionesPorSubir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUbicacionesPorSubir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdUbicacionesPorConfirmar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdUbicacionesPorConfirmar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdUbicacionesPorSubir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdUbicacionesPorSubir As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtCarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCarga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDescarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDescarga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAndenesCarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAndenesCarga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAndenesDescarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAndenesDescarga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdCarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdCarga As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdDescarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdDescarga As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAndenesCarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAndenesCarga As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAndenesDescarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAndenesDescarga As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtTareasProcesoSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTareasProcesoSurtido As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAndenesProcesoSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAndenesProcesoSurtido As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAndenesPorCargar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAndenesPorCargar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAndenesCargados control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAndenesCargados As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUbicacionesPorReabastecer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUbicacionesPorReabastecer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUbicacionesProcesoReabasto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUbicacionesProcesoReabasto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdTareasProcesoSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdTareasProcesoSurtido As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdUbicacionesProcesoReabasto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdUbicacionesProcesoReabasto As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAndenesPorCargar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAndenesPorCargar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAndenesCargados control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAndenesCargados As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdUbicacionesPorReabastecer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdUbicacionesPorReabastecer As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAndenesProcesoSurtido control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAndenesProcesoSurtido As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtConjuntosPorCargar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConjuntosPorCargar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtConjuntosCargados control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConjuntosCargados As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdConjuntosPorCargar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdConjuntosPorCargar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdConjuntosCargados control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdConjuntosCargados As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtTareasPorReabastecer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTareasPorReabastecer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTareasProcesoReabasto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTareasProcesoReabasto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdTareasPorReabastecer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdTareasPorReabastecer As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdTareasProcesoReabasto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdTareasProcesoReabasto As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdImprimir1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdImprimir1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
