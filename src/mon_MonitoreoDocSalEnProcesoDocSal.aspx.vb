' Shows a sortable, optionally paged grid of outbound documents for one warehouse and company,
' narrowed by the query kind in the Tipo query-string value and by optional origin, destination
' and free-text search. On the first request Page_Load checks permissions, loads per-user saved
' values keyed by the NombreForma query value into text boxes, and binds the grid; later postbacks
' rebuild the query from those text boxes. Both refreshGrid overloads share one query path: the
' parameterless one reuses the sort kept in ViewState, while the one taking a sort expression
' flips the direction and stores it there. Paging and search choices are saved per user and page
' path through Common_Class.
Partial Class mon_MonitoreoDocSalEnProcesoDocSal
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Values match the integer read from txtTipo, and each maps to the
    ''' DocumentoSalida_Class.TipoConsulta member of the same name in refreshGrid.
    ''' </summary>
    Private Enum TipoConsulta
        TotalDoctos = 0
        DoctosAsignados = 1
        DoctosFalAsignacion = 2
        DoctosProcesoNoEmb = 3
        DoctosProcesoEmb = 4
        DoctosFacturados = 5
    End Enum

#Region "Declaraciones de Web Form Designer"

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

    ''' <summary>
    ''' Rebuilds and binds the grid without changing the sort. It is used for the first load, page
    ''' changes, the paging toggle and filter changes.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsmd As DataSet
        Dim md As New DocumentoSalida_Class

        ' Configura el campo por el cual queremos ordenar
        md.CampoOrdena = "DS.IDDocumentoSalida"
        ' With no sort stored yet, lblSort holds the full default field "DS.IDDocumentoSalida". A
        ' header click sends "IDDocumentoSalida", which does not match it, so that first click
        ' sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = md.CampoOrdena
        md.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            md.CampoOrdena = CStr(ViewState("CampoOrdena"))
            md.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' CLng needs these text boxes to hold numbers. They are filled by ObtieneValores on the
        ' first request and reread on every postback.
        md.IDBodega = CLng(txtIDBodega.Text)
        md.IDCompania = CLng(txtIDCompania.Text)

        ' Origen
        If Not txtIDOrigen.Text = Nothing Then
            md.IDOrigen = txtIDOrigen.Text.Trim
        End If

        ' Destino
        If Not txtIDDestino.Text = Nothing Then
            md.IDDestino = txtIDDestino.Text.Trim
        End If

        ' Trim turns whitespace-only input into "", which equals Nothing here, so a blank search
        ' box applies no text filter.
        If Not Trim(txtBusqueda.Text) = Nothing Then
            ' The dropdown is filled by DetalleSalida_Class.ComboBusqueda, but the field name
            ' comes from this class's ComboSeleccion by position. Their item orders must agree.
            md.CampoBusca = md.ComboSeleccion(ddlBusqueda.SelectedIndex)
            md.ValorBusca = Trim(txtBusqueda.Text)
        End If

        ' txtTipo must parse as an integer. A value outside 0–5 matches no case, so Selecciona is
        ' never called and dsmd stays Nothing.
        Select Case CInt(txtTipo.Text)
            Case TipoConsulta.TotalDoctos
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.TotalDoctos)
            Case TipoConsulta.DoctosAsignados
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosAsignados)
            Case TipoConsulta.DoctosFalAsignacion
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosFalAsignacion)
            Case TipoConsulta.DoctosProcesoNoEmb
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosProcesoNoEmb)
            Case TipoConsulta.DoctosProcesoEmb
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosProcesoEmb)
            Case TipoConsulta.DoctosFacturados
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosFacturados)
        End Select

        If md.Err Then
            Common_Class.DisplayError(Me, md.ErrorStr, False)
        Else
            DGDatos.DataSource = dsmd
            ' If the bind throws, for example when the kept page index is past the pages of a
            ' smaller result, the grid is rebound from page 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Items.Count is the number of rows on the current page. The paging choice is
                ' saved only when something is shown; otherwise the grid is bound to nothing so it
                ' renders empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        md = Nothing
        If Not dsmd Is Nothing Then
            dsmd.Dispose()
            dsmd = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles a header click. Clicking the same column again toggles direction: the first click
    ''' sorts ASC and remembers the column in lblSort, the second sorts DESC and clears lblSort, and
    ''' the third sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dsmd As DataSet
        Dim md As New DocumentoSalida_Class

        ' Configura el campo por el cual queremos ordenar
        Select Case _CampoOrdena
            Case "IDDocumentoSalida"
                md.CampoOrdena = "DS.IDDocumentoSalida"
            Case "IDDestino"
                md.CampoOrdena = "DS.IDDestino"
            Case Else
                ' Any other sort expression is passed to the query unchanged as the order field.
                md.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            md.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            md.TipoOrdena = "ASC"
        End If
        ' Storing the resolved field and direction lets the parameterless refreshGrid repeat this
        ' sort on later postbacks.
        ViewState("CampoOrdena") = md.CampoOrdena
        ViewState("TipoOrdena") = md.TipoOrdena
        md.IDBodega = CLng(txtIDBodega.Text)
        md.IDCompania = CLng(txtIDCompania.Text)

        ' Origen
        If Not txtIDOrigen.Text = Nothing Then
            md.IDOrigen = txtIDOrigen.Text.Trim
        End If

        ' Destino
        If Not txtIDDestino.Text = Nothing Then
            md.IDDestino = txtIDDestino.Text.Trim
        End If

        If Not Trim(txtBusqueda.Text) = Nothing Then
            md.CampoBusca = md.ComboSeleccion(ddlBusqueda.SelectedIndex)
            md.ValorBusca = Trim(txtBusqueda.Text)
        End If

        '0 = Totalidad de documentos salida
        '1 = Documentos Salida que ya fueron asignados a un departamento de Embarques
        '2 = Documentos Salida que están listos para algún departamento de Embarques (Listos para asignación)
        '3 = Documentos Salida en PROCESO sin "Embarques"
        '4 = Documentos Salida en PROCESO de "Embarques"
        '5 = Documentos Salida CONCLUIDOS y FACTURADOS
        Select Case CInt(txtTipo.Text)
            Case TipoConsulta.TotalDoctos
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.TotalDoctos)
            Case TipoConsulta.DoctosAsignados
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosAsignados)
            Case TipoConsulta.DoctosFalAsignacion
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosFalAsignacion)
            Case TipoConsulta.DoctosProcesoNoEmb
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosProcesoNoEmb)
            Case TipoConsulta.DoctosProcesoEmb
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosProcesoEmb)
            Case TipoConsulta.DoctosFacturados
                dsmd = md.Selecciona(DocumentoSalida_Class.TipoConsulta.DoctosFacturados)
        End Select

        If md.Err Then
            Common_Class.DisplayError(Me, md.ErrorStr, False)
        Else
            DGDatos.DataSource = dsmd
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        md = Nothing
        If Not dsmd Is Nothing Then
            dsmd.Dispose()
            dsmd = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each saved value is looked up under the form name plus a suffix, e.g. NombreForma "X" reads
    ''' "X.IDBodega". lblUsuario must already hold the user name.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Variables As New VariablesPC_Class

        txtIDBodega.Text = Variables.ObtieneValor(lblUsuario.Text, Page.Request.QueryString.Get("NombreForma") & ".IDBodega")
        txtIDCompania.Text = Variables.ObtieneValor(lblUsuario.Text, Page.Request.QueryString.Get("NombreForma") & ".IDCompania")
        txtIDOrigen.Text = Variables.ObtieneValor(lblUsuario.Text, Page.Request.QueryString.Get("NombreForma") & ".IDOrigen")
        txtIDDestino.Text = Variables.ObtieneValor(lblUsuario.Text, Page.Request.QueryString.Get("NombreForma") & ".IDDestino")
        txtUrlOrigen.Text = Page.Request.QueryString.Get("UrlOrigen")

        txtTipo.Text = Page.Request.QueryString.Get("Tipo")
        txtNombreForma.Text = Page.Request.QueryString.Get("NombreForma")

        Variables = Nothing
    End Sub

    ''' <summary>
    ''' The search box is restored from saved values only if the search dropdown filled without
    ''' error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim Data As New DetalleSalida_Class

        ' Llena la combo de Busqueda
        Data.ComboBusqueda(ddlBusqueda)
        If Data.Err Then
            Common_Class.DisplayError(Me, Data.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        End If
        Data = Nothing
    End Sub

    ''' <summary>
    ''' The saved paging choice sets the checkbox first, and the grid's AllowPaging then follows it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The order matters: ObtieneValores must fill the ID text boxes before the name lookups
    ''' convert and read them.
    ''' </summary>
    Private Sub Inicializa()
        InicializaPaginacion()
        IniciaCamposGrid()
        ObtieneValores()
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        ' Origen
        If Not txtIDOrigen.Text = Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        End If

        ' Destino
        If Not txtIDDestino.Text = Nothing Then
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request. On a postback a cookie is removed before validation, and a failed
    ''' check redirects away from the page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack = True Then
            Seguridad.EliminaCookie(Page)
        End If
        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 47) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")       'Destino de la página si no es válido
        End If
        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario is set before Inicializa because the saved values and preferences it loads are
    ''' keyed by it. Postbacks skip this block and rely on control state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()
        End If
    End Sub

#Region "CONTROLES"

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' This overload keeps the last column sort, so changing page keeps a column sort chosen
        ' earlier.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the item rows, so Items.Count here is the number of rows on the
    ''' current page. This needs at least two columns.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: "
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Toggling paging changes AllowPaging before rebinding, so the new setting applies right away
    ''' and is saved by refreshGrid when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The grid is refreshed only when EscribeBusqueda returns True after saving the chosen field
    ''' and text.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

#End Region

End Class
