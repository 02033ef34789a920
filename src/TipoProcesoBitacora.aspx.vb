' Code-behind for a list page that shows records in a DataGrid, with optional text search, column
' sorting and a per-user paging switch. Page_Load checks permissions on every request. On the
' first load it prepares the search and paging controls and then fills the grid. Later postbacks
' from sorting, paging, filtering or the paging checkbox each rebind the grid through one of the
' two refreshGrid overloads. The current sort field and direction live in ViewState and lblSort,
' so they survive postbacks. lblUsuario carries the user name that keys the search and paging
' helpers.
Imports System.Web.UI

Public Class TipoProcesoBitacora
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Se debe modificar usando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Rebinds with the last chosen sort, or ascending by IDTipoProcesoBitacora when none is stored
    ''' yet. Only then does lblSort get the default field, so a first click on that column sorts it
    ''' descending.
    ''' </summary>
    Private Sub refreshGrid()

        Dim Datos As New TipoProcesoBitacora_Class
        Dim ds As DataSet

        Datos.CampoOrdena = "IDTipoProcesoBitacora"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = Datos.CampoOrdena
        Datos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Datos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Datos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' VB treats an empty string as equal to Nothing, so a blank or all-space search box lists
        ' everything instead of searching.
        If Trim(Me.txtBusqueda.Text) = Nothing Then

            ds = Datos.Selecciona(False)

        Else

            Datos.CampoBusca = Datos.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, False)
            Datos.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = Datos.SeleccionaBusca(False)
        End If

        If Datos.Err() Then
            DisplayError(Me, Datos.ErrorStr, False)
        Else

            Me.DGDatos.DataSource = ds
            ' If the first bind throws, for example because the stored page index is past the last
            ' page of a smaller result, the grid goes back to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' An empty result is rebound to Nothing so no stale rows remain, and the paging
                ' choice is recorded only when rows exist.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        Datos = Nothing
    End Sub

    ''' <summary>
    ''' Sort handler path: a repeat click on the field held in lblSort gives DESC and clears
    ''' lblSort, any other field gives ASC and is stored. With lblSort holding "Nombre", clicking
    ''' Nombre gives DESC, and a third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim Datos As New TipoProcesoBitacora_Class
        Dim ds As DataSet
        Datos.CampoOrdena = _CampoOrdena
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            Datos.TipoOrdena = "DESC"

        Else
            Me.lblSort.Text = _CampoOrdena
            Datos.TipoOrdena = "ASC"
        End If
        ' Stored so that the parameterless refreshGrid, used by paging and filtering, keeps this
        ' order.
        ViewState("CampoOrdena") = Datos.CampoOrdena
        ViewState("TipoOrdena") = Datos.TipoOrdena

        If Trim(Me.txtBusqueda.Text) = Nothing Then

            ds = Datos.Selecciona(False)

        Else

            Datos.CampoBusca = Datos.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, False)
            Datos.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = Datos.SeleccionaBusca(False)
        End If

        If Datos.Err() Then
            DisplayError(Me, Datos.ErrorStr, False)
        Else

            Me.DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally

                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        Datos = Nothing

    End Sub

    Private Sub InicializaPaginacion()


        ' AllowPaging is synced to the checkbox only after IniciaPaginacion has been given the
        ' checkbox.
        IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)

        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' Fills the search field list first; if that fails, search and paging setup is skipped and the
    ''' error is shown.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim Combo As New TipoProcesoBitacora_Class

        Combo.ComboBusqueda(Me.ddlBusqueda, False)

        If Combo.Err() Then
            DisplayError(Me, Combo.ErrorStr, False)
        Else
            IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
            InicializaPaginacion()
        End If

        Combo = Nothing

    End Sub


    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class

        ' On postbacks the cookie is removed before the access check runs.
        If Page.IsPostBack Then
            seg.EliminaCookie(Page)
        End If


        ' Without base access the user is redirected, which ends the request; otherwise the same
        ' check with an extra argument decides whether the add button shows.
        If seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 2)
        End If
        seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then

            Me.lblUsuario.Text = User.Identity.Name

            ' Must run before refreshGrid, which reads ddlBusqueda and txtBusqueda and relies on
            ' the paging setting.
            IniciaCamposGrid()
            refreshGrid()

        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        refreshGrid(e.SortExpression)

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim Exito As Boolean
        ' The grid is refreshed only when EscribeBusqueda reports success.
        Exito = EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text)
        If Exito = True Then
            refreshGrid()
        End If


    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new page index must be set before rebinding; sort order comes from ViewState.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub

    ''' <summary>
    ''' Turns paging off while search text is present and back on when the box is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Trim(Me.txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False

        End If

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case WebControls.ListItemType.Footer


                ' Items holds only the rows on the current page, so the footer count is per page,
                ' not the total.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
