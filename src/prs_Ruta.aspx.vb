Partial Public Class Ruta
    Inherits System.Web.UI.Page

#Region "Inicialización"
    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

#Region "Control de la forma"

    ''' <summary>
    ''' Default load: keeps the last column sort (IDRuta ASC until one is chosen). The label is set to
    ''' "IDRuta" until a column sort is chosen, so a header click on that expression sorts DESC first.
    ''' </summary>
    Private Sub refreshGrid()
        ' **************************************************************************************
        '   Procedure:      refreshGrid
        '   Description:    Rehace el grid
        ' ***************************************************************************************
        Dim oRuta As New Ruta_Class

        oRuta.CampoOrdena = "IDRuta"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oRuta.CampoOrdena
        oRuta.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oRuta.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oRuta.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim dsRuta As DataSet

        ' VB compares Nothing as an empty string, so a blank or all-space search lists every route
        ' unfiltered.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsRuta = oRuta.Selecciona(False)
        Else
            ' The field is taken from the dropdown index, so it depends on the order in which
            ' ComboBusqueda filled the list.
            oRuta.CampoBusca = oRuta.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oRuta.ValorBusca = Trim(txtBusqueda.Text)
            dsRuta = oRuta.SeleccionaBusca(False)
        End If

        If oRuta.Err Then
            Common_Class.DisplayError(Me, oRuta.ErrorStr, False)
        Else
            DGDatos.DataSource = dsRuta

            ' If binding fails, for example because a narrower search leaves CurrentPageIndex past
            ' the last page, the grid goes back to page 0 and binds once more. A second failure is
            ' not caught.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch eX As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            End Try

        End If
        oRuta = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' **************************************************************************************
        '   Procedure:      refreshGrid
        '   Description:    Rehace el grid
        ' ***************************************************************************************
        Dim oRuta As New Ruta_Class

        ' ordena
        Select Case _CampoOrdena
            ' Grid sort expressions are mapped to the prefixed column names Ruta_Class sorts by.
            ' Any other expression is passed on unchanged.
            Case "Nombre"
                oRuta.CampoOrdena = "R.Nombre"
            Case "IDTipoRuta"
                oRuta.CampoOrdena = "R.IDTipoRuta"
            Case "NombreTipo"
                oRuta.CampoOrdena = "T.Nombre"
            Case Else
                oRuta.CampoOrdena = _CampoOrdena
        End Select

        ' The label holds the raw sort expression. Clicking the same header again sorts DESC and
        ' clears the label, so a third click sorts ASC again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            oRuta.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            oRuta.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = oRuta.CampoOrdena
        ViewState("TipoOrdena") = oRuta.TipoOrdena

        Dim dsRuta As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            dsRuta = oRuta.Selecciona(False)
        Else
            oRuta.CampoBusca = oRuta.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oRuta.ValorBusca = Trim(txtBusqueda.Text)
            dsRuta = oRuta.SeleccionaBusca(False)
        End If

        If oRuta.Err Then
            Common_Class.DisplayError(Me, oRuta.ErrorStr, False)
        Else
            DGDatos.DataSource = dsRuta
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch eX As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            End Try

        End If
        oRuta = Nothing

    End Sub

    Private Sub InicializaPaginacion()
        ' **************************************************************************************
        '   Procedure:      InicializaPaginacion
        '   Description:    Inicializa la pancacion para el GRID - Valida Permisos
        ' ***************************************************************************************
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)

        ' Paging follows the checkbox state loaded by IniciaPaginacion.
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()
        ' **************************************************************************************
        '   Procedure:      IniciaCamposGrid()
        '   Description:    Inicializa los controles de busqueda clasicos
        '                   Llena el ComboBusqueda
        '                   y Inicializa la paginacion
        ' ***************************************************************************************
        Dim oBaso As New Ruta_Class

        oBaso.ComboBusqueda(ddlBusqueda, False)
        If oBaso.Err Then
            Common_Class.DisplayError(Me, oBaso.ErrorStr, False)
        Else
            ' This restores the saved search for this user and page path. It must run after the
            ' combo is filled, or the saved choice has no item to select.
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If

        oBaso = Nothing

    End Sub
#End Region

#Region "Procedimientos del Web Form Designer"

    Private Sub ValidaPermisos()
        ' **************************************************************************************
        '   Procedure:      ValidaPermisos
        '   Description:    Valida los permisos - Hace visibles o invisibles elementos
        ' ***************************************************************************************
        Dim oRuta As New Seguridad_Class

        If Me.Page.IsPostBack Then oRuta.EliminaCookie(Me.Page)

        ' The first check decides access to the page. The second check, with the extra argument 2,
        ' only decides whether the "new" button is shown.
        If Not oRuta.Valida(User.Identity.Name, Session("Rol"), 1, 5, 50) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = oRuta.Valida(User.Identity.Name, Session("Rol"), 1, 5, 50, 2)
        End If

        oRuta = Nothing

    End Sub
#End Region

#Region "Page Load"
    ''' <summary>
    ''' Permissions are checked on every request, postbacks included, before any grid work.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' **************************************************************************************
        '   Procedure:      Page_Load
        '   Description:    Carga inicial de la ruta
        ' ***************************************************************************************

        ValidaPermisos()

        If Not Page.IsPostBack Then
            ' Later postbacks read the user name back from this label as the key for saved search
            ' and paging settings, so it must be set before IniciaCamposGrid.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub
#End Region

#Region "Eventos"

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' **************************************************************************************
        '   Procedure:      DGDatos_SortCommand
        '   Description:    Evento de click en la columna para ORDENAR
        ' ***************************************************************************************

        refreshGrid(e.SortExpression)

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' **************************************************************************************
        '   Procedure:      cmdAplicaFiltro_ServerClick
        '   Description:    Aplica Filtro
        ' ***************************************************************************************

        ' Grabar la seleccion del filtro
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then

            ' Despliega el Grid con el Filtro
            refreshGrid()

        End If

    End Sub


    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' **************************************************************************************
        '   Procedure:      DGDatos_PageIndexChanged
        '   Description:    Propaga el grid
        ' ***************************************************************************************

        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' refreshGrid() with no argument keeps the last column sort, so any column sort is kept
        ' when the page changes.
        refreshGrid()

    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' **************************************************************************************
        '   Procedure:      txtBusqueda_TextChanged
        '   Description:    Evento Change del Texto de Busqueda
        ' ***************************************************************************************
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' **************************************************************************************
        '   Procedure:      chkPaginacion_CheckedChanged
        '   Description:    Limpia el Filtro
        ' ***************************************************************************************
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' The grid is rebound so the paging change shows now, again with the last column sort.
        refreshGrid()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' **************************************************************************************
        '   Procedure:      DGDatos_ItemDataBound
        '   Description:    Escribe el Handler para la suma de totales
        ' ***************************************************************************************
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' This counts the rows bound on the current page only. With paging on, a page size
                ' of 10 and 35 records, the last page shows 5.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

#End Region

End Class
