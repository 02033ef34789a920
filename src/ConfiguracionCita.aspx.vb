Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ConfiguracionCita
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El diseñador necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub refreshGrid()
        Dim ds As DataSet
        Dim cliente As New ConfiguracionCita_Class

        'Inicializamos el sort por default y el lbl que lo contiene
        cliente.CampoOrdena = "CC.IDBodega, CC.IDCompania, CC.IDTipoRecepcion"
        ' The label holds the whole default list, not a column name, so no column counts as
        ' already sorted.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = cliente.CampoOrdena

        cliente.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            cliente.CampoOrdena = CStr(ViewState("CampoOrdena"))
            cliente.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        'Agregamos el valor del Id en session
        cliente.IDCompania = Session("Cia")

        ' Comparing a string with Nothing treats Nothing as an empty string, so blank or
        ' whitespace-only text means no search.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = cliente.Selecciona()
        Else
            ' The search field is picked by position, so ComboSeleccion must list fields in the
            ' same order that ComboBusqueda fills ddlBusqueda.
            cliente.CampoBusca = cliente.ComboSeleccion(ddlBusqueda.SelectedIndex)
            cliente.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = cliente.SeleccionaBusca()
        End If

        If cliente.Err = True Then
            DisplayError(Me, cliente.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                '===================================================================
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                '===================================================================
            Catch       'si truena 'cliente'-->error de paginación
                ' A bind fails when CurrentPageIndex is past the last page, for example after a
                ' filter or a paging change shrinks the result. Falling back to page 0 and binding
                ' again recovers from that.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                '===================================================================
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                '===================================================================
            Finally
                ' This also runs if the retry in Catch fails. The paging preference is only
                ' written when rows were shown; otherwise the grid is bound to nothing so it
                ' renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        cliente = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ds As DataSet
        Dim cliente As New ConfiguracionCita_Class

        ' Known column names get the CC. prefix. Any other sort expression is passed on unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                cliente.CampoOrdena = "CC.IDBodega"
            Case "IDCompania"
                cliente.CampoOrdena = "CC.IDCompania"
            Case "IDTipoRecepcion"
                cliente.CampoOrdena = "CC.IDTipoRecepcion"
            Case "IDUnidadTiempo"
                cliente.CampoOrdena = "CC.IDUnidadTiempo"
            Case Else
                cliente.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort keeps the last clicked sort expression. Clicking the same column again sorts
        ' DESC and clears the label, so a third click goes back to ASC. After refreshGrid() with no column sort chosen it
        ' holds the full default list, which never equals a single column's expression, so the
        ' first click after that is always ASC.
        If _CampoOrdena = lblSort.Text Then         'Ya estaba ordenado en la columna, cambia de Ascendente a Descendente o viceversa
            lblSort.Text = Nothing
            cliente.TipoOrdena = "DESC"
        Else                                        'No estaba ordenado en la columna
            lblSort.Text = _CampoOrdena
            cliente.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = cliente.CampoOrdena
        ViewState("TipoOrdena") = cliente.TipoOrdena
        'Agregamos el valor del Id en session
        cliente.IDCompania = Session("Cia")

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = cliente.Selecciona()
        Else
            cliente.CampoBusca = cliente.ComboSeleccion(ddlBusqueda.SelectedIndex)
            cliente.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = cliente.SeleccionaBusca()
        End If

        If cliente.Err = True Then
            DisplayError(Me, cliente.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                '===================================================================
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                '===================================================================
            Catch       'si truena 'cliente'-->error de paginación
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                '===================================================================
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                '===================================================================
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        cliente = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        ' Esta llamada a la función siguiente siempre hay que hacerla 
        ' después de inicializar la paginación, para que siga la ejecución
        ' ------------------------------------------------------------------
        If chkPaginacion.Checked = False Then
            ' AllowPaging follows the restored checkbox before the first bind.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()
        Dim Cliente As New ConfiguracionCita_Class
        Cliente.ComboBusqueda(ddlBusqueda)
        If Cliente.Err = True Then
            DisplayError(Me, Cliente.ErrorStr, False)
        Else
            'Para la funcinalidad del Filtro siempre hay que inicializar
            'y escribir censuras/filtros siempre hay que hacerlo
            'despues de inicializar la paginacion, para que siga la ejecucion
            'del programa
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        Cliente = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Security As New Seguridad_Class
        If Me.Page.IsPostBack Then
            Security.EliminaCookie(Me.Page)
        End If

        If Not Security.Valida(User.Identity.Name, Session("Rol"), 1, 5, 53) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The extra argument decides only whether the add button is shown; page access is
            ' already granted here.
            cmdAlta.Visible = Security.Valida(User.Identity.Name, Session("Rol"), 1, 5, 53, 2)
        End If

        Security = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on every request, postbacks included, before any handler. A failed check
        ' redirects, which ends the response.
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' This must come before refreshGrid, which reads the restored search fields and the
            ' AllowPaging value set here.
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when the search was stored.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid binds with the current index, so it must be set first. refreshGrid() also
        ' keeps the last column sort.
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

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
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
                ' At footer binding, Items holds only the rows of the current page. With paging
                ' on, this is the page's count, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
