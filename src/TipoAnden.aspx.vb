' Shows the records returned by TipoAnden_Class in a DataGrid, with an optional search on a chosen
' field, column sorting and user-selectable paging. Page_Load checks permissions on every request;
' only on the first request does it fill the search combo, restore the saved search and paging
' settings and bind the grid. The chosen sort is kept in ViewState and lblSort, so the
' parameterless refreshGrid used by the filter, paging and checkbox events keeps the user's order.
' lblUsuario carries the user name, which is passed as the key when reading and writing the saved
' search and paging settings.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class TipoAnden
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    Protected WithEvents ddlBusqueda As DropDownList
    Protected WithEvents txtBusqueda As TextBox
    Protected WithEvents DGDatos As DataGrid
    ''' <summary>
    ''' Holds the raw sort expression of the last ascending column sort, or an empty string after a
    ''' descending sort; refreshGrid(String) compares against it to choose the direction.
    ''' </summary>
    Protected WithEvents lblSort As Label
    ''' <summary>
    ''' Filled with User.Identity.Name on the first load and kept across postbacks, so every call
    ''' that stores or reads preferences gets the same user key.
    ''' </summary>
    Protected WithEvents lblUsuario As Label

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid with the saved sort (or the default), applying the search only when the
    ''' text box is not blank; on a data-access error it shows the message and skips binding.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objDatos As New TipoAnden_Class
        Dim dsDatos As DataSet

        ' Every call without a column keeps the last column sort (IDTipoAnden ascending until one
        ' is chosen), so filtering, paging or toggling paging keeps the sort the user chose.
        ' Storing IDTipoAnden in the label makes the next click on that column sort descending.
        objDatos.CampoOrdena = "IDTipoAnden"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objDatos.CampoOrdena
        objDatos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objDatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objDatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        If Trim(txtBusqueda.Text) = vbNullString Then
            dsDatos = objDatos.Selecciona(False)
        Else
            ' The search column comes from the combo's selected index, translated by
            ' ComboSeleccion, not from the selected item's value.
            objDatos.CampoBusca = objDatos.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            objDatos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objDatos.SeleccionaBusca(False)
        End If

        'manejo de error en acceso a datos
        If objDatos.Err Then
            DisplayError(Me, objDatos.ErrorStr, False)
            GoTo SalirRefresh
        End If

        ' bind the datagrid
        DGDatos.DataSource = dsDatos

        ' DataGrid.DataBind throws when CurrentPageIndex points past the last page, for example
        ' after rows disappear; the Catch retries from page 0 so the grid still renders.
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            'an error happens in case of canceling the delete operation in last page of grid
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' Paging settings are written only when rows are shown; with no rows the grid is bound
            ' to Nothing so it renders empty.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

SalirRefresh:
        objDatos = Nothing

    End Sub

    ''' <summary>
    ''' Handles a header click: maps grid sort expressions to qualified columns, since both "Nombre"
    ''' and "NombreClase" refer to a Nombre column, prefixed T. and C.; any other expression passes
    ''' through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objDatos As New TipoAnden_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "Nombre"
                objDatos.CampoOrdena = "T.Nombre"
            Case "IDClaseTipoAnden"
                objDatos.CampoOrdena = "T.IDClaseTipoAnden"
            Case "NombreClase"
                objDatos.CampoOrdena = "C.Nombre"
            Case Else
                objDatos.CampoOrdena = _CampoOrdena
        End Select


        ' Toggle example: the first click on "Nombre" gives ASC and stores "Nombre" in lblSort; a
        ' second click matches, gives DESC and clears the label; a third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            objDatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objDatos.TipoOrdena = "ASC"
        End If
        ' The mapped name, such as "C.Nombre", is saved, so the parameterless refreshGrid can use
        ' it directly without mapping again.
        ViewState("CampoOrdena") = objDatos.CampoOrdena
        ViewState("TipoOrdena") = objDatos.TipoOrdena

        If Trim(txtBusqueda.Text) = vbNullString Then
            dsDatos = objDatos.Selecciona(False)
        Else
            objDatos.CampoBusca = objDatos.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            objDatos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objDatos.SeleccionaBusca(False)
        End If

        'manejo de error en acceso a datos
        If objDatos.Err Then
            DisplayError(Me, objDatos.ErrorStr, False)
            GoTo SalirSortRefresh
        End If

        ' bind the datagrid
        DGDatos.DataSource = dsDatos

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            'an error happens in case of canceling the delete operation in last page of grid
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

SalirSortRefresh:
        objDatos = Nothing

    End Sub

    ''' <summary>
    ''' Loads the stored paging preference into chkPaginacion and mirrors it onto AllowPaging before
    ''' the first bind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the search combo first, because IniciaBusqueda restores the saved selection into it;
    ''' if the combo load fails, restoring the search and setting up paging are both skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objDatos As New TipoAnden_Class

        'Combo
        objDatos.ComboBusqueda(ddlBusqueda, False)
        'manejo de error en acceso a datos
        If objDatos.Err Then
            DisplayError(Me, objDatos.ErrorStr, False)
            GoTo ExitComboKO
        End If

        IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)

        'paginacion optativa por el usuario
        InicializaPaginacion()

ExitComboKO:
        objDatos = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        ' On postbacks the cookie is removed before validation runs.
        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        ' Redirects away when the page-level check fails; otherwise the extra argument on the
        ' second check decides whether the add button is shown.
        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 102) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'permisos asociados a los controles html
            cmdAlta.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 102, 2)
        End If

        objSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included, before any event handler can refresh the
        ' grid.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            'pasar el parametro a la propiedad
            lblUsuario.Text = User.Identity.Name

            'inicializar campos  
            IniciaCamposGrid()

            'inicializar paginacion en grid
            refreshGrid()
        End If
    End Sub
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid, since DataBind renders whatever
        ' CurrentPageIndex holds.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging is changed before rebinding so the bind uses the new mode; refreshGrid then
        ' stores the checkbox state through EscribePaginacion when rows exist.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the rows, so Items.Count holds the rows on the current
                ' page; with paging on this is the page's count, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
End Class
