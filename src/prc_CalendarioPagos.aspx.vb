' Shows the current company's purchase-calendar rows in a DataGrid, with search, column sorting
' and optional paging. Page_Load checks permissions on every request; on the first request only,
' it records the user name, restores the saved search and paging settings, and binds the grid.
' Both refreshGrid overloads share the same query-and-bind steps and differ only in how they pick
' the sort order. The chosen sort column and direction are kept in ViewState, and lblSort
' remembers the last column clicked. The search and paging settings are saved per user and page
' path through EscribeBusqueda and EscribePaginacion.
Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Integer
Imports System.DateTime

Imports LORSANIX.Common_Class
Imports LORSANIX.Seguridad_Class
Imports LORSANIX.CalendarioCompra_Class

Partial Class CalendarioCompra
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds using the sort stored in ViewState, or the default four-column ascending order if
    ''' none is stored.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsDatos As DataSet
        Dim iRecCount As Integer

        Dim [myClass] As New CalendarioCompra_Class

        [myClass].CampoOrdena = "CC.IDBodega, CC.IDCompania, CC.IDDivisionProducto, CC.Dia"
        ' lblSort gets the default column list only while no sort is stored, so the first header
        ' click never matches it and sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = [myClass].CampoOrdena
        [myClass].TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            [myClass].CampoOrdena = CStr(ViewState("CampoOrdena"))
            [myClass].TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        [myClass].IDCompania = CLng(Session("Cia"))

        ' A blank search box loads all rows for the session company; otherwise the search column
        ' comes from the dropdown's selected index and the value is trimmed.
        If Trim(txtBusqueda.Text) = vbNullString Then
            dsDatos = [myClass].Selecciona()
        Else
            [myClass].CampoBusca = [myClass].ComboSeleccion(ddlBusqueda.SelectedIndex)
            [myClass].ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = [myClass].SeleccionaBusca()
        End If

        If [myClass].Err Then
            DisplayError(Me, [myClass].ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' filter shrinks the result, so the catch resets to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Saves the paging preference only when rows are shown; with no rows it unbinds
                ' the grid so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        [myClass] = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a clicked column. The three ID expressions are qualified with CC and any other
    ''' expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dsDatos As DataSet
        Dim iRecCount As Integer

        Dim [myClass] As New CalendarioCompra_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                [myClass].CampoOrdena = "CC.IDBodega"
            Case "IDCompania"
                [myClass].CampoOrdena = "CC.IDCompania"
            Case "IDDivisionProducto"
                [myClass].CampoOrdena = "CC.IDDivisionProducto"
            Case Else
                [myClass].CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice reverses the order. For example, clicking IDBodega gives
        ' ASC and sets lblSort to "IDBodega"; a second click gives DESC and clears lblSort, so a
        ' third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            [myClass].TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            [myClass].TipoOrdena = "ASC"
        End If
        ' Storing the sort here lets later refreshes from paging, the filter or the checkbox keep
        ' this order.
        ViewState("CampoOrdena") = [myClass].CampoOrdena
        ViewState("TipoOrdena") = [myClass].TipoOrdena

        [myClass].IDCompania = CLng(Session("Cia"))

        If Trim(txtBusqueda.Text) = vbNullString Then
            dsDatos = [myClass].Selecciona()
        Else
            [myClass].CampoBusca = [myClass].ComboSeleccion(ddlBusqueda.SelectedIndex)
            [myClass].ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = [myClass].SeleccionaBusca()
        End If

        If [myClass].Err Then
            DisplayError(Me, [myClass].ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        [myClass] = Nothing
    End Sub

    ''' <summary>
    ''' Loads the saved paging choice into the checkbox, then copies it onto AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The search dropdown must be filled before IniciaBusqueda restores a saved selection; if
    ''' filling fails, neither search nor paging is restored.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim [myClass] As New CalendarioCompra_Class()

        [myClass].ComboBusqueda(ddlBusqueda)
        If [myClass].Err Then
            DisplayError(Me, [myClass].ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        [myClass] = Nothing
    End Sub

    Private Sub ValidaPermisos()
        'parte de seguridad
        Dim lSeguridad As New Seguridad_Class

        ' On postbacks a cookie is removed through EliminaCookie before validation.
        If Page.IsPostBack = True Then
            lSeguridad.EliminaCookie(Page)
        End If

        ' Users who fail the first check are redirected; the add button is shown only if the same
        ' check with the extra argument 2 passes.
        If lSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 217) Then
            cmdAlta.Visible = lSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 217, 2)
        Else
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        lSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' On postbacks the grid keeps its state from ViewState and is rebuilt only by the event
        ' handlers below.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Refreshes only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the old page would be shown.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Has no Handles clause; it turns paging off while the search box holds text and back on when
    ''' it is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer shows DGDatos.Items.Count, which counts the rows bound so far on the current
    ''' page, not the total number of records.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
