' Shows a data grid of records loaded through PermisoNave_Class, with column sorting, an optional
' search filter and switchable paging. Page_Load checks access on every request; on the first
' request it fills the search controls and paging state, then loads the grid. Every later event
' ends in one of the two refreshGrid overloads. The column sort passes between requests in
' ViewState and lblSort. Paging and search choices are saved and restored through Common_Class,
' keyed by lblUsuario and the page path, so lblUsuario must be set before any of those calls.
Imports System.Web.UI.WebControls

Public Class PermisoNave
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Loads the grid using the last column sort stored in ViewState, or the default three-column
    ''' ascending order when no column has been sorted yet.
    ''' </summary>
    Private Sub refreshGrid()
        '-------------------------------------------------------------------------------
        ' PROPÓSITO : Cargar DataGrid principal
        '-------------------------------------------------------------------------------
        Dim oPermisoNave As New PermisoNave_Class
        Dim ds As DataSet

        ' lblSort keeps this three-column string, which never equals a single sort expression, so
        ' the first column click after a reload always sorts ascending while no column sort was chosen.
        oPermisoNave.CampoOrdena = "PN.IDUsuario, PN.IDBodega, PN.IDNave" 'Orden de columna 
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = oPermisoNave.CampoOrdena
        oPermisoNave.TipoOrdena = "ASC"              'Tipo de ordenamiento
        If ViewState("CampoOrdena") IsNot Nothing Then
            oPermisoNave.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oPermisoNave.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' A blank or whitespace-only search box loads all rows. Otherwise the search field is
        ' chosen by the dropdown's index and the value is the trimmed text.
        If Trim(txtBusqueda.Text) = vbNullString Then
            'Actualiza Grid con todos los datos
            ds = oPermisoNave.Selecciona
        Else
            oPermisoNave.CampoBusca = oPermisoNave.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oPermisoNave.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = oPermisoNave.SeleccionaBusca
        End If

        ' On a data error the message is shown and the grid keeps whatever it last displayed.
        If oPermisoNave.Err Then
            Common_Class.DisplayError(Me, oPermisoNave.ErrorStr, False)
            Exit Sub
        End If

        Me.DGDatos.DataSource = ds

        ' If binding throws, the grid is reset to its first page and bound again. For example, a
        ' search that leaves fewer rows than the current page index would need can cause this.
        Try
            Me.chkPaginacion.Enabled = True
            Me.DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
        Catch
            Me.DGDatos.CurrentPageIndex = 0
            Me.DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
        Finally
            ' The paging choice is saved only when rows were bound; an empty result clears the
            ' grid instead.
            If Me.DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                'Vacia grid
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
            End If
        End Try

        oPermisoNave = Nothing
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Handles a column click. Known column names are mapped to their PN.-qualified forms, and any
    ''' other expression is used unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim oPermisoNave As New PermisoNave_Class
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case Is = "IDUsuario"
                oPermisoNave.CampoOrdena = "PN.IDUsuario"
            Case Is = "IDBodega"
                oPermisoNave.CampoOrdena = "PN.IDBodega"
            Case Is = "IDNave"
                oPermisoNave.CampoOrdena = "PN.IDNave"
            Case Else
                oPermisoNave.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice toggles the order. For example, a first IDUsuario click
        ' sorts ascending and stores "IDUsuario" in lblSort. A second click matches, sorts
        ' descending and clears lblSort, so a third click sorts ascending again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            oPermisoNave.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            oPermisoNave.TipoOrdena = "ASC"
        End If
        ' Stored so that reloads without arguments, such as a page change or a filter, keep this
        ' order.
        ViewState("CampoOrdena") = oPermisoNave.CampoOrdena
        ViewState("TipoOrdena") = oPermisoNave.TipoOrdena

        If Trim(txtBusqueda.Text) = vbNullString Then
            'Actualiza Grid con todos los datos
            ds = oPermisoNave.Selecciona
        Else
            oPermisoNave.CampoBusca = oPermisoNave.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oPermisoNave.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = oPermisoNave.SeleccionaBusca
        End If

        If oPermisoNave.Err Then
            Common_Class.DisplayError(Me, oPermisoNave.ErrorStr, False)
            Exit Sub
        End If

        Me.DGDatos.DataSource = ds

        Try
            Me.chkPaginacion.Enabled = True
            Me.DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
        Catch
            Me.DGDatos.CurrentPageIndex = 0
            Me.DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
        Finally
            If Me.DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                'Vacia grid
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
            End If
        End Try

        oPermisoNave = Nothing
        ds = Nothing

    End Sub


    ''' <summary>
    ''' After Common_Class.IniciaPaginacion is given the user, page path and checkbox, the grid's
    ''' AllowPaging is made to follow the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        '-------------------------------------------------------------------------------
        ' PROPÓSITO : Selecciona el estado de la paginación de páginas, lo coloca
        '             en el objeto chkPaginacion y establece las propiedades de paginación
        '             del objeto DGDatos DataGrid
        '-------------------------------------------------------------------------------
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)

        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the search dropdown first, because IniciaBusqueda then works on that dropdown and the
    ''' search box. If filling fails, the search and paging setup are skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        '-------------------------------------------------------------------------------
        ' PROPÓSITO : Carga información a objetos del DataGrid
        ' ENTRADAS  : Usuario conectado
        '-------------------------------------------------------------------------------
        Dim oPermisoNave As New PermisoNave_Class

        'Busqueda
        oPermisoNave.ComboBusqueda(Me.ddlBusqueda)
        If oPermisoNave.Err Then
            Common_Class.DisplayError(Me, oPermisoNave.ErrorStr, False)
            Exit Sub
        End If

        Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)

        'Paginación
        InicializaPaginacion()

        oPermisoNave = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request, before any other page logic.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        'Si la pagina es Postback limpia botones que no correspondan
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        ' Certifica que exista el permiso a esta página
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 11) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Obtiene derechos del usuario al alta
            Me.cmdAlta.Visible = oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 11, 2)
        End If

        oSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            ' Must come before IniciaCamposGrid and refreshGrid, which pass lblUsuario.Text as the
            ' user key.
            Me.lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

#Region "Grid"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Passes the raw sort expression; the overload maps it and toggles the direction.
        refreshGrid(e.SortExpression)
    End Sub


    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The grid reloads only when Common_Class.EscribeBusqueda returns True. That call receives
        ' the dropdown's selected value, while refreshGrid looks the field up by the selected
        ' index.
        If Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The page index must be set before the reload. The reload with no arguments keeps the
        ' last column sort, so changing page keeps any column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Turns paging off while the search box has text and back on when it is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(Me.txtBusqueda.Text) = vbNullString Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Makes paging follow the checkbox, then reloads. The reload saves the new choice when rows
    ''' are shown.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        'Redespliega Datos
        refreshGrid()
    End Sub
#End Region

    ''' <summary>
    ''' The footer's first cell gets a label and its second gets DGDatos.Items.Count. With paging
    ''' on, that count covers the rows bound into the grid, which is at most one page rather than
    ''' the whole result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub


End Class
