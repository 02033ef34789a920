' Lists TipoTransaccion records in the DGDatos grid, with a search filter, column sorting and
' optional paging. The sort field and direction live in ViewState, while lblSort remembers the
' last column sorted ascending. The string overload of refreshGrid sets that state on a header
' click, and the parameterless overload reuses it for paging, filtering and the paging toggle.
' Search and paging choices are read and saved through Common_Class, keyed by lblUsuario.Text and
' the page path. For that reason Page_Load sets the user name before IniciaCamposGrid and
' refreshGrid run.
Imports System.Web.UI.WebControls

Public Class TipoTransaccion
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

    ''' <summary>
    ''' Sorts ascending by IDTipoTransaccion until a header click stores a sort in ViewState; from
    ''' then on it reuses the stored field and direction. lblSort gets the default only when nothing
    ''' is stored, so a first click on the ID header sorts it descending.
    ''' </summary>
    Private Sub refreshGrid()

        Dim oTipoTran As New TipoTransaccion_Class
        Dim oDataset As DataSet

        oTipoTran.CampoOrdena = "IDTipoTransaccion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oTipoTran.CampoOrdena
        oTipoTran.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oTipoTran.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oTipoTran.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' An empty search box selects all rows; otherwise the column comes from ComboSeleccion for
        ' the chosen ddlBusqueda index, matched against the trimmed text.
        If Trim(txtBusqueda.Text) = String.Empty Then
            oDataset = oTipoTran.Selecciona(False)
        Else
            oTipoTran.CampoBusca = oTipoTran.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oTipoTran.ValorBusca = Trim(txtBusqueda.Text)
            oDataset = oTipoTran.SeleccionaBusca(False)
        End If
        If oTipoTran.Err Then
            Common_Class.DisplayError(Me, oTipoTran.ErrorStr, False)
        Else

            DGDatos.DataSource = oDataset

            ' If binding fails, for example because the current page index is past the last page
            ' after a filter shrinks the result, the grid returns to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows were bound; an empty result is rebound
                ' to nothing so the grid is cleared.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oTipoTran = Nothing

    End Sub

    ''' <summary>
    ''' Maps the grid's sort expressions to the table-prefixed column names the query uses, passing
    ''' any other expression through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oTipoTran As New TipoTransaccion_Class
        Dim oDataset As DataSet

        Select Case _CampoOrdena
            Case "Nombre"
                oTipoTran.CampoOrdena = "T.Nombre"
            Case "IDClaseTipoTransaccion"
                oTipoTran.CampoOrdena = "T.IDClaseTipoTransaccion"
            Case "NombreClase"
                oTipoTran.CampoOrdena = "C.Nombre"
            Case Else
                oTipoTran.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same header toggles direction. For example, a click on Nombre sorts ASC and
        ' stores "Nombre"; a second click sorts DESC and clears the label; a third sorts ASC
        ' again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oTipoTran.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oTipoTran.TipoOrdena = "ASC"
        End If
        ' Stores the mapped column name, not the raw expression, so the parameterless refreshGrid
        ' can use it directly.
        ViewState("CampoOrdena") = oTipoTran.CampoOrdena
        ViewState("TipoOrdena") = oTipoTran.TipoOrdena

        If Trim(txtBusqueda.Text) = String.Empty Then
            oDataset = oTipoTran.Selecciona(False)
        Else
            oTipoTran.CampoBusca = oTipoTran.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oTipoTran.ValorBusca = Trim(txtBusqueda.Text)
            oDataset = oTipoTran.SeleccionaBusca(False)
        End If

        If oTipoTran.Err Then
            Common_Class.DisplayError(Me, oTipoTran.ErrorStr, False)
        Else

            DGDatos.DataSource = oDataset

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oTipoTran = Nothing
    End Sub

    ''' <summary>
    ''' Loads the saved paging choice into the checkbox, then makes the grid's AllowPaging match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The saved search and paging settings are restored only if the search combo loaded without
    ''' error.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim oTipoTran As New TipoTransaccion_Class

        oTipoTran.ComboBusqueda(ddlBusqueda, False)

        If oTipoTran.Err Then
            Common_Class.DisplayError(Me, oTipoTran.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If
        oTipoTran = Nothing
    End Sub

    Private Sub ValidaPermisos()

        Dim oValidacion As New Seguridad_Class

        If Page.IsPostBack Then
            oValidacion.EliminaCookie(Me.Page)
        End If

        ' A failed check redirects, ending the response, so Page_Load does no further work.
        If Not oValidacion.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 173) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        oValidacion = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid is refreshed only when EscribeBusqueda returns True.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then refreshGrid()
    End Sub

    ''' <summary>
    ''' The DataGrid does not move pages on its own; the new index must be set before rebinding.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub


    ''' <summary>
    ''' Paging is on while the search box is empty and off while it holds text.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = String.Empty Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Rebinds right away so the grid switches between paged and full display; the choice is saved
    ''' in refreshGrid.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer shows the number of bound items; with paging on, that is the count of rows on the
    ''' current page, not the total.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

End Class
