' Code-behind for a page that lists transport lines in a DataGrid with a text search, column
' sorting and optional paging. Page_Load checks permissions on every request and, on the first
' load only, fills the search list, restores saved search and paging state, then binds the grid.
' Both refreshGrid overloads query LineaTransporte_Class using the sort kept in ViewState and the
' search box, bind the result and save paging state under the user name in lblUsuario. Header
' clicks go through the overload that takes a column, while paging, filtering and the paging
' checkbox rebind through the parameterless one, so the chosen sort is kept.
Imports System.Data

Public Class LineaTransporte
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
        Dim ObjDatos As New LineaTransporte_Class
        Dim DS As DataSet

        ' Every refresh without a sort column keeps the last column sort (ascending IDLineaTransporte
        ' until one is chosen). Until then lblSort keeps IDLineaTransporte so a later click on its header gives DESC.
        ObjDatos.CampoOrdena = "IDLineaTransporte"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = ObjDatos.CampoOrdena
        ObjDatos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            ObjDatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            ObjDatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' A blank or all-space search box lists every row; otherwise the search field comes from
        ' the list's position through ComboSeleccion, and the trimmed text is the value.
        If Trim(txtBusqueda.Text) = vbNullString Then
            DS = ObjDatos.Selecciona(False)
        Else
            ObjDatos.CampoBusca = ObjDatos.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            ObjDatos.ValorBusca = Trim(txtBusqueda.Text)

            DS = ObjDatos.SeleccionaBusca(False)
        End If

        ' On a data error only the message is shown, and the grid keeps whatever it had bound
        ' before.
        If ObjDatos.Err Then
            DisplayError(Me, ObjDatos.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            ' DataBind throws when CurrentPageIndex is past the last page, e.g. page 4 is open and
            ' a filter leaves two pages; the catch falls back to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                'Escribe los valores en Cookie para la Paginación
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    ' With no rows the grid is bound to Nothing so it renders empty, and no paging
                    ' state is written.
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ObjDatos = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ObjDatos As New LineaTransporte_Class
        Dim DS As DataSet

        ObjDatos.CampoOrdena = _CampoOrdena
        ' lblSort toggles the direction: the first click on a column sorts ASC and remembers it, a
        ' second click on the same column sorts DESC and clears lblSort, so a third click is ASC
        ' again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            ObjDatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ObjDatos.TipoOrdena = "ASC"
        End If
        ' Stored so the parameterless refreshGrid reapplies this column and direction on later
        ' rebinds.
        ViewState("CampoOrdena") = ObjDatos.CampoOrdena
        ViewState("TipoOrdena") = ObjDatos.TipoOrdena

        If Trim(txtBusqueda.Text) = vbNullString Then
            DS = ObjDatos.Selecciona(False)
        Else
            ObjDatos.CampoBusca = ObjDatos.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            ObjDatos.ValorBusca = Trim(txtBusqueda.Text)

            DS = ObjDatos.SeleccionaBusca(False)
        End If

        If ObjDatos.Err Then
            DisplayError(Me, ObjDatos.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                'Escribe los valores en Cookie para la Paginación
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ObjDatos = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)

        ' Grid paging follows the checkbox after IniciaPaginacion has set it from the user's saved
        ' state.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim ObjDatos As New LineaTransporte_Class

        ' The list is filled before IniciaBusqueda gets it, and saved search and paging are
        ' restored only when filling succeeded.
        ObjDatos.ComboBusqueda(ddlBusqueda, False)
        If ObjDatos.Err Then
            DisplayError(Me, ObjDatos.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        ObjDatos = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim objSeg As New Seguridad_Class

        If Me.Page.IsPostBack Then
            objSeg.EliminaCookie(Me.Page)
        End If

        ' A failed check redirects, which ends the response; otherwise a second check with an
        ' extra argument of 2 decides whether cmdAlta is shown.
        If Not objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 120) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 120, 2)
        End If

        objSeg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()

        ' Setup runs once; lblUsuario keeps the user name in view state, so later postbacks still
        ' have the key for saved search and paging.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            'Create Objects
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True; it gets the list's value,
        ' while refreshGrid reads the list's index.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, because refreshGrid binds whatever
        ' CurrentPageIndex holds.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Paging rebinds through the overload that keeps the last column sort, so a column sort is
        ' kept across pages.
        Call refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' Rebinding also writes the new checkbox state through EscribePaginacion when rows exist.
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' The footer is bound after the data rows, so Items.Count is the number of rows on the
        ' current page, not the total, when paging is on.
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select
    End Sub

End Class
