Option Strict On
Option Explicit On


Partial Public Class PDF_CamposSalida

    '''<summary>
    '''txtIDPDF control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDPDF As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombre control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblUsuario control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cmdAceptar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdBorrar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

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
    '''txtConsulta control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConsulta As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ImgEtiqueta control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgEtiqueta As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''txtIDBodega control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdBodega control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtNombreBodega control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreCompania control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdCompania control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdCompania As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDCompania control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdArmar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdArmar As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdLimpiar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdLimpiar As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Seleciona control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Seleciona As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''From control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents From As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Where control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Where As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Group control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Group As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCampos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCampos As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cmdArmarDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdArmarDS As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdLimpiarDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdLimpiarDS As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''chkIDDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIDDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIDBodegaDs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIDBodegaDs As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNomBodegaDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNomBodegaDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIDCompDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIDCompDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNomCompaniaDs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNomCompaniaDs As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkTipoSalidaDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkTipoSalidaDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNombreSalDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNombreSalDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIDDestDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIDDestDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNomDest control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNomDest As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkDocRefDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDocRefDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkDocAltDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDocAltDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkFechaDocDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkFechaDocDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkFecFinDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkFecFinDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkObsDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkObsDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNota1DS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNota1DS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNota2DS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNota2DS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkDetDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDetDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIDProductoDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIDProductoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNomProductoDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNomProductoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkTipoLoteDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkTipoLoteDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkLoteDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkLoteDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkCantReqDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkCantReqDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkCantSurtDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkCantSurtDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkObsDetDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkObsDetDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNota1DetDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNota1DetDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNota2DetDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNota2DetDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIDEdoCalDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIDEdoCalDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNombreEdoCalDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNombreEdoCalDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIDEmbarqueDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIDEmbarqueDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkConjuntoDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkConjuntoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkFechaHoraDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkFechaHoraDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkUsuarioDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkUsuarioDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkEdoCalDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEdoCalDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIDProdDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIDProdDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkLIntDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkLIntDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkLFabDSTC control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkLFabDSTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkLProvDSTC control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkLProvDSTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkCantidadDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkCantidadDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkObsTCDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkObsTCDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNota1TCDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNota1TCDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNota2TCDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNota2TCDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkPedimentoDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPedimentoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkFechaPedimentoDS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkFechaPedimentoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''rblDocto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rblDocto As Global.System.Web.UI.WebControls.RadioButtonList
End Class
