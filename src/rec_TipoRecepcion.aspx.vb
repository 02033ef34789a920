' Web Forms page that lists reception types in a paged, sortable grid, optionally filtered by a
' chosen search column and text. On the first request it fills the search-column and warehouse
' dropdowns, then binds the grid. Filter clicks and page changes rebind using the sort stored in
' ViewState, while a column-header click chooses a new sort direction and stores it there. Both
' bind routines build a fresh entity object per call and pick the full or the search query
' depending on whether the search text is blank. When the entity reports an error, its message is
' shown instead of binding.
Partial Public Class rec_TipoRecepcion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim Entidad As New EntidadC_Class(EntidadC_Class.Entidad.TipoRecepcion)
        Dim ds As DataSet
        ' Filtering and paging keep the last column sort (ascending by IDTipoRecepcion until one is
        ' chosen), and until then the label records IDTipoRecepcion so that clicking that column next gives
        ' descending.
        Entidad.CampoOrdena = "IDTipoRecepcion"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = Entidad.CampoOrdena
        Entidad.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Entidad.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Entidad.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim turns whitespace-only text into "", which VB treats as equal to Nothing, so blank
        ' or space-only input runs the unfiltered query.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            ds = Entidad.Selecciona(False)
        Else
            ' The search column comes from the entity's ComboSeleccion mapping of the dropdown's
            ' selected index.
            Entidad.CampoBusca = Entidad.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, False)
            Entidad.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = Entidad.SeleccionaBusca(False)
        End If

        If Entidad.Err Then
            Common_Class.DisplayError(Me, Entidad.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' If binding throws, for instance because the kept page index is past the last page
            ' after a filter shrinks the results, the grid retries once from page 0. A second
            ' failure is not caught.
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        Entidad = Nothing

        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Entidad As New EntidadC_Class(EntidadC_Class.Entidad.TipoRecepcion)
        Dim ds As DataSet

        Entidad.CampoOrdena = _CampoOrdena
        ' Clicking the column named in the label sorts descending and clears the label, so the
        ' next click sorts ascending again. Example: on first load the label holds
        ' IDTipoRecepcion, so clicking it gives DESC with an empty label, and a further click
        ' gives ASC and sets the label back.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            Entidad.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            Entidad.TipoOrdena = "ASC"
        End If
        ' Saving the sort lets the parameterless refreshGrid, used for filtering and paging,
        ' repeat it.
        ViewState("CampoOrdena") = Entidad.CampoOrdena
        ViewState("TipoOrdena") = Entidad.TipoOrdena

        If Trim(Me.txtBusqueda.Text) = Nothing Then
            ds = Entidad.Selecciona(False)
        Else
            Entidad.CampoBusca = Entidad.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, False)
            Entidad.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = Entidad.SeleccionaBusca(False)
        End If

        If Entidad.Err Then
            Common_Class.DisplayError(Me, Entidad.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        Entidad = Nothing

        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    Private Sub IniciaCamposGrid()

        Dim Entidad As New EntidadC_Class(EntidadC_Class.Entidad.TipoRecepcion)
        Dim UsuarioBodega As New UsuarioBodegaCompania_Class
        Entidad.ComboBusqueda(Me.ddlBusqueda, False)
        If Entidad.Err Then
            Common_Class.DisplayError(Me, Entidad.ErrorStr, False)
        Else
            ' The warehouse list is loaded for the signed-in user and the company held in
            ' Session("Cia"), and only when the search-column combo loaded without error.
            UsuarioBodega.IDUsuario = User.Identity.Name
            UsuarioBodega.IDCompania = CLng(Session("Cia"))
            UsuarioBodega.CargaComboDB(Me.ddlBodega)
            If UsuarioBodega.Err Then
                Common_Class.DisplayError(Me, UsuarioBodega.ErrorStr, False)
            End If
        End If
        Entidad = Nothing
        UsuarioBodega = Nothing

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Dropdowns are filled only on the first request and rely on ViewState to keep their items
        ' on postbacks.
        If Not Page.IsPostBack Then
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding, or the grid would redraw the old page.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is switched off while search text is present, so every match is shown on one grid
        ' page.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub
End Class
