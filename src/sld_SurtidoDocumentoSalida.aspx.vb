' Code-behind for a page that lists outgoing documents still in an unclosed shipment for one
' warehouse and the session's company, with search, sorting and optional paging. Every path to the
' grid runs AplicaFiltro, which checks the warehouse ID and shows its description, then
' refreshGrid, which picks the sort, then Grid, which queries and binds. Sort state lives in
' ViewState and lblSort. The warehouse ID and paging choice are saved per user and page path, so a
' later first load restores them.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Partial Class sld_SurtidoDocumentoSalida
    Inherits Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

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
    ''' Saves the warehouse ID under the key page path plus ".IDBodega", which ObtieneValores reads
    ''' back on the next first load.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Variables As VariablesPC_Class = New VariablesPC_Class
        Variables.Escribe(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDBodega", txtBodegaID.Text)
        If Variables.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    Private Sub Grid(ByVal _DocumentoSalida As DocumentoSalida_Class)

        Dim Datos As DataSet

        ' AplicaFiltro calls this only with a numeric warehouse.
        _DocumentoSalida.IDBodega = CLng(txtBodegaID.Text)
        _DocumentoSalida.IDCompania = CLng(Session("Cia"))

        ' A blank or all-space search box sets no search field, so the query is filtered by
        ' warehouse and company only.
        If Trim(txtBusqueda.Text) <> Nothing Then
            ' The search field comes from the dropdown's position, not its value, so
            ' ComboSeleccion must list fields in the same order as ddlBusqueda.
            _DocumentoSalida.CampoBusca = _DocumentoSalida.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _DocumentoSalida.ValorBusca = Trim(txtBusqueda.Text)
        End If

        Datos = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosEnEmbarqueSinCerrar)

        If _DocumentoSalida.Err Then
            DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = Datos

            ' If binding throws, for example because the current page index is past the last page
            ' of a smaller result, the grid goes back to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The warehouse ID and paging choice are saved only when the bind produced rows.
                ' An empty result clears the grid instead.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    EscribePaginacion(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Repeats the last sort kept in ViewState. Before any sort exists, it orders by document ID
    ''' ascending and puts that field in lblSort.
    ''' </summary>
    Private Sub refreshGrid()
        'Borra el filtro de la última columna ordenada

        Dim Privilegio As DocumentoSalida_Class = New DocumentoSalida_Class

        Privilegio.CampoOrdena = "DS.IDDocumentoSalida"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = Privilegio.CampoOrdena
        Privilegio.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Privilegio.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Privilegio.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(Privilegio)
        Privilegio = Nothing

    End Sub

    ''' <summary>
    ''' Maps the grid's sort expression to a column name and flips the direction on repeated clicks.
    ''' lblSort keeps the raw expression, not the mapped name.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim Datos As DataSet
        Dim Privilegio As DocumentoSalida_Class = New DocumentoSalida_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                Privilegio.CampoOrdena = "DS.IDBodega"
            Case "IDTipoSalida"
                Privilegio.CampoOrdena = "DS.IDTipoSalida"
            Case "IDDestino"
                Privilegio.CampoOrdena = "DS.IDDestino"
            Case Else
                Privilegio.CampoOrdena = _CampoOrdena
        End Select

        ' Worked example: the first click on IDBodega gives ASC and sets lblSort to IDBodega. A
        ' second click matches, so it gives DESC and clears lblSort. A third click gives ASC
        ' again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            Privilegio.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            Privilegio.TipoOrdena = "ASC"
        End If
        ' Saving the mapped field and direction lets refreshGrid() repeat this sort after paging,
        ' filtering or postbacks.
        ViewState("CampoOrdena") = Privilegio.CampoOrdena
        ViewState("TipoOrdena") = Privilegio.TipoOrdena

        Grid(Privilegio)
        Privilegio = Nothing

        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reads the saved paging preference into chkPaginacion, then makes the grid's paging match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        'Obtiene valores para la paginación

        IniciaPaginacion(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()

        Dim _DocumentoSalida As New DocumentoSalida_Class

        ' Fills the search dropdown. On error the saved search and paging are not restored, but
        ' Page_Load still goes on to fill the form.
        _DocumentoSalida.ComboBusqueda(ddlBusqueda)

        If _DocumentoSalida.Err Then
            DisplayError(Me, _DocumentoSalida.ErrorStr, False)
            Return
        End If

        IniciaBusqueda(lblUsuario.Text, Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        InicializaPaginacion()

        _DocumentoSalida = Nothing

    End Sub

    ''' <summary>
    ''' An empty warehouse ID only clears the description and leaves the grid as it was. A
    ''' non-numeric ID shows an error and stops before any query.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        If Not txtBodegaID.Text = Nothing Then
            If Not IsNumeric(txtBodegaID.Text) Then
                DisplayError(Me, "La bodega debe ser numerica", False)
                Return
            End If
            txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))

            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            txtBodegaDesc.Text = Nothing
        End If

    End Sub

    Private Sub ObtieneValores()

        Dim Variables As VariablesPC_Class = New VariablesPC_Class

        txtBodegaID.Text = Variables.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDBodega")
        Variables = Nothing

    End Sub

    Private Sub InicializaForma()

        ObtieneValores()
        AplicaFiltro()

    End Sub

    Private Sub ValidaPermisos()
        'Valida cookie
        Dim ValidaPermiso As Seguridad_Class = New Seguridad_Class

        If Page.IsPostBack Then
            Call ValidaPermiso.EliminaCookie(Page)
        End If

        ' Redirects to the invalid-access page when the user and session role fail the check for
        ' the given numeric arguments.
        If Not ValidaPermiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 53) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        ValidaPermiso = Nothing

    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. Only the first load sets up the search, paging and
    ''' saved warehouse, in that order, because Grid reads the dropdown and paging settings.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Valida cookie
        ValidaPermisos()

        If Not Me.IsPostBack Then
            'Despliega nombre usuario que está validado
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
            InicializaForma()
        End If

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        AplicaFiltro(e.SortExpression)

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new page index must be set before re-querying, so that the rebind shows the chosen
        ' page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The filter is applied only if the search selection was saved.
        If EscribeBusqueda(lblUsuario.Text, Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            AplicaFiltro()
        End If

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the rows, so Items.Count is the number of rows on the
                ' shown page, not the total when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

    ''' <summary>
    ''' Changing this checkbox re-queries, and Grid then saves the new paging choice if rows come
    ''' back.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()

    End Sub


End Class
