' Web form for linking pending inbound documents to a dock of a warehouse, and for unlinking them.
' DGDatos lists documents that have no dock yet, and DGDatos1 lists the documents already on the
' dock's transport reception. The chosen warehouse and dock are saved per user and page path, and
' restored on first load. Reinicia is the common refresh: it re-reads the dock through
' RevisaAnden, which rebuilds the second grid via Recepcion, and then refreshes the first grid.
' Hidden text boxes carry the reception ID, the transport type and the warehouse patio flag into
' the link checks, and helpers report failure through _Err and _ErrorStr, which callers test right
' after each call.
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Math
Imports System.Web.Mail
Public Class ent_DoctosEntEnAnden
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page-level error flag and message, set by Recepcion, ConfiguracionBodegaCompania and
    ''' RevisaAnden and read by their callers right after each call. A new page object serves each
    ''' request, so both start as False and Nothing on every postback.
    ''' </summary>
    Dim _Err As Boolean
    Dim _ErrorStr As String

    ''' <summary>
    ''' Operation state of a load-and-unload reception. VerificaNoComienzaDescarga accepts a
    ''' DescargaCarga reception only while it is Cargado (1).
    ''' </summary>
    Private Enum EstadoOperacion
        Cargado = 1
        Descargado = 2
    End Enum
    ''' <summary>
    ''' Reception type, compared with IDTipoRecepcion: unloading only, loading only, or both.
    ''' </summary>
    Private Enum TipoRecepcion
        Descarga = 1
        Carga = 2
        DescargaCarga = 3
    End Enum
    ''' <summary>
    ''' Reception states in which a dock still accepts more documents. Any other state blocks
    ''' linking in VerificaNoComienzaDescarga.
    ''' </summary>
    Private Enum EstadoRecepcion
        AsignacionAnden = 1
        ConfirmacionAnden = 2
    End Enum
