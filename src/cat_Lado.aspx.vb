' Shows Lado records in the DGDatos grid, with search, column sorting and optional paging.
' Page_Load checks permissions on every request. On the first request only, it also fills the
' search combo, restores the saved search and paging settings, and binds the grid. Both
' refreshGrid overloads query through a new Lado_Class: Selecciona when txtBusqueda is blank,
' SeleccionaBusca otherwise. They share the sort order through the ViewState keys CampoOrdena and
' TipoOrdena and through lblSort. Sorting, paging, filtering and the paging checkbox all end by
' rebinding the grid.
Imports System.Web.UI.WebControls

Public Class Lado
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
    ''' Rebinds using the last sort saved in ViewState, or the default multi-column ascending order
    ''' when none is saved. In the default case the whole column list is copied into lblSort, so the
    ''' first header click never matches it and sorts ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim l_Lado_Class As New Lado_Class

        l_Lado_Class.CampoOrdena = "L.IDBodega, L.IDNave, L.IDArea, L.IDSector, L.IDPasillo, IDLado"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = l_Lado_Class.CampoOrdena
        l_Lado_Class.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            l_Lado_Class.CampoOrdena = CStr(ViewState("CampoOrdena"))
            l_Lado_Class.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim ds As DataSet
        ' Trim of blank or whitespace-only text gives "", which VB treats as equal to Nothing, so
        ' such input lists every row.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = l_Lado_Class.Selecciona(False)
        Else
            ' The search column is chosen by the dropdown's selected index, not by its value.
            l_Lado_Class.CampoBusca = l_Lado_Class.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            l_Lado_Class.ValorBusca = Trim(txtBusqueda.Text)
            ds = l_Lado_Class.SeleccionaBusca(False)
        End If

        ' On a query error the grid is not rebound and keeps what view state restored.
        If l_Lado_Class.Err Then
            Common_Class.DisplayError(Me, l_Lado_Class.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' Binding throws when CurrentPageIndex is past the last page, for example on page 5
            ' after a search leaves two pages. The Catch resets to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' With rows shown, the paging choice is stored for this user and page; with none,
                ' the grid is bound to Nothing so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        l_Lado_Class = Nothing
    End Sub

    ''' <summary>
    ''' Maps the short sort expressions to L-qualified columns and passes any other expression, such
    ''' as IDLado, through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim l_Lado_Class As New Lado_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                l_Lado_Class.CampoOrdena = "L.IDBodega"
            Case "IDNave"
                l_Lado_Class.CampoOrdena = "L.IDNave"
            Case "IDArea"
                l_Lado_Class.CampoOrdena = "L.IDArea"
            Case "IDSector"
                l_Lado_Class.CampoOrdena = "L.IDSector"
            Case "IDPasillo"
                l_Lado_Class.CampoOrdena = "L.IDPasillo"
            Case Else
                l_Lado_Class.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression and drives the toggle. Clicking IDNave gives ASC, a
        ' second click gives DESC and clears lblSort, and a third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            l_Lado_Class.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            l_Lado_Class.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless refreshGrid, which runs for paging, filtering and the
        ' checkbox, keeps this order and direction.
        ViewState("CampoOrdena") = l_Lado_Class.CampoOrdena
        ViewState("TipoOrdena") = l_Lado_Class.TipoOrdena

        Dim ds As DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = l_Lado_Class.Selecciona(False)
        Else
            l_Lado_Class.CampoBusca = l_Lado_Class.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            l_Lado_Class.ValorBusca = Trim(txtBusqueda.Text)
            ds = l_Lado_Class.SeleccionaBusca(False)
        End If

        If l_Lado_Class.Err Then
            Common_Class.DisplayError(Me, l_Lado_Class.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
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
        l_Lado_Class = Nothing

    End Sub

    ''' <summary>
    ''' Loads the stored paging preference into chkPaginacion, then makes the grid's AllowPaging
    ''' follow it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Fills ddlBusqueda first; the saved search and paging are restored only if that succeeds,
    ''' because the combo must hold its items before a saved selection is applied.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim l_Lado_Class As New Lado_Class

        l_Lado_Class.ComboBusqueda(ddlBusqueda, False)
        If l_Lado_Class.Err Then
            Common_Class.DisplayError(Me, l_Lado_Class.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        l_Lado_Class = Nothing
    End Sub

    ''' <summary>
    ''' On postbacks EliminaCookie runs before the access check. CInt of a missing Rol session value
    ''' gives 0. The second Valida call, with the extra argument 2, decides only whether cmdAlta is
    ''' shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim l_Seguridad_Class As New Seguridad_Class

        If Me.Page.IsPostBack Then
            l_Seguridad_Class.EliminaCookie(Me.Page)
        End If

        If Not l_Seguridad_Class.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 93) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = l_Seguridad_Class.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 93, 2)
        End If
        l_Seguridad_Class = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario is set before IniciaCamposGrid because its text is the user key passed to the
    ''' Common_Class search and paging storage.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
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
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' The new page index must be set before rebinding, because DataBind renders whatever
    ''' CurrentPageIndex holds.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid() keeps the last column sort, so moving to another page keeps any column sort the
        ' user picked.
        DGDatos.CurrentPageIndex = e.NewPageIndex

        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' After AllowPaging changes, the rebind in refreshGrid also stores the new checkbox state,
    ''' provided rows are shown.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is the number of rows on the current
    ''' page: with paging on, a page of 10 shows 10, not the total.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
