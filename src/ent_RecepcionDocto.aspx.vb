' Shows the pending detail lines of one inbound document in a grid and lets the user receive all
' of them in one step. On the first request, IniciaCamposGrid loads the document named in the
' query string and fills the hidden text boxes. ConfiguracionIngreso then picks ValidaRecepcion or
' ValidaDistribucionIngreso, which may check the dock, update the transport appointment and link
' every appointment document to the dock inside one chained transaction; Ubicacion then resolves
' the dock's location. Those text boxes and ViewState carry the shared state across postbacks, so
' later handlers read warehouse, company, type, dock and location from them.
' cmdRecepcionCompleta_ServerClick totals the pending quantities, checks that total against the
' configured maximum, and sends each line through RecibeCompleto and TipoIngreso to one of four
' Ingreso_Class creation calls.
Imports System.Web.UI.WebControls

Public Class ent_RecepcionDocto
    Inherits System.Web.UI.Page
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    ''' <summary>
    ''' Holds the inbound document ID; every query on the page filters by its trimmed value, so it
    ''' must be filled before refreshGrid runs.
    ''' </summary>
    Protected WithEvents txtDocto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaDesc As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled only by Ubicacion; RecibeCompleto converts it with CLng, so an empty value makes the
    ''' receipt of every line throw.
    ''' </summary>
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImpReporte As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRecepcionCompleta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Lists the pending detail lines of the document; bound by both refreshGrid overloads.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Remembers the last sort expression clicked so that a second click on the same column can
    ''' switch to descending order.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Return address taken raw from the query string; VerificaAnden redirects to it only after
    ''' EsUrlLocal accepts it.
    ''' </summary>
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoIngreso As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Transport appointment ID from the query string; empty means ValidaRecepcion does nothing.
    ''' </summary>
    Protected WithEvents txtIDCitaTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Copy of the ingress configuration flag; "NO" means no distribution list is required, and any
    ''' other value requires one.
    ''' </summary>
    Protected WithEvents txtDistribucionIngreso As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Set to "SI" or "NO" by ValidaDistribucionIngreso and left empty otherwise; it selects the
    ''' SQL used for the complete receipt and whether the grid's second cell is enabled.
    ''' </summary>
    Protected WithEvents txtListaDistribucion As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Designer hook that runs before Load; it has no page logic of its own.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid with the pending lines, using the default order unless the sort overload
    ''' stored another one in ViewState.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oDetalleIngreso As New DetalleIngreso_Class
        Dim dtsDetalleIngreso As DataSet

        ' Trimmed because the document ID also arrives from the query string, where surrounding
        ' spaces would make the lookup miss.
        oDetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        oDetalleIngreso.CampoOrdena = "IDDocumentoIngreso, IDDetalleIngreso"
        oDetalleIngreso.TipoOrdena = "ASC"
        ' ViewState survives postbacks, so paging and the pagination checkbox keep the order the
        ' user last chose instead of going back to the default.
        If ViewState("CampoOrdena") IsNot Nothing Then
            oDetalleIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oDetalleIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Only pending lines are requested, so lines that are already received drop out of the
        ' grid after a complete receipt.
        dtsDetalleIngreso = oDetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPendientes)

        If oDetalleIngreso.Err Then
            DisplayError(Me, oDetalleIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = dtsDetalleIngreso
            Try
                ' When the data shrinks (for example after receiving), CurrentPageIndex can point
                ' past the last page and DataBind throws; the catch resets to page 0 and binds
                ' again.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    ' Called after each bind so that the pagination checkbox and the grid stay
                    ' consistent with the number of rows.
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind() 'Try again!
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' Items holds only the rows on the current page; when it is empty the grid is
                ' rebound to Nothing so it renders without stale rows.
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oDetalleIngreso = Nothing
        ' The data set is released after binding; the grid has already built its items, so
        ' disposing here does not empty it for this request.
        If Not (dtsDetalleIngreso Is Nothing) Then
            dtsDetalleIngreso.Dispose()
            dtsDetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles a header click: maps the expression to a column, toggles the direction, saves both
    ''' in ViewState and rebinds exactly as the parameterless version does.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDetalleIngreso As New DetalleIngreso_Class
        Dim dtsDetalleIngreso As DataSet

        ' "IDProducto" is passed as the DI-qualified column name; every other expression goes to
        ' the query unchanged.
        Select Case _CampoOrdena
            Case "IDProducto"
                oDetalleIngreso.CampoOrdena = "DI.IDProducto"
            Case Else
                oDetalleIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' Toggle trace for one column: first click stores it in lblSort and sorts ASC, the second
        ' click clears lblSort and sorts DESC, and a third click sorts ASC again. The raw
        ' expression is compared, not the mapped name.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oDetalleIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oDetalleIngreso.TipoOrdena = "ASC"
        End If
        ' Stored so that later paging and checkbox postbacks, which call the parameterless
        ' refreshGrid, reuse this order.
        ViewState("CampoOrdena") = oDetalleIngreso.CampoOrdena
        ViewState("TipoOrdena") = oDetalleIngreso.TipoOrdena
        oDetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        dtsDetalleIngreso = oDetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPendientes)

        If oDetalleIngreso.Err Then
            DisplayError(Me, oDetalleIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = dtsDetalleIngreso
            ' Same bind, retry and empty handling as in the parameterless refreshGrid, for the
            ' same reasons.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind() 'Try again!
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oDetalleIngreso = Nothing
        If Not (dtsDetalleIngreso Is Nothing) Then
            dtsDetalleIngreso.Dispose()
            dtsDetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Enables the row's second cell unless distribution is required and no distribution list
    ''' exists. Example: config "SI" with list "SI" enables it; config "SI" with list "NO" or empty
    ''' disables it.
    ''' </summary>
    Private Sub VerificaDistribucionIngreso(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If txtDistribucionIngreso.Text = "NO" Then
            e.Item.Cells(1).Enabled = True
        ElseIf txtListaDistribucion.Text = "SI" Then
            e.Item.Cells(1).Enabled = True
        Else
            e.Item.Cells(1).Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the transport details of the appointment onto an existing transport reception and
    ''' saves it. Returns True only when the appointment load, the reception load and Modifica all
    ''' succeed.
    ''' </summary>
    Private Function ModificaRecepcionTransporte(ByVal _IDRecepcionTransporte As String) As Boolean
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        Dim oCitaTransporte As New CitaTransporte_Class
        Dim bRes As Boolean = False

        oCitaTransporte.IDCitaTransporte = txtIDCitaTransporte.Text
        oCitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If oCitaTransporte.Err Then
            DisplayError(Me, oCitaTransporte.ErrorStr, False)
        Else
            ' The reception is loaded by key first so that Modifica writes over the stored record,
            ' and only the transport fields below are replaced.
            With oRecepcionTransporte
                .IDRecepcionTransporte = _IDRecepcionTransporte
                .SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
                If .Err Then
                    DisplayError(Me, .ErrorStr, False)
                Else
                    .IDTipoTransporte = oCitaTransporte.IDTipoTransporte
                    .IDUnidadTransporte = oCitaTransporte.IDUnidadTransporte
                    .IDCitaTransporte = oCitaTransporte.IDCitaTransporte
                    .NombreOperador = oCitaTransporte.NombreOperador
                    .PlacaTractor = oCitaTransporte.PlacaTractor
                    .PlacaRemolque1 = oCitaTransporte.PlacaRemolque1
                    .PlacaRemolque2 = oCitaTransporte.PlacaRemolque2
                    .NoEcoRemolque1 = oCitaTransporte.NoEcoRemolque1
                    .NoEcoRemolque2 = oCitaTransporte.NoEcoRemolque2
                    .Observacion = oCitaTransporte.Observacion
                    .Nota1 = oCitaTransporte.Nota1
                    .Nota2 = oCitaTransporte.Nota2

                    .Modifica()
                    If .Err Then
                        DisplayError(Me, .ErrorStr, False)
                    Else
                        bRes = True
                    End If
                End If
            End With
        End If

        oCitaTransporte = Nothing
        oRecepcionTransporte = Nothing

        Return bRes
    End Function

    ''' <summary>
    ''' Links one document to the dock through AndenPatio_Class. The reception ID and transaction
    ''' object are ByRef, so the values set by one call feed the next call in RecepcionTransporte's
    ''' chain.
    ''' </summary>
    Private Function AsociaDocumento(ByVal _IDDocumentoIngreso As String, ByRef _IDRecepcionTransporte As String, _
        ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim oAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.DocumentoIngreso)
        Dim IDBodega As Long
        Dim IDUsuario As String
        Dim IDAnden As Integer

        ' CLng and CInt throw on empty or non-numeric text, so the warehouse and dock boxes must
        ' already be filled from the document and query string.
        IDBodega = CLng(txtIDBodega.Text.Trim())
        IDUsuario = lblUsuario.Text
        IDAnden = CInt(txtIDAnden.Text.Trim())

        oAndenPatio.AsociaDoctoAAnden(_IDDocumentoIngreso, IDBodega, IDUsuario, IDAnden, _IDRecepcionTransporte, _
            _InicioTransaccion, _FinTransaccion, _TransaccionDB)
        If oAndenPatio.Err Then
            DisplayError(Me, oAndenPatio.ErrorStr, False)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Links every document of the appointment to the dock in one transaction driven by the start
    ''' and end flags, then copies the appointment data onto the resulting reception. Returns True
    ''' only when that final update succeeds.
    ''' </summary>
    Private Function RecepcionTransporte() As Boolean
        Dim oCitaDoctoIngreso As New CitaDoctoIngreso_Class
        Dim dtsCitaDoctoIngreso As DataSet
        Dim dtCitaDoctoIngreso As DataTable
        Dim Transaccion As Object
        ' Fila indexes the same row that the For Each is on; both advance together.
        Dim Fila As Integer = 0
        Dim IDRecepcionTransporte As String
        ' Flag trace for documents A and B: A is sent with start SI and end NO, B with NO and NO,
        ' then B again with NO and SI to close the transaction. The closing call reuses the last
        ' document ID.
        Dim InicioTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"
        Dim bRes As Boolean = True
        Dim bResMod As Boolean = False

        oCitaDoctoIngreso.IDCitaTransporte = txtIDCitaTransporte.Text
        dtsCitaDoctoIngreso = oCitaDoctoIngreso.Selecciona(CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXCita)

        If Not oCitaDoctoIngreso.Err Then
            dtCitaDoctoIngreso = dtsCitaDoctoIngreso.Tables(0)
            ' No rows means the appointment has no documents: an error is shown and False is
            ' returned without opening a transaction.
            If dtCitaDoctoIngreso.Rows.Count > 0 Then
                For Each odrCitaDocto As DataRow In dtCitaDoctoIngreso.Rows
                    oCitaDoctoIngreso.IDDocumentoIngreso = dtCitaDoctoIngreso.Rows(Fila).Item("IDDocumentoIngreso")

                    If AsociaDocumento(oCitaDoctoIngreso.IDDocumentoIngreso, IDRecepcionTransporte, _
                        InicioTransaccion, FinTransaccion, Transaccion) Then
                        InicioTransaccion = "NO"
                        FinTransaccion = "NO"
                    Else
                        bRes = False
                        ' Leaving on the first failure skips the closing call and the reception
                        ' update, and the function returns False.
                        Exit For
                    End If

                    Fila = Fila + 1
                Next

                ' The closing call passes the same transaction object, with end set to SI, so that
                ' all earlier links are finished together.
                If bRes Then
                    InicioTransaccion = "NO"
                    FinTransaccion = "SI"
                    If Not AsociaDocumento(oCitaDoctoIngreso.IDDocumentoIngreso, IDRecepcionTransporte, _
                        InicioTransaccion, FinTransaccion, Transaccion) Then
                        bRes = False
                    End If
                    ' The reception ID filled in by the ByRef chain is the record whose transport
                    ' data is updated.
                    If bRes Then
                        bResMod = ModificaRecepcionTransporte(IDRecepcionTransporte)
                    End If
                End If
            Else
                DisplayError(Me, "Falta información en la entidad _CitaDoctoIngreso para la IDCitaTransporte " & _
                    oCitaDoctoIngreso.IDCitaTransporte, False)
            End If
        Else
            DisplayError(Me, oCitaDoctoIngreso.ErrorStr, False)
        End If

        oCitaDoctoIngreso = Nothing
        If Not (dtsCitaDoctoIngreso Is Nothing) Then
            dtsCitaDoctoIngreso.Dispose()
            dtsCitaDoctoIngreso = Nothing
        End If
        If Not (dtCitaDoctoIngreso Is Nothing) Then
            dtCitaDoctoIngreso.Dispose()
            dtCitaDoctoIngreso = Nothing
        End If

        ' bResMod stays False on a query error, an empty appointment or any failed link, so only a
        ' full success returns True.
        Return bResMod
    End Function

    ''' <summary>
    ''' Loads the warehouse and company configuration. When the yard module is "NO", this page
    ''' performs the dock linking itself through RecepcionTransporte; otherwise nothing is linked
    ''' here and True is returned.
    ''' </summary>
    Private Function ConfiguracionBodegaCompania() As Boolean
        Dim oConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        Dim bRes As Boolean = False

        oConfiguracionBodegaCompania.IDBodega = CLng(txtIDBodega.Text)
        oConfiguracionBodegaCompania.IDCompania = CLng(txtCompaniaID.Text)

        oConfiguracionBodegaCompania.SeleccionaProceso()
        If oConfiguracionBodegaCompania.Err Then
            DisplayError(Me, oConfiguracionBodegaCompania.ErrorStr, False)
        Else
            If oConfiguracionBodegaCompania.AplicaModuloPatios = "NO" Then
                If RecepcionTransporte() Then
                    bRes = True
                End If
            Else
                bRes = True
            End If
        End If

        oConfiguracionBodegaCompania = Nothing

        Return bRes
    End Function

    ' ----------------------------------------------------------------------
    Private Function VerificaAnden() As Boolean
        ' Returns True only when the dock's stored state equals EstadoAnden.Libre. Otherwise it
        ' shows an error and, if the return address passes EsUrlLocal, redirects there.
        Dim oAnden As New Anden_Class
        Dim bRes As Object = False

        oAnden.IDBodega = CLng(txtIDBodega.Text)
        oAnden.IDAnden = CLng(txtIDAnden.Text)

        oAnden.SeleccionaProceso()
        If oAnden.Err Then
            DisplayError(Me, oAnden.ErrorStr, False)
        Else
            If oAnden.IDEstadoAnden = EstadoAnden.Libre Then
                bRes = True
            Else
                DisplayError(Me, "El anden " & txtIDAnden.Text.ToString & " se encuentra ocupado", False)
                If EsUrlLocal(txtUrl.Text) Then
                    ' Response.Redirect with one argument ends the response, so nothing after it
                    ' in this request runs.
                    Response.Redirect(txtUrl.Text)
                End If
            End If
        End If
        oAnden = Nothing

        Return bRes
    End Function
    ''' <summary>
    ''' Only Libre is compared against; other dock states count as occupied.
    ''' </summary>
    Private Enum EstadoAnden
        Libre = 1
    End Enum
    Private Shared Function EsUrlLocal(ByVal _Url As String) As Boolean
        If String.IsNullOrEmpty(_Url) Then Return False
        For Each c As Char In _Url
            If Char.IsControl(c) Then Return False
        Next
        Dim sUrl As String = _Url.Trim()
        If sUrl.Length = 0 Then Return False
        If sUrl.StartsWith("\") OrElse sUrl.StartsWith("//") OrElse sUrl.StartsWith("/\") Then Return False
        Dim oUri As Uri = Nothing
        Return Uri.TryCreate(sUrl, UriKind.Relative, oUri)
    End Function
    ' ----------------------------------------------------------------------
    Private Function DatosCitaTransporte() As Boolean
        ' Makes sure the appointment records the page's dock: it writes the dock only when the
        ' stored value differs, and returns True on success or when no change is needed.
        Dim oCitaTransporte As New CitaTransporte_Class
        Dim bRes As Boolean = False

        oCitaTransporte.IDCitaTransporte = txtIDCitaTransporte.Text

        oCitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If oCitaTransporte.Err Then
            DisplayError(Me, oCitaTransporte.ErrorStr, False)
        Else
            ' A stored 0 converts back to 0, so an appointment without a dock differs from any
            ' nonzero page dock. Example: stored 0 and page 3 leads to an update to 3; stored 3
            ' and page 3 leads to no write.
            If CInt(IIf(oCitaTransporte.IDAnden = 0, Nothing, oCitaTransporte.IDAnden)) <> CDbl(txtIDAnden.Text) Then
                oCitaTransporte.IDAnden = CInt(txtIDAnden.Text)
                oCitaTransporte.Modifica(CitaTransporte_Class.TipoModificacion.Anden)
                If oCitaTransporte.Err Then
                    DisplayError(Me, oCitaTransporte.ErrorStr, False)
                Else
                    bRes = True
                End If
            Else
                bRes = True
            End If
        End If

        oCitaTransporte = Nothing

        Return bRes
    End Function

    ''' <summary>
    ''' When the appointment already has a transport reception, it only loads it. Otherwise it
    ''' checks that the dock is free, syncs the appointment's dock and runs the warehouse
    ''' configuration step. Callers in this file ignore the result and rely on its messages and
    ''' database work.
    ''' </summary>
    Private Function ValidaRecepcion() As Boolean
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        Dim lCount As Long
        Dim bRes As Boolean = False

        ' For a String, comparing with Nothing is the same as comparing with an empty string, so a
        ' blank appointment skips everything and returns False.
        If txtIDCitaTransporte.Text <> Nothing Then
            oRecepcionTransporte.IDCitaTransporte = txtIDCitaTransporte.Text.Trim()
            lCount = CLng(oRecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorCita))
            If oRecepcionTransporte.Err Then
                DisplayError(Me, oRecepcionTransporte.ErrorStr, False)
            Else
                ' A count above zero means the appointment was already linked on an earlier visit,
                ' so the dock checks and linking are not repeated.
                If lCount > 0 Then
                    oRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCita)
                    If oRecepcionTransporte.Err Then
                        DisplayError(Me, oRecepcionTransporte.ErrorStr, False)
                    Else
                        bRes = True
                    End If
                Else
                    ' The order matters: dock free, then appointment dock updated, then linking. A
                    ' failure at any step stops the later ones.
                    If VerificaAnden() Then
                        If DatosCitaTransporte() Then
                            bRes = ConfiguracionBodegaCompania()
                        End If
                    End If
                End If
            End If
        End If

        oRecepcionTransporte = Nothing

        Return bRes
    End Function

    ''' <summary>
    ''' Counts distribution rows for the document; only when some exist does it mark the list as
    ''' "SI" and go on to ValidaRecepcion.
    ''' </summary>
    Private Sub ValidaDistribucionIngreso()
        Dim oDistribucion As New DistribucionIngreso_Class
        Dim lCount As Long

        oDistribucion.IDDocumentoIngreso = txtDocto.Text.Trim()
        lCount = CLng(oDistribucion.CuentaPorCondicion(DistribucionIngreso_Class.OpcionCuenta.CuentaDocumentoIngreso))
        If oDistribucion.Err Then
            DisplayError(Me, oDistribucion.ErrorStr, False)
        Else
            If lCount > 0 Then
                txtListaDistribucion.Text = "SI"
                ValidaRecepcion()
            Else
                ' The list flag is set to "NO" here, so the complete receipt uses the detail-line
                ' SQL and the grid disables the second cell.
                txtListaDistribucion.Text = "NO"
                DisplayError(Me, "No existe distribucion de ingreso para el documento " & txtDocto.Text.Trim(), False)
            End If
        End If

        oDistribucion = Nothing
    End Sub

    ''' <summary>
    ''' Loads the ingress configuration for warehouse, company and ingress type, and uses its
    ''' distribution flag to choose the validation path.
    ''' </summary>
    Private Sub ConfiguracionIngreso()
        Dim oConfigIngreso As New ConfiguracionIngreso_Class

        oConfigIngreso.IDBodega = CLng(txtIDBodega.Text)
        oConfigIngreso.IDCompania = CLng(txtCompaniaID.Text)
        oConfigIngreso.IDTipoIngreso = CInt(txtIDTipoIngreso.Text)

        oConfigIngreso.SeleccionaProceso()

        If oConfigIngreso.Err Then
            DisplayError(Me, oConfigIngreso.ErrorStr, False)
        Else
            txtDistribucionIngreso.Text = oConfigIngreso.DistribucionIngreso
            ' Only an exact "NO" skips the distribution check; any other value, including empty,
            ' requires distribution rows.
            If txtDistribucionIngreso.Text.Trim() = "NO" Then
                ValidaRecepcion()
            Else
                ValidaDistribucionIngreso()
            End If
        End If

        oConfigIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Runs only on the first request: loads the document named in the query string, copies its
    ''' fields to the hidden boxes, then starts the validation chain.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oDocumentoIngreso As New DocumentoIngreso_Class

        oDocumentoIngreso.IDDocumentoIngreso = Trim(Page.Request.QueryString.Get("IDDocumentoIngreso"))
        oDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If oDocumentoIngreso.Err Then
            DisplayError(Me, oDocumentoIngreso.ErrorStr, False)
        Else
            txtDocto.Text = oDocumentoIngreso.IDDocumentoIngreso
            txtIDTipoIngreso.Text = oDocumentoIngreso.IDTipoIngreso
            txtIDBodega.Text = oDocumentoIngreso.IDBodega
            txtNombreBodega.Text = oDocumentoIngreso.NombreBodega
            txtCompaniaID.Text = oDocumentoIngreso.IDCompania
            txtCompaniaDesc.Text = oDocumentoIngreso.NombreCompania
            txtIDOrigen.Text = oDocumentoIngreso.IDOrigen
            txtNombreOrigen.Text = oDocumentoIngreso.NombreOrigen
            ' The appointment, dock and return address are stored only when the document loads, so
            ' a failed load leaves them empty.
            txtIDCitaTransporte.Text = Trim(Page.Request.QueryString.Get("IDCitaTransporte"))
            txtIDAnden.Text = Trim(Page.Request.QueryString.Get("IDAnden"))
            txtUrl.Text = Page.Request.QueryString.Get("Url")

            ConfiguracionIngreso()
        End If

        oDocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' On postbacks it first removes a cookie through Seguridad_Class, then checks the user and
    ''' role against the fixed arguments and redirects when the check fails.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        ' CInt of a missing session value gives 0, so a lost session is checked with role 0.
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 15, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            oSeguridad = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The order matters: permissions first; on the first request fields are filled, validation
    ''' runs and Ubicacion sets the location; the grid is rebound on every request because it relies
    ''' on txtDocto, which keeps its value through ViewState.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()

            Ubicacion()
        End If

        refreshGrid()
    End Sub

    ''' <summary>
    ''' Clearing the selection keeps a selected row from carrying over to the same position on the
    ''' new page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.SelectedIndex = -1
        DGDatos.CurrentPageIndex = e.NewPageIndex

        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Data rows get the distribution rule for the second cell. The footer shows Items.Count, which
    ''' covers the rows bound on the current page, not the total in the data set.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item
                VerificaDistribucionIngreso(e)
            Case ListItemType.AlternatingItem
                VerificaDistribucionIngreso(e)
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " + DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Turns paging on or off from the checkbox, then rebinds so the change is visible in this
    ''' response.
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
    ''' Returns True when the total is within CantidadMaximaRecepcion for the ingress type, or when
    ''' that maximum is 0 or missing. Example: maximum 500 with total 480 gives True; total 520
    ''' shows the limit and gives False. Any exception also returns False.
    ''' </summary>
    Private Function VerificaCantidadMaximaRecepcion(ByVal Cantidad As Double) As Boolean
        Dim oConfigIngreso As New ConfiguracionIngreso_Class
        Dim dtsConfig As DataSet
        Dim nContMaxRecep As Integer
        Dim Resultado As Boolean = True

        Try
            oConfigIngreso.IDBodega = CLng(txtIDBodega.Text)
            oConfigIngreso.IDCompania = CLng(txtCompaniaID.Text)
            oConfigIngreso.IDTipoIngreso = CInt(txtIDTipoIngreso.Text.Trim())
            dtsConfig = oConfigIngreso.SeleccionaLlave

            ' With no configuration row, nContMaxRecep stays 0, which the check below treats as no
            ' limit.
            If dtsConfig.Tables(0).Rows.Count > 0 Then
                nContMaxRecep = CInt(dtsConfig.Tables(0).Rows(0).Item("CantidadMaximaRecepcion"))
            End If

            If Cantidad <= nContMaxRecep Or nContMaxRecep = 0 Then
                Resultado = True
            Else
                Resultado = False
                DisplayError(Me, "La cantidad máxima para la recepción del tipo ingreso " & txtIDTipoIngreso.Text.ToString() & " es de: " & nContMaxRecep, False)
            End If
        Catch ex As Exception
            Resultado = False
            DisplayError(Me, "Error: " & ex.Message, False)
        End Try

        If Not (dtsConfig Is Nothing) Then
            dtsConfig.Dispose()
            dtsConfig = Nothing
        End If

        Return Resultado
    End Function

    ''' <summary>
    ''' Receives every pending line of the document in one click: picks the line source by the
    ''' distribution flag, totals the pending quantity, checks the limit, then receives each row and
    ''' rebinds the grid.
    ''' </summary>
    Private Sub cmdRecepcionCompleta_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRecepcionCompleta.ServerClick
        Dim _ListaDistribucion As String = txtListaDistribucion.Text
        Dim obdd As New DBNew_Class

        Dim dttDetalleIngreso As DataTable

        Dim Fila As Integer = 0
        '------------------------------------------------
        Dim IDDetalleIngreso As String
        Dim IDEstadoCalidad As String
        Dim Cantidad As Double
        Dim LoteFabricante As String
        Dim LoteProveedor As String
        Dim FacturaOriginal As String
        Dim FechaFactura As DateTime
        Dim NumeroPartidaOriginal As Integer
        Dim FechaCaducidad As DateTime
        Dim Observacion As String
        Dim VerificaAutomatica As String
        Dim UbicaAutomatica As String
        Dim ConfirmaAutomatica As String
        Dim IDNivelImpresionEtiqueta As Integer
        Dim IDTipoContenedor As Integer
        Dim IDArmado As Integer
        Dim SolicitaArmado As String
        Dim CajaXConjunto As Long
        Dim UnidadXCaja As Double

        Dim IDDestino As String = Nothing
        '------------------------------------------------
        Dim sSQL As String

        Dim lnIDRecepcionTransporte As Integer = -1

        Dim nCantidadRegistro As Double = 0.0

        ' Set before any query, so it is "SI" even when no rows are found or the limit check
        ' fails.
        Session("ImpresionIngreso") = "SI"

        ' With a distribution list, lots, pending quantity and destination come from each
        ' DistribucionIngreso row, so one detail line can appear several times. The per-product
        ' configuration overrides the ingress-type configuration through ISNULL, and quality state
        ' falls back from detail to product to type.
        If _ListaDistribucion = "SI" Then
            sSQL = "SELECT DI.IDDetalleIngreso, ISNULL(DI.IDEstadoCalidad,ISNULL(CPI.IDEstadoCalidad,CI.IDEstadoCalidad))IDEstadoCalidad,  " & _
                   "     DistI.LoteFabricante, DistI.LoteProveedor, DI.NumeroPartidaOriginal, " & _
                   "	    DI.FacturaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.Observacion, " & _
                   "     DistI.CantidadPedida-IsNull(DistI.CantidadRecibida,0)Cantidad," & _
                   "	    ISNULL(CPI.VerificacionAutomatica,CI.VerificacionAutomatica)VerificacionAutomatica, " & _
                   "	    ISNULL(CPI.UbicacionAutomatica,CI.UbicacionAutomatica)UbicacionAutomatica, " & _
                   "	    ISNULL(CPI.ConfirmacionAutomatica,CI.ConfirmacionAutomatica)ConfirmacionAutomatica, " & _
                   "	    ISNULL(CPI.IDNivelImpresion,CI.IDNivelImpresion)IDNivelImpresionEtiqueta, " & _
                   "	    ISNULL(CPI.IDTipoContenedor,CI.IDTipoContenedor)IDTipoContenedor, " & _
                   "	    DI.CajaXConjunto, DI.UnidadXCaja, ISNULL(CPI.SolicitaArmado,CI.SolicitaArmado)SolicitaArmado," & _
                   "     DistI.IDDestino" & _
                   " FROM DocumentoIngreso DocI(NOLOCK)" & _
                   "	    INNER JOIN DetalleIngreso DI(NOLOCK)ON DocI.IDDocumentoIngreso=DI.IDDocumentoIngreso And DocI.IDCompania=DI.IDCompania" & _
                   "	    INNER JOIN DistribucionIngreso DistI(NOLOCK)ON DI.IDDocumentoIngreso=DistI.IDDocumentoIngreso And DocI.IDBodega=DistI.IDBodega And DI.IDDetalleIngreso=DistI.IDDetalleIngreso" & _
                   "	    INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON DocI.IDBodega=CI.IDBodega AND DocI.IDCompania=CI.IDCompania And DocI.IDTipoIngreso=CI.IDTipoIngreso " & _
                   "	    LEFT JOIN ConfiguracionProductoIngreso CPI(NOLOCK)ON DocI.IDBodega=CPI.IDBodega AND DocI.IDCompania=CPI.IDCompania And DI.IDProducto=CPI.IDProducto"

            ' Quotes in the document ID are doubled for the SQL literal, and Val turns non-numeric
            ' warehouse text into 0.
            sSQL = sSQL & " WHERE DocI.IDDocumentoIngreso='" & txtDocto.Text.Trim().Replace("'", "''") & "'" & _
                   "	    AND DocI.IDBodega=" & CLng(Val(txtIDBodega.Text.Trim()))

            sSQL += "	    AND DocI.IDCompania=" & Session("Cia") & _
                    "	    AND DI.IDEstadoIngreso IN (1,2)"

        Else
            ' Without a list, quantity and lots come from the detail line itself and IDDestino is
            ' NULL, so each detail line yields one row.
            sSQL = "SELECT DI.IDDetalleIngreso, ISNULL(DI.IDEstadoCalidad,ISNULL(CPI.IDEstadoCalidad,CI.IDEstadoCalidad))IDEstadoCalidad,  " & _
                   "     DI.LoteFabricante, DI.LoteProveedor, DI.NumeroPartidaOriginal, " & _
                   "	    DI.FacturaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.Observacion, " & _
                   "     DI.CantidadPedida-IsNull(DI.CantidadRecibida,0)Cantidad," & _
                   "	    ISNULL(CPI.VerificacionAutomatica,CI.VerificacionAutomatica)VerificacionAutomatica, " & _
                   "	    ISNULL(CPI.UbicacionAutomatica,CI.UbicacionAutomatica)UbicacionAutomatica, " & _
                   "	    ISNULL(CPI.ConfirmacionAutomatica,CI.ConfirmacionAutomatica)ConfirmacionAutomatica, " & _
                   "	    ISNULL(CPI.IDNivelImpresion,CI.IDNivelImpresion)IDNivelImpresionEtiqueta, " & _
                   "	    ISNULL(CPI.IDTipoContenedor,CI.IDTipoContenedor)IDTipoContenedor, " & _
                   "	    DI.CajaXConjunto, DI.UnidadXCaja, ISNULL(CPI.SolicitaArmado,CI.SolicitaArmado)SolicitaArmado," & _
                   "     NULL IDDestino" & _
                   " FROM DocumentoIngreso DocI(NOLOCK)" & _
                   "	    INNER JOIN DetalleIngreso DI(NOLOCK)ON DocI.IDDocumentoIngreso=DI.IDDocumentoIngreso And DocI.IDCompania=DI.IDCompania" & _
                   "	    INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON DocI.IDBodega=CI.IDBodega AND DocI.IDCompania=CI.IDCompania And DocI.IDTipoIngreso=CI.IDTipoIngreso " & _
                   "	    LEFT JOIN ConfiguracionProductoIngreso CPI(NOLOCK)ON DocI.IDBodega=CPI.IDBodega AND DocI.IDCompania=CPI.IDCompania And DI.IDProducto=CPI.IDProducto"

            sSQL = sSQL & " WHERE DocI.IDDocumentoIngreso='" & txtDocto.Text.Trim().Replace("'", "''") & "'" & _
                   "	    AND DocI.IDBodega=" & CLng(Val(txtIDBodega.Text.Trim()))

            sSQL += "	    AND DocI.IDCompania=" & Session("Cia") & _
                    "	    AND DI.IDEstadoIngreso IN (1,2)"
        End If
        ' The result set drives both the limit check and the receiving loop below.
        dttDetalleIngreso = obdd.ObtienConsulta(sSQL).Tables(0)
        If dttDetalleIngreso.Rows.Count > 0 Then
            ' ********************************************************** 
            For Each dr As DataRow In dttDetalleIngreso.Rows
                ' Example: pending rows of 10, 20 and 5 give 35, which is the value checked
                ' against the maximum for the whole receipt.
                nCantidadRegistro += dttDetalleIngreso.Rows(Fila).Item("Cantidad")
                Fila = Fila + 1
            Next

            If VerificaCantidadMaximaRecepcion(nCantidadRegistro) Then
                Fila = 0
                For Each dr As DataRow In dttDetalleIngreso.Rows
                    ' **********************************************************
                    IDDetalleIngreso = CStr(dttDetalleIngreso.Rows(Fila).Item("IDDetalleIngreso"))
                    IDEstadoCalidad = CStr(dttDetalleIngreso.Rows(Fila).Item("IDEstadoCalidad"))
                    Cantidad = CDbl(dttDetalleIngreso.Rows(Fila).Item("Cantidad"))
                    ' IIf evaluates both branches, which is harmless here because Item returns
                    ' DBNull rather than failing. Converting Nothing gives Nothing for strings, 0
                    ' for numbers and DateTime.MinValue for dates, so null dates reach
                    ' Ingreso_Class as MinValue.
                    LoteFabricante = CStr(IIf(dttDetalleIngreso.Rows(Fila).IsNull("LoteFabricante") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("LoteFabricante")))
                    LoteProveedor = CStr(IIf(dttDetalleIngreso.Rows(Fila).IsNull("LoteProveedor") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("LoteProveedor")))
                    FacturaOriginal = CStr(IIf(dttDetalleIngreso.Rows(Fila).IsNull("FacturaOriginal") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("FacturaOriginal")))
                    FechaFactura = CDate(IIf(dttDetalleIngreso.Rows(Fila).IsNull("FechaFactura") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("FechaFactura")))
                    NumeroPartidaOriginal = CInt(IIf(dttDetalleIngreso.Rows(Fila).IsNull("NumeroPartidaOriginal") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("NumeroPartidaOriginal")))
                    FechaCaducidad = CDate(IIf(dttDetalleIngreso.Rows(Fila).IsNull("FechaCaducidad") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("FechaCaducidad")))
                    Observacion = CStr(IIf(dttDetalleIngreso.Rows(Fila).IsNull("Observacion") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("Observacion")))
                    VerificaAutomatica = CStr(dttDetalleIngreso.Rows(Fila).Item("VerificacionAutomatica"))
                    UbicaAutomatica = CStr(dttDetalleIngreso.Rows(Fila).Item("UbicacionAutomatica"))
                    ConfirmaAutomatica = CStr(dttDetalleIngreso.Rows(Fila).Item("ConfirmacionAutomatica"))
                    IDNivelImpresionEtiqueta = CInt(dttDetalleIngreso.Rows(Fila).Item("IDNivelImpresionEtiqueta"))
                    IDTipoContenedor = CInt(dttDetalleIngreso.Rows(Fila).Item("IDTipoContenedor"))
                    IDDestino = CStr(IIf(dttDetalleIngreso.Rows(Fila).IsNull("IDDestino") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("IDDestino")))

                    SolicitaArmado = CStr(dttDetalleIngreso.Rows(Fila).Item("SolicitaArmado"))
                    ' Reset per row so that a "SINORIGEN" row's -2 does not carry over to the next
                    ' row. The value is passed into RecibeCompleto's _IDArmado parameter.
                    lnIDRecepcionTransporte = -1

                    ' The assembly mode sets the box values. SI, NO, VARIABLE and SINORIGEN turn
                    ' nulls into 0. IGUALCANTIDAD with quantity 12 gives 12 boxes of 1 unit.
                    ' UXCYCXC1 turns nulls into 1. UXCIGUAL1 turns null boxes into the quantity
                    ' and null units into 1. Any other mode turns null boxes into 1 and null units
                    ' into the quantity.
                    Select Case SolicitaArmado
                        Case "SI"
                            lnIDRecepcionTransporte = -1
                            CajaXConjunto = CLng(IIf(dttDetalleIngreso.Rows(Fila).IsNull("CajaXConjunto") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("CajaXConjunto")))
                            UnidadXCaja = CDbl(IIf(dttDetalleIngreso.Rows(Fila).IsNull("UnidadXCaja") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("UnidadXCaja")))
                        Case "NO"
                            lnIDRecepcionTransporte = -1
                            CajaXConjunto = CLng(IIf(dttDetalleIngreso.Rows(Fila).IsNull("CajaXConjunto") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("CajaXConjunto")))
                            UnidadXCaja = CDbl(IIf(dttDetalleIngreso.Rows(Fila).IsNull("UnidadXCaja") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("UnidadXCaja")))
                        Case "VARIABLE"
                            lnIDRecepcionTransporte = -1
                            CajaXConjunto = CLng(IIf(dttDetalleIngreso.Rows(Fila).IsNull("CajaXConjunto") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("CajaXConjunto")))
                            UnidadXCaja = CDbl(IIf(dttDetalleIngreso.Rows(Fila).IsNull("UnidadXCaja") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("UnidadXCaja")))
                        Case "IGUALCANTIDAD"
                            lnIDRecepcionTransporte = -1
                            ' CLng rounds to the nearest whole number, with halves going to the
                            ' even one, so a quantity of 12.5 gives 12 boxes.
                            CajaXConjunto = CLng(Cantidad)
                            UnidadXCaja = 1
                        Case "UXCYCXC1"
                            CajaXConjunto = CLng(IIf(dttDetalleIngreso.Rows(Fila).IsNull("CajaXConjunto") = True, 1, dttDetalleIngreso.Rows(Fila).Item("CajaXConjunto")))
                            UnidadXCaja = CDbl(IIf(dttDetalleIngreso.Rows(Fila).IsNull("UnidadXCaja") = True, 1, dttDetalleIngreso.Rows(Fila).Item("UnidadXCaja")))
                        Case "UXCIGUAL1"
                            CajaXConjunto = CLng(IIf(dttDetalleIngreso.Rows(Fila).IsNull("CajaXConjunto") = True, Cantidad, dttDetalleIngreso.Rows(Fila).Item("CajaXConjunto")))
                            UnidadXCaja = CDbl(IIf(dttDetalleIngreso.Rows(Fila).IsNull("UnidadXCaja") = True, 1, dttDetalleIngreso.Rows(Fila).Item("UnidadXCaja")))
                        Case "SINORIGEN"
                            lnIDRecepcionTransporte = -2
                            CajaXConjunto = CLng(IIf(dttDetalleIngreso.Rows(Fila).IsNull("CajaXConjunto") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("CajaXConjunto")))
                            UnidadXCaja = CDbl(IIf(dttDetalleIngreso.Rows(Fila).IsNull("UnidadXCaja") = True, Nothing, dttDetalleIngreso.Rows(Fila).Item("UnidadXCaja")))
                        Case Else
                            CajaXConjunto = CLng(IIf(dttDetalleIngreso.Rows(Fila).IsNull("CajaXConjunto") = True, 1, dttDetalleIngreso.Rows(Fila).Item("CajaXConjunto")))
                            UnidadXCaja = CDbl(IIf(dttDetalleIngreso.Rows(Fila).IsNull("UnidadXCaja") = True, Cantidad, dttDetalleIngreso.Rows(Fila).Item("UnidadXCaja")))
                    End Select
                    ' **********************************************************
                    RecibeCompleto(IDDetalleIngreso, IDEstadoCalidad, Cantidad, LoteFabricante, LoteProveedor, _
                        FacturaOriginal, FechaFactura, NumeroPartidaOriginal, FechaCaducidad, Observacion, _
                        VerificaAutomatica, UbicaAutomatica, ConfirmaAutomatica, IDNivelImpresionEtiqueta, IDTipoContenedor, _
                        lnIDRecepcionTransporte, CajaXConjunto, UnidadXCaja, IDDestino)
                    Fila = Fila + 1
                    ' **********************************************************
                Next
            End If
        End If

        ' Rebinding after receipt removes the lines that are no longer pending from the grid.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Adds the page-level values (document, warehouse, user, dock location, role) to one line's
    ''' data, runs TipoIngreso, and shows either the success message for the chosen path or the
    ''' error from Ingreso_Class.
    ''' </summary>
    Private Sub RecibeCompleto(ByRef _IDDetalleIngreso As String, ByRef _IDEstadoCalidad As String, _
        ByVal _Cantidad As Double, ByRef _LoteFabricante As String, ByRef _LoteProveedor As String, _
        ByRef _FacturaOriginal As String, ByVal _FechaFactura As DateTime, ByRef _NumeroPartidaOriginal As Integer, _
        ByRef _FechaCaducidad As DateTime, ByRef _Observacion As String, ByRef _VerificacionAutomatica As String, _
        ByRef _UbicacionAutomatica As String, ByRef _ConfirmacionAutomatica As String, _
        ByVal _IDNivelImpresionEtiqueta As Integer, ByRef _IDTipoContenedor As Integer, _
        ByRef _IDArmado As Integer, ByRef _CajaXConjunto As Long, ByRef _UnidadXCaja As Double, ByRef _IDDestino As String)
        Dim oIngreso As New Ingreso_Class
        Dim IDDocumentoIngreso As String
        Dim IDBodega As Long
        Dim IDUsuario As String
        Dim IDUbicacion As Long
        Dim IDRol As Integer
        Dim TipoMensaje As Integer
        Dim IDNivelImpresionEtiqueta As Integer

        IDDocumentoIngreso = txtDocto.Text.Trim()
        IDBodega = CLng(txtIDBodega.Text)
        IDUsuario = User.Identity.Name
        ' Relies on Ubicacion having filled the location on the first request; if it failed, the
        ' receive button was hidden.
        IDUbicacion = CLng(txtIDUbicacion.Text)
        IDRol = CInt(Session("Rol"))
        IDNivelImpresionEtiqueta = _IDNivelImpresionEtiqueta

        TipoIngreso(IDDocumentoIngreso, _IDDetalleIngreso, _
                    IDBodega, IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, IDUbicacion, _
                    _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _
                    _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, IDRol, _
                    IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, oIngreso, _
                    TipoMensaje, _VerificacionAutomatica, _
                    _UbicacionAutomatica, _ConfirmacionAutomatica, _IDDestino)

        ' TipoMensaje starts at 0 for each call, so when TipoIngreso chooses no path, Mensaje
        ' shows nothing.
        If Not oIngreso.Err Then
            Mensaje(TipoMensaje)
        Else
            DisplayError(Me, oIngreso.ErrorStr, True)
        End If

        oIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Chooses the creation call from the three automation flags. Verification "NO" gives a plain
    ''' creation (message 1). "SI" with location "NO" gives verification (2). "SI" and "SI" with
    ''' confirmation "NO" gives verification and location (3). "SI", "SI" and anything else gives
    ''' verification, location and confirmation (4). Other verification values create nothing.
    ''' </summary>
    Private Sub TipoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As DateTime, ByVal _FechaCaducidad As DateTime, _
        ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, ByRef _VerificacionAutomatica As String, _
        ByRef _UbicacionAutomatica As String, ByRef _ConfirmacionAutomatica As String, ByRef _IDDestino As String)
        Dim nIDNivelImpresionEtiqueta As Integer = _IDNivelImpresionEtiqueta

        If _VerificacionAutomatica = "NO" Then
            ' Only this plain path passes the distribution destination; the verifying paths pass
            ' Nothing in its place.
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _
                _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _
                _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _
                "", "", _Cantidad, _IDRol, nIDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja, Nothing)
            _TipoMensaje = 1
        End If

        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "NO" Then
            VerificaNoUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _
                _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _
                _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _
                _Cantidad, _IDRol, nIDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _
                _TipoMensaje)
        End If
        ' Since verification cannot be both "NO" and "SI", at most one of the three blocks runs
        ' for a line.
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "SI" Then
            If _ConfirmacionAutomatica = "NO" Then
                VerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _
                    _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _
                    _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _
                    _Cantidad, _IDRol, nIDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _
                    _TipoMensaje)
            Else
                VerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _
                    _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _
                    _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _
                    _Cantidad, _IDRol, nIDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _
                    _TipoMensaje)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the line already verified but not located, and sets message code 2.
    ''' </summary>
    Private Sub VerificaNoUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As DateTime, ByVal _FechaCaducidad As DateTime, _
        ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _
            _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
            _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _
            _FechaCaducidad, _Observacion, Nothing, Nothing, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _
            Nothing, Nothing, _CajaXConjunto, _UnidadXCaja)
        ' The code is set whether or not the call failed; RecibeCompleto checks Err before using
        ' it.
        _TipoMensaje = 2
    End Sub
    ''' <summary>
    ''' Creates the line verified and placed in a location, and sets message code 3.
    ''' </summary>
    Private Sub VerificaUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As DateTime, ByVal _FechaCaducidad As DateTime, _
        ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _
            _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
            _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _
            _FechaCaducidad, _Observacion, "", "", _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
            _CajaXConjunto, _UnidadXCaja)
        _TipoMensaje = 3
    End Sub
    ''' <summary>
    ''' Creates the line verified, located and confirmed, and sets message code 4.
    ''' </summary>
    Private Sub VerificaUbicaConfirma(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As DateTime, ByVal _FechaCaducidad As DateTime, _
        ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _
            _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
            _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _
            _FechaCaducidad, _Observacion, "", "", _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
            _CajaXConjunto, _UnidadXCaja, Nothing)
        _TipoMensaje = 4
    End Sub

    ''' <summary>
    ''' Resolves the receiving location by following document, then transport reception, then the
    ''' dock's location. Any failed lookup hides the complete-receipt button, so lines cannot be
    ''' received without a location.
    ''' </summary>
    Private Sub Ubicacion()
        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        Dim oUbicacionAnden As New UbicacionAnden_Class

        oRecepcionDoctoIngreso.IDDocumentoIngreso = txtDocto.Text.Trim()
        oRecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
        If oRecepcionDoctoIngreso.Err Then
            ' Hidden only here, on the first request; the Visible setting persists through
            ' ViewState on later postbacks.
            cmdRecepcionCompleta.Visible = False
            DisplayError(Me, oRecepcionDoctoIngreso.ErrorStr, False)
        Else
            oRecepcionTransporte.IDRecepcionTransporte = oRecepcionDoctoIngreso.IDRecepcionTransporte
            oRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
            If oRecepcionTransporte.Err Then
                cmdRecepcionCompleta.Visible = False
                DisplayError(Me, oRecepcionTransporte.ErrorStr, False)
            Else
                oUbicacionAnden.IDBodega = oRecepcionTransporte.IDBodega
                oUbicacionAnden.IDAnden = oRecepcionTransporte.IDAnden
                oUbicacionAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)
                If oUbicacionAnden.Err Then
                    cmdRecepcionCompleta.Visible = False
                    DisplayError(Me, oUbicacionAnden.ErrorStr, False)
                Else
                    txtIDUbicacion.Text = oUbicacionAnden.IDUbicacion
                End If
            End If
        End If

        oUbicacionAnden = Nothing
        oRecepcionTransporte = Nothing
        oRecepcionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Maps the code set by the creation path to its success text; 0 or any other code shows
    ''' nothing.
    ''' </summary>
    Private Sub Mensaje(ByVal _TipoMensaje As Integer)
        Select Case _TipoMensaje
            Case 1
                DisplayMsg(Me, "Recibo de producto", "Ingreso de producto terminado con exito", True)
            Case 2
                DisplayMsg(Me, "Recibo de producto", "Ingreso y verificacion de producto terminado con exito", True)
            Case 3
                DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y ubicacion de producto terminado con exito", True)
            Case 4
                DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y arrastre de producto terminado con exito", True)
        End Select
    End Sub

End Class
