''' <summary>
''' Shows the rows that ConfiguracionDocumentoIngreso_Class returns for the session company in
''' DGDatos, searchable by a chosen field, sortable by header and optionally paged. Every request
''' first passes the permission check. Only the first request loads the search dropdown, the saved
''' search and paging choices, and the initial bind. Later postbacks run one handler each, and each
''' handler ends in a refreshGrid overload that fills a new data object with order and company and
''' passes it to Grid. ViewState holds the sort between postbacks.
''' </summary>
Public Class ConfiguracionDoctoIngreso
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones"
    ''' <summary>
    ''' Whitespace-only search text trims to an empty string, which VB's string comparison treats as
    ''' equal to Nothing, so it runs the unfiltered Selecciona. Otherwise the field and value go to
    ''' SeleccionaBusca. On Err the grid is not rebound.
    ''' </summary>
    Private Sub Grid(ByVal objConfiguracionDoctoIngreso As ConfiguracionDocumentoIngreso_Class)
        Dim tbConfiguracionDoctoIngreso As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            tbConfiguracionDoctoIngreso = objConfiguracionDoctoIngreso.Selecciona()
        Else
            objConfiguracionDoctoIngreso.CampoBusca = objConfiguracionDoctoIngreso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objConfiguracionDoctoIngreso.ValorBusca = Trim(txtBusqueda.Text)
            tbConfiguracionDoctoIngreso = objConfiguracionDoctoIngreso.SeleccionaBusca()
        End If
        If objConfiguracionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, objConfiguracionDoctoIngreso.ErrorStr)
        Else
            Me.DGDatos.DataSource = tbConfiguracionDoctoIngreso
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                ' DataBind fails if CurrentPageIndex is beyond the pages the new data yields, for
                ' example still 4 after a search leaves two pages. The catch resets to the first
                ' page and binds again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' When the bound page has rows, the checkbox state is stored through
                ' EscribePaginacion; with none, the grid is rebound with no source.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
    End Sub

    Private Sub refreshGrid()
        Dim objConfiguracionDoctoIngreso As New ConfiguracionDocumentoIngreso_Class

        'Preparar el grid
        objConfiguracionDoctoIngreso.CampoOrdena = "CI.IDBodega, CI.IDCompania, CI.IDTipoIngreso, Entidad, Campo"
        ' The default order names Entidad and Campo without the CI prefix. lblSort receives this
        ' whole string only when no header sort is stored, so the first header click differs from
        ' it and sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objConfiguracionDoctoIngreso.CampoOrdena
        objConfiguracionDoctoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objConfiguracionDoctoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objConfiguracionDoctoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        objConfiguracionDoctoIngreso.IDCompania = Session("Cia")

        Grid(objConfiguracionDoctoIngreso)
        objConfiguracionDoctoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' IDBodega, IDCompania and IDTipoIngreso get the CI prefix, and any other expression is used
    ''' as is. Two clicks on the same header give ASC then DESC, and the DESC click empties lblSort
    ''' so the next click is ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objConfiguracionDoctoIngreso As New ConfiguracionDocumentoIngreso_Class

        'Preparar el grid
        Select Case _CampoOrdena
            Case "IDBodega"
                objConfiguracionDoctoIngreso.CampoOrdena = "CI.IDBodega"
            Case "IDCompania"
                objConfiguracionDoctoIngreso.CampoOrdena = "CI.IDCompania"
            Case "IDTipoIngreso"
                objConfiguracionDoctoIngreso.CampoOrdena = "CI.IDTipoIngreso"
            Case Else
                objConfiguracionDoctoIngreso.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objConfiguracionDoctoIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objConfiguracionDoctoIngreso.TipoOrdena = "ASC"
        End If
        ' The stored order is what the parameterless overload applies after paging, filtering or
        ' toggling paging, keeping the header sort in place.
        ViewState("CampoOrdena") = objConfiguracionDoctoIngreso.CampoOrdena
        ViewState("TipoOrdena") = objConfiguracionDoctoIngreso.TipoOrdena
        objConfiguracionDoctoIngreso.IDCompania = Session("Cia")

        Grid(objConfiguracionDoctoIngreso)
        objConfiguracionDoctoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' The checkbox is passed to IniciaPaginacion first, and the grid's AllowPaging is then copied
    ''' from the checkbox's resulting state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion)
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' IniciaBusqueda and InicializaPaginacion run only when the dropdown fills without error; on
    ''' error neither is called.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objConfiguracionDoctoIngreso As New ConfiguracionDocumentoIngreso_Class

        objConfiguracionDoctoIngreso.ComboBusqueda(Me.ddlBusqueda)
        If objConfiguracionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, objConfiguracionDoctoIngreso.ErrorStr)
        Else
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), Me.ddlBusqueda, Me.txtBusqueda)
            Call InicializaPaginacion()
        End If
        objConfiguracionDoctoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Cookie removal happens only on postbacks. The 1, 5, 51 check gates the page through a
    ''' redirect, and the same check with a trailing 2 decides whether cmdAlta is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim ocSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            ocSeguridad.EliminaCookie(Me.Page)
        End If
        If Not ocSeguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, 51) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = ocSeguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, 51, 2)
        End If

        ocSeguridad = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' The user name goes into lblUsuario before IniciaCamposGrid because the search and paging
    ''' helpers read it from there.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            'Preparar el grid
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If


    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' EscribeBusqueda's result decides whether to refresh. CurrentPageIndex is kept, so Grid's
    ''' retry covers a page that the new filter no longer has.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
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

    ''' <summary>
    ''' AllowPaging follows the checkbox before the refresh, and Grid stores the new choice once the
    ''' bind shows rows.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
    ''' <summary>
    ''' DGDatos.Items holds only the current page's rows when the footer binds, so the footer shows
    ''' that count.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
