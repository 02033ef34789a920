''' <summary>
''' Lists the rows that ConfiguracionContenedor_Class returns for the session company in DGDatos,
''' with a text search, header sort and optional paging. Page_Load checks permission on every
''' request. On the first request only, it fills the search dropdown, restores the saved search and
''' paging choices, and binds. Header clicks, the filter button, page links and the paging checkbox
''' each end in a refreshGrid overload, which builds a fresh data object and hands it to Grid to
''' query and bind. Sort column and direction survive postbacks in ViewState.
''' </summary>
Public Class ConfiguracionContenedor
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
    ''' Blank or spaces-only search text runs the unfiltered Selecciona, and any other text goes to
    ''' SeleccionaBusca. When Err is set the message is shown and the grid is not rebound, so it
    ''' keeps what it had.
    ''' </summary>
    Private Sub Grid(ByVal objConfiguracionContenedor As ConfiguracionContenedor_Class)
        Dim tbConfiguracionContenedor As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            tbConfiguracionContenedor = objConfiguracionContenedor.Selecciona()
        Else
            ' The searched field comes from ComboSeleccion by the dropdown's selected position,
            ' not by its value.
            objConfiguracionContenedor.CampoBusca = objConfiguracionContenedor.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objConfiguracionContenedor.ValorBusca = Trim(txtBusqueda.Text)
            tbConfiguracionContenedor = objConfiguracionContenedor.SeleccionaBusca()
        End If
        If objConfiguracionContenedor.Err Then
            Common_Class.DisplayError(Me, objConfiguracionContenedor.ErrorStr)
        Else
            Me.DGDatos.DataSource = tbConfiguracionContenedor
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                ' Binding throws when CurrentPageIndex is past the last page, as after a filter.
                ' For example, at index 2 of three pages, a search that leaves one page of rows
                ' fails here, so the index drops to 0 and the grid binds again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Items counts only the rows on the current page. The paging choice is saved only
                ' when something was shown, and an empty result is rebound with no source.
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
        Dim objConfiguracionContenedor As New ConfiguracionContenedor_Class

        'Preparar el grid
        objConfiguracionContenedor.CampoOrdena = "CC.IDBodega, CC.IDCompania, CC.IDTipoContenedor"
        ' lblSort gets the composite default only before any header click. A SortExpression such
        ' as IDBodega differs from that string, so the first click on a column sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objConfiguracionContenedor.CampoOrdena
        objConfiguracionContenedor.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objConfiguracionContenedor.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objConfiguracionContenedor.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        objConfiguracionContenedor.IDCompania = Session("Cia")

        Grid(objConfiguracionContenedor)
        objConfiguracionContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Maps a header's SortExpression to its CC-qualified column and passes unknown expressions
    ''' through unchanged, then flips direction by lblSort. Clicking IDBodega gives ASC and stores
    ''' IDBodega; clicking it again gives DESC and clears lblSort; a third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objConfiguracionContenedor As New ConfiguracionContenedor_Class

        'Preparar el grid
        Select Case _CampoOrdena
            Case "IDBodega"
                objConfiguracionContenedor.CampoOrdena = "CC.IDBodega"
            Case "IDCompania"
                objConfiguracionContenedor.CampoOrdena = "CC.IDCompania"
            Case "IDTipoContenedor"
                objConfiguracionContenedor.CampoOrdena = "CC.IDTipoContenedor"
            Case "IDEtiqueta"
                objConfiguracionContenedor.CampoOrdena = "CC.IDEtiqueta"
            Case Else
                objConfiguracionContenedor.CampoOrdena = _CampoOrdena
        End Select
        ' The comparison uses the raw expression, not the qualified column, because lblSort stores
        ' the raw one.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objConfiguracionContenedor.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objConfiguracionContenedor.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = objConfiguracionContenedor.CampoOrdena
        ViewState("TipoOrdena") = objConfiguracionContenedor.TipoOrdena
        objConfiguracionContenedor.IDCompania = Session("Cia")

        Grid(objConfiguracionContenedor)
        objConfiguracionContenedor = Nothing
    End Sub
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion)
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' Search and paging state are restored only when the dropdown filled without error; on error
    ''' both are left as they are.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objConfiguracionContenedor As New ConfiguracionContenedor_Class

        objConfiguracionContenedor.ComboBusqueda(Me.ddlBusqueda)
        If objConfiguracionContenedor.Err Then
            Common_Class.DisplayError(Me, objConfiguracionContenedor.ErrorStr)
        Else
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), Me.ddlBusqueda, Me.txtBusqueda)
            Call InicializaPaginacion()
        End If
        objConfiguracionContenedor = Nothing
    End Sub
    ''' <summary>
    ''' On postback the cookie is removed before the check. Failing the 1, 5, 210 check redirects,
    ''' and Response.Redirect ends the request so Page_Load goes no further. Passing it shows
    ''' cmdAlta only if the same check with 2 also passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim ocSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            ocSeguridad.EliminaCookie(Me.Page)
        End If
        If Not ocSeguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, 210) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = ocSeguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, 210, 2)
        End If

        ocSeguridad = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' lblUsuario is filled before IniciaCamposGrid because the helpers it calls read that text.
    ''' Postbacks skip this block and leave binding to the event handlers.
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
    ''' The grid refreshes only when EscribeBusqueda returns True. The page index is not reset here,
    ''' so an out-of-range index falls to the retry in Grid.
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

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
    ''' <summary>
    ''' The footer is bound after the data rows, so the count shown is the rows on the current page,
    ''' not the total.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
