' Lists one day of kardex records for one warehouse and company in a sortable, paged grid.
' Page_Load checks the user's role, then on the first visit fills the company from the session and
' the warehouse and date from the query string. It loads the grid only when both are present.
' Sorting, paging and the filter button all reload the grid through refreshGrid. The sort column
' and direction persist between postbacks in ViewState and lblSort.
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Principal
Public Class kar_FechaAutoKardex
	Inherits System.Web.UI.Page

#Region " Variables del Formulario "



#End Region

#Region " Código generado por el Diseñador de Web Forms "

	'El Diseñador de Web Forms requiere esta llamada.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
	'No se debe eliminar o mover.
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
		'No la modifique con el editor de código.
		InitializeComponent()
	End Sub

#End Region
	'Metodos propios

	Private Sub refreshGrid()
		' Reloads the grid in the last column sort (ascending by FechaInicial then FechaFinal until
		' one is chosen), so paging and the filter button keep any header sort.
		Dim _oBC As New Kardex_Class
		Dim ds As DataSet

		_oBC.CampoOrdena = "FechaInicial, FechaFinal"
		If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _oBC.CampoOrdena

		_oBC.TipoOrdena = "ASC"
		If ViewState("CampoOrdena") IsNot Nothing Then
		    _oBC.CampoOrdena = CStr(ViewState("CampoOrdena"))
		    _oBC.TipoOrdena = CStr(ViewState("TipoOrdena"))
		End If
		_oBC.IDBodega = CLng(Me.txtIDBodega.Text)
		_oBC.IDCompania = CLng(Me.txtIDCompania.Text)
		_oBC.FechaInicial = ConvierteFecha(Me.txtFechaKardex.Text.Trim)
		' The query window is one day wide, ending one day after FechaInicial.
		_oBC.FechaFinal = DateAdd(DateInterval.Day, 1, _oBC.FechaInicial)

		ds = _oBC.Selecciona(Kardex_Class.OpcionConsulta.FechaAutoKardex)

		If _oBC.Err Then
			Common_Class.DisplayError(Me, _oBC.ErrorStr, False)
		Else
			DGDatos.DataSource = ds
			' If binding fails, for example because the stored page index is past the last page of
			' a smaller result, the grid returns to the first page and binds again.
			Try
				DGDatos.DataBind()
			Catch ex As Exception
				DGDatos.CurrentPageIndex = 0
				DGDatos.DataBind()
			End Try
		End If
		_oBC = Nothing
	End Sub

	''' <summary>
	''' Sorts by a header's sort expression and saves that column and direction in ViewState, so
	''' later calls to refreshGrid() keep this order.
	''' </summary>
	Private Sub refreshGrid(ByVal _CampoOrdena As String)
		Dim _oEX As New Kardex_Class
		Dim ds As DataSet

		_oEX.CampoOrdena = _CampoOrdena

		' lblSort tracks ascending clicks. A first click on a column sorts it ascending and stores
		' it; a second click matches, clears lblSort and sorts descending; a third click finds
		' lblSort empty and sorts ascending again.
		If _CampoOrdena = Me.lblSort.Text Then
			Me.lblSort.Text = Nothing

			_oEX.TipoOrdena = "DESC"
		Else
			Me.lblSort.Text = _CampoOrdena

			_oEX.TipoOrdena = "ASC"
		End If
		ViewState("CampoOrdena") = _oEX.CampoOrdena
		ViewState("TipoOrdena") = _oEX.TipoOrdena

		_oEX.IDBodega = CLng(Me.txtIDBodega.Text)
		_oEX.IDCompania = CLng(Me.txtIDCompania.Text)
		_oEX.FechaInicial = CDate(Me.txtFechaKardex.Text.Trim)
		_oEX.FechaFinal = DateAdd(DateInterval.Day, 1, _oEX.FechaInicial)

		ds = _oEX.Selecciona(Kardex_Class.OpcionConsulta.FechaAutoKardex)

		If _oEX.Err Then
			Common_Class.DisplayError(Me, _oEX.ErrorStr, False)
		Else
			DGDatos.DataSource = ds
			Try
				DGDatos.DataBind()
			Catch ex As Exception
				DGDatos.CurrentPageIndex = 0
				DGDatos.DataBind()
			End Try
		End If

		_oEX = Nothing
	End Sub

	Private Sub InicializaForma()
		Me.txtIDBodega.Text = SSi(Me.Page.Request.QueryString.Get("IDBodega"), Nothing, CLng(Me.Page.Request.QueryString.Get("IDBodega")))
		' The warehouse name is looked up only when the query string supplied an ID.
		If Me.txtIDBodega.Text <> Nothing Then
			Me.txtNombreBodega.Text = CStr(Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text)))
		End If

		Me.txtFechaKardex.Text = Me.Page.Request.QueryString.Get("FechaKardex")

	End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _Rol As New Seguridad_Class
        If Page.IsPostBack Then
            _Rol.EliminaCookie(Page)
        End If

        ' A user who fails the role check for this page is redirected to the invalid-access page
        ' before any data loads.
        If Not _Rol.Valida(User.Identity.Name, Session("Rol"), 1, 2, 34, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            _Rol = Nothing
        End If

        'Introducir aquí el código de usuario para inicializar la página
        If Not IsPostBack Then
            'Para conocer el ID de usuario
            Me.lblUsuario.Text = User.Identity.Name

            Me.txtIDCompania.Text = CStr(Session("Cia"))
            Me.txtNombreCompania.Text = CStr(Session("CiaDesc"))

            Me.InicializaForma()

            ' The grid loads automatically only when both the warehouse and the date came in the
            ' query string. Otherwise the user fills the filter and clicks the button.
            If Me.txtIDBodega.Text <> Nothing And Me.txtFechaKardex.Text <> Nothing Then
                Me.refreshGrid()
            End If
        End If
    End Sub

	Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
		Me.refreshGrid(CStr(e.SortExpression))
	End Sub

	Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
		' The new index must be set before the reload, because refreshGrid binds the page that
		' CurrentPageIndex names.
		Me.DGDatos.CurrentPageIndex = e.NewPageIndex
		Me.refreshGrid()
	End Sub

	Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
		' The warehouse name is refreshed on every filter click, so it matches the ID currently
		' typed.
		If Me.txtIDBodega.Text <> Nothing Then
			Me.txtNombreBodega.Text = CStr(Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text)))
		End If


		' The grid is reloaded only when a date has been entered.
		If Me.txtFechaKardex.Text.Trim <> Nothing Then
			Me.refreshGrid()
		End If
	End Sub

	Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged

	End Sub

End Class
