' Lists the product-conversion records of the session's company in a DataGrid, with column
' sorting, search filtering and optional paging. Page_Load checks permissions on every request. On
' the first request only, it fills the search list, restores the user's saved search and paging
' choice, and binds the grid. Both refreshGrid overloads query ProductoConversion_Class and bind
' the same way, sharing the sort field and direction through ViewState, while lblSort holds the
' last clicked sort expression. The filter button, the paging checkbox and the grid's paging and
' sort events all end by rebinding through refreshGrid.
Option Explicit On
Public Class ProductoConversion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

#End Region

#Region " Mantenimiento de Tabla"

    ''' <summary>
    ''' Default load: sorts ascending by company, then origin product, until a column sort is chosen,
    ''' which is then kept. lblSort holds this composite value, which no column sort expression
    ''' matches, so the first column click always sorts ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim o As New ProductoConversion_Class
        Dim _Ds As DataSet

        o.CampoOrdena = "PC.IDCompania, IDProductoOrigen"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = o.CampoOrdena
        o.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            o.CampoOrdena = CStr(ViewState("CampoOrdena"))
            o.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        o.IDCompania = Session("Cia")

        ' A blank or whitespace-only box trims to a string that VB compares as equal to Nothing,
        ' so the unfiltered query runs. Otherwise the search field is the drop-down's displayed
        ' item text.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            _Ds = o.Selecciona()
        Else
            o.CampoBusca = Me.ddlBusqueda.SelectedItem.Text
            o.ValorBusca = Trim(Me.txtBusqueda.Text)
            _Ds = o.SeleccionaBusca()
        End If

        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            DGDatos.DataSource = _Ds
            ' With paging on, DataGrid throws when CurrentPageIndex is past the last page, for
            ' example on page 4 after a search leaves two pages. The catch resets to page 0 and
            ' binds again.
            Try
                Try
                    'Se obtiene la preferencia del usuario sobre la paginacion del Grid
                    Me.chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' The paging preference is saved, keyed by user name and page path, only when rows
                ' were bound. An empty result is rebound with no data source.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        o = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim o As New ProductoConversion_Class
        Dim _Ds As DataSet

        ' Only IDCompania and IDProducto get the PC. prefix; any other sort expression reaches the
        ' query unchanged.
        Select Case _CampoOrdena
            Case "IDCompania"
                o.CampoOrdena = "PC.IDCompania"
            Case "IDProducto"
                o.CampoOrdena = "PC.IDProducto"
            Case Else
                o.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort is compared with the raw expression. A first click on IDProducto sorts ASC and
        ' stores "IDProducto", a second click sorts DESC and clears lblSort, and a third sorts ASC
        ' again. Switching to another column always starts ascending.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            o.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            o.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the qualified field, such as "PC.IDProducto", so later parameterless
        ' refreshes keep this order.
        ViewState("CampoOrdena") = o.CampoOrdena
        ViewState("TipoOrdena") = o.TipoOrdena
        o.IDCompania = Session("Cia")

        If Trim(Me.txtBusqueda.Text) = Nothing Then
            _Ds = o.Selecciona()
        Else
            ' Unlike refreshGrid(), the search field here comes from ComboSeleccion by the
            ' selected index.
            o.CampoBusca = o.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            o.ValorBusca = Trim(Me.txtBusqueda.Text)
            _Ds = o.SeleccionaBusca()
        End If

        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            DGDatos.DataSource = _Ds
            Try
                Try
                    'Se obtiene la preferencia del usuario sobre la paginacion del Grid
                    Me.chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        o = Nothing
    End Sub

#End Region

#Region " Metodos para control del Grid "

    ''' <summary>
    ''' IniciaPaginacion uses the same user-and-path key that EscribePaginacion writes with and sets
    ''' chkPaginacion. AllowPaging then follows the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' lblUsuario must already hold the user name, because it is part of the saved settings' key.
    ''' If filling the drop-down fails, the search and paging settings are skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _Clase As New ProductoConversion_Class
        'Iniciando combo de búsqueda
        _Clase.ComboBusqueda(Me.ddlBusqueda)
        If _Clase.Err Then
            Common_Class.DisplayError(Me, _Clase.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
            InicializaPaginacion()
        End If
        _Clase = Nothing
    End Sub

#End Region

#Region " Metodos para control de Permisos "

    ''' <summary>
    ''' Response.Redirect ends the request when read access is denied; otherwise cmdAlta shows only
    ''' with write access.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Permiso As New Seguridad_Class
        If Page.IsPostBack Then _Permiso.EliminaCookie(Me.Page)
        'Se valida que el usuario tenga permisos de lectura
        If _Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 81) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Se valida que el usuario tenga permisos de escritura
            cmdAlta.Visible = _Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 81, Common_Class.TipoPermiso.Escritura)
        End If
        _Permiso = Nothing
    End Sub

#End Region

#Region " Evento LOAD "

    ''' <summary>
    ''' lblUsuario is set before IniciaCamposGrid, and IniciaCamposGrid runs before refreshGrid, so
    ''' the restored search text and AllowPaging shape the first bind.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

#End Region

#Region " Implementacion de metodos del Grid"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True. Note that it is given the
        ' drop-down's value, while refreshGrid() searches by item text.
        If Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub
    ''' <summary>
    ''' The new index must be set before refreshGrid binds. Paging rebinds with the last column sort.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        'Assign the new page num (index) to the DataGrid
        DGDatos.CurrentPageIndex = e.NewPageIndex
        'Rebind the updated data back to the DataGrid
        refreshGrid()
    End Sub
    ''' <summary>
    ''' Paging is off while search text is present, but InicializaPaginacion and the checkbox
    ''' handler set AllowPaging from chkPaginacion instead.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is the current page's row count, not
    ''' the total. For example, it is 3 on the last page of 23 rows at 10 per page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
#End Region

End Class
