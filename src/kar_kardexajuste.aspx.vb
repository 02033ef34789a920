Imports System.Math
Partial Public Class kar_KardexAjuste
	Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
		'No la modifique con el editor de código.
		InitializeComponent()
	End Sub

#End Region

	'---------------------------------------------------------------------------
	' refreshGrid
	' Se ejecuta cada vez que se ordenan los datos en el DataGrid
	' El parámetro _CampoOrdena indica cual es el campo por el que se ordenará
	'---------------------------------------------------------------------------
	Private Sub refreshGrid()
		Dim L_Kardex As New KardexAjuste_Class

		' Recuerda el nuevo campo por el que esta ordenada la tabla
		L_Kardex.CampoOrdena = "FechaInicial, FechaFinal"
		' Paging and filtering keep the sort of the field last clicked (the default ascending sort
		' by dates until one is chosen).
		If ViewState("CampoOrdena") Is Nothing Then lblSort.text = L_Kardex.CampoOrdena

		L_Kardex.TipoOrdena = "ASC"
		If ViewState("CampoOrdena") IsNot Nothing Then
		    L_Kardex.CampoOrdena = CStr(ViewState("CampoOrdena"))
		    L_Kardex.TipoOrdena = CStr(ViewState("TipoOrdena"))
		End If

		' Asigna los parametros del SELECT
		L_kardex.IDBodega = CLng(txtIDBodega.text)
		L_kardex.IDCompania = CLng(txtIDCompania.text)

		' CDate parses with the server's current culture, so the query-string dates must match
		' that format.
		L_kardex.FechaInicial = CDate(txtFechaInicial.text.Trim())
		L_kardex.FechaFinal = CDate(txtFechaFinal.text.Trim())

		Dim L_Ds As DataSet = L_kardex.Selecciona()
		If Not L_kardex.Err Then
			DGDatos.DataSource = L_Ds
			Try
				DGDatos.DataBind()
			Catch exROW As Exception
				' DataBind throws when CurrentPageIndex is past the last page, for example after
				' the data shrinks, so the bind is retried from the first page.
				DGDatos.CurrentPageIndex = 0
				DGDatos.DataBind()
			End Try
		Else
			Common_Class.DisplayError(Me, L_kardex.ErrorStr, False)
		End If

		L_Kardex = Nothing
	End Sub

	Private Sub refreshGrid(ByVal _CampoOrdena As String)
		Dim L_Kardex As New KardexAjuste_Class

		' Recuerda el nuevo campo por el que esta ordenada la tabla
		L_Kardex.CampoOrdena = _CampoOrdena
		' The same field clicked twice sorts descending and clears lblSort, so a third click sorts
		' ascending again.
		If _CampoOrdena = lblSort.text Then
			' Igual que la última vez, invierte el ordenamiento
			lblSort.text = Nothing
			L_Kardex.TipoOrdena = "DESC"
		Else
			lblSort.text = _CampoOrdena
			L_Kardex.TipoOrdena = "ASC"
		End If
		ViewState("CampoOrdena") = L_Kardex.CampoOrdena
		ViewState("TipoOrdena") = L_Kardex.TipoOrdena

		' Asigna los parametros del SELECT
		L_kardex.IDBodega = CLng(txtIDBodega.text)
		L_kardex.IDCompania = CLng(txtIDCompania.text)
		L_kardex.FechaInicial = CDate(txtFechaInicial.text.Trim())
		L_kardex.FechaFinal = CDate(txtFechaFinal.text.Trim())

		Dim L_Ds As DataSet = L_kardex.Selecciona()
		If Not L_kardex.Err Then
			DGDatos.DataSource = L_Ds
			Try
				DGDatos.DataBind()
			Catch exROW As Exception
				DGDatos.CurrentPageIndex = 0
				DGDatos.DataBind()
			End Try
		Else
			Common_Class.DisplayError(Me, L_kardex.ErrorStr, False)
		End If

		L_Kardex = Nothing
	End Sub

	'----------------------------------------------------------------------------
	' Inicializa la forma, esconde o muestra las columnas del Grid, etc.
	'----------------------------------------------------------------------------
	Private Sub InicializaForma()

		' CLng turns the query value into a plain integer before the lookup, and throws if it is
		' not numeric.
		txtIDBodega.text = CStr(CLng(Me.page.Request.QueryString.Get("IDBodega")))
		txtNombreBodega.text = Bodega_Class.readIndex(CLng(txtIDBodega.text))

		txtIDCompania.text = Session("Cia")
		txtNombreCompania.text = Session("CiaDesc")

		txtFechaKardex.text = Me.page.Request.QueryString.Get("FechaKardex")

		txtFechaInicial.text = Me.page.Request.QueryString.Get("FechaInicial")
		txtFechaFinal.text = Me.page.Request.QueryString.Get("FechaFinal")

	End Sub

	Private Sub IniciaCamposGrid()
		Dim L_kardex As New KardexAjuste_Class
		L_kardex.ComboBusqueda(ddlBusqueda)

		If L_kardex.Err Then
			Common_Class.DisplayError(Me, L_kardex.ErrorStr, False)
		End If

		L_kardex = Nothing
	End Sub

	Private Sub ValidaPermisos()

		Dim L_Seguridad As New Seguridad_Class
		If Me.Page.IsPostBack Then
			L_Seguridad.EliminaCookie(Me.page)
		End If
		If Not L_Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 34) Then
			' Manda llamar a la página que indica que el usuario no tiene acceso
			Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
		End If
		L_Seguridad = Nothing

	End Sub

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' This runs on every request, postbacks included, so access is checked before any grid
		' event is handled.
		ValidaPermisos()
		If Not Page.IsPostBack() Then
			lblUsuario.Text = User.Identity.Name
			InicializaForma()
			IniciaCamposGrid()

			refreshGrid()
		End If
	End Sub

	Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
		refreshGrid(e.SortExpression)
	End Sub

	Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
		' The new page must be set before rebinding, or the grid redraws the old page.
		DGDatos.CurrentPageIndex = e.NewPageIndex
		refreshGrid()
	End Sub

	Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
		refreshGrid()

	End Sub

	Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBusqueda.TextChanged
		' In VB an empty string equals Nothing, so blank or all-space text turns paging back on.
		If Trim(txtBusqueda.text) = Nothing Then
			DGDatos.AllowPaging = True
		Else
			DGDatos.AllowPaging = False
		End If
	End Sub

End Class
