' Lists PrioridadReabasto_Class records in a sortable, optionally paged DataGrid with a one-field
' text filter, after a permission check on every request. The first request fills the search
' dropdown, restores the search and paging settings, then binds the grid. After that, sort clicks,
' the filter button, page changes and the paging checkbox each call one of the two refreshGrid
' overloads. Both overloads build a fresh PrioridadReabasto_Class with sort settings and pass it
' to Grid, which selects the rows, binds them and handles errors. Sort column and direction live
' in ViewState, and lblSort tracks which column to flip to descending.
Imports System

Public Class PrioridadReabasto
		Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

		'El Diseñador de Web Forms requiere esta llamada.
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

		End Sub
		Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
		Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
		Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
		Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
		''' <summary>
		''' Holds the column last sorted ascending; when it is empty, the next click on any column
		''' sorts ascending.
		''' </summary>
		Protected WithEvents lblSort As System.Web.UI.WebControls.Label
		''' <summary>
		''' Holds the user name set on the first request; it is passed with the page path to every
		''' Common_Class search and paging call.
		''' </summary>
		Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
		Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
		Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
		Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

		'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
		'No se debe eliminar o mover.
		Private designerPlaceholderDeclaration As System.Object

		Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
			'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
			'No Eliminar el código siguiente
			InitializeComponent()
		End Sub