#Region " Código generado por el Diseñador de Web Forms "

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
    ''' Saves the current warehouse and dock per user, under keys made of the page path plus
    ''' ".IDBodega" and ".IDAnden". ObtieneValores reads these keys back on a later first load. This
    ''' is called only after the pending grid shows at least one row.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _Variables As New VariablesPC_Class
        _Variables.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", Me.txtIDBodega.Text)
        _Variables.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDAnden", Me.txtIDAnden.Text)
        If _Variables.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    ''' <summary>
    ''' Loads the warehouse/company settings for the session company (Session "Cia") and copies the
    ''' patio flag into txtAplicaModuloPatios, which ValidaAndenPatio compares with "NO". On failure
    ''' it only sets _Err and _ErrorStr and leaves the text box unchanged. It never clears _Err, so
    ''' it relies on Recepcion having reset it before the call.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()
        Dim _ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        _ConfiguracionBodegaCompania.IDBodega = Me.txtIDBodega.Text
        _ConfiguracionBodegaCompania.IDCompania = Me.Session.Item("Cia")
        _ConfiguracionBodegaCompania.SeleccionaProceso()
        If _ConfiguracionBodegaCompania.Err Then
            _Err = _ConfiguracionBodegaCompania.Err
            _ErrorStr = _ConfiguracionBodegaCompania.ErrorStr
        Else
            Me.txtAplicaModuloPatios.Text = _ConfiguracionBodegaCompania.AplicaModuloPatios
        End If

        _ConfiguracionBodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' Finds the transport reception on the selected dock and fills txtIDRecepcion and
    ''' txtIDTipoTransporte, plus txtAplicaModuloPatios through ConfiguracionBodegaCompania. A count
    ''' of zero is treated as an error, so refreshGrid1 and cmdReporte see _Err True with a "no
    ''' documents" message rather than empty IDs.
    ''' </summary>
    Private Sub Recepcion()
        Dim _RecepcionTransporte As New RecepcionTransporte_Class
        Dim _NumerRegistros As Long

        _RecepcionTransporte.IDBodega = Me.txtIDBodega.Text
        _RecepcionTransporte.IDAnden = Me.txtIDAnden.Text

        ' The count guards the lookup below: SeleccionaXAnden runs only when at least one
        ' reception exists for this warehouse/dock pair.
        _NumerRegistros = _RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
        If _RecepcionTransporte.Err Then
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        Else
            If _NumerRegistros > 0 Then
                _RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                If _RecepcionTransporte.Err Then
                    _Err = _RecepcionTransporte.Err
                    _ErrorStr = _RecepcionTransporte.ErrorStr
                Else
                    ' Reset before ConfiguracionBodegaCompania runs, because that method can only
                    ' set the error, so an error from an earlier step does not survive a
                    ' successful lookup.
                    _Err = False
                    _ErrorStr = Nothing
                    Me.txtIDRecepcion.Text = _RecepcionTransporte.IDRecepcionTransporte
                    Me.txtIDTipoTransporte.Text = _RecepcionTransporte.IDTipoTransporte
                    Me.ConfiguracionBodegaCompania()
                End If
            Else
                _Err = True
                _ErrorStr = "No hay documento(s) asociado(s) al anden seleccionado"
            End If
        End If

        _RecepcionTransporte = Nothing
    End Sub
    ''' <summary>
    ''' Fills the pending-documents grid. It uses the sort stored in view state, or
    ''' DI.IDDocumentoIngreso ascending when no sort has been chosen yet. With a blank search box it
    ''' lists all pending documents without a dock. Otherwise it filters the column picked in
    ''' ddlBusqueda by the trimmed search text.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DocumentoIngreso As New DocumentoIngreso_Class
        Dim _Docto As DataSet

        _DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
        ' lblSort seeds the toggle used by refreshGrid(String). It gets the default column only
        ' before any sort has been stored in view state.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _DocumentoIngreso.CampoOrdena
        _DocumentoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DocumentoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DocumentoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' In VB a string compared with Nothing is compared with the empty string, so the warehouse
        ' filter is set only when the box has text; otherwise IDBodega stays unset.
        If Me.txtIDBodega.Text <> Nothing Then _DocumentoIngreso.IDBodega = Me.txtIDBodega.Text
        _DocumentoIngreso.IDCompania = Me.Session.Item("Cia")
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            _Docto = _DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAnden)
        Else
            _DocumentoIngreso.CampoBusca = _DocumentoIngreso.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            _DocumentoIngreso.ValorBusca = Trim(Me.txtBusqueda.Text)
            _Docto = _DocumentoIngreso.SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAnden)
        End If

        If _DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = _Docto
            ' Any bind failure is retried from page 0, which covers a stored page index that lies
            ' beyond the end of a shorter result after filtering or refreshing.
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
            ' The warehouse and dock are saved only when the list has rows. An empty result is
            ' rebound to Nothing so the grid shows no leftover rows.
            If Me.DGDatos.Items.Count > 0 Then
                Me.EscribeValores()
            Else
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
            End If
        End If

        _DocumentoIngreso = Nothing
        If Not (_Docto Is Nothing) Then
            _Docto.Dispose()
            _Docto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sort path for the pending grid. IDBodega, IDTipoIngreso, IDEstadoIngreso and IDOrigen get
    ''' the DI alias; other expressions pass through as they are. Example with IDOrigen on a fresh
    ''' page: lblSort holds DI.IDDocumentoIngreso, so the first click sorts ASC and sets lblSort to
    ''' IDOrigen. The next click matches, so it sorts DESC and clears lblSort, and a third click
    ''' sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DocumentoIngreso As New DocumentoIngreso_Class
        Dim _Docto As DataSet

        Select Case _CampoOrdena
            Case "IDBodega" : _DocumentoIngreso.CampoOrdena = "DI.IDBodega"
            Case "IDTipoIngreso" : _DocumentoIngreso.CampoOrdena = "DI.IDTipoIngreso"
            Case "IDEstadoIngreso" : _DocumentoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case "IDOrigen" : _DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
            Case Else : _DocumentoIngreso.CampoOrdena = _CampoOrdena
        End Select
        ' refreshGrid1 also writes lblSort, so the direction depends on the last expression sorted
        ' in either grid.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _DocumentoIngreso.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _DocumentoIngreso.TipoOrdena = "ASC"
        End If
        ' Stored so that later calls to refreshGrid without an argument, as after filtering,
        ' linking or unlinking, keep this column and direction.
        ViewState("CampoOrdena") = _DocumentoIngreso.CampoOrdena
        ViewState("TipoOrdena") = _DocumentoIngreso.TipoOrdena

        If Me.txtIDBodega.Text <> Nothing Then _DocumentoIngreso.IDBodega = Me.txtIDBodega.Text
        _DocumentoIngreso.IDCompania = Me.Session.Item("Cia")
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            _Docto = _DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAnden)
        Else
            _DocumentoIngreso.CampoBusca = _DocumentoIngreso.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            _DocumentoIngreso.ValorBusca = Trim(Me.txtBusqueda.Text)
            _Docto = _DocumentoIngreso.SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAnden)
        End If

        If _DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = _Docto
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
            If Me.DGDatos.Items.Count > 0 Then
                Me.EscribeValores()
            Else
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
            End If
        End If

        _DocumentoIngreso = Nothing
        If Not (_Docto Is Nothing) Then
            _Docto.Dispose()
            _Docto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Fills the linked-documents grid for the dock's reception. Recepcion runs first so that
    ''' txtIDRecepcion and the other hidden fields are current. If it fails, including when no
    ''' reception is on the dock, the grid is cleared and the message shown. The sort uses its own
    ''' view-state keys, CampoOrdena1 and TipoOrdena1, so each grid keeps a separate sort.
    ''' </summary>
    Private Sub refreshGrid1()
        Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim _Docto As DataSet

        Me.Recepcion()
        If Not _Err Then
            _RecepcionDoctoIngreso.CampoOrdena = "RDI.IDDocumentoIngreso"
            If ViewState("CampoOrdena1") Is Nothing Then Me.lblSort.Text = _RecepcionDoctoIngreso.CampoOrdena
            _RecepcionDoctoIngreso.TipoOrdena = "ASC"
            If ViewState("CampoOrdena1") IsNot Nothing Then
                _RecepcionDoctoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena1"))
                _RecepcionDoctoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena1"))
            End If

            ' The list is filtered by the reception ID alone; Recepcion has already resolved that
            ' ID from the warehouse and dock.
            _RecepcionDoctoIngreso.IDRecepcionTransporte = Me.txtIDRecepcion.Text.Trim
            _Docto = _RecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)
            If _RecepcionDoctoIngreso.Err Then
                Common_Class.DisplayError(Me, _RecepcionDoctoIngreso.ErrorStr, False)
            Else
                Me.DGDatos1.DataSource = _Docto
                Try
                    Me.DGDatos1.DataBind()
                Catch ex As Exception
                    Me.DGDatos1.CurrentPageIndex = 0
                    Me.DGDatos1.DataBind()
                End Try
            End If
        Else
            Me.DGDatos1.DataSource = Nothing
            Me.DGDatos1.DataBind()
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

        _RecepcionDoctoIngreso = Nothing
        If Not (_Docto Is Nothing) Then
            _Docto.Dispose()
            _Docto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sort path for the linked grid. It uses the same two-click ASC/DESC toggle on lblSort as
    ''' refreshGrid(String), and maps IDBodega, IDOrigen and IDTipoIngreso to DI-qualified names.
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)
        Dim _Docto As DataSet
        Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class

        Me.Recepcion()
        If Not _Err Then
            Select Case _CampoOrdena
                Case "IDBodega" : _RecepcionDoctoIngreso.CampoOrdena = "DI.IDBodega"
                Case "IDOrigen" : _RecepcionDoctoIngreso.CampoOrdena = "DI.IDOrigen"
                Case "IDTipoIngreso" : _RecepcionDoctoIngreso.CampoOrdena = "DI.IDTipoIngreso"
                Case Else : _RecepcionDoctoIngreso.CampoOrdena = _CampoOrdena
            End Select
            If _CampoOrdena = Me.lblSort.Text Then
                Me.lblSort.Text = Nothing
                _RecepcionDoctoIngreso.TipoOrdena = "DESC"
            Else
                Me.lblSort.Text = _CampoOrdena
                _RecepcionDoctoIngreso.TipoOrdena = "ASC"
            End If
            ViewState("CampoOrdena1") = _RecepcionDoctoIngreso.CampoOrdena
            ViewState("TipoOrdena1") = _RecepcionDoctoIngreso.TipoOrdena
            _RecepcionDoctoIngreso.IDRecepcionTransporte = Me.txtIDRecepcion.Text.Trim
            _Docto = _RecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)
            If _RecepcionDoctoIngreso.Err Then
                Common_Class.DisplayError(Me, _RecepcionDoctoIngreso.ErrorStr, False)
            Else
                Me.DGDatos1.DataSource = _Docto
                Try
                    Me.DGDatos1.DataBind()
                Catch ex As Exception
                    Me.DGDatos1.CurrentPageIndex = 0
                    Me.DGDatos1.DataBind()
                End Try
            End If
        Else
            Me.DGDatos1.DataSource = Nothing
            Me.DGDatos1.DataBind()
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

        _RecepcionDoctoIngreso = Nothing
        If Not (_Docto Is Nothing) Then
            _Docto.Dispose()
            _Docto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Re-reads the selected dock. On a successful count it resets the error, shows the warehouse
    ''' and dock names, clears the three hidden reception fields, and rebuilds the linked grid only
    ''' when a reception exists. With no reception, txtIDTipoTransporte and txtAplicaModuloPatios
    ''' stay empty, and ValidaAndenPatio reads that as "no transport unit" and "patio flag not NO".
    ''' </summary>
    Private Sub RevisaAnden()
        Dim _RecepcionTransporte As New RecepcionTransporte_Class
        Dim _NumeroRegistros As Double

        _RecepcionTransporte.IDBodega = Me.txtIDBodega.Text
        _RecepcionTransporte.IDAnden = Me.txtIDAnden.Text
        _NumeroRegistros = _RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
        If Not _RecepcionTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)
            Me.txtNombreAnden.Text = Anden_Class.readIndex(Me.txtIDBodega.Text, Me.txtIDAnden.Text)
            Me.txtIDRecepcion.Text = Nothing
            Me.txtIDTipoTransporte.Text = Nothing
            Me.txtAplicaModuloPatios.Text = Nothing
            ' refreshGrid1 calls Recepcion, which refills the hidden fields that were just cleared
            ' above.
            If _NumeroRegistros > 0 Then
                Me.refreshGrid1()
            Else
                Me.txtIDRecepcion.Text = Nothing
                Me.DGDatos1.DataSource = Nothing
                Me.DGDatos1.DataBind()
            End If
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If

        _RecepcionTransporte = Nothing
    End Sub
    ''' <summary>
    ''' Common refresh after page load and button clicks. With both warehouse and dock set, it
    ''' re-reads the dock and then refreshes the pending grid only if that read succeeded. With
    ''' either one missing, it refreshes the pending grid alone and leaves the linked grid as it
    ''' was.
    ''' </summary>
    Private Sub Reinicia()
        If Me.txtIDBodega.Text <> Nothing And Me.txtIDAnden.Text <> Nothing Then
            Me.RevisaAnden()
            If Not _Err Then
                Me.refreshGrid()
            Else
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        Else
            Me.refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Links one document to the dock through AndenPatio_Class, passing the start and end flags and
    ''' the shared transaction object from cmdAsocia. The reception ID and the transaction object
    ''' are ByRef, so whatever the callee leaves in them is used by the next call of the same batch.
    ''' The warehouse and dock text are converted implicitly to Long and Integer, so both boxes must
    ''' hold numeric text. A failure is displayed here and returned as False.
    ''' </summary>
    Private Function AsociaDocumento(ByVal _IDDocumentoIngreso As String, _
                                ByRef _IDRecepcionTransporte As String, _
                                ByVal _InicioTransaccion As String, _
                                ByVal _FinTransaccion As String, _
                                ByRef _TransaccionDB As Object) As Boolean
        Dim _AndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.DocumentoIngreso)
        Dim _IDBodega As Long
        Dim _User As String
        Dim _IDAnden As Integer

        _IDBodega = Me.txtIDBodega.Text.Trim
        _User = Me.lblUsuario.Text
        _IDAnden = Me.txtIDAnden.Text.Trim

        _AndenPatio.AsociaDoctoAAnden(_IDDocumentoIngreso, _
                                    _IDBodega, _
                                    _User, _
                                    _IDAnden, _
                                   _IDRecepcionTransporte, _
                                   _InicioTransaccion, _
                                   _FinTransaccion, _
                                   _TransaccionDB)
        If _AndenPatio.Err Then
            Common_Class.DisplayError(Me, _AndenPatio.ErrorStr, False)
            AsociaDocumento = False
        Else
            AsociaDocumento = True
        End If
    End Function
    ''' <summary>
    ''' Loads the dock's reception by key and decides whether another document may join it. Unload
    ''' receptions accept documents only in AsignacionAnden or ConfirmacionAnden, and load
    ''' receptions never do. Load-and-unload receptions accept them only while the operation is
    ''' Cargado and the state is one of those two; for example, type 3 with operation 2 gets the
    ''' "used for loading" message. A type outside the three cases returns False and leaves sMensaje
    ''' as it was.
    ''' </summary>
    Private Function VerificaNoComienzaDescarga(ByVal _IDDocumentoIngreso As String, ByRef sMensaje As String) As Boolean
        Dim _RecepcionTransporte As New RecepcionTransporte_Class
        Dim _Valido As Boolean = False

        _RecepcionTransporte.IDRecepcionTransporte = Me.txtIDRecepcion.Text.Trim
        _RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        ' A lookup error returns False, with the class message as the reason.
        If _RecepcionTransporte.Err Then
            sMensaje = _RecepcionTransporte.ErrorStr
        Else
            Select Case _RecepcionTransporte.IDTipoRecepcion
                Case TipoRecepcion.Descarga
                    If _RecepcionTransporte.IDEstadoRecepcion = EstadoRecepcion.AsignacionAnden Or _RecepcionTransporte.IDEstadoRecepcion = EstadoRecepcion.ConfirmacionAnden Then
                        _Valido = True
                    Else
                        _Valido = False
                        sMensaje = "No se puede asociar el documento " & _IDDocumentoIngreso & " porque el anden ya comenzo la descarga del producto o esta pendiente por liberar"
                    End If
                Case TipoRecepcion.Carga
                    _Valido = False
                    sMensaje = "No se puede asociar el documento " & _IDDocumentoIngreso & " porque el anden se esta utilizando para carga"
                Case TipoRecepcion.DescargaCarga
                    If _RecepcionTransporte.IDEstadoOperacion = EstadoOperacion.Cargado Then
                        If _RecepcionTransporte.IDEstadoRecepcion = EstadoRecepcion.AsignacionAnden Or _RecepcionTransporte.IDEstadoRecepcion = EstadoRecepcion.ConfirmacionAnden Then
                            _Valido = True
                        Else
                            _Valido = False
                            sMensaje = "No se puede asociar el documento " & _IDDocumentoIngreso & " porque el anden ya comenzo la descarga del producto o esta pendiente por liberar"
                        End If
                    Else
                        _Valido = False
                        sMensaje = "No se puede asociar el documento " & _IDDocumentoIngreso & " porque el anden se esta utilizando para carga"
                    End If
            End Select
        End If

        _RecepcionTransporte = Nothing
        Return _Valido
    End Function
    ''' <summary>
    ''' Decides whether a document may be linked, from the warehouse patio flag and the document's
    ''' own flag taken from the grid. When the warehouse flag is "NO", the document is always
    ''' allowed. Otherwise a document flagged "SI" needs a transport type on the dock and then
    ''' passes the reception-state check, while any other document is allowed only when the dock has
    ''' no transport type. Example: warehouse "SI", document "SI" and a dock without a reception
    ''' leave txtIDTipoTransporte empty, so the document is refused.
    ''' </summary>
    Private Function ValidaAndenPatio(ByVal _IDDocumentoIngreso As String, _
                                    ByVal _AplicaModuloPatiosDelDocumento As String, _
                                    ByRef sMensaje As String) As Boolean
        Dim _Valido As Boolean = False

        ' An empty flag, as left by a dock with no reception, is not "NO", so it takes the
        ' stricter branch.
        If Me.txtAplicaModuloPatios.Text = "NO" Then
            _Valido = True
        Else
            If _AplicaModuloPatiosDelDocumento = "SI" Then
                If Me.txtIDTipoTransporte.Text = Nothing Then
                    sMensaje = "No se puede asociar el documento " & _IDDocumentoIngreso & " al anden porque el tipo de documento se controla con anden/patio"
                Else
                    _Valido = VerificaNoComienzaDescarga(_IDDocumentoIngreso, sMensaje)
                End If
            Else
                If Me.txtIDTipoTransporte.Text = Nothing Then
                    _Valido = True
                Else
                    sMensaje = "No se puede asociar el documento " & _IDDocumentoIngreso & " al anden porque este se encuentra asociado a una unidad de transporte que si se aplica anden/patio"
                End If
            End If
        End If

        Return _Valido
    End Function
    ''' <summary>
    ''' Counterpart of AsociaDocumento for unlinking, with the same argument rules. Here the
    ''' reception ID is ByVal, so the callee cannot change it for later calls.
    ''' </summary>
    Private Function DesasociaDocumento(ByVal _IDDocumentoIngreso As String, _
                                   ByVal _IDRecepcionTransporte As String, _
                                   ByVal _InicioTransaccion As String, _
                                   ByVal _FinTransaccion As String, _
                                   ByRef _TransaccionDB As Object) As Boolean
        Dim _AndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.DocumentoIngreso)
        Dim _IDBodega As Long
        Dim _User As String
        Dim _IDAnden As Integer

        _IDBodega = Me.txtIDBodega.Text.Trim
        _User = Me.lblUsuario.Text
        _IDAnden = Me.txtIDAnden.Text.Trim

        _AndenPatio.DesasociaDoctoAAnden(_IDDocumentoIngreso, _
                                    _IDBodega, _
                                    _User, _
                                    _IDAnden, _
                                   _IDRecepcionTransporte, _
                                   _InicioTransaccion, _
                                   _FinTransaccion, _
                                   _TransaccionDB)
        If _AndenPatio.Err Then
            Common_Class.DisplayError(Me, _AndenPatio.ErrorStr, False)
            DesasociaDocumento = False
        Else
            DesasociaDocumento = True
        End If
    End Function
    ''' <summary>
    ''' Restores the warehouse and dock saved by EscribeValores for this user and page path.
    ''' lblUsuario must already hold the user name, which Page_Load sets first.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _Variables As New VariablesPC_Class

        Me.txtIDBodega.Text = _Variables.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        Me.txtIDAnden.Text = _Variables.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDAnden")

        _Variables = Nothing
    End Sub
    ''' <summary>
    ''' First-load setup. It fills the search dropdown, restores the saved warehouse and dock, and
    ''' refreshes only when both exist, so a user with nothing saved starts with empty grids. If the
    ''' dropdown fails, it stops there without reading the saved values.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _DocumentoIngreso As New DocumentoIngreso_Class

        _DocumentoIngreso.ComboBusqueda(Me.ddlBusqueda)
        If _DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        Else
            Me.ObtieneValores()
            If Me.txtIDBodega.Text <> Nothing And Me.txtIDAnden.Text <> Nothing Then
                Me.Reinicia()
            End If
        End If

        _DocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Checks the user's role for this page and redirects users without access to the
    ''' invalid-access page. On postbacks, Seguridad_Class removes a cookie before the check.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)

        If Not (_Seguridad.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), 1, 2, 14, 5)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        _Seguridad = Nothing
    End Sub
    ''' <summary>
    ''' Pageload del Web Form para hacer las validaciones de ingreso y permisos a la pagina.
    ''' En el me traigo los datos adicionales a la pagina
    ''' campos hidden y clases de sesion que estan atadas a la pagina
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' Permissions are checked on every request, before any state is read or changed.
        Me.ValidaPermisos()
        If Not Page.IsPostBack Then
            ' lblUsuario is the key for saved page variables and the user passed to link and
            ' unlink calls. It is set only on first load and kept across postbacks by the label's
            ' view state.
            Me.lblUsuario.Text = Me.User.Identity.Name
            Me.IniciaCamposGrid()
        End If
    End Sub
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Me.Reinicia()
    End Sub
    ''' <summary>
    ''' Same full refresh as the accept button; the filter takes effect because refreshGrid reads
    ''' txtBusqueda.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Me.Reinicia()
    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.refreshGrid(e.SortExpression)
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' The footer is bound after the data rows, so Items.Count here is the number of rows on
        ' the current page.
        If e.Item.ItemType = ListItemType.Footer Then
            e.Item.Cells(0).Text = "Registros: " + Me.DGDatos.Items.Count.ToString
        End If
    End Sub
    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        Me.refreshGrid1(e.SortExpression)
    End Sub
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        ' Same footer count for the linked grid.
        If e.Item.ItemType = ListItemType.Footer Then
            e.Item.Cells(0).Text = "Registros: " + Me.DGDatos1.Items.Count.ToString
        End If
    End Sub

    ''' <summary>
    ''' E-mails the document's origin that its reception is starting. It sends only when the
    ''' warehouse/company/income-type settings have EnviarAlerta "SI" and the origin has an e-mail
    ''' address; any lookup error ends quietly with no mail. The body is a Spanish section and an
    ''' English section separated by a rule, and both carry the same product table and total.
    ''' </summary>
    Private Sub MandarNotificacion(ByVal _IDDocumentoIngreso As String, _
                                  ByVal _IDBodega As Long)
        Dim _ConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim _DocumentoIngreso As New DocumentoIngreso_Class
        Dim _DetalleIngreso As New DetalleIngreso_Class
        Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim _RecepcionDocto As DataTable
        Dim _Origen As New Origen_Class
        Dim _Mensaje As String = Nothing
        Dim _Mensaje2 As String = Nothing
        Dim _Mensaje3 As String = Nothing
        Dim _Cont As Integer
        Dim _TotalUnidades As Double = 0

        _DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        _DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not _DocumentoIngreso.Err Then
            _ConfiguracionIngreso.IDBodega = _IDBodega
            _ConfiguracionIngreso.IDCompania = Me.Session.Item("Cia")
            _ConfiguracionIngreso.IDTipoIngreso = _DocumentoIngreso.IDTipoIngreso
            _ConfiguracionIngreso.SeleccionaProceso()
            If Not _ConfiguracionIngreso.Err Then
                If _ConfiguracionIngreso.EnviarAlerta = "SI" Then
                    _Origen.IDOrigen = _DocumentoIngreso.IDOrigen
                    _Origen.SeleccionaProceso()
                    If Not _Origen.Err Then
                        If _Origen.CorreoElectronico <> Nothing Then
                            _RecepcionDoctoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
                            ' The reception number is taken from the first row found for this
                            ' document.
                            _RecepcionDocto = _RecepcionDoctoIngreso.SeleccionaBuscaDocIngreso.Tables(0)

                            _Mensaje = "<h1>" & _Origen.Nombre & ",</h1><br>"
                            _Mensaje = _Mensaje & "Estimado cliente.<br>"
                            _Mensaje = _Mensaje & "Le informamos que ahora vamos a generar la recepción del documento <b>" & _IDDocumentoIngreso & "</b> que dice contener los siguientes productos:<br>"
                            _Mensaje += "No. De recepción: <b>" & _RecepcionDocto.Rows(0).Item("IDRecepcionTransporte") & "</b><br>"
                            _Mensaje = _Mensaje & "Documento de referencia: <b>" & _DocumentoIngreso.DocumentoReferencia & "</b><br>"
                            _Mensaje = _Mensaje & "Otro documento: <b>" & _DocumentoIngreso.DocumentoAlternativo & "</b><br><br>"
                            _Mensaje2 = "Dear customer.<br>"
                            _Mensaje2 = _Mensaje2 & "We inform you that right now we gonig to generate the physical reception to income document <b>" & _IDDocumentoIngreso & "</b> which contain the following goods:<br>"
                            _Mensaje2 += "Reception number: <b>" & _RecepcionDocto.Rows(0).Item("IDRecepcionTransporte") & "</b><br>"
                            _Mensaje2 = _Mensaje2 & "Reference number: <b>" & _DocumentoIngreso.DocumentoReferencia & "</b><br>"
                            _Mensaje2 = _Mensaje2 & "Another document: <b>" & _DocumentoIngreso.DocumentoAlternativo & "</b><br><br>"

                            _RecepcionDocto = Nothing
                            _DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
                            _RecepcionDocto = _DetalleIngreso.SeleccionaBusca.Tables(0)
                            ' With no detail rows, the table is omitted and the total stays 0.
                            If _RecepcionDocto.Rows.Count > 0 Then
                                _Mensaje3 = "<style>table tr:nth-child(2n) {background: #87CEEB;} table tr:nth-child(2n+1){	background: #ADD8E6;} table.header tr:not(:first-child):hover, table:not(.header) tr:hover { 	background:#E0FFFF; }</style>"
                                _Mensaje3 = _Mensaje3 & "<table border='1'><tr><th>Producto</th><th>Nombre</th><th>LoteProveedor</th><th>Cantidad</th><th>Cantidad Aduana</th><th>Estado</th></tr>"
                                For _Cont = 0 To _RecepcionDocto.Rows.Count - 1
                                    _Mensaje3 = _Mensaje3 & "<tr>"
                                    _Mensaje3 = _Mensaje3 & "<td>" & _RecepcionDocto.Rows(_Cont).Item("IDProducto") & "</td>"
                                    _Mensaje3 = _Mensaje3 & "<td>" & _RecepcionDocto.Rows(_Cont).Item("NombreProducto") & "</td>"
                                    _Mensaje3 = _Mensaje3 & "<td>" & _RecepcionDocto.Rows(_Cont).Item("LoteProveedor") & "</td>"
                                    ' The quantity shown is CantidadPedida, or CantidadImportada
                                    ' when the requested quantity is null. A null customs quantity
                                    ' shows as 0.
                                    _Mensaje3 = _Mensaje3 & "<td>" & IIf(IsDBNull(_RecepcionDocto.Rows(_Cont).Item("CantidadPedida")), _RecepcionDocto.Rows(_Cont).Item("CantidadImportada"), _RecepcionDocto.Rows(_Cont).Item("CantidadPedida")) & "</td>"
                                    _Mensaje3 = _Mensaje3 & "<td>" & IIf(IsDBNull(_RecepcionDocto.Rows(_Cont).Item("CantidadAduana")), "0", _RecepcionDocto.Rows(_Cont).Item("CantidadAduana")) & "</td>"
                                    _Mensaje3 = _Mensaje3 & "<td>" & _RecepcionDocto.Rows(_Cont).Item("EstadoCalidad") & "</td>"
                                    _Mensaje3 = _Mensaje3 & "</tr>"
                                    ' Uses the same choice of quantity as the Cantidad column, so
                                    ' the total matches the table. For example, a row with
                                    ' CantidadPedida 10 and a row with null CantidadPedida and
                                    ' CantidadImportada 5 give a total of 15.
                                    _TotalUnidades = _TotalUnidades + CDbl(IIf(IsDBNull(_RecepcionDocto.Rows(_Cont).Item("CantidadPedida")), _RecepcionDocto.Rows(_Cont).Item("CantidadImportada"), _RecepcionDocto.Rows(_Cont).Item("CantidadPedida")))
                                Next
                                _Mensaje3 = _Mensaje3 & "</table>"
                            End If

                            _Mensaje = _Mensaje & _Mensaje3
                            _Mensaje2 = _Mensaje2 & _Mensaje3
                            _Mensaje += "Total: " & _TotalUnidades.ToString & "<br><br>"
                            _Mensaje2 += "Total: " & _TotalUnidades.ToString & "<br><br>"
                            _Mensaje = _Mensaje & "En breve será confirmada su recepción después de hacer la validación correspondiente a los productos registrados por el almacén.<br>"
                            _Mensaje += "Fecha: " & Format(Now, "General Date") & "<br><br>"
                            _Mensaje2 += "After doing the corresponding validation to the registered goods by the warehouse your reception will be confirmed.<br>"
                            _Mensaje2 += "Date: " & Format(Now, "General Date") & "<br><br>"
                            _Mensaje = _Mensaje & "<font size='1'>Este correo es informativo, favor de no responder a esta dirección de correo, ya que no se encuentra habilitada para recibir mensajes.</font><br>"
                            _Mensaje2 = _Mensaje2 & "<font size='1'>This email is informative, please do not respond to this e-mail because it is not allowed to receive messages.</font>"

                            _Mensaje = _Mensaje & "<br><hr><br>" & _Mensaje2
                            ' One message per call, sent to the origin's address with the document
                            ' ID in the subject.
                            Common_Class.MandaNotificacion(_Origen.CorreoElectronico, "Documento " & _IDDocumentoIngreso & " Por Verificarse. By receive and verify", _Mensaje, "")
                        End If
                    End If
                End If
            End If
        End If

        _ConfiguracionIngreso = Nothing
        _DocumentoIngreso = Nothing
        _DetalleIngreso = Nothing
        _RecepcionDocto = Nothing
        _RecepcionDoctoIngreso = Nothing
        _Origen = Nothing
        _Mensaje = Nothing
        _Mensaje2 = Nothing
        _Mensaje3 = Nothing
    End Sub
    ''' <summary>
    ''' Links every checked pending document to the selected dock as one batch. RevisaAnden first
    ''' refreshes the dock's reception data. Each checked row is then checked with ValidaAndenPatio:
    ''' rows that fail are skipped and the batch goes on, while a failed link stops the loop. The
    ''' IDs of linked documents are collected in _PorNotificar.
    ''' </summary>
    Private Sub cmdAsocia_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAsocia.ServerClick
        Dim _Tope As Long
        Dim _Cont As Long
        Dim _Documento As String
        Dim _ChecknoComienzaDescarga As String
        Dim _FinTransaccion As String
        Dim _TransaccionDB As Object
        Dim _Ok As Boolean = True
        Dim _Algunodescheckeado As Boolean = False
        Dim _ExisteDoctoValido As Boolean = False
        Dim _IDRecepcionTransporte As String
        Dim _AplicaModuloPatiosDelDocumento As String
        Dim _sMensaje As String
        Dim _DocumentoAsociado As String
        Dim _PorNotificar As New System.Collections.ArrayList

        _Tope = Me.DGDatos.Items.Count()
        _IDRecepcionTransporte = Me.txtIDRecepcion.Text.Trim

        ' _ChecknoComienzaDescarga is passed as the start flag. It is "SI" only until the first
        ' successful link and "NO" afterwards, which also records that something was linked.
        _FinTransaccion = "NO"
        _ChecknoComienzaDescarga = "SI"
        ' Re-read because the reception on the dock may have changed since the page was rendered;
        ' the ID is read again below for the same reason.
        RevisaAnden()
        If Not _Err Then
            'Verifica si tiene algun REGISTRO que no comience la descarga el siguiente proceso no se debe ejecutar
            _IDRecepcionTransporte = Me.txtIDRecepcion.Text.Trim
            For _Cont = 0 To _Tope - 1
                ' The checkbox is the second control of the last cell. Cell 0 holds the document
                ' ID, and the third-to-last cell holds the document's patio flag ("SI"/"NO").
                If CType(CType(Me.DGDatos.Items(_Cont).Cells(Me.DGDatos.Columns.Count - 1), System.Web.UI.WebControls.TableCell).Controls(1), CheckBox).Checked = True Then
                    _Algunodescheckeado = True
                    _Documento = Me.DGDatos.Items(_Cont).Cells(0).Text
                    _AplicaModuloPatiosDelDocumento = CType(Me.DGDatos.Items(_Cont).Cells(Me.DGDatos.Columns.Count - 3), System.Web.UI.WebControls.TableCell).Text

                    _ExisteDoctoValido = Me.ValidaAndenPatio(_Documento, _AplicaModuloPatiosDelDocumento, _sMensaje)
                    If _ExisteDoctoValido Then
                        If AsociaDocumento(_Documento, _IDRecepcionTransporte, _ChecknoComienzaDescarga, _FinTransaccion, _TransaccionDB) Then
                            _ChecknoComienzaDescarga = "NO"
                            _FinTransaccion = "NO"
                            ' The supplier e-mail for each linked document goes out only after
                            ' the closing call below succeeds.
                            _DocumentoAsociado = _Documento
                            _PorNotificar.Add(_Documento)
                        Else
                            ' The failing call has already displayed its error. No closing call is
                            ' made, and nothing is e-mailed or refreshed.
                            _Ok = False
                            Exit For
                        End If
                    End If
                End If
            Next
            If _Algunodescheckeado Then
                ' The closing call repeats the last linked document with FinTransaccion "SI". It
                ' runs only when at least one document was linked and no association failed.
                If _ChecknoComienzaDescarga = "NO" Then
                    If _Ok Then
                        _FinTransaccion = "SI"
                        If Not AsociaDocumento(_DocumentoAsociado, _IDRecepcionTransporte, _ChecknoComienzaDescarga, _FinTransaccion, _TransaccionDB) Then _Ok = False

                        If _Ok Then
                            For Each _Documento In _PorNotificar
                                ' The warehouse text is converted implicitly to Long for
                                ' MandarNotificacion.
                                MandarNotificacion(_Documento, Me.txtIDBodega.Text.Trim)
                            Next
                            Me.Reinicia()
                        End If
                    End If
                End If
                ' _sMensaje and _ExisteDoctoValido are overwritten for each row, so this message
                ' appears only when the last checked row failed validation.
                If Not _ExisteDoctoValido Then
                    Common_Class.DisplayMsg(Me, "Asociación de documento", _sMensaje, False)
                End If
            Else
                Common_Class.DisplayMsg(Me, "Asociación de documento", "Seleccionar al menos un documento de ingreso", False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlinks every checked document of the linked grid as one batch, without validation and
    ''' without re-reading the dock. The first successful call carries start flag "SI", and a
    ''' failure stops the loop and skips the closing call. On success, the closing call repeats the
    ''' last checked document with end flag "SI", then the reception ID is cleared and the page
    ''' refreshed.
    ''' </summary>
    Private Sub cmdDesasocia_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDesasocia.ServerClick
        Dim _Tope As Long
        Dim _Cont As Long
        Dim _Documento As String
        Dim _InicioTransaccion As String
        Dim _FinTransaccion As String
        Dim _TransaccionDB As Object
        Dim _Ok As Boolean = True
        Dim _Algunodescheckeado As Boolean = False
        Dim _IDRecepcionTransporte As String

        _Tope = Me.DGDatos1.Items.Count()
        _IDRecepcionTransporte = Me.txtIDRecepcion.Text.Trim
        'Verifica si tiene algun REGISTRO que ya se confirmo, el siguiente proceso no se debe ejecutar
        _InicioTransaccion = "SI"
        _FinTransaccion = "NO"
        For _Cont = 0 To _Tope - 1
            ' Same layout as the pending grid: the checkbox is the second control of the last
            ' cell, and the document ID is in cell 0.
            If CType(CType(Me.DGDatos1.Items(_Cont).Cells(Me.DGDatos1.Columns.Count - 1), System.Web.UI.WebControls.TableCell).Controls(1), CheckBox).Checked = True Then
                _Algunodescheckeado = True
                _Documento = Me.DGDatos1.Items(_Cont).Cells(0).Text

                If DesasociaDocumento(_Documento, _IDRecepcionTransporte, _InicioTransaccion, _FinTransaccion, _TransaccionDB) Then
                    _InicioTransaccion = "NO"
                    _FinTransaccion = "NO"
                Else
                    _Ok = False
                    Exit For
                End If
            End If
        Next
        If _Algunodescheckeado Then
            If _Ok Then
                _InicioTransaccion = "NO"
                _FinTransaccion = "SI"
                If Not DesasociaDocumento(_Documento, _IDRecepcionTransporte, _InicioTransaccion, _FinTransaccion, _TransaccionDB) Then _Ok = False
                If _Ok Then
                    ' Reinicia refills this field through RevisaAnden if the dock still has a
                    ' reception.
                    Me.txtIDRecepcion.Text = Nothing
                    Me.Reinicia()
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, "Desasociación de documento", "Seleccionar al menos un documento de ingreso", False)
        End If
    End Sub
    ''' <summary>
    ''' Opens the report of documents on the dock's reception, passing the reception ID in the query
    ''' string. If no ID is held yet, it is looked up through Recepcion first, and a dock without a
    ''' reception shows the error instead of redirecting.
    ''' </summary>
    Private Sub cmdReporte_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.ServerClick
        If Me.txtIDRecepcion.Text = Nothing Then
            Me.Recepcion()
            If Not _Err Then
                Response.Redirect("/LORSANIX/Entradas/ent_ReporteDoctosEnAnden.aspx?IDRecepcion=" & Me.txtIDRecepcion.Text.Trim)
            Else
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        Else
            Response.Redirect("/LORSANIX/Entradas/ent_ReporteDoctosEnAnden.aspx?IDRecepcion=" & Me.txtIDRecepcion.Text.Trim)
        End If
    End Sub
End Class
