' Lists the storage-definition ranges of the session's company in a DataGrid, with search, sorting
' and optional paging. Page_Load checks access on every request. On the first load it fills the
' search combo, restores the user's saved search and paging settings, and binds the grid. Later
' postbacks rebind through the sort, filter, page and checkbox handlers, which all end in one of
' the two refreshGrid overloads. A chosen sort column and direction are kept in ViewState, so
' later rebinds reuse them.
Imports LORSANIX.Common_Class

Public Class RangoDefinicionAlmacenaje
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
    ''' Binds the grid with the last column sort (the default four-column ascending sort until one
    ''' is chosen). Paging, filtering and the paging checkbox all call this overload, so a column
    ''' sort chosen by the user is kept on those actions.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsDatos As DataSet
        Dim RangoDefinicionAlmacenaje As New RangoDefinicionAlmacenaje_Class

        RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDBodega, RDA.IDCompania, RDA.IDDefinicionAlmacenaje, RDA.IDEstadoCalidad"
        ' lblSort gets the full prefixed default list only until a column sort is stored. The sort
        ' overload compares a bare column name against it, so that comparison cannot match while
        ' the default is in force.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = RangoDefinicionAlmacenaje.CampoOrdena
        RangoDefinicionAlmacenaje.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            RangoDefinicionAlmacenaje.CampoOrdena = CStr(ViewState("CampoOrdena"))
            RangoDefinicionAlmacenaje.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Rows are restricted to the company id held in the session.
        RangoDefinicionAlmacenaje.IDCompania = CLng(Session("Cia"))    'SELECT * FROM RangoDefinicionAlmacenaje WHERE (IDCompania = 1)
        ' VB treats Nothing as an empty string in this comparison, so empty or all-blank text
        ' loads every row for the company.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = RangoDefinicionAlmacenaje.Selecciona()    'Regresa todos los RangoDefinicionAlmacenajees
        Else
            ' The search column is picked by the dropdown's position, so the combo items must stay
            ' in the order ComboSeleccion expects.
            RangoDefinicionAlmacenaje.CampoBusca = RangoDefinicionAlmacenaje.ComboSeleccion(ddlBusqueda.SelectedIndex)
            RangoDefinicionAlmacenaje.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = RangoDefinicionAlmacenaje.SeleccionaBusca()    'Regresa los RangoDefinicionAlmacenajees que satisfacen la selección
        End If

        ' The data class reports failure through Err/ErrorStr rather than by throwing, so on error
        ' the grid is not given a new data source this request.
        If RangoDefinicionAlmacenaje.Err Then
            DisplayError(Me, RangoDefinicionAlmacenaje.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            ' With paging on, DataBind throws when CurrentPageIndex is past the last page. For
            ' example, a filter leaves two pages while page 5 was showing. The Catch returns to
            ' the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, LORSANIX.Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, LORSANIX.Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' When there are rows, the current paging choice is saved for this user and page.
                ' When there are none, binding Nothing still renders the grid without data rows.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        RangoDefinicionAlmacenaje = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dsDatos As DataSet
        Dim RangoDefinicionAlmacenaje As New RangoDefinicionAlmacenaje_Class

        ' Known grid sort expressions are mapped to RDA-qualified columns. Any other expression is
        ' passed through unchanged as the ORDER field.
        Select Case _CampoOrdena
            Case "IDBodega"
                RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDBodega"
            Case "IDCompania"
                RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDCompania"
            Case "IDDefinicionAlmacenaje"
                RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDDefinicionAlmacenaje"
            Case "IDEstadoCalidad"
                RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDEstadoCalidad"
            Case "IDNave"
                RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDNave"
            Case "IDArea"
                RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDArea"
            Case "IDSector"
                RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDSector"
            Case "IDPasillo"
                RangoDefinicionAlmacenaje.CampoOrdena = "RDA.IDPasillo"
            Case Else
                RangoDefinicionAlmacenaje.CampoOrdena = _CampoOrdena
        End Select
        ' A second click on the same column sorts DESC and clears lblSort, so a third click sorts
        ' ASC again. lblSort holds the bare column name, while the default sort stores the full
        ' prefixed list, so the first click after a reload always sorts ASC while no column sort was chosen.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            RangoDefinicionAlmacenaje.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            RangoDefinicionAlmacenaje.TipoOrdena = "ASC"
        End If
        ' Saving both values lets the parameterless refreshGrid reapply this sort after paging,
        ' filtering or toggling the paging checkbox.
        ViewState("CampoOrdena") = RangoDefinicionAlmacenaje.CampoOrdena
        ViewState("TipoOrdena") = RangoDefinicionAlmacenaje.TipoOrdena

        RangoDefinicionAlmacenaje.IDCompania = CLng(Session("Cia"))    'SELECT * FROM RangoDefinicionAlmacenaje WHERE (IDCompania = 1)
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = RangoDefinicionAlmacenaje.Selecciona()    'Regresa todos los RangoDefinicionAlmacenajees
        Else
            RangoDefinicionAlmacenaje.CampoBusca = RangoDefinicionAlmacenaje.ComboSeleccion(ddlBusqueda.SelectedIndex)
            RangoDefinicionAlmacenaje.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = RangoDefinicionAlmacenaje.SeleccionaBusca()    'Regresa los RangoDefinicionAlmacenajees que satisfacen la selección
        End If

        If RangoDefinicionAlmacenaje.Err Then
            DisplayError(Me, RangoDefinicionAlmacenaje.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, LORSANIX.Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, LORSANIX.Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        RangoDefinicionAlmacenaje = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        ' IniciaPaginacion sets the checkbox from the user's saved setting first, so AllowPaging
        ' below follows that saved choice.
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim rda As New RangoDefinicionAlmacenaje_Class

        ' ComboBusqueda fills the search dropdown. The saved search and paging are restored only
        ' when that succeeds, because the saved selection needs the combo items.
        rda.ComboBusqueda(ddlBusqueda)
        If rda.Err Then
            DisplayError(Me, rda.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        rda = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        ' The cookie is removed on every postback before permissions are checked again.
        If Me.Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If

        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 98) Then
            ' Response.Redirect ends the response by default, so Page_Load does not go on to build
            ' the grid for a user who fails the check.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button is shown only when the same check with the extra argument also
            ' passes.
            cmdAlta.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 98, 2)
        End If

        objSeguridad = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        ValidaPermisos()
        ' The grid is built only on the first request. Postbacks rely on the event handlers below
        ' to rebind.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda reports success for the chosen column
        ' and text.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, because refreshGrid binds using
        ' CurrentPageIndex.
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

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging must change before the rebind so that refreshGrid binds, and saves, the new
        ' paging mode.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so Items.Count is the number of rows
                ' rendered. With paging on, it counts only the current page's rows, not the whole
                ' result.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