#End Region

		Private Sub Grid(ByVal _PrioridadReabasto As PrioridadReabasto_Class)
			Dim MyDataSet As DataSet
			'Proceso de seleccion de elementos para el Datagrid.
			If Trim(txtBusqueda.Text) = Nothing Then
				' VB compares Nothing as an empty string, so text made only of spaces also takes
				' this unfiltered branch.
				MyDataSet = _PrioridadReabasto.Selecciona(False)
			Else
				_PrioridadReabasto.CampoBusca = ddlBusqueda.SelectedValue
				_PrioridadReabasto.ValorBusca = Trim(txtBusqueda.Text)
				MyDataSet = _PrioridadReabasto.SeleccionaBusca(False)
			End If
			' On a data-layer error the message is shown and the grid is not rebound.
			If _PrioridadReabasto.Err Then
				Common_Class.DisplayError(Me, _PrioridadReabasto.ErrorStr, False)
				Exit Sub
			End If
			DGDatos.DataSource = MyDataSet
			' DataBind throws if CurrentPageIndex is past the last page, for example page 3 after
			' a filter leaves one page of rows; the Catch then retries from page 0.
			Try
				chkPaginacion.Enabled = True
				DGDatos.DataBind()
				Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
			Catch ex As Exception
				DGDatos.CurrentPageIndex = 0
				DGDatos.DataBind()
				Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
			Finally
				' With rows, the checkbox state is passed on; with none, the source is cleared and
				' rebound so the grid empties.
				If DGDatos.Items.Count > 0 Then	'Si hay registros
					Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
				Else
					DGDatos.DataSource = Nothing
					DGDatos.DataBind()
				End If
			End Try
		End Sub

		''' <summary>
		''' Default order is IDPrioridadReabasto ascending. Paging, filtering and the paging
		''' checkbox all come through here, so they keep any column sort.
		''' </summary>
		Private Sub refreshGrid()
			Dim PrioridadReabasto As New PrioridadReabasto_Class
			'Carga las propiedades para llenar el grid
			PrioridadReabasto.CampoOrdena = "IDPrioridadReabasto"
			' lblSort gets the default column only while no sort is saved, so a first click on
			' IDPrioridadReabasto sorts it descending at once.
			If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = PrioridadReabasto.CampoOrdena
			PrioridadReabasto.TipoOrdena = "ASC"
			If ViewState("CampoOrdena") IsNot Nothing Then
			    PrioridadReabasto.CampoOrdena = CStr(ViewState("CampoOrdena"))
			    PrioridadReabasto.TipoOrdena = CStr(ViewState("TipoOrdena"))
			End If
			Grid(PrioridadReabasto)
			PrioridadReabasto = Nothing
		End Sub

		''' <summary>
		''' Clicking column X gives ASC and stores X in lblSort. Clicking X again clears lblSort and
		''' gives DESC, and a third click gives ASC again. Saving to ViewState lets the
		''' parameterless overload reuse this sort.
		''' </summary>
		Private Sub refreshGrid(ByVal _CampoOrdena As String)
			Dim PrioridadReabasto As New PrioridadReabasto_Class
			PrioridadReabasto.CampoOrdena = _CampoOrdena
			If _CampoOrdena = lblSort.Text Then
				'Se esta ordenando por el mismo campo, ordenar descendentemente
				lblSort.Text = Nothing
				PrioridadReabasto.TipoOrdena = "DESC"
			Else
				lblSort.Text = _CampoOrdena
				PrioridadReabasto.TipoOrdena = "ASC"
			End If
			ViewState("CampoOrdena") = PrioridadReabasto.CampoOrdena
			ViewState("TipoOrdena") = PrioridadReabasto.TipoOrdena
			Grid(PrioridadReabasto)
			PrioridadReabasto = Nothing
		End Sub

		''' <summary>
		''' Hands the checkbox to IniciaPaginacion first, then copies its state into AllowPaging
		''' before the first bind.
		''' </summary>
		Private Sub InicializaPaginacion()
			Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
			If chkPaginacion.Checked = False Then
				DGDatos.AllowPaging = False
			Else
				DGDatos.AllowPaging = True
			End If
		End Sub

		''' <summary>
		''' The dropdown is filled before IniciaBusqueda receives it; on a load error, search and
		''' paging setup are skipped.
		''' </summary>
		Private Sub IniciaCamposGrid()
			Dim PrioridadReabasto As New PrioridadReabasto_Class
			PrioridadReabasto.ComboBusqueda(ddlBusqueda, False)
			If PrioridadReabasto.Err Then
				Common_Class.DisplayError(Me, PrioridadReabasto.ErrorStr, False)
			Else
				Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
				InicializaPaginacion()
			End If
			PrioridadReabasto = Nothing
		End Sub

		''' <summary>
		''' On postbacks EliminaCookie runs before the check. A missing Session Rol becomes 0
		''' through CInt, and a failed check redirects, which ends the response.
		''' </summary>
		Private Sub ValidaPermisos()
			Dim Seg As New Seguridad_Class
			If Page.IsPostBack Then
				Seg.EliminaCookie(Page)
			End If
			If Not Seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 230) Then
				Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
			End If
			Seg = Nothing
		End Sub

		Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
			'Validacion de permisos
			ValidaPermisos()
			If Not Page.IsPostBack Then
				lblUsuario.Text = User.Identity.Name
				' Carga los distintos campos para efectuar la seleccion
				IniciaCamposGrid()
				refreshGrid()
			End If
		End Sub

		Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
			refreshGrid(e.SortExpression)
		End Sub

		Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
			If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
				refreshGrid()
			End If
		End Sub

		''' <summary>
		''' Set before refreshGrid because Grid binds at CurrentPageIndex.
		''' </summary>
		Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
			DGDatos.CurrentPageIndex = e.NewPageIndex
			refreshGrid()
		End Sub

		Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
			If Trim(txtBusqueda.Text) = Nothing Then
				DGDatos.AllowPaging = True
			Else
				DGDatos.AllowPaging = False
			End If
		End Sub

		Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
			If chkPaginacion.Checked = False Then
				DGDatos.AllowPaging = False
			Else
				DGDatos.AllowPaging = True
			End If
			refreshGrid()
		End Sub

		''' <summary>
		''' The footer binds after the rows, so Items.Count is the number of rows on the shown page,
		''' not the whole result when paging.
		''' </summary>
		Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
			Select Case e.Item.ItemType
				Case System.Web.UI.WebControls.ListItemType.Footer
					e.Item.Cells(0).Text = "Registros:"
					e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
			End Select
		End Sub
	End Class
