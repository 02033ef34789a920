Option Strict On
Option Explicit On


Partial Public Class sld_LiberacionSurtido

	'''<summary>
	'''cmdRegresar2 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents cmdRegresar2 As Global.System.Web.UI.HtmlControls.HtmlInputButton

	'''<summary>
	'''cmdCerrar3 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents cmdCerrar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

	'''<summary>
	'''lblSort control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''cmdGenerarSurtido control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents cmdGenerarSurtido As Global.System.Web.UI.HtmlControls.HtmlInputButton

	'''<summary>
	'''lblUsuario control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''txtEmbarque control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtEmbarque As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtDetEmbarque control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtDetEmbarque As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtBodegaDesc control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtBodegaDesc As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtBodegaID control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtBodegaID As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtTipoUnidadID control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtTipoUnidadID As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtUnidadID control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtUnidadID As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtUnidadDesc control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtUnidadDesc As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtAndenID control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtAndenID As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtAndenDesc control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtAndenDesc As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''cmdTipoUnidadID control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents cmdTipoUnidadID As Global.System.Web.UI.HtmlControls.HtmlInputButton

	'''<summary>
	'''cmdUnidadID control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents cmdUnidadID As Global.System.Web.UI.HtmlControls.HtmlInputButton

	'''<summary>
	'''cmdAndenID control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents cmdAndenID As Global.System.Web.UI.HtmlControls.HtmlInputButton

	'''<summary>
	'''ddlTipoAgrupacion control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents ddlTipoAgrupacion As Global.System.Web.UI.WebControls.DropDownList

	'''<summary>
	'''ddlTipoSecuenciaCarga control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents ddlTipoSecuenciaCarga As Global.System.Web.UI.WebControls.DropDownList

	'''<summary>
	'''DGDatos control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid

	'''<summary>
	'''cmdSecAuto control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents cmdSecAuto As Global.System.Web.UI.HtmlControls.HtmlInputButton

	'''<summary>
	'''txtUnidadIDAnt control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtUnidadIDAnt As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtAndenIDAnt control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtAndenIDAnt As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''lblTipoTransporte control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblTipoTransporte As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''lblUnidadTransporte control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblUnidadTransporte As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''txtNombreTipoEmbarque control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtNombreTipoEmbarque As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtIDTipoEmbarque control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtIDTipoEmbarque As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''txtTipoUnidadIDAnt control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtTipoUnidadIDAnt As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''lblPesoVolumen control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblPesoVolumen As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''txtTipoUnidadDesc control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtTipoUnidadDesc As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''lblIDTipoAgrupacion control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblIDTipoAgrupacion As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''lblTipoSecuenciaCarga control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblTipoSecuenciaCarga As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''txtVolumen control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtVolumen As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''lblDiagonal control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblDiagonal As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''txtPeso control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txtPeso As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''lblAplicaSurtidoConsolidado control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblAplicaSurtidoConsolidado As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''ddlAplicaSurtidoConsolidado control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents ddlAplicaSurtidoConsolidado As Global.System.Web.UI.WebControls.DropDownList
End Class
