' Closes the picking of one outbound document by transfer. The page loads the document named in
' the query string and lists its transfer-picking lines in DGDatos. On cmdAceptar it builds a
' shipment around that document inside a single database transaction. RecorreSurtido drives that
' transaction: Embarque creates the header, DetalleEmbarque adds detail 1 at the chosen dock,
' AsignaEmbarque attaches the document, _DocumentoSalidaEnEmbarque stamps alternative numbers, and
' the transfer sets behind each grid row are adjusted and deleted. The export interface runs only
' after the commit, and cmdAceptar then resets the dock state through LiberaAnden. Most failures
' travel through the shared _Err and _ErrorStr fields rather than exceptions, and ids that the
' first load writes into text boxes feed the later postback.
Partial Public Class sld_CierreSurtidoPorTraspasoDetalle
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The numeric values are compared directly with the IDEstadoCarga read in ValidaEmbarque, so
    ''' they must keep matching the stored ids.
    ''' </summary>
    Private Enum EstadoCarga
        PorCargar = 1
        EnProceso = 2
        Cargado = 3
    End Enum

    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum

    ''' <summary>
    ''' These values double as stored state ids. DetalleEmbarque writes SurtidoCargandoListoCierre
    ''' (6) as the new detail's state, and ValidaEmbarque and FinalizaProceso compare against them.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
    End Enum

    ''' <summary>
    ''' Passed as the adjustment reason to AjustaConjuntoRemision in _AjustaSurtido, with
    ''' ClaseMotivoAjuste.Ajuste passed alongside as its class.
    ''' </summary>
    Private Enum MotivoAjuste
        AjustePorSurtido = -4
    End Enum

    Private Enum ClaseMotivoAjuste
        Ajuste = 1
    End Enum

    ''' <summary>
    ''' Shared error state for the save path. The private helpers set it, either directly or through
    ''' Err and ErrorStr, which wrap the same storage. RecorreSurtido and cmdAceptar read it
    ''' afterwards. A new page object is built for each request, so nothing carries over between
    ''' postbacks.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Property Err() As Boolean
        Get
            Return _Err
        End Get
        Set(ByVal Value As Boolean)
            _Err = Value
        End Set
    End Property

    Private Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
        Set(ByVal Value As String)
            _ErrorStr = Value
        End Set
    End Property

    ''' <summary>
    ''' The transaction object is late bound, so rollback is resolved at run time on whatever object
    ''' TipoTransaccionDB returned.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB As Object)

        TransaccionDB.rollback()

    End Sub

    ''' <summary>
    ''' Commits the transaction and decides the result only from TransaccionDB.Err in the Finally
    ''' block. When that flag is set, the transaction is rolled back and its message shown;
    ''' otherwise True is returned. An exception from commit is displayed by the Catch block but
    ''' does not by itself change the result.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB As Object) As Boolean

        Procesa = False
        Try
            TransaccionDB.commit()

        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message, False)

        Finally
            If TransaccionDB.Err Then
                Rollback(TransaccionDB)
                Common_Class.DisplayError(Me, TransaccionDB.ErrorStr, False)
            Else
                Procesa = True
            End If
        End Try

    End Function

    ''' <summary>
    ''' Makes a single export attempt with no error check. FinalizaProceso reaches this overload
    ''' because it passes an Integer detail id, while RecorreSurtido's Long id selects the retrying
    ''' overload further down.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim iInterfaz As New Interfaz_Class

        With iInterfaz
            .OpcionExportacionEmbarque = 2
            .InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, _IDEmbarque, _IDDetalleEmbarque)
        End With
    End Sub

    ''' <summary>
    ''' Reacts to a shipment state after a picking step. Most states only rebind the grid, and
    ''' Creado and Empacando do nothing. Cerrado also runs the single-attempt export and disables
    ''' cmdAceptar. Case 0 covers a state left at its default value. The message is shown in every
    ''' case.
    ''' </summary>
    Private Sub FinalizaProceso(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal iEstadoEmbarque As EstadoEmbarque, ByVal _Mensaje As String)
        Select Case iEstadoEmbarque
            Case 0
                refreshGrid()

            Case EstadoEmbarque.Creado

            Case EstadoEmbarque.Programado
                refreshGrid()


            Case EstadoEmbarque.Liberado
                refreshGrid()

            Case EstadoEmbarque.Surtiendo
                refreshGrid()

            Case EstadoEmbarque.Empacando

            Case EstadoEmbarque.SurtidoCargandoListoCierre
                refreshGrid()

            Case EstadoEmbarque.Cerrado
                Interfaz(_IDEmbarque, _IDDetalleEmbarque)
                cmdAceptar.Disabled = True
                refreshGrid()

        End Select
        Common_Class.DisplayMsg(Me, "Surtido Producto Seleccionado", _Mensaje, False)
    End Sub

    ''' <summary>
    ''' Returns True when the shipment detail needs no truck loading (CargaCamion is "NO"), or when
    ''' it is in SurtidoCargandoListoCierre with load state Cargado. Any other combination returns
    ''' False with a ready-to-load message in _Mensaje. A lookup error is displayed and leaves
    ''' _Mensaje unchanged.
    ''' </summary>
    Private Function ValidaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _Mensaje As String) As Boolean
        Dim dDetalleEmbarque As New DetalleEmbarque_Class
        Dim bRegresa As Boolean = False

        With dDetalleEmbarque
            .IDEmbarque = _IDEmbarque
            .IDDetalleEmbarque = _IDDetalleEmbarque
            .SeleccionaProceso()
            If Not .Err Then
                If .CargaCamion = "NO" Then
                    bRegresa = True
                Else
                    If .IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre Then
                        If .IDEstadoCarga = EstadoCarga.Cargado Then
                            bRegresa = True
                        Else
                            _Mensaje = "Surtido del embarque " & _IDEmbarque & " completado con exito listo para cargarse"
                        End If
                    Else
                        _Mensaje = "Surtido del embarque " & _IDEmbarque & " completado con exito listo para cargarse"
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        dDetalleEmbarque = Nothing
        ValidaEmbarque = bRegresa
    End Function

    ''' <summary>
    ''' Attaches the document in txtDocto to the given shipment detail through the caller's
    ''' transaction. On failure the helper's message is copied into ErrorStr for cmdAceptar to
    ''' display.
    ''' </summary>
    Private Function AsignaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _TransaccionDB As Object) As Boolean
        Dim dSalida As New Salida_Class(Salida_Class.TipoConstructor.AsignaEmbarque)
        Dim sDocto As String = txtDocto.Text.Trim
        Dim bRegresa As Boolean = False

        dSalida.AsignaEmbarqueUnPaso(sDocto, _IDEmbarque, _IDDetalleEmbarque, "NO", "NO", _TransaccionDB)
        If dSalida.Err Then
            ErrorStr = dSalida.ErrorStr
            bRegresa = False
        Else
            bRegresa = True
        End If
        dSalida = Nothing
        AsignaEmbarque = bRegresa
    End Function

    ''' <summary>
    ''' Adds the shipment detail inside the caller's transaction. Warehouse and company ids are
    ''' converted implicitly from the text boxes, so non-numeric text raises a conversion error
    ''' here. The observation is the destination id, a space and the name from
    ''' Destino_Class.readIndex, followed directly by the observation text passed through
    ''' BuscaEliminaCadena with a single quote. Notes 1 and 2 go through the same call.
    ''' </summary>
    Private Function DetalleEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _TransaccionDB As Object, ByRef _ConexionDB As Object) As Boolean
        Dim dSalida As New Salida_Class(Salida_Class.TipoConstructor.DetalleEmbarque)
        Dim iIDTipoDetalleEmbarque As Integer = 3
        Dim lIDBodega As Long = txtBodegaID.Text.Trim
        Dim lIDCompania As Long = txtCompaniaID.Text.Trim
        Dim iIDTipoSalida As Integer = 7


        Dim IDAreaDestino As String = txtIDDestino.Text.Trim
        Dim Observacion As String = IDAreaDestino & " " & Destino_Class.readIndex(IDAreaDestino) & BuscaEliminaCadena("'", txtObs.Text.Trim)
        Dim Nota1 As String = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        Dim Nota2 As String = BuscaEliminaCadena("'", txtNota2.Text.Trim)

        Dim lIDAnden As Long
        Dim bRegresa As Boolean
        ' The new detail starts in SurtidoCargandoListoCierre, the state ValidaEmbarque requires
        ' before it accepts a loaded truck.
        Dim lIDEstadoEmbarque As Long = EstadoEmbarque.SurtidoCargandoListoCierre
        Dim lIDTipoCarga As Long = 3
        ' Visual Basic treats Nothing as an empty string when comparing strings, so a blank dock
        ' box takes the Else branch and the detail is never created.
        If txtAndenID.Text <> Nothing Then
            lIDAnden = txtAndenID.Text.Trim
            dSalida.CreaDetalleEmbarqueRXC(_IDEmbarque, iIDTipoDetalleEmbarque, _IDDetalleEmbarque, lIDBodega, lIDCompania, "NO", "NO", _TransaccionDB, _ConexionDB, iIDTipoSalida, 0, lIDAnden, 0, lIDEstadoEmbarque, lIDTipoCarga, Nothing, Nothing, "NO", "NO", Observacion, Nota1, Nota2)
            If dSalida.Err Then
                ErrorStr = dSalida.ErrorStr
                bRegresa = False
            Else
                bRegresa = True
            End If
        Else
            bRegresa = False
            ErrorStr = "Falta el anden de salida."
        End If

        dSalida = Nothing
        DetalleEmbarque = bRegresa
    End Function

    ''' <summary>
    ''' Creates the shipment header inside the caller's transaction. _IDEmbarque is handed by
    ''' reference to CreaEmbarque, and the callers afterwards use it as the new shipment's id. The
    ''' observation is built the same way as in DetalleEmbarque, and failures leave their message in
    ''' ErrorStr.
    ''' </summary>
    Private Function Embarque(ByRef _ConexionDB As Object, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String) As Boolean
        Dim dSalida As New Salida_Class(Salida_Class.TipoConstructor.Embarque)
        Dim lIDBodega As Long = txtBodegaID.Text.Trim
        Dim lIDCompania As Long = txtCompaniaID.Text.Trim
        Dim iIDTipoSalida As Integer = 3
        Dim IDAreaDestino As String = txtIDDestino.Text.Trim

        Dim Observacion As String = IDAreaDestino & " " & Destino_Class.readIndex(IDAreaDestino) & BuscaEliminaCadena("'", txtObs.Text.Trim)

        dSalida.CreaEmbarque(lIDBodega, lIDCompania, iIDTipoSalida, "NO", "NO", _TransaccionDB, _IDEmbarque, _ConexionDB, Nothing, Nothing, Observacion, Nothing, Nothing)
        If dSalida.Err Then
            Embarque = False
            ErrorStr = dSalida.ErrorStr
        Else
            Embarque = True
        End If
        dSalida = Nothing
    End Function

    ''' <summary>
    ''' Applies an AjusteACero adjustment to one transfer set for the given document line, inside
    ''' the caller's transaction, and records the outcome in Err and ErrorStr. When the adjustment
    ''' fails, the set is handed to RechazaConjuntoParaAjuste on a fresh Ajuste_Class without the
    ''' transaction objects. Any error or exception from that call is appended after " // ", so the
    ''' final message carries both causes.
    ''' </summary>
    Private Function _AjustaSurtido(ByVal _idUsuario As String, ByVal _idRol As Integer, _
                                    ByVal _idEmbarque As String, _
                                    ByVal _idDocumentoSalida As String, ByVal _idDetalleSalida As Long, _
                                    ByVal _idSubDetalleSalida As Long, _
                                    ByVal _idConjunto As String, _
                                    ByVal _CantidadConjunto As Double, _
                                    ByRef oTransaccionDB As Object, _
                                    ByRef oConexionDB As Object) As Boolean
        Dim ajuste As New Ajuste_Class
        ' The reason text passed with the adjustment names both the document and the shipment.
        Dim MotArrastre As String = "Ajuste por surtido del documento de salida: " & _idDocumentoSalida & " en el embarque: " & _idEmbarque

        ajuste.AjustaConjuntoRemision(_idConjunto, _idUsuario, MotivoAjuste.AjustePorSurtido, ClaseMotivoAjuste.Ajuste, Ajuste_Class.TipoDeAjuste.AjusteACero, _CantidadConjunto, _idRol, MotArrastre, oTransaccionDB, oConexionDB, _idDocumentoSalida, _idDetalleSalida, _idSubDetalleSalida)
        If Not ajuste.Err Then
            Err = False
            ErrorStr = Nothing
            _AjustaSurtido = True
        Else
            Err = True
            ErrorStr = "(_AjustaSurtido) " & ajuste.ErrorStr
            _AjustaSurtido = False

            Try
                ajuste = New Ajuste_Class
                ajuste.RechazaConjuntoParaAjuste(_idConjunto, _idUsuario)
                If ajuste.Err Then
                    ErrorStr &= " // " & ajuste.ErrorStr
                End If

            Catch ex As Exception
                ErrorStr &= " // " & ex.ToString

            End Try
        End If
        ajuste = Nothing
    End Function

    ''' <summary>
    ''' Draws the next alternative-document number for the warehouse and company. On success, Mid
    ''' keeps the value from its tenth character on and drops the first nine, so a generated
    ''' "ABCDEFGHI0042" would become "0042". On failure the raw value is left in
    ''' _DocumentoAlternativo and the error goes into _Err and _ErrorStr, which the caller checks.
    ''' </summary>
    Private Sub _SecuenciaDocumentoAlternativo(ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByRef _DocumentoAlternativo As String)
        Dim DT As New Secuencia_Class(Secuencia_Class.Entidad.SecDoctoSalidaAlternativo)

        DT.IDBodega = _IDBodega
        DT.IDCompania = _IDCompania
        _DocumentoAlternativo = DT.GeneraSecuencia

        If Not DT.Err Then
            _Err = False
            _ErrorStr = Nothing
            _DocumentoAlternativo = Mid(_DocumentoAlternativo, 10)
        Else
            _Err = DT.Err
            _ErrorStr = DT.ErrorStr
        End If
        DT = Nothing
    End Sub

    ''' <summary>
    ''' Gives one outbound document a new alternative number and writes it to the document header
    ''' and then to its lines for this shipment detail. It then runs the CargaRemisionCamion update
    ''' on the same line object. All three updates use the transaction's command, and the first
    ''' failure stops the chain with its message in _Err and _ErrorStr. If the sequence fails,
    ''' nothing is written and the sequence error stays in place.
    ''' </summary>
    Private Sub _ModificaDocumentoAlternativo(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal _IDDocumentoSalida As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByRef oTransaccionDB As Object)
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim DetalleSalida As New DetalleSalida_Class
        Dim DocumentoAlternativo As String

        _SecuenciaDocumentoAlternativo(_IDBodega, _IDCompania, DocumentoAlternativo)
        If Not _Err Then
            'Modifica documento salida
            DocumentoSalida.Comando = oTransaccionDB.cmd
            DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
            DocumentoSalida.DocumentoAlternativo = DocumentoAlternativo
            DocumentoSalida.Modifica(DocumentoSalida_Class.TipoModificacion.DocumentoAlternativo)
            If Not DocumentoSalida.Err Then
                'Modifica detallesalida
                DetalleSalida.Comando = oTransaccionDB.cmd
                DetalleSalida.IDEmbarque = _IDEmbarque
                DetalleSalida.IDDetalleEmbarque = _IDDetalleEmbarque
                DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
                DetalleSalida.DocumentoAlternativo = DocumentoAlternativo
                DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.DocumentoAlternativo)
                If Not DetalleSalida.Err Then
                    DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.CargaRemisionCamion)
                    If Not DetalleSalida.Err Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = DetalleSalida.Err
                        _ErrorStr = DetalleSalida.ErrorStr
                    End If
                Else
                    _Err = DetalleSalida.Err
                    _ErrorStr = DetalleSalida.ErrorStr
                End If
            Else
                _Err = DocumentoSalida.Err
                _ErrorStr = DocumentoSalida.ErrorStr
            End If
        End If
        DetalleSalida = Nothing
        DocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Walks the documents returned by the SeleccionaDocumentosAlMenosCerrado query for this
    ''' shipment detail. Each one whose CuentaPorCantidadSurtidaCargada count is above zero is
    ''' renumbered through _ModificaDocumentoAlternativo. The first failure ends the loop with its
    ''' message in _Err and _ErrorStr, and an empty result is itself an error. RecorreSurtido reads
    ''' _Err through Err right after this call.
    ''' </summary>
    Private Sub _DocumentoSalidaEnEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef oTransaccionDB As Object)
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim DetalleSalida As New DetalleSalida_Class
        Dim dtDocumentoSalida As DataTable
        Dim ds As DataSet
        Dim Cantidad As Double
        Dim Renglon As Integer = 0

        DocumentoSalida.Comando = oTransaccionDB.cmd
        DocumentoSalida.IDEmbarque = _IDEmbarque
        DocumentoSalida.IDDetalleEmbarque = _IDDetalleEmbarque
        ds = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosAlMenosCerrado)
        If Not DocumentoSalida.Err Then
            dtDocumentoSalida = ds.Tables(0)
            If dtDocumentoSalida.Rows.Count > 0 Then
                ' Renglon advances with the For Each, so dtDocumentoSalida.Rows(Renglon) is the
                ' same row as dtRow on each pass.
                For Each dtRow As DataRow In dtDocumentoSalida.Rows
                    Dim IDDocumentoSalida As String = dtDocumentoSalida.Rows(Renglon)("IDDocumentoSalida")
                    Dim IDBodega As Long = dtDocumentoSalida.Rows(Renglon)("IDBodega")
                    Dim IDCompania As Long = dtDocumentoSalida.Rows(Renglon)("IDCompania")

                    DetalleSalida.Comando = oTransaccionDB.cmd
                    DetalleSalida.IDDocumentoSalida = IDDocumentoSalida
                    Cantidad = DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorCantidadSurtidaCargada)
                    If Not DetalleSalida.Err Then
                        ' Documents with no picked-and-loaded quantity are skipped and keep
                        ' whatever alternative number they had.
                        If Cantidad > 0 Then
                            _ModificaDocumentoAlternativo(_IDEmbarque, _IDDetalleEmbarque, IDDocumentoSalida, IDBodega, IDCompania, oTransaccionDB)
                            If _Err Then Exit For
                        End If
                    Else
                        _Err = DetalleSalida.Err
                        _ErrorStr = DetalleSalida.ErrorStr
                        Exit For
                    End If
                    Renglon = Renglon + 1
                Next
            Else
                _Err = True
                ' The message names detail 1 because RecorreSurtido calls this with detail 1.
                _ErrorStr = "Falta información en la entidad DocumentoSalida para el IDEmbarque " & _IDEmbarque & " DetalleEmbarque 1"
            End If
        Else
            _Err = DocumentoSalida.Err
            _ErrorStr = DocumentoSalida.ErrorStr
        End If
        DocumentoSalida = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dtDocumentoSalida Is Nothing Then
            dtDocumentoSalida.Dispose()
            dtDocumentoSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Performs the whole close as one transaction and returns True only if it committed. Stage one
    ''' chains Embarque, DetalleEmbarque (detail 1), AsignaEmbarque and _DocumentoSalidaEnEmbarque,
    ''' stopping at the first False. Stage two adjusts and deletes the transfer sets behind each
    ''' grid row. Stage three clears the document's dock assignment, commits through Procesa and
    ''' runs the retrying export. A False stage rolls back. _idEmbarque is passed by reference
    ''' through Embarque and is later used by cmdAceptar.
    ''' </summary>
    Private Function RecorreSurtido(ByRef _idEmbarque As String) As Boolean
        Dim dDetalleConjuntoTraspaso As New DetalleConjuntoTraspaso_Class
        Dim IDRenglon As Long
        ' The loop below runs over the items currently held in DGDatos.Items and reads their keys
        ' from the cells' text.
        Dim TotalRenglones As Long = DGDatos.Items.Count
        Dim lIDDetalleEmbarque As Long

        Dim sUsuario As String
        Dim lRol As Long

        Dim _idDocumentoSalida As String = txtDocto.Text.Trim

        Dim IDDetalleSalida As Integer
        Dim IDSubDetalleSalida As Integer
        Dim IDConjunto As String
        Dim Cantidad As Object

        Dim bRegresa As Boolean
        Dim dsSurtidoTraspaso As DataSet
        Dim DS As New DocumentoSalida_Class

        ' Every helper below shares these transaction and connection objects, either by reference
        ' or through their cmd property. bTransaccionAbierta tells the Catch block whether a
        ' rollback is still owed.
        Dim oTransaccionDB As Object = TipoTransaccionDB("strConnSQL")
        Dim oConexionDB As Object = TipoConexionDB()
        Dim bTransaccionAbierta As Boolean = True

        Try
        bRegresa = False
        If Embarque(oConexionDB, oTransaccionDB, _idEmbarque) Then
            lIDDetalleEmbarque = 1
            If DetalleEmbarque(_idEmbarque, lIDDetalleEmbarque, oTransaccionDB, oConexionDB) Then
                If AsignaEmbarque(_idEmbarque, lIDDetalleEmbarque, oTransaccionDB) Then
                    _DocumentoSalidaEnEmbarque(_idEmbarque, lIDDetalleEmbarque, oTransaccionDB)

                    If Not Err Then
                        bRegresa = True
                    Else
                        bRegresa = False
                    End If
                End If
            End If
        End If

        If bRegresa Then
            sUsuario = User.Identity.Name
            lRol = Session("Rol")
            ' Example: if the first of three grid rows has two transfer sets, that row makes two
            ' _AjustaSurtido calls, each followed by deleting that set's DetalleConjuntoTraspaso
            ' record. A failure in either call exits both loops with bRegresa False.
            For IDRenglon = 0 To TotalRenglones - 1
                ' Cells 0 and 1 must hold the detail and sub-detail ids as numeric text. Any other
                ' content makes the implicit Integer conversion throw, which the Catch below turns
                ' into a rollback and rethrow.
                IDDetalleSalida = DGDatos.Items.Item(IDRenglon).Cells(0).Text
                IDSubDetalleSalida = DGDatos.Items.Item(IDRenglon).Cells(1).Text

                dDetalleConjuntoTraspaso.Comando = oTransaccionDB.cmd
                dDetalleConjuntoTraspaso.IDCompania = txtCompaniaID.Text.Trim
                dDetalleConjuntoTraspaso.IDBodega = txtBodegaID.Text.Trim
                dDetalleConjuntoTraspaso.IDDocumentoSalida = _idDocumentoSalida
                dDetalleConjuntoTraspaso.IDDetalleSalida = IDDetalleSalida
                dDetalleConjuntoTraspaso.IDSubDetalleSalida = IDSubDetalleSalida
                dsSurtidoTraspaso = dDetalleConjuntoTraspaso.Selecciona(DetalleConjuntoTraspaso_Class.OpcionConsulta.PorDocumentoDetalleSubDetalle)
                If Not dDetalleConjuntoTraspaso.Err Then
                    ' A grid row with no transfer sets is treated as an inventory inconsistency
                    ' and aborts the whole close.
                    If dsSurtidoTraspaso.Tables(0).Rows.Count > 0 Then
                        For Each drSurtidoTraspaso As DataRow In dsSurtidoTraspaso.Tables(0).Rows
                            IDConjunto = drSurtidoTraspaso("IDConjunto")
                            Cantidad = drSurtidoTraspaso("Cantidad")

                            bRegresa = _AjustaSurtido(sUsuario, lRol, _idEmbarque, _idDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDConjunto, Cantidad, oTransaccionDB, oConexionDB)
                            If bRegresa Then
                                ' IDConjunto is set on the shared query object so Elimina targets
                                ' this set; the object's other keys still hold the current row's
                                ' values.
                                dDetalleConjuntoTraspaso.IDConjunto = IDConjunto
                                dDetalleConjuntoTraspaso.Elimina()
                                If Not dDetalleConjuntoTraspaso.Err Then
                                    bRegresa = True
                                Else
                                    bRegresa = False
                                    ErrorStr = dDetalleConjuntoTraspaso.ErrorStr
                                    Exit For
                                End If
                            Else
                                bRegresa = False
                                Exit For
                            End If

                        Next
                    Else
                        ErrorStr = "Se encontro una inconsistencia en el inventario de trsapasos; verifiquelo con su supervisor."
                        bRegresa = False
                    End If
                Else
                    ErrorStr = dDetalleConjuntoTraspaso.ErrorStr
                    bRegresa = False
                End If
                ' Stops at the first failed row so no later row is adjusted after an error; the
                ' rollback below undoes the earlier rows.
                If Not bRegresa Then Exit For
            Next
        End If

        If bRegresa Then
            DS.Comando = oTransaccionDB.cmd
            ' The warehouse and document ids are read back from the transfer object, which still
            ' carries the values set during the last grid row.
            DS.IDBodega = dDetalleConjuntoTraspaso.IDBodega
            DS.IDDocumentoSalida = dDetalleConjuntoTraspaso.IDDocumentoSalida
            DS.EliminAndenDocto()
            If Not DS.Err Then
                _Err = DS.Err
                _ErrorStr = DS.ErrorStr

                ' Cleared before Procesa because Procesa rolls back on its own when the Err flag
                ' is set, so the Catch block must not roll back a second time.
                bTransaccionAbierta = False
                If Procesa(oTransaccionDB) Then
                    ' The export runs after the commit and its outcome is not reported back, so
                    ' RecorreSurtido still returns True when the export gives up.
                    Interfaz(_idEmbarque, lIDDetalleEmbarque)
                Else
                    bRegresa = False
                End If

                DS = Nothing
            Else
                Rollback(oTransaccionDB)
                bRegresa = False
                ErrorStr = DS.ErrorStr

            End If
        Else
            Rollback(oTransaccionDB)
        End If
        Catch
            ' Rolls back only while the transaction is still open, then rethrows so the exception
            ' reaches the page.
            If bTransaccionAbierta Then Rollback(oTransaccionDB)
            Throw
        Finally
            ' Runs on every path: after a commit, after a rollback and after a rethrow.
            oConexionDB.Close()
            oConexionDB.Dispose()
        End Try

        dDetalleConjuntoTraspaso = Nothing
        ' dsSurtidoTraspaso holds only the last row's query result, because each iteration
        ' replaced the earlier one.
        If Not dsSurtidoTraspaso Is Nothing Then
            dsSurtidoTraspaso.Dispose()
            dsSurtidoTraspaso = Nothing
        End If

        RecorreSurtido = bRegresa
    End Function

    ''' <summary>
    ''' Retries the export only when the first failure's error text contains one of three transient
    ''' phrases (busy system, deadlock, timeout), pausing two seconds before each retry. Worked
    ''' case: if every attempt fails with a deadlock message, the export is called 1 + 5 = 6 times
    ''' with about ten seconds of sleep. Any other error, or a success, ends the loop at once, and
    ''' the final state is not returned to the caller.
    ''' </summary>
    Private Sub Interfaz(ByVal _IdEmbarque As String, ByVal _idDetalleEmbarque As Long)
        Dim oInterfazClass As New Interfaz_Class
        Dim contador As Integer = 0

        oInterfazClass.OpcionExportacionEmbarque = 2
        oInterfazClass.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, _IdEmbarque, _idDetalleEmbarque)
        If oInterfazClass.Err Then
            ' contador counts only the retries actually attempted, so at most five follow the
            ' first call.
            While contador < 5
                If InStr(oInterfazClass.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 _
                Or InStr(oInterfazClass.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 _
                Or InStr(oInterfazClass.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                    System.Threading.Thread.Sleep(2000)
                    oInterfazClass.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, _IdEmbarque, _idDetalleEmbarque)
                    If Not oInterfazClass.Err Then Exit While
                    contador += 1
                Else
                    Exit While
                End If
            End While
        End If
        oInterfazClass = Nothing
    End Sub

    ''' <summary>
    ''' Persists the document, warehouse and dock ids, keyed by the user label and this page's path
    ''' plus a suffix, so each user keeps separate values per page. Err is checked once, after all
    ''' three writes.
    ''' </summary>
    Private Sub EscribeValores()
        Dim dVariablesPC As New VariablesPC_Class


        dVariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoSalida", txtDocto.Text)
        dVariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtBodegaID.Text)
        dVariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDAnden", txtAndenID.Text)

        If dVariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Binds DGDatos to the transfer-picking lines of the document in txtDocto, using the sort
    ''' fields the caller already set on _DetalleSalida.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleSalida As DetalleSalida_Class)
        Dim DsDetalleSalida As DataSet

        With _DetalleSalida
            .IDDocumentoSalida = Trim(txtDocto.Text)
            DsDetalleSalida = .Selecciona(DetalleSalida_Class.TipoConsulta.DetallesSurtidoPorTraspaso)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = DsDetalleSalida
                ' A DataGrid throws when CurrentPageIndex is past the last page of the new data,
                ' for example page 3 selected while only 2 pages remain. The retry binds from page
                ' 0.
                Try
                    DGDatos.DataBind()

                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()

                Finally
                    ' Runs even if the retry throws. With rows, the page values are saved; with
                    ' none, the grid is bound to Nothing so it shows no stale rows.
                    If DGDatos.Items.Count > 0 Then
                        EscribeValores()
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If

                End Try
            End If
            If Not DsDetalleSalida Is Nothing Then
                DsDetalleSalida.Dispose()
                DsDetalleSalida = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' The default order is document, detail and sub-detail, ascending. A sort chosen earlier and
    ''' kept in ViewState takes precedence, so paging keeps the user's order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dDetalleSalida As New DetalleSalida_Class

        With dDetalleSalida
            .CampoOrdena = "IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida"
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            Call Grid(dDetalleSalida)
        End With
        dDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Handles a column sort: three known fields are qualified with the DS alias, and any other
    ''' expression is used as is. lblSort remembers the last column. A first click on IDProducto
    ''' sorts ASC and stores the name; a second click matches it, sorts DESC and clears lblSort, so
    ''' a third click goes back to ASC. The order is saved to ViewState for the parameterless
    ''' refreshGrid.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dDetalleSalida As New DetalleSalida_Class

        With dDetalleSalida
            Select Case _CampoOrdena
                Case "IDDetalleSalida"
                    .CampoOrdena = "DS.IDDetalleSalida"
                Case "IDSubdetalleSalida"
                    .CampoOrdena = "DS.IDSubdetalleSalida"
                Case "IDProducto"
                    .CampoOrdena = "DS.IDProducto"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            Grid(dDetalleSalida)
        End With
        dDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Copies a configured default into the matching text box. A default whose text is the literal
    ''' "NULL" first lands in the box and is then cleared by the second IIf, so the box ends empty.
    ''' Any other default, such as "abc", stays as written.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtObs.Text = "NULL" Then
                    txtObs.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtNota1.Text = "NULL" Then
                    txtNota1.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtNota2.Text = "NULL" Then
                    txtNota2.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Switches one configured field between editable and read-only. Fields other than Observacion,
    ''' Nota1 and Nota2 are ignored.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bEditable As Boolean)
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                If bEditable Then
                    Common_Class.Editable(txtObs)
                Else
                    Common_Class.NoEditable(txtObs)
                End If
            Case "Nota1"
                If bEditable Then
                    Common_Class.Editable(txtNota1)
                Else
                    Common_Class.NoEditable(txtNota1)
                End If
            Case "Nota2"
                If bEditable Then
                    Common_Class.Editable(txtNota2)
                Else
                    Common_Class.NoEditable(txtNota2)
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides the label and text box of one configured field together. Unknown field names
    ''' are ignored.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bVisible As Boolean)
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible
            Case "Nota1"
                lblNota1.Visible = bVisible
                txtNota1.Visible = bVisible
            Case "Nota2"
                lblNota2.Visible = bVisible
                txtNota2.Visible = bVisible
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Applies per-field configuration for DetalleSalida rows of this warehouse, the session
    ''' company and the exit type. A row with Visible "SI" shows its field, makes it read-only only
    ''' when Editable is "NO", and fills its default when one exists. Any other Visible value hides
    ''' the field. It needs txtBodegaID and txtTipoSalidaID already filled by InicializaForma.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim dConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim Renglon As Integer = 0

        With dConfiguracionDocumentoSalida
            .IDBodega = txtBodegaID.Text
            .IDCompania = Session("Cia")
            .IDTipoSalida = txtTipoSalidaID.Text
            .Entidad = "DetalleSalida"
            ds = .SeleccionaBuscaGeneral()
            If Not .Err Then
                dt = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    For Each dtRow As DataRow In dt.Rows
                        .Campo = dt.Rows(Renglon)("Campo")
                        .Visible = dt.Rows(Renglon)("Visible")
                        .Editable = dt.Rows(Renglon)("Editable")
                        .Modificable = dt.Rows(Renglon)("Modificable")
                        ' Null defaults become Nothing so the <> Nothing test below skips them. An
                        ' empty-string default is skipped too, because Visual Basic compares
                        ' Nothing and "" as equal.
                        .ValorDefault = IIf(dt.Rows(Renglon).IsNull("ValorDefault"), Nothing, dt.Rows(Renglon)("ValorDefault"))
                        If .Visible = "SI" Then
                            VisibleCamposGrid(dConfiguracionDocumentoSalida, True)
                            If .Editable = "NO" Then
                                EditableCamposGrid(dConfiguracionDocumentoSalida, False)
                            Else
                                EditableCamposGrid(dConfiguracionDocumentoSalida, True)
                            End If
                            If .ValorDefault <> Nothing Then
                                ValorCamposGrid(dConfiguracionDocumentoSalida)
                            End If
                        Else
                            VisibleCamposGrid(dConfiguracionDocumentoSalida, False)
                        End If
                        Renglon = Renglon + 1
                    Next
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        dConfiguracionDocumentoSalida = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A nonzero result of the AndenLibreParaCarga count is used as the dock id, and the dock's
    ''' name is looked up. A zero result leaves the dock boxes untouched.
    ''' </summary>
    Private Sub ObtieneAnden()
        Dim dAnden As New Anden_Class
        Dim lAnden As Long

        dAnden.IDBodega = txtBodegaID.Text
        dAnden.IDCompania = txtCompaniaID.Text
        lAnden = dAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.AndenLibreParaCarga)
        If dAnden.Err Then
            Common_Class.DisplayError(Me, dAnden.ErrorStr, False)
        Else
            If lAnden <> 0 Then
                txtAndenID.Text = lAnden
                txtAndenDesc.Text = Anden_Class.readIndex(CLng(txtBodegaID.Text), CLng(txtAndenID.Text))
            End If
        End If
        dAnden = Nothing
    End Sub

    ''' <summary>
    ''' Fills the dock boxes from the first row of the AndenRemision query. A null dock becomes "0",
    ''' which is not empty text, so DetalleEmbarque's missing-dock check does not reject it. A null
    ''' name leaves the description empty. No row, or a query error, leaves both boxes unchanged.
    ''' </summary>
    Private Sub ObtieneValores(ByVal IdDocumentoSalida As String)
        Dim dDocumentoSalida As New DocumentoSalida_Class
        Dim dsDoctoSalida As DataSet
        Dim dtDoctoSalida As DataTable

        dDocumentoSalida.IDDocumentoSalida = IdDocumentoSalida
        dsDoctoSalida = dDocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.AndenRemision)
        If Not dDocumentoSalida.Err Then
            dtDoctoSalida = dsDoctoSalida.Tables(0)
            If dtDoctoSalida.Rows.Count > 0 Then
                txtAndenID.Text = IIf(dtDoctoSalida.Rows(0).IsNull("IdAnden"), 0, dtDoctoSalida.Rows(0)("IdAnden"))
                txtAndenDesc.Text = IIf(dtDoctoSalida.Rows(0).IsNull("Nombre"), Nothing, dtDoctoSalida.Rows(0)("Nombre"))
            End If
        End If
        If Not dsDoctoSalida Is Nothing Then
            dsDoctoSalida.Dispose()
            dsDoctoSalida = Nothing
        End If
        If Not dtDoctoSalida Is Nothing Then
            dtDoctoSalida.Dispose()
            dtDoctoSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The query string must carry IDDocumentoSalida; without it, Get returns Nothing and Trim
    ''' throws. Dock data is loaded first, then the document's warehouse, company, exit type and
    ''' destination go into the text boxes that later steps read.
    ''' </summary>
    Private Sub InicializaForma()
        Dim dDocumentoSalida As New DocumentoSalida_Class

        txtDocto.Text = Page.Request.QueryString.Get("IDDocumentoSalida").Trim
        dDocumentoSalida.IDDocumentoSalida = txtDocto.Text.Trim
        ObtieneValores(txtDocto.Text.Trim)

        dDocumentoSalida.SeleccionaProceso()
        If dDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, dDocumentoSalida.ErrorStr, False)
        Else
            txtBodegaID.Text = dDocumentoSalida.IDBodega
            txtNombreBodega.Text = dDocumentoSalida.NombreBodega
            txtCompaniaID.Text = dDocumentoSalida.IDCompania
            txtCompaniaDesc.Text = dDocumentoSalida.NombreCompania
            txtTipoSalidaID.Text = dDocumentoSalida.IDTipoSalida
            txtNombreTipoSalida.Text = dDocumentoSalida.NombreTipoSalida
            txtIDDestino.Text = dDocumentoSalida.IDDestino
            txtNombreDestino.Text = dDocumentoSalida.NombreDestino
        End If
        dDocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' On a postback the cookie is removed through Seguridad before the check. A failed Valida
    ''' redirects, and Redirect without a second argument ends the response, so the page goes no
    ''' further.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then Seguridad.EliminaCookie(Page)
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 56) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Sets the dock's IDEstadoAnden to 1 through Modifica and shows any error. cmdAceptar calls it
    ''' only after RecorreSurtido has returned True, and passes no transaction object.
    ''' </summary>
    Private Function LiberaAnden(ByVal _IDBodega As Integer, ByVal _IDAnden As Integer) As Boolean
        Dim dAnden As New Anden_Class
        Dim bRegresa As Boolean

        With dAnden
            .IDBodega = _IDBodega
            .IDAnden = _IDAnden
            .IDEstadoAnden = 1
            .Modifica(Anden_Class.TipoModificacion.EstadoAnden)
            If .Err Then
                bRegresa = False
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                bRegresa = True
            End If
        End With
        dAnden = Nothing
        LiberaAnden = bRegresa
    End Function

    ''' <summary>
    ''' Permissions are checked on every request. On the first load InicializaForma runs before
    ''' IniciaCamposGrid and refreshGrid, because both read ids from the text boxes it fills.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The license label shows the decrypted first value of the LicContrato application
            ' setting.
            lblLicencia.Text = StringCrypto.DecryptString(System.Configuration.ConfigurationSettings.AppSettings.GetValues("LicContrato").GetValue(0))
            InicializaForma()
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' The button is disabled first and enabled again only on failure, so a successful close leaves
    ''' it off. After the commit the dock state is reset, and the report matching the selected
    ''' rblTipo index (0, 1 or 2) opens for detail 1 of the new shipment; any other index opens
    ''' nothing. The shipment id is kept in txtIDEmbarque and cmdGuiaEmbarque is enabled.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim bRegresa As Boolean
        Dim idEmbarque As String
        cmdAceptar.Disabled = True

        bRegresa = RecorreSurtido(idEmbarque)
        If Not bRegresa Then
            Common_Class.DisplayError(Me, ErrorStr, False)
            cmdAceptar.Disabled = False
            Exit Sub
        End If

        ' If LiberaAnden fails, its error has already been shown, and the report, txtIDEmbarque
        ' and cmdGuiaEmbarque are left untouched even though the close has committed.
        bRegresa = LiberaAnden(txtBodegaID.Text, txtAndenID.Text)
        If bRegresa Then
            Select Case rblTipo.SelectedIndex
                Case 0
                    Common_Class.openWindow(Me, "/LORSANIX/Salidas/sld_ReporteGuiaEmbarque.aspx?IDEmbarque=" & idEmbarque & "&IDDetalleEmbarque=1&Vista=SI")
                Case 1
                    Common_Class.openWindow(Me, "/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx?IDEmbarque=" & idEmbarque & "&IDDetalleEmbarque=1&Vista=SI")
                Case 2
                    Common_Class.openWindow(Me, "/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXContenedor.aspx?IDEmbarque=" & idEmbarque & "&IDDetalleEmbarque=1&Vista=SI")
            End Select

            txtIDEmbarque.Text = idEmbarque
            cmdGuiaEmbarque.Disabled = False
        End If
    End Sub

    ''' <summary>
    ''' The footer is bound after the data items, so DGDatos.Items.Count here is the number of rows
    ''' on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Dim ItemType As Web.UI.WebControls.ListItemType = e.Item.ItemType

        Select Case ItemType
            Case Is = ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = (DGDatos.Items.Count).ToString()
        End Select
    End Sub

    ''' <summary>
    ''' Saves the page values first, then looks up the dock name when the box is not empty.
    ''' </summary>
    Private Sub txtAndenID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        EscribeValores()
        If txtAndenID.Text <> Nothing Then
            txtAndenDesc.Text = Anden_Class.readIndex(txtBodegaID.Text, txtAndenID.Text)
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Only the page index changes here; refreshGrid reapplies the sort kept in ViewState.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
End Class
