' Lists the output documents of one warehouse and the session's company, queried with the "at
' least closed" selection, in a sortable grid that can be paged. On first load it checks
' permissions, fills the search combo and paging checkbox from settings stored per user and page
' path, restores the last warehouse ID, and binds the grid. Sorting, paging, filtering and
' toggling paging all go through AplicaFiltro, which refreshes only when the warehouse ID is
' numeric. refreshGrid then picks the sort field and direction, and Grid runs the query and binds.
' Sort state survives postbacks in ViewState and lblSort.
Imports System.Web.UI.WebControls

Partial Class doc_DoctoEntradaXDevolucion
    Inherits System.Web.UI.Page

#Region "Inicia pagRecepOrdenCompra.aspx"

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Declaraciones"

    ''' <summary>
    ''' Saves the warehouse ID under the page path plus ".IDBodega" for the user in lblUsuario.
    ''' ObtieneValores reads the same key, so both must build it the same way.
    ''' </summary>
    Private Sub EscribeValores()

        Dim oVariable As New VariablesPC_Class
        oVariable.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtBodegaID.Text)
        If oVariable.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If

    End Sub

    Private Sub Grid(ByVal _DocumentoSalida As DocumentoSalida_Class)

        ' Only reached from AplicaFiltro when txtBodegaID holds a number.
        _DocumentoSalida.IDBodega = CType(txtBodegaID.Text, Long)
        _DocumentoSalida.IDCompania = CType(Session("Cia"), Long)

        ' Trim of a blank box gives "", which VB treats as equal to Nothing, so whitespace-only
        ' text adds no filter. Otherwise the search field is the one at the combo's selected
        ' index.
        If Trim(txtBusqueda.Text) <> Nothing Then
            _DocumentoSalida.CampoBusca = _DocumentoSalida.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _DocumentoSalida.ValorBusca = Trim(txtBusqueda.Text)
        End If

        Dim DatosDG As DataSet = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosAlMenosCerrado)
        If _DocumentoSalida.Err Then
            DisplayError(Me, _DocumentoSalida.ErrorStr)
        Else
            DGDatos.DataSource = DatosDG
            Try
                ' If the first bind throws, for example because the current page index is out of
                ' range for a smaller result, the grid goes back to page 0 and binds again.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' Runs even if the retry throws. Settings are saved only when rows were shown, and
                ' an empty result unbinds the grid.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        ' The query may have failed and left the DataSet as Nothing, hence the check before
        ' disposing.
        If Not DatosDG Is Nothing Then
            DatosDG.Dispose()
            DatosDG = Nothing
        End If

    End Sub

    Private Sub refreshGrid()
        ' Este refresh Grid, es en el caso de que no se de click en ninguno
        ' de los nombres de campos, caso contrario se hace el otro refresh.
        Dim DocumentoSalida As New DocumentoSalida_Class

        DocumentoSalida.CampoOrdena = "IDDocumentoSalida"
        ' lblSort starts as IDDocumentoSalida, so the first click on that header compares equal
        ' and sorts descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = DocumentoSalida.CampoOrdena
        DocumentoSalida.TipoOrdena = "ASC"
        ' Once a header click has stored a sort, paging and filter refreshes reuse that field and
        ' direction.
        If ViewState("CampoOrdena") IsNot Nothing Then
            DocumentoSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            DocumentoSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(DocumentoSalida)

        DocumentoSalida = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' Aquí, depende del _CampoOrdena del DG que se haya clickeado, se 
        ' realiza el Ordenamiento por ese Campo, si se vuelve a clickear sobre
        ' el mismo campo, entonces el ordenamiento va hacia abajo.
        Dim DocumentoSalida As New DocumentoSalida_Class

        ' Three expressions get the DS. prefix and the rest pass unchanged. ViewState keeps the
        ' prefixed field, while lblSort keeps the raw expression.
        Select Case _CampoOrdena
            Case "IDBodega"
                DocumentoSalida.CampoOrdena = "DS.IDBodega"
            Case "IDTipoSalida"
                DocumentoSalida.CampoOrdena = "DS.IDTipoSalida"
            Case "IDDestino"
                DocumentoSalida.CampoOrdena = "DS.IDDestino"
            Case Else
                DocumentoSalida.CampoOrdena = _CampoOrdena
        End Select

        ' Trace: clicking IDBodega sets lblSort to "IDBodega" and sorts ASC. A second click
        ' matches, sorts DESC and clears lblSort. A third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            DocumentoSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            DocumentoSalida.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = DocumentoSalida.CampoOrdena
        ViewState("TipoOrdena") = DocumentoSalida.TipoOrdena

        Grid(DocumentoSalida)

        DocumentoSalida = Nothing

    End Sub

    Private Sub InicializaPaginacion()

        ' Restores the stored paging choice into the checkbox, and AllowPaging is made to follow
        ' it.
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()

        Dim DocumentoSalida As New DocumentoSalida_Class
        ' The combo must be filled before IniciaBusqueda restores the stored selection and text
        ' into it. If filling fails, paging is not initialised.
        DocumentoSalida.ComboBusqueda(ddlBusqueda)
        If DocumentoSalida.Err Then
            DisplayError(Me, DocumentoSalida.ErrorStr)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        DocumentoSalida = Nothing

    End Sub

    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' With no warehouse, or a non-numeric one, the description is cleared and the grid is left
        ' as it is.
        If IsNumeric(txtBodegaID.Text) Then
            ' An empty sort expression also equals Nothing, so it takes the default refresh.
            txtBodegaDesc.Text = Bodega_Class.readIndex(CType(txtBodegaID.Text, Long))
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

        Dim oVariable As New VariablesPC_Class

        txtBodegaID.Text = oVariable.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        ' With no stored value, warehouse 1 is used.
        If txtBodegaID.Text = Nothing Then txtBodegaID.Text = CStr(1)

        oVariable = Nothing

    End Sub

    Private Sub InicializaForma()
        ObtieneValores()
        AplicaFiltro()
    End Sub

    Private Sub ValidaPermisos()

        Dim oSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            ' On postbacks the cookie is removed before validating.
            oSeguridad.EliminaCookie(Me.Page)
        End If
        ' Valida gets the user name, the session role and fixed numeric arguments. If it returns
        ' False, the user is redirected away from the page.
        If oSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 57) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        oSeguridad = Nothing

    End Sub


    ''' <summary>
    ''' Permissions are checked on every request, setup only on the first. lblUsuario is set first
    ''' because every stored setting is keyed by it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            InicializaForma()
        End If
    End Sub

#End Region

#Region "DataGrid"

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        AplicaFiltro(e.SortExpression)

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new index must be set before AplicaFiltro rebinds, so Grid shows that page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The filter is reapplied only when EscribeBusqueda reports that it saved the search.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            AplicaFiltro()
        End If

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so Items holds the rows of the current
                ' page, not the whole result when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' AllowPaging must change before AplicaFiltro binds. Grid then saves the new checkbox
        ' state if rows come back.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()

    End Sub

#End Region

End Class
