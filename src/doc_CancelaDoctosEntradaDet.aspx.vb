' Shows the lines of one entry document in a pageable, sortable grid, for users who hold the
' CancelarBatch permission. Page_Load checks permissions on every request. On the first request it
' fills the header fields from the query string and binds the grid. Later requests rebind from
' txtDocto, whose text is posted back. The one-argument refreshGrid picks the sort and stores it
' in ViewState and lblSort, and the no-argument overload reads that sort back.
Imports System.Web.UI.WebControls

Public Class doc_CancelaDoctosEntradaDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the lines of the document in txtDocto in the last column sort (document, then line,
    ''' until one is chosen). Paging and the paging toggle call this overload, so a column chosen by
    ''' sorting is kept when the page changes.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleIngreso As New DetalleIngreso_Class

        ' Only the document number filters the rows; the header fields filled by InicializaForma
        ' are not passed to the query.
        _DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        _DetalleIngreso.CampoOrdena = "IDDocumentoIngreso, IDDetalleIngreso"
        _DetalleIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim ds As DataSet = _DetalleIngreso.Selecciona()

        If _DetalleIngreso.Err Then
            Common_Class.DisplayError(Me, _DetalleIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' If binding throws, for example because CurrentPageIndex points past the last page of
            ' the new result, the grid returns to the first page and is bound once more; a second
            ' failure is not caught.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        _DetalleIngreso = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DetalleIngreso As New DetalleIngreso_Class

        ' Product and state columns are qualified with the DI. prefix; any other sort expression
        ' from the grid goes to the query unchanged.
        Select Case _CampoOrdena
            Case "IDProducto"
                _DetalleIngreso.CampoOrdena = "DI.IDProducto"
            Case "IDEstadoIngreso"
                _DetalleIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case Else
                _DetalleIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last column sorted ascending: a first click on IDProducto gives ASC
        ' and sets lblSort, a second gives DESC and clears it, and a third gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleIngreso.TipoOrdena = "ASC"
        End If
        ' The mapped form, e.g. DI.IDProducto, is what the no-argument overload reads back.
        ViewState("CampoOrdena") = _DetalleIngreso.CampoOrdena
        ViewState("TipoOrdena") = _DetalleIngreso.TipoOrdena
        _DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)

        Dim ds As DataSet = _DetalleIngreso.Selecciona()

        If _DetalleIngreso.Err Then
            Common_Class.DisplayError(Me, _DetalleIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        _DetalleIngreso = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' CLng and CInt throw when BodegaID, TipoIngresoID or CompaniaID is missing or not numeric, so
    ''' the page needs all three in the query string before it can look up their names.
    ''' </summary>
    Private Sub InicializaForma()

        txtDocto.Text = Me.Page.Request.QueryString.Get("IDDocumentoIngreso")
        txtBodegaID.Text = CLng(Me.Page.Request.QueryString.Get("BodegaID"))
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))
        txtTipoIngresoID.Text = CInt(Me.Page.Request.QueryString.Get("TipoIngresoID"))
        txtNombreTipoIngreso.Text = EntidadABC_Class.readIndex(CInt(txtTipoIngresoID.Text), EntidadABC_Class.Entidad.TipoIngreso)
        txtCompaniaID.Text = CLng(Me.Page.Request.QueryString.Get("CompaniaID"))
        txtCompaniaDesc.Text = Compania_Class.readIndex(CLng(txtCompaniaID.Text))
        txtFechaInicio.Text = Me.Page.Request.QueryString.Get("FechaInicio")
        txtFechaFin.Text = Me.Page.Request.QueryString.Get("FechaFin")
        txtOpcion.Text = Me.Page.Request.QueryString.Get("Opcion")

    End Sub

    ''' <summary>
    ''' On a postback the cookie is removed before Valida checks the user and Session Rol against
    ''' the CancelarBatch option; a failed check redirects to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack = True Then
            _Seguridad.EliminaCookie(Me.Page)
        End If
        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), eModulos.Documentos, eSubModulos.Batch, eOpcionesSistema.CancelarBatch) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' After this first bind the grid is refreshed only by paging, sorting and the paging
        ' toggle.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after the data rows, so Items.Count is the number of rows on the
            ' current page when paging is on, not the whole result.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' With paging off, every row shows on one page, still in the stored sort.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
End Class
