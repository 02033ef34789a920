''' <summary>
''' Moves a transport reception through docks (andenes) and yard slots (cajones), links entry
''' documents to it, and records each step in a transaction log. Entry methods such as _AccionAnden,
''' _AccionCajon, _AsociaDoctoAAnden and _LiberaAndenSP open or reuse the database transaction in
''' TransaccionDB and hand its command to _DocumentoIngreso or _RecepcionTransporte. They then load
''' the reception and call a _Controla* method, which checks the current EstadoRecepcion before
''' changing anything. Those controllers chain small helpers that update dock, slot and reception
''' rows and append log rows. Each helper reports through the inherited _Err and _ErrorStr, so every
''' next step runs only while _Err is False. The entry methods end with _Procesa, which commits or
''' rolls back, or leave the transaction open for a later call when FinTransaccion is not "SI".
''' </summary>
Public Class AndenPatioComun_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' _DocumentoIngreso and _RecepcionTransporte are the two working entities. Document flows use
    ''' the first one's Comando for every write, and dock or slot flows use the second one's.
    ''' Whichever entity a flow touches must be assigned before the flow runs, because its members
    ''' are read without a Nothing check.
    ''' </summary>
    Protected _DocumentoIngreso As DocumentoIngreso_Class
    Protected _RecepcionTransporte As RecepcionTransporte_Class
    ''' <summary>
    ''' Identifies the reception that every _Modifica* helper and most deletions write to. It is set
    ''' by the caller, or filled by _DatosRecepcionXAnden, _DatosRecepcionXRecepcion,
    ''' _DatosRecepcionDoctoIngreso or _ControlaAsignaDocto.
    ''' </summary>
    Protected _IDRecepcionTransporte As String
    Protected _IDBodega As Long
    Protected _IDUsuario As String
    Protected _IDTipoTransaccion As Integer
    ''' <summary>
    ''' _IDAnden and the four slot coordinates (area, aisle, side, slot) are inputs that name the
    ''' dock or slot an action targets. _DatosRecepcion overwrites _IDAnden with the dock stored on
    ''' the reception.
    ''' </summary>
    Protected _IDAnden As Integer
    ''' <summary>
    ''' Both hold "SI"/"NO" text. Only an exact "SI" in CargaCamion selects the loaded-truck paths,
    ''' and only an exact "NO" in CargaPiso selects the NoCP paths, so any other text falls to the
    ''' opposite branch.
    ''' </summary>
    Protected _CargaCamion As String
    Protected _CargaPiso As String
    Protected _IDAreaCajon As Integer
    Protected _IDPasilloCajon As String
    Protected _IDLadoCajon As Integer
    Protected _IDCajon As Long
    ''' <summary>
    ''' Filled only by _DatosRecepcion and read only by the document-unlinking path.
    ''' </summary>
    Protected _IDTipoTransporte As Integer
    Protected _IDEstadoRecepcion As Integer
    ''' <summary>
    ''' "SI"/"NO" flags. The first makes an entry method create a new TransaccionDB; the second
    ''' decides whether that method finishes the transaction. Together they let several calls share
    ''' one transaction.
    ''' </summary>
    Protected _InicioTransaccion As String
    Protected _FinTransaccion As String
    ''' <summary>
    ''' Declared without a type, so it is an Object, and its commit, rollback, cmd, Err and ErrorStr
    ''' members are resolved late at run time.
    ''' </summary>
    Protected _TransaccionDB

    ''' <summary>
    ''' Task type handed to Conjunto_Class when counting a document's pallets that are already under
    ''' verification.
    ''' </summary>
    Protected Enum TipoTarea As Integer
        PorVerificarConjunto = 1
    End Enum

    ''' <summary>
    ''' Reads and writes straight through to _DocumentoIngreso, so using it before that object is
    ''' assigned throws NullReferenceException.
    ''' </summary>
    Protected Property IDDocumentoIngreso() As String
        Get
            Return _DocumentoIngreso.IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _DocumentoIngreso.IDDocumentoIngreso = Value
        End Set
    End Property 'IDDocumentoIngreso

    Protected Property IDRecepcionTransporte() As String
        Get
            Return _IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property 'IDRecepcionTransporte

    ''' <summary>
    ''' Has its own backing field and, unlike IDDocumentoIngreso, never touches _DocumentoIngreso.
    ''' </summary>
    Protected __IDDocumentoIngreso As String
    Protected Property IDDocumentoIngreso2() As String
        Get
            Return __IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            __IDDocumentoIngreso = Value
        End Set
    End Property 'IDDocumentoIngreso2

    Protected Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property 'IDBodega

    Protected Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property 'IDUsuario

    ''' <summary>
    ''' Codes stored on each log row. Callers set IDTipoTransaccion to one of these just before
    ''' appending a row, because the append helpers read whatever value is current at that moment.
    ''' </summary>
    Protected Enum TipoTransaccion As Integer
        AsignacionAnden = 24
        DesasignacionAnden = 25
        ConfirmacionAnden = 26
        DesconfirmacionAnden = 27
        LiberacionAnden = 28
        AsignacionCajon = 29
        DesasignacionCajon = 30
        ConfirmacionCajon = 31
        DesconfirmacionCajon = 32
        LiberacionCajon = 33
        ComienzaDescarga = 34
        ComienzaCarga = 35
        TerminaDescargaEsperaCarga = 36
        RegistroEntrada = 37
        PendientePorLiberar = 38
        RegistraSalida = 40
    End Enum

    ''' <summary>
    ''' Both _AgregaTransRecepcionTransporte overloads read this at append time. Several flows
    ''' change it between consecutive appends, so each append must be preceded by the right
    ''' assignment.
    ''' </summary>
    Protected Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property 'IDTipoTransaccion

    Protected Property IDAnden() As Integer
        Get
            Return _IDAnden
        End Get
        Set(ByVal Value As Integer)
            _IDAnden = Value
        End Set
    End Property 'IDAnden

    Protected Property CargaPiso() As String
        Get
            Return _CargaPiso
        End Get
        Set(ByVal Value As String)
            _CargaPiso = Value
        End Set
    End Property 'CargaPiso

    Protected Property CargaCamion() As String
        Get
            Return _CargaCamion
        End Get
        Set(ByVal Value As String)
            _CargaCamion = Value
        End Set
    End Property 'CargaCamion

    Protected Property IDAreaCajon() As Integer
        Get
            Return _IDAreaCajon
        End Get
        Set(ByVal Value As Integer)
            _IDAreaCajon = Value
        End Set
    End Property 'IDAreaCajon

    Protected Property IDPasilloCajon() As String
        Get
            Return _IDPasilloCajon
        End Get
        Set(ByVal Value As String)
            _IDPasilloCajon = Value
        End Set
    End Property 'IDPasilloCajon

    Protected Property IDLadoCajon() As Integer
        Get
            Return _IDLadoCajon
        End Get
        Set(ByVal Value As Integer)
            _IDLadoCajon = Value
        End Set
    End Property 'IDLadoCajon

    Protected Property IDCajon() As Long
        Get
            Return _IDCajon
        End Get
        Set(ByVal Value As Long)
            _IDCajon = Value
        End Set
    End Property 'IDCajon

    ''' <summary>
    ''' Tracks whether the truck is currently loaded. _VerificaEstadoOperacion changes it whenever a
    ''' dock is released.
    ''' </summary>
    Protected Enum EstadoOperacion As Integer
        Cargado = 1
        Descargado = 2
    End Enum

    ''' <summary>
    ''' Decides how the operation flag moves on dock release: Descarga ends Descargado, Carga ends
    ''' Cargado, and DescargaCarga alternates between the two.
    ''' </summary>
    Protected Enum TipoRecepcion As Integer
        Descarga = 1
        Carga = 2
        DescargaCarga = 3
    End Enum

    ''' <summary>
    ''' Subtype given to receptions created automatically by _CreaRecepcionSP.
    ''' </summary>
    Protected Enum SubtipoRecepcion As Integer
        Generica = -1
    End Enum

    ''' <summary>
    ''' Dock states. _ModificaEstadoAnden allows a move to Libre only from Ocupado, and a move to
    ''' any of the other three only from Libre.
    ''' </summary>
    Protected Enum EstadoAnden As Integer
        Libre = 1
        Ocupado = 2
        Bloqueado = 3
        Reservado = 4
    End Enum

    ''' <summary>
    ''' Slot states. _ModificaEstadoCajon writes them without checking the slot's current value.
    ''' </summary>
    Protected Enum EstadoCajon As Integer
        Libre = 1
        Ocupado = 2
        Bloqueado = 3
    End Enum

    ''' <summary>
    ''' Reception lifecycle enforced by the _Controla* methods. A dock can be assigned from 9, 6, 7
    ''' or 8, giving 1. Then 1 goes to 2 on confirm and 2 back to 1 on unconfirm; 1 goes to 6 on
    ''' unassign. Next 2 goes to 3 or 4 when work starts, 3 or 4 to 5, and 5 to 6 on release. Slots
    ''' go from 9 or 6 to 7, from 7 to 8, and from 5 to 6 on release.
    ''' </summary>
    Protected Enum EstadoRecepcion As Integer
        AsignacionAnden = 1
        ConfirmacionAnden = 2
        ComienzaDescarga = 3
        ComienzaCarga = 4
        PendientePorLiberar = 5
        EsperaAndenCajon = 6
        AsignacionCajon = 7
        ConfirmacionCajon = 8
        RegistraEntrada = 9
    End Enum

    ''' <summary>
    ''' Action codes that _AccionAnden dispatches to the matching _Controla* method.
    ''' </summary>
    Protected Enum AccionAnden As Integer
        AsignarAndenDescarga = 1
        AsignarAndenCarga = 2
        DesasignarAndenDescarga = 3
        DesasignarAndenCarga = 4
        ConfirmarAnden = 5
        DesconfirmarAnden = 6
        ComienzaDescarga = 7
        ComienzaCarga = 8
        PendLiberarAndenDescarga = 9
        PendLiberarAndenCarga = 10
        LiberarAnden = 11
    End Enum

    ''' <summary>
    ''' Action codes for _AccionCajon. Only AsignarCajon, ConfirmarCajon and LiberarCajon have a
    ''' handler there; the other codes make no change.
    ''' </summary>
    Protected Enum AccionCajon As Integer
        AsignarCajon = 1
        DesasignarCajon = 2
        ConfirmarCajon = 3
        DesconfirmarCajon = 4
        LiberarCajon = 5
    End Enum

    ''' <summary>
    ''' Chooses which plate column a lookup in _ObtieneRecepcionTransporte uses.
    ''' _ValidaRecepcionTransportePorPlacas tries the columns in this order.
    ''' </summary>
    Protected Enum OpcionPlaca As Integer
        PlacaTractor = 0
        PlacaRemolque1 = 1
        PlacaRemolque2 = 2
    End Enum

    Public Enum TipoConstructor As Integer
        DocumentoIngreso = 0
        Recepcion = 1
    End Enum

    ''' <summary>
    ''' Document receipt states. Only PorRecibir lets a document be unlinked without the
    ''' pallet-verification and reception-state checks.
    ''' </summary>
    Protected Enum EstadoIngreso As Integer
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum

    ''' <summary>
    ''' Every entry method compares this with "SI" to decide whether to create a new TransaccionDB
    ''' or reuse the one already set.
    ''' </summary>
    Protected Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared with "SI" at the end of each entry method. "SI" commits or rolls back through
    ''' _Procesa; any other value leaves a successful transaction open for a later call.
    ''' </summary>
    Protected Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the object returned by TipoTransaccionDB. Each entry method assigns its cmd as the
    ''' Comando of the working entity.
    ''' </summary>
    Protected Property TransaccionDB()
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value)
            _TransaccionDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Undoes the open transaction. _Err and _ErrorStr are replaced only when the rollback itself
    ''' fails, so otherwise the error that triggered the rollback is kept.
    ''' </summary>
    Protected Sub _Rollback()

        TransaccionDB.rollback()

        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If

    End Sub

    Protected Sub _Procesa()

        ' A clean run is committed and a failed run is rolled back.
        If _Err = False Then
            TransaccionDB.commit()
            ' When the commit fails, its error is copied and a rollback follows. If that rollback
            ' also fails, its error overwrites the commit's, so _ErrorStr shows the last failure.
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If
        Else
            ' The rollback keeps the caller's original error unless the rollback itself fails.
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the document row by key into _DocumentoIngreso, which must already hold its ID and
    ''' Comando. Success clears _Err, so this is the first step of each document flow.
    ''' </summary>
    Protected Sub _DatosDocumentoIngreso()

        _DocumentoIngreso.SeleccionaProceso(_DocumentoIngreso.OpcionConsulta.SeleccionaLlave)
        If _DocumentoIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DocumentoIngreso.Err
            _ErrorStr = _DocumentoIngreso.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Checks the dock's current state against the requested one before writing, so a dock cannot
    ''' be occupied twice or released while it is not occupied. Comando is passed in because
    ''' document flows and dock flows write through different entities' commands.
    ''' </summary>
    Protected Sub _ModificaEstadoAnden(ByVal Comando As Object, ByVal iEstadoAnden As Integer)

        Dim oAnden As New Anden_Class
        oAnden.Comando = Comando
        oAnden.IDBodega = IDBodega
        oAnden.IDAnden = IDAnden
        ' Loads the dock by warehouse and dock number, which supplies the current IDEstadoAnden
        ' for the check and its display name for the message.
        oAnden.SeleccionaProceso()
        If oAnden.Err = False Then
            ' Example: asking for Ocupado (2) while the dock is Libre (1) passes and writes 2.
            ' Asking for Libre while it is Bloqueado (3) fails with a message naming the current
            ' state. A requested value outside these four cases skips the check and is written if
            ' no error is pending.
            Select Case iEstadoAnden
                Case AndenPatioComun_Class.EstadoAnden.Libre
                    If oAnden.IDEstadoAnden = AndenPatioComun_Class.EstadoAnden.Ocupado Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "El anden se encuentra en estado " + oAnden.NombreEstadoAnden
                    End If
                Case AndenPatioComun_Class.EstadoAnden.Ocupado
                    If oAnden.IDEstadoAnden = AndenPatioComun_Class.EstadoAnden.Libre Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "El anden se encuentra en estado " + oAnden.NombreEstadoAnden
                    End If
                Case AndenPatioComun_Class.EstadoAnden.Bloqueado
                    If oAnden.IDEstadoAnden = AndenPatioComun_Class.EstadoAnden.Libre Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "El anden se encuentra en estado " + oAnden.NombreEstadoAnden
                    End If
                Case AndenPatioComun_Class.EstadoAnden.Reservado
                    If oAnden.IDEstadoAnden = AndenPatioComun_Class.EstadoAnden.Libre Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "El anden se encuentra en estado " + oAnden.NombreEstadoAnden
                    End If
            End Select
            ' Only a passed check reaches the write, which uses the state-update TipoModificacion.
            If _Err = False Then
                oAnden.IDEstadoAnden = iEstadoAnden
                oAnden.Modifica(Anden_Class.TipoModificacion.EstadoAnden)
                If oAnden.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = oAnden.Err
                    _ErrorStr = oAnden.ErrorStr
                End If
            End If
        Else
            _Err = oAnden.Err
            _ErrorStr = oAnden.ErrorStr
        End If
        oAnden = Nothing

    End Sub

    ''' <summary>
    ''' Writes the slot state for the class's four slot coordinates without reading the current
    ''' state first. It runs on _RecepcionTransporte's command.
    ''' </summary>
    Protected Sub _ModificaEstadoCajon(ByVal iEstadoCajon As Integer)

        Dim oCajon As New Cajon_Class
        oCajon.Comando = _RecepcionTransporte.Comando
        oCajon.IDBodega = IDBodega
        oCajon.IDAreaCajon = IDAreaCajon
        oCajon.IDPasilloCajon = IDPasilloCajon
        oCajon.IDLadoCajon = IDLadoCajon
        oCajon.IDCajon = IDCajon

        oCajon.IDEstadoCajon = iEstadoCajon
        oCajon.Modifica(Cajon_Class.TipoModificacion.EstadoCajon)
        If oCajon.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oCajon.Err
            _ErrorStr = oCajon.ErrorStr
        End If
        oCajon = Nothing

    End Sub

    ''' <summary>
    ''' Moves the reception's log rows out of the live table. They are copied to history first and
    ''' deleted only if the copy succeeded, so a failed copy leaves the rows in place.
    ''' </summary>
    Protected Sub _CopiaHistTransaccion()

        Dim oTransRecepcionTransporte As New TransRecepcionTransporte_Class
        oTransRecepcionTransporte.Comando = _RecepcionTransporte.Comando
        oTransRecepcionTransporte.IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        oTransRecepcionTransporte.CopiaAHistorico()
        If oTransRecepcionTransporte.Err = False Then
            oTransRecepcionTransporte.Elimina(TransRecepcionTransporte_Class.TipoElimina.PorRecepcion)
            If oTransRecepcionTransporte.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oTransRecepcionTransporte.Err
                _ErrorStr = oTransRecepcionTransporte.ErrorStr
            End If
        Else
            _Err = oTransRecepcionTransporte.Err
            _ErrorStr = oTransRecepcionTransporte.ErrorStr
        End If
        oTransRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Passes only when the reception loaded by key sits on the dock in IDAnden. sPlacas only fills
    ''' the error message.
    ''' </summary>
    Protected Sub _ValidaAndenRecepcion(ByVal sPlacas As String)

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte

        oRecepcionTransporte.SeleccionaProceso(oRecepcionTransporte.OpcionConsulta.SeleccionaLlave)
        If oRecepcionTransporte.Err = False Then
            If oRecepcionTransporte.IDAnden = IDAnden Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "Las placas " + sPlacas + _
                    " no se encuentran asignadas al anden " + IDAnden.ToString + " de la bodega " + IDBodega.ToString
            End If
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If
        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Counts docks by warehouse and dock key. A count of zero means the dock does not exist and is
    ''' reported as an error.
    ''' </summary>
    Protected Sub _ValidaExisteAnden()

        Dim lDatoCount As Long
        Dim oAnden As New Anden_Class
        oAnden.IDBodega = IDBodega
        oAnden.IDAnden = IDAnden

        lDatoCount = oAnden.CuentaPorCondicion(oAnden.OpcionCuenta.PorLlave)
        If oAnden.Err = False Then
            If lDatoCount > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El anden " + IDAnden.ToString + " no existe en de la bodega " + _
                    IDBodega.ToString
            End If
        Else
            _Err = oAnden.Err
            _ErrorStr = oAnden.ErrorStr
        End If
        oAnden = Nothing

    End Sub

    ''' <summary>
    ''' Fills the passed object with the reception on the caller's dock. When the count is zero it
    ''' neither selects nor changes _Err, so the object's IDRecepcionTransporte stays as it was;
    ''' callers read that as "no reception found".
    ''' </summary>
    Protected Sub _ObtieneRecepcionTransporte(ByVal RecepcionTransporte As RecepcionTransporte_Class)

        RecepcionTransporte.IDBodega = IDBodega
        RecepcionTransporte.IDAnden = IDAnden

        Dim lDatoCount As Long = _
            RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte.OpcionCuenta.CuentaPorAnden)
        If RecepcionTransporte.Err = False Then
            If lDatoCount > 0 Then
                RecepcionTransporte.SeleccionaProceso(RecepcionTransporte.OpcionConsulta.SeleccionaXAnden)
                If RecepcionTransporte.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = RecepcionTransporte.Err
                    _ErrorStr = RecepcionTransporte.ErrorStr
                End If
            End If
        Else
            _Err = RecepcionTransporte.Err
            _ErrorStr = RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Returns the ID of the reception on IDAnden, or Nothing with an error when there is none. A
    ''' fresh object is used, so _RecepcionTransporte is not disturbed.
    ''' </summary>
    Protected Function _ValidaRecepcionTransportePorAnden() As String

        _ValidaRecepcionTransportePorAnden = Nothing
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        _ObtieneRecepcionTransporte(oRecepcionTransporte)
        If _Err = False Then
            _ValidaRecepcionTransportePorAnden = oRecepcionTransporte.IDRecepcionTransporte
            ' An ID still unset at this point means the count found no reception on the dock.
            If _ValidaRecepcionTransportePorAnden = Nothing Then
                _Err = True
                _ErrorStr = "El anden " & IDAnden & " no se encuentran asociado a ninguna unidad de transporte"
            End If
        End If
        oRecepcionTransporte = Nothing

    End Function

    ''' <summary>
    ''' Plate-based variant: it counts by the chosen plate column and then selects by it on the same
    ''' object. As in the dock variant, a zero count leaves both the object and _Err unchanged.
    ''' </summary>
    Protected Sub _ObtieneRecepcionTransporte(ByVal iOpcion As OpcionPlaca, ByVal RecepcionTransporte As RecepcionTransporte_Class)

        Dim lDatoCount As Long

        ' An iOpcion outside the three cases leaves lDatoCount at 0, so nothing is selected.
        Select Case iOpcion
            Case OpcionPlaca.PlacaTractor
                lDatoCount = _
                    RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte.OpcionCuenta.CuentaPorPlacaTractor)
            Case OpcionPlaca.PlacaRemolque1
                lDatoCount = _
                    RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte.OpcionCuenta.CuentaPorPlacaRemolque1)
            Case OpcionPlaca.PlacaRemolque2
                lDatoCount = _
                    RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte.OpcionCuenta.CuentaPorPlacaRemolque2)
        End Select
        If RecepcionTransporte.Err = False Then
            If lDatoCount > 0 Then
                Select Case iOpcion
                    Case OpcionPlaca.PlacaTractor
                        RecepcionTransporte.SeleccionaProceso(RecepcionTransporte.OpcionConsulta.SeleccionaXPlacaTractor)
                    Case OpcionPlaca.PlacaRemolque1
                        RecepcionTransporte.SeleccionaProceso(RecepcionTransporte.OpcionConsulta.SeleccionaXPlacaRemolque1)
                    Case OpcionPlaca.PlacaRemolque2
                        RecepcionTransporte.SeleccionaProceso(RecepcionTransporte.OpcionConsulta.SeleccionaXPlacaRemolque2)
                End Select
                If RecepcionTransporte.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = RecepcionTransporte.Err
                    _ErrorStr = RecepcionTransporte.ErrorStr
                End If
            End If
        Else
            _Err = RecepcionTransporte.Err
            _ErrorStr = RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Requires a plate count above zero in the warehouse's yard.
    ''' _ValidaRecepcionTransportePorPlacas reuses this same instance for its lookups, so whatever
    ''' this call leaves on the object carries into them.
    ''' </summary>
    Protected Sub _PlacasRecepcion(ByVal sPlacas As String, ByVal RecepcionTransporte As RecepcionTransporte_Class)

        Dim lDatoCount As Long

        lDatoCount = RecepcionTransporte.CuentaPorPlacas(IDBodega, sPlacas)
        If RecepcionTransporte.Err = False Then
            If lDatoCount > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "Las placas " + sPlacas + _
                    " no se encuentran registradas en el patio"
            End If
        Else
            _Err = RecepcionTransporte.Err
            _ErrorStr = RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Finds the reception carrying sPlacas by trying the tractor plate, then trailer 1, then
    ''' trailer 2, and stops at the first lookup that yields an ID. Example: plates found only as
    ''' trailer 2 pass the registration check, get no ID from the first two lookups, and return the
    ''' ID from the third. If all three stay empty, the result is Nothing and the plates are
    ''' reported as not registered.
    ''' </summary>
    Protected Function _ValidaRecepcionTransportePorPlacas(ByVal sPlacas As String) As String

        _ValidaRecepcionTransportePorPlacas = Nothing

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        _PlacasRecepcion(sPlacas, oRecepcionTransporte)
        If _Err = False Then
            _ObtieneRecepcionTransporte(AndenPatioComun_Class.OpcionPlaca.PlacaTractor, oRecepcionTransporte)
            If _Err = False Then
                _ValidaRecepcionTransportePorPlacas = oRecepcionTransporte.IDRecepcionTransporte
                If _ValidaRecepcionTransportePorPlacas = Nothing Then
                    _ObtieneRecepcionTransporte(AndenPatioComun_Class.OpcionPlaca.PlacaRemolque1, oRecepcionTransporte)
                    If _Err = False Then
                        _ValidaRecepcionTransportePorPlacas = oRecepcionTransporte.IDRecepcionTransporte
                        If _ValidaRecepcionTransportePorPlacas = Nothing Then
                            _ObtieneRecepcionTransporte(AndenPatioComun_Class.OpcionPlaca.PlacaRemolque2, oRecepcionTransporte)
                            If _Err = False Then
                                _ValidaRecepcionTransportePorPlacas = oRecepcionTransporte.IDRecepcionTransporte
                                If _ValidaRecepcionTransportePorPlacas = Nothing Then
                                    _Err = True
                                    _ErrorStr = "Las placas " + sPlacas + _
                                        " no se encuentran registradas en el patio"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        oRecepcionTransporte = Nothing

    End Function

    ''' <summary>
    ''' Deletes every log row of IDRecepcionTransporte without copying it to history. Used when an
    ''' automatically created reception is discarded.
    ''' </summary>
    Protected Sub _EliminaTransRecepcionTransporte(ByVal Comando)

        Dim oTransRecepcionTransporte As New TransRecepcionTransporte_Class
        oTransRecepcionTransporte.Comando = Comando
        oTransRecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte
        oTransRecepcionTransporte.Elimina(TransRecepcionTransporte_Class.TipoElimina.PorRecepcion)
        If oTransRecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oTransRecepcionTransporte.Err
            _ErrorStr = oTransRecepcionTransporte.ErrorStr
        End If
        oTransRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Appends a log row built from the given reception, stamped with the current time, IDUsuario
    ''' and whatever IDTipoTransaccion holds. It runs on the document's command because it serves
    ''' reception creation inside document flows.
    ''' </summary>
    Protected Sub _AgregaTransRecepcionTransporte(ByVal Recepcion As RecepcionTransporte_Class)

        Dim oTransRecepcionTransporte As New TransRecepcionTransporte_Class
        oTransRecepcionTransporte.Comando = _DocumentoIngreso.Comando
        oTransRecepcionTransporte.CopiaRecepcion(Recepcion)
        oTransRecepcionTransporte.FechaHora = Date.Now()
        oTransRecepcionTransporte.IDUsuario = IDUsuario
        oTransRecepcionTransporte.IDTipoTransaccion = IDTipoTransaccion
        oTransRecepcionTransporte.Agrega()
        If oTransRecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oTransRecepcionTransporte.Err
            _ErrorStr = oTransRecepcionTransporte.ErrorStr
        End If
        oTransRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Same as the overload above, but for _RecepcionTransporte and its command. Each dock and slot
    ''' step calls it right after setting IDTipoTransaccion.
    ''' </summary>
    Protected Sub _AgregaTransRecepcionTransporte()

        Dim oTransRecepcionTransporte As New TransRecepcionTransporte_Class
        oTransRecepcionTransporte.Comando = _RecepcionTransporte.Comando
        oTransRecepcionTransporte.CopiaRecepcion(_RecepcionTransporte)
        oTransRecepcionTransporte.FechaHora = Date.Now()
        oTransRecepcionTransporte.IDUsuario = IDUsuario
        oTransRecepcionTransporte.IDTipoTransaccion = IDTipoTransaccion
        oTransRecepcionTransporte.Agrega()
        If oTransRecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oTransRecepcionTransporte.Err
            _ErrorStr = oTransRecepcionTransporte.ErrorStr
        End If
        oTransRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Finds the reception linked to the document and stores its ID in IDRecepcionTransporte.
    ''' Unlike most helpers, it leaves _Err untouched on success.
    ''' </summary>
    Protected Sub _DatosRecepcionDoctoIngreso()

        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        oRecepcionDoctoIngreso.IDDocumentoIngreso = IDDocumentoIngreso

        oRecepcionDoctoIngreso.SeleccionaProceso(oRecepcionDoctoIngreso.OpcionConsulta.SeleccionaXDoctoIngreso)
        If oRecepcionDoctoIngreso.Err = False Then
            IDRecepcionTransporte = oRecepcionDoctoIngreso.IDRecepcionTransporte
        Else
            _Err = oRecepcionDoctoIngreso.Err
            _ErrorStr = oRecepcionDoctoIngreso.ErrorStr
        End If
        oRecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Loads the reception on the given dock into _RecepcionTransporte and adopts its ID, so every
    ''' later _Modifica* and log call targets that reception.
    ''' </summary>
    Protected Sub _DatosRecepcionXAnden()

        _RecepcionTransporte.IDBodega = IDBodega
        _RecepcionTransporte.IDAnden = IDAnden
        _RecepcionTransporte.SeleccionaProceso(_RecepcionTransporte.OpcionConsulta.SeleccionaXAnden)
        If _RecepcionTransporte.Err = False Then
            IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Reloads _RecepcionTransporte by IDRecepcionTransporte so the controllers can check its
    ''' current state, plates and dock.
    ''' </summary>
    Protected Sub _DatosRecepcionXRecepcion()

        _RecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte
        _RecepcionTransporte.SeleccionaProceso(_RecepcionTransporte.OpcionConsulta.SeleccionaLlave)
        If _RecepcionTransporte.Err = False Then
            IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Writes the slot coordinates on the reception. _LiberarCajon passes zeros and Nothing to
    ''' clear them; _AsignarCajon passes the class's coordinates.
    ''' </summary>
    Protected Sub _ModificaCajonRecepcion(ByVal iIDAreaCajon As Integer, _
        ByVal sIDPasilloCajon As String, ByVal iIDLadoCajon As Integer, ByVal iIDCajon As Integer)

        _RecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte
        _RecepcionTransporte.IDAreaCajon = iIDAreaCajon
        _RecepcionTransporte.IDPasilloCajon = sIDPasilloCajon
        _RecepcionTransporte.IDLadoCajon = iIDLadoCajon
        _RecepcionTransporte.IDCajon = iIDCajon
        _RecepcionTransporte.Modifica(_RecepcionTransporte.TipoModificacion.Cajon)
        If _RecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' The new flag is set on _RecepcionTransporte before the write, and _VerificaDescargaCarga
    ''' later reads that property to decide on an extra log row.
    ''' </summary>
    Protected Sub _ModificaEstadoOperacion(ByVal iIDEstadoOperacion As Integer)

        _RecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte
        _RecepcionTransporte.IDEstadoOperacion = iIDEstadoOperacion
        _RecepcionTransporte.Modifica(_RecepcionTransporte.TipoModificacion.EstadoOperacion)
        If _RecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' The new state is set on _RecepcionTransporte before the write. Controllers that chain steps
    ''' in one call, such as assign then confirm then start loading, read that property in their
    ''' next state check.
    ''' </summary>
    Protected Sub _ModificaEstadoRecepcion(ByVal iIDEstadoRecepcion As Integer)

        _RecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte
        _RecepcionTransporte.IDEstadoRecepcion = iIDEstadoRecepcion
        _RecepcionTransporte.Modifica(_RecepcionTransporte.TipoModificacion.EstadoRecepcion)
        If _RecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' 0 is written here when a dock is released or unassigned.
    ''' </summary>
    Protected Sub _ModificaAndenRecepcion(ByVal iIDAnden As Integer)

        _RecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte
        _RecepcionTransporte.IDAnden = iIDAnden
        _RecepcionTransporte.Modifica(_RecepcionTransporte.TipoModificacion.Anden)
        If _RecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Deletes a reception by ID on the supplied command. Both the document flow and the exit flow
    ''' use it.
    ''' </summary>
    Protected Sub _EliminaRecepcionTransporte(ByVal Comando As Object, ByVal sRecepcion As String)

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.Comando = Comando
        oRecepcionTransporte.IDRecepcionTransporte = sRecepcion
        oRecepcionTransporte.Elimina()
        If oRecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If
        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Removes only this document's detail rows for the reception; the reception's other documents
    ''' keep theirs.
    ''' </summary>
    Protected Sub _EliminaRecepcionDetIngresoXDocto()

        Dim oRecepcionDetIngreso As New RecepcionDetIngreso_Class
        oRecepcionDetIngreso.Comando = _DocumentoIngreso.Comando
        oRecepcionDetIngreso.IDRecepcionTransporte = IDRecepcionTransporte
        oRecepcionDetIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        oRecepcionDetIngreso.Elimina(RecepcionDetIngreso_Class.TipoElimina.PorDoctoRecepcion)
        If oRecepcionDetIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oRecepcionDetIngreso.Err
            _ErrorStr = oRecepcionDetIngreso.ErrorStr
        End If
        oRecepcionDetIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Counts the detail rows of the whole reception, not just this document. On failure the
    ''' function's default value 0 is returned.
    ''' </summary>
    Protected Function _Detalles() As Double

        Dim dDatoCount As Double
        Dim oRecepcionDetIngreso As New RecepcionDetIngreso_Class
        oRecepcionDetIngreso.Comando = _DocumentoIngreso.Comando
        oRecepcionDetIngreso.IDRecepcionTransporte = IDRecepcionTransporte
        dDatoCount = oRecepcionDetIngreso.CuentaPorCondicion(oRecepcionDetIngreso.OpcionCuenta.CuentaPorRecepcion)
        If oRecepcionDetIngreso.Err = False Then
            _Detalles = dDatoCount
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oRecepcionDetIngreso.Err
            _ErrorStr = oRecepcionDetIngreso.ErrorStr
        End If
        oRecepcionDetIngreso = Nothing
        Return _Detalles

    End Function

    ''' <summary>
    ''' Deletes the link row between the reception and the current document.
    ''' </summary>
    Protected Sub _EliminaRecepcionDoctoIngreso()

        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        oRecepcionDoctoIngreso.Comando = _DocumentoIngreso.Comando
        oRecepcionDoctoIngreso.IDRecepcionTransporte = IDRecepcionTransporte
        oRecepcionDoctoIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        oRecepcionDoctoIngreso.Elimina()
        If oRecepcionDoctoIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oRecepcionDoctoIngreso.Err
            _ErrorStr = oRecepcionDoctoIngreso.ErrorStr
        End If
        oRecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Counts the documents linked to the reception. _DesasignaDocto calls it before removing the
    ''' link, so a result of 1 means the current document was the last one.
    ''' </summary>
    Protected Function _Documentos() As Double

        Dim dDatoCount As Double
        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        oRecepcionDoctoIngreso.Comando = _DocumentoIngreso.Comando
        oRecepcionDoctoIngreso.IDRecepcionTransporte = IDRecepcionTransporte
        dDatoCount = oRecepcionDoctoIngreso.CuentaPorCondicion(oRecepcionDoctoIngreso.OpcionCuenta.CuentaPorRecepcion)
        If oRecepcionDoctoIngreso.Err = False Then
            _Documentos = dDatoCount
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oRecepcionDoctoIngreso.Err
            _ErrorStr = oRecepcionDoctoIngreso.ErrorStr
        End If
        oRecepcionDoctoIngreso = Nothing
        Return _Documentos

    End Function

    ''' <summary>
    ''' Loads the reception by key into a fresh object and copies its dock, transport type and state
    ''' into the class fields that the unlinking path reads.
    ''' </summary>
    Protected Sub _DatosRecepcion()

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte

        oRecepcionTransporte.SeleccionaProceso(oRecepcionTransporte.OpcionConsulta.SeleccionaLlave)
        If oRecepcionTransporte.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            ' IDAnden is overwritten here, so a later dock release in the same flow targets the
            ' reception's own dock.
            IDAnden = oRecepcionTransporte.IDAnden
            _IDTipoTransporte = IIf(oRecepcionTransporte.IDTipoTransporte = 0, 0, oRecepcionTransporte.IDTipoTransporte)
            _IDEstadoRecepcion = oRecepcionTransporte.IDEstadoRecepcion
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If
        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Blocks unlinking once Conjunto_Class counts any pallet of the document with a
    ''' PorVerificarConjunto task. Only a count of exactly 0 passes.
    ''' </summary>
    Protected Sub _ValidaVerificacion()

        Dim oConjunto As New Conjunto_Class
        oConjunto.Comando = _DocumentoIngreso.Comando
        oConjunto.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        oConjunto.IDTipoTarea = AndenPatioComun_Class.TipoTarea.PorVerificarConjunto

        Dim dDatoCount As Double = oConjunto.CuentaPorCondicion(oConjunto.OpcionCuenta.CuentaTipoTareaDoctoIngreso, Conjunto_Class.TipoCuenta.CuentaPallet)
        If oConjunto.Err = False Then
            If dDatoCount = 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "No se puede desasignar el documento " + _
                    _DocumentoIngreso.IDDocumentoIngreso + " porque existen pallets que ya se empezaron a verificar"
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If
        oConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Unlinks the current document from the reception. The document count is taken before the link
    ''' is deleted, so dDocumentos = 1 means no document will remain. Example: a reception from
    ''' _CreaRecepcionSP has transport type 0 and one document, so unlinking it deletes the link,
    ''' the details, the log rows and the reception, then frees the dock. With two documents, only
    ''' the link and this document's details go.
    ''' </summary>
    Protected Sub _DesasignaDocto()

        Dim dDocumentos As Double = _Documentos()
        If _Err = False Then
            _EliminaRecepcionDoctoIngreso()
            If _Err = False Then
                Dim dDetalles As Double = _Detalles()
                If _Err = False Then
                    ' The detail count covers the whole reception; when it is positive, only this
                    ' document's details are deleted.
                    If dDetalles > 0 Then
                        _EliminaRecepcionDetIngresoXDocto()
                    End If
                End If
                If _Err = False Then
                    ' A reception with a nonzero transport type is kept even after its last
                    ' document is removed.
                    If dDocumentos = 1 And _IDTipoTransporte = 0 Then
                        _EliminaTransRecepcionTransporte(_DocumentoIngreso.Comando)
                        If _Err = False Then
                            _EliminaRecepcionTransporte(_DocumentoIngreso.Comando, IDRecepcionTransporte)
                            If _Err = False Then
                                ' IDAnden here is the dock _DatosRecepcion read from the
                                ' reception. The Libre request succeeds only if that dock is
                                ' currently Ocupado.
                                _ModificaEstadoAnden(_DocumentoIngreso.Comando, AndenPatioComun_Class.EstadoAnden.Libre)
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' A document still PorRecibir may always be unlinked. Any other document first needs no
    ''' pallets under verification and a reception still in AsignacionAnden or ConfirmacionAnden,
    ''' before loading or unloading starts.
    ''' </summary>
    Protected Sub _ControlaDesasignaDocto()

        If _DocumentoIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir Then
            _DatosRecepcion()
            If _Err = False Then
                _DesasignaDocto()
            End If
        Else
            _ValidaVerificacion()
            If _Err = False Then
                _DatosRecepcion()
                If _Err = False Then
                    If _IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionAnden Or _
                        _IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionAnden Then
                        _DesasignaDocto()
                    Else
                        _Err = True
                        _ErrorStr = "No se puede desasociar el documento " + _DocumentoIngreso.IDDocumentoIngreso + _
                            " porque ya comenzo la descarga del producto o esta pendiente de liberar el anden"
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Inserts the link row between IDRecepcionTransporte and the current document.
    ''' </summary>
    Protected Sub _CreaRecepcionDoctoIngreso()

        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        oRecepcionDoctoIngreso.Comando = _DocumentoIngreso.Comando
        oRecepcionDoctoIngreso.IDRecepcionTransporte = IDRecepcionTransporte
        oRecepcionDoctoIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso

        oRecepcionDoctoIngreso.Agrega()
        If oRecepcionDoctoIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oRecepcionDoctoIngreso.Err
            _ErrorStr = oRecepcionDoctoIngreso.ErrorStr
        End If
        oRecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Creates a placeholder unloading reception for the document's warehouse and company. The ID
    ''' comes from the reception sequence and the dock is IDAnden. The reception starts at
    ''' ConfirmacionAnden with the truck Cargado, and transport type, slot and plate data are left
    ''' empty or 0. The insert is logged with the current IDTipoTransaccion. The ID is returned only
    ''' when both the insert and the log row succeed; otherwise the result is Nothing.
    ''' </summary>
    Protected Function _CreaRecepcionSP() As String

        _CreaRecepcionSP = Nothing

        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaRecepcionTransporte)
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oSecuencia.IDBodega = _DocumentoIngreso.IDBodega
        oSecuencia.IDCompania = _DocumentoIngreso.IDCompania
        oRecepcionTransporte.IDRecepcionTransporte = oSecuencia.GeneraSecuencia()
        If oSecuencia.Err = False Then
            oRecepcionTransporte.Comando = _DocumentoIngreso.Comando
            oRecepcionTransporte.IDBodega = _DocumentoIngreso.IDBodega
            oRecepcionTransporte.IDCompania = _DocumentoIngreso.IDCompania
            oRecepcionTransporte.IDTipoRecepcion = AndenPatioComun_Class.TipoRecepcion.Descarga
            oRecepcionTransporte.IDSubTipoRecepcion = AndenPatioComun_Class.SubtipoRecepcion.Generica
            oRecepcionTransporte.IDEstadoRecepcion() = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionAnden
            oRecepcionTransporte.IDEstadoOperacion = AndenPatioComun_Class.EstadoOperacion.Cargado
            ' Transport type 0 is what lets _DesasignaDocto delete this reception later, once its
            ' last document is unlinked.
            oRecepcionTransporte.IDTipoTransporte = 0
            oRecepcionTransporte.IDCitaTransporte = Nothing
            oRecepcionTransporte.IDAnden = IDAnden
            oRecepcionTransporte.IDAreaCajon = 0
            oRecepcionTransporte.IDPasilloCajon = Nothing
            oRecepcionTransporte.IDLadoCajon = 0
            oRecepcionTransporte.IDCajon = 0
            oRecepcionTransporte.NombreOperador = Nothing
            oRecepcionTransporte.Peso = 0
            oRecepcionTransporte.PlacaTractor = Nothing
            oRecepcionTransporte.PlacaRemolque1 = Nothing
            oRecepcionTransporte.PlacaRemolque2 = Nothing
            oRecepcionTransporte.NoEcoTractor = Nothing
            oRecepcionTransporte.NoEcoRemolque1 = Nothing
            oRecepcionTransporte.NoEcoRemolque2 = Nothing
            oRecepcionTransporte.Observacion = Nothing
            oRecepcionTransporte.Nota1 = Nothing
            oRecepcionTransporte.Nota2 = Nothing
            oRecepcionTransporte.IDUnidadTransporte = 0
            oRecepcionTransporte.Agrega()
            If oRecepcionTransporte.Err = False Then
                _AgregaTransRecepcionTransporte(oRecepcionTransporte)
                If _Err = False Then
                    _CreaRecepcionSP = oRecepcionTransporte.IDRecepcionTransporte
                End If
            Else
                _Err = oRecepcionTransporte.Err
                _ErrorStr = oRecepcionTransporte.ErrorStr
            End If
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If
        oSecuencia = Nothing
        oRecepcionTransporte = Nothing
        Return _CreaRecepcionSP

    End Function

    ''' <summary>
    ''' A document needs at least one detail row before it can be linked. A failed count is also
    ''' reported as an error, carrying the count's message.
    ''' </summary>
    Protected Sub _ValidaDetalle()

        Dim dDatoCount As Double
        Dim oDetalleIngreso As New DetalleIngreso_Class
        oDetalleIngreso.Comando = _DocumentoIngreso.Comando
        oDetalleIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        dDatoCount = oDetalleIngreso.CuentaPorCondicion(oDetalleIngreso.OpcionCuenta.CuentaPorDocumento)
        If oDetalleIngreso.Err = False Then
            If dDatoCount > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "No se puede asignar el documento " + _DocumentoIngreso.IDDocumentoIngreso + _
                    " a un folio de recepcion porque no existe al menos un detalle de ingreso"
            End If
        Else
            _Err = True
            _ErrorStr = oDetalleIngreso.ErrorStr
        End If
        oDetalleIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Checks that a location row can be selected for the dock; nothing from that row is read
    ''' afterwards.
    ''' </summary>
    Protected Sub ValidaUbicacion()

        Dim oUbicacionAnden As New UbicacionAnden_Class
        oUbicacionAnden.Comando = _DocumentoIngreso.Comando
        oUbicacionAnden.IDBodega = IDBodega
        oUbicacionAnden.IDAnden() = IDAnden
        oUbicacionAnden.SeleccionaProceso(oUbicacionAnden.OpcionConsulta.SeleccionaXAnden)
        If oUbicacionAnden.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicacionAnden.Err
            _ErrorStr = oUbicacionAnden.ErrorStr
        End If
        oUbicacionAnden = Nothing

    End Sub

    ''' <summary>
    ''' Links the current document to a reception on IDAnden. The log type RegistroEntrada is set
    ''' first because _CreaRecepcionSP logs the new reception with it.
    ''' </summary>
    Protected Sub _ControlaAsignaDocto()

        IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.RegistroEntrada
        ValidaUbicacion()
        If _Err = False Then
            _ValidaDetalle()
            If _Err = False Then
                ' When no reception ID is set, a new reception is created and occupies the dock,
                ' which must be Libre. Linking to an existing reception leaves the dock state
                ' alone.
                If IDRecepcionTransporte = Nothing Then
                    IDRecepcionTransporte = _CreaRecepcionSP()
                    If _Err = False Then
                        _ModificaEstadoAnden(_DocumentoIngreso.Comando, AndenPatioComun_Class.EstadoAnden.Ocupado)
                    End If
                Else
                    _Err = False
                    _ErrorStr = Nothing
                End If
                ' Reached after either branch; the link row is written only when nothing has
                ' failed.
                If _Err = False Then
                    _CreaRecepcionDoctoIngreso()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only receptions with an appointment ID are checked. Both flags start as "NO" and are passed
    ''' to Cita_Class together with the shared TransaccionDB. Without an appointment, _Err is left
    ''' as it was.
    ''' </summary>
    Protected Sub _RevisaCitaTransporte()

        Dim oCita As New Cita_Class
        Dim sIDCumplioCitaTransporte As String = "NO"
        Dim sIDNoCumplioCitaTransporte As String = "NO"
        If _RecepcionTransporte.IDCitaTransporte <> Nothing Then
            oCita.CumplidaCita(_RecepcionTransporte.IDCitaTransporte, _
                IDUsuario, sIDCumplioCitaTransporte, sIDNoCumplioCitaTransporte, TransaccionDB)
            If oCita.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oCita.Err
                _ErrorStr = oCita.ErrorStr
            End If
        End If
        oCita = Nothing

    End Sub

    ''' <summary>
    ''' Closes out _RecepcionTransporte. The exit row is appended first so the copy to history
    ''' includes it; then the live log rows are deleted, and finally the reception.
    ''' </summary>
    Protected Sub _ControlaRecepcion()

        _AgregaTransRecepcionTransporte()
        If _Err = False Then
            _CopiaHistTransaccion()
            If _Err = False Then
                _EliminaRecepcionTransporte(_RecepcionTransporte.Comando, _RecepcionTransporte.IDRecepcionTransporte)
            End If
        End If

    End Sub

    Protected Sub _EliminaRecepcionDoctoIngresoXRecepcion()

        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        oRecepcionDoctoIngreso.Comando = _RecepcionTransporte.Comando
        oRecepcionDoctoIngreso.IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        If oRecepcionDoctoIngreso.Err = False Then
            oRecepcionDoctoIngreso.Elimina(RecepcionDoctoIngreso_Class.TipoElimina.PorRecepcion)
            If oRecepcionDoctoIngreso.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oRecepcionDoctoIngreso.Err
                _ErrorStr = oRecepcionDoctoIngreso.ErrorStr
            End If
        Else
            _Err = oRecepcionDoctoIngreso.Err
            _ErrorStr = oRecepcionDoctoIngreso.ErrorStr
        End If
        oRecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Copies the reception's detail rows to history before deleting them; a failed copy skips the
    ''' delete.
    ''' </summary>
    Protected Sub _EliminaRecepcionDetIngresoXRecepcion()

        Dim oRecepcionDetIngreso As New RecepcionDetIngreso_Class
        oRecepcionDetIngreso.Comando = _RecepcionTransporte.Comando
        oRecepcionDetIngreso.IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        oRecepcionDetIngreso.CopiaAHistorico()
        If oRecepcionDetIngreso.Err = False Then
            oRecepcionDetIngreso.Elimina(RecepcionDetIngreso_Class.TipoElimina.PorRecepcion)
            If oRecepcionDetIngreso.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oRecepcionDetIngreso.Err
                _ErrorStr = oRecepcionDetIngreso.ErrorStr
            End If
        Else
            _Err = oRecepcionDetIngreso.Err
            _ErrorStr = oRecepcionDetIngreso.ErrorStr
        End If
        oRecepcionDetIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Registers the truck's exit: details, document links, log and reception are removed in that
    ''' order, any appointment is marked, and the dock is freed. The dock step runs only when
    ''' _IDAnden is nonzero. For an Integer, comparing with Nothing is the same as comparing with 0.
    ''' The step also needs the dock to be Ocupado.
    ''' </summary>
    Protected Sub _ControlaLiberaAndenSP()

        IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.RegistraSalida
        _EliminaRecepcionDetIngresoXRecepcion()
        If _Err = False Then
            _EliminaRecepcionDoctoIngresoXRecepcion()
            If _Err = False Then
                _ControlaRecepcion()
                If _Err = False Then
                    _RevisaCitaTransporte()
                    If _Err = False And (_IDAnden <> Nothing Or _IDAnden <> 0) Then
                        _ModificaEstadoAnden(_RecepcionTransporte.Comando, AndenPatioComun_Class.EstadoAnden.Libre)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' For a combined unload-and-load reception that has just become Descargado, adds a second log
    ''' row, TerminaDescargaEsperaCarga, after the LiberacionAnden row.
    ''' </summary>
    Protected Sub _VerificaDescargaCarga()

        If _RecepcionTransporte.IDTipoRecepcion = AndenPatioComun_Class.TipoRecepcion.DescargaCarga And _
            _RecepcionTransporte.IDEstadoOperacion = AndenPatioComun_Class.EstadoOperacion.Descargado Then
            IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.TerminaDescargaEsperaCarga
            _AgregaTransRecepcionTransporte()
        End If

    End Sub

    ''' <summary>
    ''' Example: a DescargaCarga reception arriving Cargado becomes Descargado on its first release
    ''' and Cargado on its second. Descarga always ends Descargado and Carga always ends Cargado.
    ''' Any other reception type is left unchanged.
    ''' </summary>
    Protected Sub _VerificaEstadoOperacion()

        Select Case _RecepcionTransporte.IDTipoRecepcion
            Case TipoRecepcion.Descarga
                _ModificaEstadoOperacion(EstadoOperacion.Descargado)
            Case TipoRecepcion.Carga
                _ModificaEstadoOperacion(EstadoOperacion.Cargado)
            Case TipoRecepcion.DescargaCarga
                If _RecepcionTransporte.IDEstadoOperacion = EstadoOperacion.Cargado Then
                    _ModificaEstadoOperacion(EstadoOperacion.Descargado)
                Else
                    _ModificaEstadoOperacion(EstadoOperacion.Cargado)
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Frees the dock, clears it from the reception, returns the reception to EsperaAndenCajon,
    ''' updates the operation flag and logs LiberacionAnden. Example: a DescargaCarga reception in
    ''' state 5 that was Cargado ends in state 6, Descargado, with log rows 28 then 36, ready for a
    ''' loading dock.
    ''' </summary>
    Protected Sub _LiberarAnden()

        Dim iIDAnden As Integer = 0
        _ModificaEstadoAnden(_RecepcionTransporte.Comando, AndenPatioComun_Class.EstadoAnden.Libre)
        If _Err = False Then
            _ModificaAndenRecepcion(iIDAnden)
            If _Err = False Then
                _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon)
                If _Err = False Then
                    _VerificaEstadoOperacion()
                    If _Err = False Then
                        IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.LiberacionAnden
                        _AgregaTransRecepcionTransporte()
                        If _Err = False Then
                            _VerificaDescargaCarga()
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Release requires PendientePorLiberar, and this reception must be the one occupying IDAnden.
    ''' </summary>
    Protected Sub _ControlaLiberaAnden()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.PendientePorLiberar Then
            _ValidaAndenRecepcion()
            If _Err = False Then
                _LiberarAnden()
            End If
        Else
            _Err = True
            _ErrorStr = "No se puede liberar el anden " + IDAnden.ToString() + ", la recepcion " + _
                IDRecepcionTransporte + " con placas " + _RecepcionTransporte.PlacaTractor + _
                " se encuentra en estado " + _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    ''' <summary>
    ''' Marks a loading reception as waiting for dock release and logs PendientePorLiberar; the
    ''' unloading twin below does the same.
    ''' </summary>
    Protected Sub _PendLiberarAndenCarga()

        _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.PendientePorLiberar)
        If _Err = False Then
            IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.PendientePorLiberar
            _AgregaTransRecepcionTransporte()
        End If

    End Sub

    Protected Sub _ControlaPendLiberarAndenCarga()

        ' Only a reception in ComienzaCarga may move to PendientePorLiberar by this path.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ComienzaCarga Then
            _PendLiberarAndenCarga()
        Else
            _Err = True
            _ErrorStr = "No se puede liberar el anden de la carga, la recepcion " + _
                IDRecepcionTransporte + " con placas " + _RecepcionTransporte.PlacaTractor + _
                " se encuentra en estado " + _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    Protected Sub _PendLiberarAndenDescarga()

        _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.PendientePorLiberar)
        If _Err = False Then
            IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.PendientePorLiberar
            _AgregaTransRecepcionTransporte()
        End If

    End Sub

    Protected Sub _ControlaPendLiberarAndenDescarga()

        ' Only a reception in ComienzaDescarga may move to PendientePorLiberar by this path.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ComienzaDescarga Then
            _PendLiberarAndenDescarga()
        Else
            _Err = True
            _ErrorStr = "No se puede liberar el anden de la descarga, la recepcion " + _
                IDRecepcionTransporte + " con placas " + _RecepcionTransporte.PlacaTractor + _
                " se encuentra en estado " + _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    Protected Sub _ComienzaCarga()

        _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.ComienzaCarga)
        If _Err = False Then
            IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.ComienzaCarga
            _AgregaTransRecepcionTransporte()
        End If

    End Sub

    Protected Sub _ControlaComienzaCarga()

        ' Loading may start only from ConfirmacionAnden. When chained after
        ' _ControlaConfirmaAnden, this check sees the state that call just set.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionAnden Then
            _ComienzaCarga()
        Else
            _Err = True
            _ErrorStr = "No se puede comenzar la carga, la recepcion " + _
                IDRecepcionTransporte + " con placas " + _RecepcionTransporte.PlacaTractor + _
                " se encuentra en estado " + _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    Protected Sub _ComienzaDescarga()

        _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.ComienzaDescarga)
        If _Err = False Then
            IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.ComienzaDescarga
            _AgregaTransRecepcionTransporte()
        End If

    End Sub

    Protected Sub _ControlaComienzaDescarga()

        ' Unloading may start only from ConfirmacionAnden.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionAnden Then
            _ComienzaDescarga()
        Else
            _Err = True
            _ErrorStr = "No se puede comenzar la descarga, la recepcion " + _
                IDRecepcionTransporte + " con placas " + _RecepcionTransporte.PlacaTractor + _
                " se encuentra en estado " + _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    ''' <summary>
    ''' Takes a confirmed reception back to AsignacionAnden. The dock's state is not changed,
    ''' because the reception still holds it.
    ''' </summary>
    Protected Sub _DesconfirmarAnden()

        _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.AsignacionAnden)
        If _Err = False Then
            IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.DesconfirmacionAnden
            _AgregaTransRecepcionTransporte()
        End If

    End Sub

    Protected Sub _ControlaDesconfirmaAnden()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionAnden Then
            _DesconfirmarAnden()
        Else
            _Err = True
            _ErrorStr = "No se puede desconfirmar el anden " + IDAnden.ToString + _
                ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                _RecepcionTransporte.PlacaTractor + " se encuentra en estado " + _
                _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    Protected Sub _ConfirmarAnden()

        _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.ConfirmacionAnden)
        If _Err = False Then
            IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.ConfirmacionAnden
            _AgregaTransRecepcionTransporte()
        End If

    End Sub

    Protected Sub _ControlaConfirmaAnden()

        ' Confirmation is allowed only from AsignacionAnden.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionAnden Then
            _ConfirmarAnden()
        Else
            _Err = True
            _ErrorStr = "No se puede confirmar el anden " + IDAnden.ToString + ", la recepcion " + _
                IDRecepcionTransporte + " con placas " + _RecepcionTransporte.PlacaTractor + _
                " se encuentra en estado " + _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    ''' <summary>
    ''' Removes the dock from the reception without touching the dock's own state, then sets
    ''' EsperaAndenCajon and logs DesasignacionAnden.
    ''' </summary>
    Protected Sub _DesasignarAndenSiCP()

        Dim iIDAnden As Integer = 0
        _ModificaAndenRecepcion(iIDAnden)
        If _Err = False Then
            _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon)
            If _Err = False Then
                IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.DesasignacionAnden
                _AgregaTransRecepcionTransporte()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same as _DesasignarAndenSiCP, but first frees the dock, which must be Ocupado.
    ''' </summary>
    Protected Sub _DesasignarAndenNoCP()

        Dim iIDAnden As Integer = 0
        _ModificaEstadoAnden(_RecepcionTransporte.Comando, AndenPatioComun_Class.EstadoAnden.Libre)
        If _Err = False Then
            _ModificaAndenRecepcion(iIDAnden)
            If _Err = False Then
                _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon)
                If _Err = False Then
                    IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.DesasignacionAnden
                    _AgregaTransRecepcionTransporte()
                End If
            End If
        End If

    End Sub

    Protected Sub _ControlaDesasignaAndenCarga()

        ' Only a reception in AsignacionAnden that occupies IDAnden may be unassigned. CargaPiso
        ' "NO" also frees the dock; any other value leaves the dock's state as it is.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionAnden Then
            _ValidaAndenRecepcion()
            If _Err = False Then
                If CargaPiso = "NO" Then
                    _DesasignarAndenNoCP()
                Else
                    _DesasignarAndenSiCP()
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "No se puede desasignar el anden " + _
                IDAnden.ToString + ", la recepcion " + IDRecepcionTransporte + _
                " con placas " + _RecepcionTransporte.PlacaTractor + " se encuentra en estado " + _
                _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    ''' <summary>
    ''' Passes only when the reception occupying IDAnden is IDRecepcionTransporte; otherwise the
    ''' message names the actual occupant.
    ''' </summary>
    Protected Sub _ValidaAndenRecepcion()

        Dim oDatoRecepcionTransporte As New RecepcionTransporte_Class
        oDatoRecepcionTransporte.IDBodega = IDBodega
        oDatoRecepcionTransporte.IDAnden = IDAnden

        oDatoRecepcionTransporte.SeleccionaProceso(oDatoRecepcionTransporte.OpcionConsulta.SeleccionaXAndenOcupado)
        If oDatoRecepcionTransporte.Err = False Then
            If IDRecepcionTransporte = oDatoRecepcionTransporte.IDRecepcionTransporte Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "La recepcion " + _
                    oDatoRecepcionTransporte.IDRecepcionTransporte + " con placas " + _
                    oDatoRecepcionTransporte.PlacaTractor + " no tiene asignado el anden " + _
                    IDAnden.ToString + " de la bodega " + IDBodega.ToString
            End If
        Else
            _Err = oDatoRecepcionTransporte.Err
            _ErrorStr = oDatoRecepcionTransporte.ErrorStr
        End If
        oDatoRecepcionTransporte = Nothing

    End Sub

    Protected Sub _ControlaDesasignaAndenDescarga()

        ' Unassigning an unloading dock always frees the dock.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionAnden Then
            _ValidaAndenRecepcion()
            If _Err = False Then
                _DesasignarAndenNoCP()
            End If
        Else
            _Err = True
            _ErrorStr = "No se puede desasignar el anden " + _
                IDAnden.ToString + ", la recepcion " + IDRecepcionTransporte + _
                " con placas " + _RecepcionTransporte.PlacaTractor + " se encuentra en estado " + _
                _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    ''' <summary>
    ''' Called only after a positive occupancy count. It loads the occupant to name it in the error,
    ''' so a successful read still ends with _Err set to True and blocks the assignment.
    ''' </summary>
    Protected Sub _DatosAndenOcupado()

        Dim oDatoRecepcionTransporte As New RecepcionTransporte_Class
        oDatoRecepcionTransporte.IDBodega = IDBodega
        oDatoRecepcionTransporte.IDAnden = IDAnden

        oDatoRecepcionTransporte.SeleccionaProceso(oDatoRecepcionTransporte.OpcionConsulta.SeleccionaXAndenOcupado)
        If oDatoRecepcionTransporte.Err = False Then
            _Err = True
            _ErrorStr = "No se puede asignar el anden, la recepcion " + _
                oDatoRecepcionTransporte.IDRecepcionTransporte + " con placas " + _
                oDatoRecepcionTransporte.PlacaTractor + " tiene asignado el anden " + _
                IDAnden.ToString + " de la bodega " + IDBodega.ToString
        Else
            _Err = oDatoRecepcionTransporte.Err
            _ErrorStr = oDatoRecepcionTransporte.ErrorStr
        End If
        oDatoRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Any occupant blocks the assignment, whichever reception it is; a zero count clears the
    ''' error.
    ''' </summary>
    Protected Sub _ValidaAnden()

        Dim lDatoCount As Long
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.IDBodega = IDBodega
        oRecepcionTransporte.IDAnden = IDAnden
        lDatoCount = oRecepcionTransporte.CuentaPorCondicion(oRecepcionTransporte.OpcionCuenta.CuentaPorAndenOcupado)
        If oRecepcionTransporte.Err = False Then
            If lDatoCount > 0 Then
                _DatosAndenOcupado()
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If
        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Occupies the dock (it must be Libre), records it on the reception, sets AsignacionAnden and
    ''' logs it. The dock is written first, so a busy dock stops the flow before the reception
    ''' changes.
    ''' </summary>
    Protected Sub _AsignarAndenSiCP()

        _ModificaEstadoAnden(_RecepcionTransporte.Comando, AndenPatioComun_Class.EstadoAnden.Ocupado)
        If _Err = False Then
            _ModificaAndenRecepcion(IDAnden)
            If _Err = False Then
                _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.AsignacionAnden)
                If _Err = False Then
                    IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.AsignacionAnden
                    _AgregaTransRecepcionTransporte()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Performs the same four steps as _AsignarAndenSiCP.
    ''' </summary>
    Protected Sub _AsignarAndenNoCP()

        _ModificaEstadoAnden(_RecepcionTransporte.Comando, AndenPatioComun_Class.EstadoAnden.Ocupado)
        If _Err = False Then
            _ModificaAndenRecepcion(IDAnden)
            If _Err = False Then
                _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.AsignacionAnden)
                If _Err = False Then
                    IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.AsignacionAnden
                    _AgregaTransRecepcionTransporte()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loading assignment for a truck that is not loaded. From states 9, 6, 7 or 8 it assigns,
    ''' confirms and starts loading in one call, since each step leaves the new state on
    ''' _RecepcionTransporte for the next check. Example: a reception in EsperaAndenCajon (6) ends
    ''' in ComienzaCarga (4), with log rows 24, 26 and 35.
    ''' </summary>
    Protected Sub _ControlaAsignaAndenNoCCSiCP()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.RegistraEntrada Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionCajon Then
            _ValidaAnden()
            If _Err = False Then
                _AsignarAndenSiCP()
                If _Err = False Then
                    _ControlaConfirmaAnden()
                    If _Err = False Then
                        _ControlaComienzaCarga()
                    End If
                End If
            End If
        Else
            _Err = True
            ' The rejection names the reception's current dock when it has one; otherwise it names
            ' the reception's state.
            If _RecepcionTransporte.IDAnden <> 0 Then
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " tiene asignado el anden " + _
                    _RecepcionTransporte.IDAnden.ToString + " de la bodega " + _
                    _RecepcionTransporte.IDBodega.ToString
            Else
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " se encuentra en estado " + _
                    _RecepcionTransporte.NombreEstadoRecepcion
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same chain as the SiCP variant, using _AsignarAndenNoCP.
    ''' </summary>
    Protected Sub _ControlaAsignaAndenNoCCNoCP()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.RegistraEntrada Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionCajon Then
            _ValidaAnden()
            If _Err = False Then
                _AsignarAndenNoCP()
                If _Err = False Then
                    _ControlaConfirmaAnden()
                    If _Err = False Then
                        _ControlaComienzaCarga()
                    End If
                End If
            End If
        Else
            _Err = True
            If _RecepcionTransporte.IDAnden <> 0 Then
                _ErrorStr = "No se puede asignar el anden, " + IDAnden.ToString + _
                    " la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " tiene asignado el anden " + _
                    _RecepcionTransporte.IDAnden.ToString + " de la bodega " + _
                    _RecepcionTransporte.IDBodega.ToString
            Else
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " se encuentra en estado " + _
                    _RecepcionTransporte.NombreEstadoRecepcion
            End If
        End If

    End Sub

    ''' <summary>
    ''' The truck is already loaded, so only the assignment is made; confirmation and loading start
    ''' are left to later actions.
    ''' </summary>
    Protected Sub _ControlaAsignaAndenSiCCSiCP()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.RegistraEntrada Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionCajon Then
            _ValidaAnden()
            If _Err = False Then
                _AsignarAndenSiCP()
            End If
        Else
            _Err = True
            If _RecepcionTransporte.IDAnden <> 0 Then
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " tiene asignado el anden " + _
                    _RecepcionTransporte.IDAnden.ToString + " de la bodega " + _
                    _RecepcionTransporte.IDBodega.ToString
            Else
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " se encuentra en estado " + _
                    _RecepcionTransporte.NombreEstadoRecepcion
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loaded truck with CargaPiso "NO": only the assignment is made.
    ''' </summary>
    Protected Sub _ControlaAsignaAndenSiCCNoCP()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.RegistraEntrada Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionCajon Then
            _ValidaAnden()
            If _Err = False Then
                _AsignarAndenNoCP()
            End If
        Else
            _Err = True
            If _RecepcionTransporte.IDAnden <> 0 Then
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " tiene asignado el anden " + _
                    _RecepcionTransporte.IDAnden.ToString + " de la bodega " + _
                    _RecepcionTransporte.IDBodega.ToString
            Else
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " se encuentra en estado " + _
                    _RecepcionTransporte.NombreEstadoRecepcion
            End If
        End If

    End Sub

    ''' <summary>
    ''' Picks one of four variants from the two flags. Example: CargaCamion "SI" with CargaPiso "NO"
    ''' only assigns, while CargaCamion "NO" with CargaPiso "SI" assigns, confirms and starts
    ''' loading.
    ''' </summary>
    Protected Sub _ControlaAsignaAndenCarga()

        If CargaCamion = "SI" Then
            If CargaPiso = "NO" Then
                _ControlaAsignaAndenSiCCNoCP()
            Else
                _ControlaAsignaAndenSiCCSiCP()
            End If
        Else
            If CargaPiso = "NO" Then
                _ControlaAsignaAndenNoCCNoCP()
            Else
                _ControlaAsignaAndenNoCCSiCP()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unloading assignment. From states 9, 6, 7 or 8, and with no other occupant on the dock, the
    ''' dock is occupied and the reception set to AsignacionAnden.
    ''' </summary>
    Protected Sub _ControlaAsignaAndenDescarga()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.RegistraEntrada Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.ConfirmacionCajon Then
            _ValidaAnden()
            If _Err = False Then
                _AsignarAndenNoCP()
            End If
        Else
            _Err = True
            If _RecepcionTransporte.IDAnden <> 0 Then
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " tiene asignado el anden " + _
                    _RecepcionTransporte.IDAnden.ToString + " de la bodega " + _
                    _RecepcionTransporte.IDBodega.ToString
            Else
                _ErrorStr = "No se puede asignar el anden " + IDAnden.ToString + _
                    ", la recepcion " + IDRecepcionTransporte + " con placas " + _
                    _RecepcionTransporte.PlacaTractor + " se encuentra en estado " + _
                    _RecepcionTransporte.NombreEstadoRecepcion
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves a reception from its slot to a loading dock. A slot that is only assigned is confirmed
    ''' first; then the slot is released, leaving state 6, which the assignment check accepts.
    ''' Example: state 7 goes to 8 (log 31), then 6 (log 33), then 1 (log 24), or further along the
    ''' chain for a truck that is not loaded.
    ''' </summary>
    Protected Sub _ControlaMoverDeCajonAAndenCarga()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon Then
            _ConfirmarCajon()
        End If
        If _Err = False Then
            _LiberarCajon()
            If _Err = False Then
                _ControlaAsignaAndenCarga()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same move for unloading; the final assignment leaves the reception in AsignacionAnden.
    ''' </summary>
    Protected Sub _ControlaMoverDeCajonAAndenDescarga()

        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon Then
            _ConfirmarCajon()
        End If
        If _Err = False Then
            _LiberarCajon()
            If _Err = False Then
                _ControlaAsignaAndenDescarga()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes only when the reception occupying the slot at the class's coordinates is
    ''' IDRecepcionTransporte.
    ''' </summary>
    Protected Sub _ValidaCajonRecepcion()

        Dim oDatoRecepcionTransporte As New RecepcionTransporte_Class
        oDatoRecepcionTransporte.IDBodega = IDBodega
        oDatoRecepcionTransporte.IDAreaCajon = IDAreaCajon
        oDatoRecepcionTransporte.IDPasilloCajon = IDPasilloCajon
        oDatoRecepcionTransporte.IDLadoCajon = IDLadoCajon
        oDatoRecepcionTransporte.IDCajon = IDCajon

        oDatoRecepcionTransporte.SeleccionaProceso(oDatoRecepcionTransporte.OpcionConsulta.SeleccionaXCajonOcupado)
        If oDatoRecepcionTransporte.Err = False Then
            If IDRecepcionTransporte = oDatoRecepcionTransporte.IDRecepcionTransporte Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "La recepcion " & _
                    oDatoRecepcionTransporte.IDRecepcionTransporte & " con placas " & _
                    oDatoRecepcionTransporte.PlacaTractor & " no tiene asignado el cajon " & _
                    IDCajon.ToString & " con coordenadas " & _
                    IDAreaCajon.ToString & "," & _
                    IDPasilloCajon & "," & _
                    IDLadoCajon & _
                    " de la bodega " & IDBodega.ToString
            End If
        Else
            _Err = oDatoRecepcionTransporte.Err
            _ErrorStr = oDatoRecepcionTransporte.ErrorStr
        End If
        oDatoRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Frees the slot at the class's coordinates, clears all four coordinates on the reception,
    ''' sets EsperaAndenCajon and logs LiberacionCajon. There is no state check here; callers decide
    ''' when it may run.
    ''' </summary>
    Protected Sub _LiberarCajon()

        Dim iIDAreaCajon As Integer = 0
        Dim sIDPasilloCajon As String = Nothing
        Dim iIDLadoCajon As Integer = 0
        Dim iIDCajon As Integer = 0
        _ModificaEstadoCajon(AndenPatioComun_Class.EstadoCajon.Libre)
        If _Err = False Then
            _ModificaCajonRecepcion(iIDAreaCajon, sIDPasilloCajon, iIDLadoCajon, iIDCajon)
            If _Err = False Then
                _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon)
                If _Err = False Then
                    IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.LiberacionCajon
                    _AgregaTransRecepcionTransporte()
                End If
            End If
        End If

    End Sub

    Protected Sub _ControlaLiberaCajon()

        ' Slot release through the action path requires PendientePorLiberar, and this reception
        ' must occupy the slot.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.PendientePorLiberar Then
            _ValidaCajonRecepcion()
            If _Err = False Then
                _LiberarCajon()
            End If
        Else
            _Err = True
            _ErrorStr = "No se puede liberar el cajon " & IDCajon.ToString & _
                " con coordenadas " & _
                IDAreaCajon.ToString & "," & _
                IDPasilloCajon & "," & _
                IDLadoCajon & _
                ", la recepcion " & IDRecepcionTransporte & " con placas " & _
                _RecepcionTransporte.PlacaTractor & " se encuentra en estado " & _
                _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    Protected Sub _ConfirmarCajon()

        _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.ConfirmacionCajon)
        If _Err = False Then
            IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.ConfirmacionCajon
            _AgregaTransRecepcionTransporte()
        End If

    End Sub

    Protected Sub _ControlaConfirmaCajon()

        ' Confirmation is allowed only from AsignacionCajon.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon Then
            _ConfirmarCajon()
        Else
            _Err = True
            _ErrorStr = "No se puede confirmar el cajon " & IDCajon.ToString & _
                " con coordenadas " & _
                IDAreaCajon.ToString & "," & _
                IDPasilloCajon & "," & _
                IDLadoCajon & _
                ", la recepcion " & IDRecepcionTransporte & " con placas " & _
                _RecepcionTransporte.PlacaTractor & " se encuentra en estado " & _
                _RecepcionTransporte.NombreEstadoRecepcion
        End If

    End Sub

    ''' <summary>
    ''' Slot counterpart of _DatosAndenOcupado: a successful load of the occupant sets _Err to True
    ''' with a message naming it.
    ''' </summary>
    Protected Sub _DatosCajonOcupado()

        Dim oDatoRecepcionTransporte As New RecepcionTransporte_Class
        oDatoRecepcionTransporte.IDBodega = IDBodega
        oDatoRecepcionTransporte.IDAreaCajon = IDAreaCajon
        oDatoRecepcionTransporte.IDPasilloCajon = IDPasilloCajon
        oDatoRecepcionTransporte.IDLadoCajon = IDLadoCajon
        oDatoRecepcionTransporte.IDCajon = IDCajon

        oDatoRecepcionTransporte.SeleccionaProceso(oDatoRecepcionTransporte.OpcionConsulta.SeleccionaXCajonOcupado)
        If oDatoRecepcionTransporte.Err = False Then
            _Err = True
            _ErrorStr = "No se puede asignar el cajon, la recepcion " & _
                oDatoRecepcionTransporte.IDRecepcionTransporte & " con placas " & _
                oDatoRecepcionTransporte.PlacaTractor & " tiene asignado el cajon " & _
                IDCajon.ToString & " con coordenadas " & _
                IDAreaCajon.ToString & "," & _
                IDPasilloCajon & "," & _
                IDLadoCajon & _
                " de la bodega " & IDBodega.ToString
        Else
            _Err = oDatoRecepcionTransporte.Err
            _ErrorStr = oDatoRecepcionTransporte.ErrorStr
        End If
        oDatoRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Counts the receptions occupying the slot. Any occupant blocks the assignment; zero clears
    ''' the error.
    ''' </summary>
    Protected Sub _ValidaCajon()

        Dim lDatoCount As Long
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.IDBodega = IDBodega
        oRecepcionTransporte.IDAreaCajon = IDAreaCajon
        oRecepcionTransporte.IDPasilloCajon = IDPasilloCajon
        oRecepcionTransporte.IDLadoCajon = IDLadoCajon
        oRecepcionTransporte.IDCajon = IDCajon
        lDatoCount = oRecepcionTransporte.CuentaPorCondicion(oRecepcionTransporte.OpcionCuenta.CuentaPorCajonOcupado)
        If oRecepcionTransporte.Err = False Then
            If lDatoCount > 0 Then
                _DatosCajonOcupado()
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If
        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Occupies the slot, writes its coordinates on the reception, sets AsignacionCajon and logs
    ''' it. The slot is written first, so a failure there stops the flow before the reception
    ''' changes.
    ''' </summary>
    Protected Sub _AsignarCajon()

        _ModificaEstadoCajon(AndenPatioComun_Class.EstadoCajon.Ocupado)
        If _Err = False Then
            _ModificaCajonRecepcion(IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon)
            If _Err = False Then
                _ModificaEstadoRecepcion(AndenPatioComun_Class.EstadoRecepcion.AsignacionCajon)
                If _Err = False Then
                    IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.AsignacionCajon
                    _AgregaTransRecepcionTransporte()
                End If
            End If
        End If

    End Sub

    Protected Sub _ControlaAsignaCajon()

        ' Slots can be assigned only from RegistraEntrada or EsperaAndenCajon. When the
        ' reception's IDCajon is nonzero, the rejection names the slot it already holds.
        If _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.RegistraEntrada Or _
            _RecepcionTransporte.IDEstadoRecepcion = AndenPatioComun_Class.EstadoRecepcion.EsperaAndenCajon Then
            _ValidaCajon()
            If _Err = False Then
                _AsignarCajon()
            End If
        Else
            _Err = True
            If _RecepcionTransporte.IDCajon <> 0 Then
                _ErrorStr = "No se puede asignar el cajon, la recepcion " & _
                    IDRecepcionTransporte & " con placas " & _
                    _RecepcionTransporte.PlacaTractor & " tiene asignado el cajon " & _
                    _RecepcionTransporte.IDCajon.ToString & " con coordenadas " & _
                    _RecepcionTransporte.IDAreaCajon.ToString & "," & _
                    _RecepcionTransporte.IDPasilloCajon & "," & _
                    _RecepcionTransporte.IDLadoCajon & _
                    " de la bodega " & _RecepcionTransporte.IDBodega.ToString
            Else
                _ErrorStr = "No se puede asignar el cajon " & IDCajon.ToString & _
                    " con coordenadas " & _
                    IDAreaCajon.ToString & "," & _
                    IDPasilloCajon & "," & _
                    IDLadoCajon & _
                    ", la recepcion " & IDRecepcionTransporte & " con placas " & _
                    _RecepcionTransporte.PlacaTractor & " se encuentra en estado " & _
                    _RecepcionTransporte.NombreEstadoRecepcion
            End If
        End If

    End Sub


    ''' <summary>
    ''' Document-linking entry that always ends with _Procesa, whatever FinTransaccion holds. It may
    ''' open the transaction, then hands its command to _DocumentoIngreso, loads the document and
    ''' links it.
    ''' </summary>
    Protected Sub _AsociaDoctoAAnden(ByVal bUnDocumento As Boolean)

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _DocumentoIngreso.Comando = TransaccionDB.cmd
        _DatosDocumentoIngreso()
        If _Err = False Then
            _ControlaAsignaDocto()
        End If
        _Procesa()

    End Sub

    ''' <summary>
    ''' Multi-step variant. With FinTransaccion "NO" it loads and links the document and keeps the
    ''' transaction open; with "SI" it skips the work and only commits or rolls back. A caller can
    ''' link several documents by passing InicioTransaccion "SI" on the first call and finishing
    ''' with FinTransaccion "SI". Any other FinTransaccion value does neither and only rolls back on
    ''' error.
    ''' </summary>
    Protected Sub _AsociaDoctoAAnden()

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        If FinTransaccion = "NO" Then
            _DocumentoIngreso.Comando = TransaccionDB.cmd
            _DatosDocumentoIngreso()
            If _Err = False Then
                _ControlaAsignaDocto()
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            ' An error rolls back at once, even when the transaction was meant to stay open.
            If _Err = True Then
                _Rollback()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlinking counterpart of the single-call linking entry; it also always ends with _Procesa.
    ''' </summary>
    Protected Sub _DesasociaDoctoAAnden(ByVal bUnDocumento As Boolean)

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _DocumentoIngreso.Comando = TransaccionDB.cmd
        _DatosDocumentoIngreso()
        If _Err = False Then
            _ControlaDesasignaDocto()
        End If
        _Procesa()

    End Sub

    ''' <summary>
    ''' Multi-step unlinking entry, with the same FinTransaccion handling as the parameterless
    ''' _AsociaDoctoAAnden.
    ''' </summary>
    Protected Sub _DesasociaDoctoAAnden()

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        If FinTransaccion = "NO" Then
            _DocumentoIngreso.Comando = TransaccionDB.cmd
            _DatosDocumentoIngreso()
            If _Err = False Then
                _ControlaDesasignaDocto()
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Registers the exit of the reception found on IDAnden. The dock lookup also sets
    ''' IDRecepcionTransporte, which the deletions use.
    ''' </summary>
    Protected Sub _LiberaAndenSP()

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _RecepcionTransporte.Comando = TransaccionDB.cmd
        _DatosRecepcionXAnden()
        If _Err = False Then
            _ControlaLiberaAndenSP()
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Exit by reception ID. The reception is loaded by IDRecepcionTransporte, and that lookup does
    ''' not change IDAnden, so the dock freed at the end is whatever IDAnden the caller set.
    ''' </summary>
    Protected Sub _LiberaAndenSP(ByVal bPorRecepcion As Boolean)

        IDTipoTransaccion = AndenPatioComun_Class.TipoTransaccion.RegistraSalida
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _RecepcionTransporte.Comando = TransaccionDB.cmd
        _DatosRecepcionXRecepcion()
        If _Err = False Then
            _ControlaLiberaAndenSP()
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Main dock entry: loads _RecepcionTransporte by IDRecepcionTransporte and dispatches the
    ''' action. IDAnden and the CargaCamion and CargaPiso flags must be set by the caller. An action
    ''' code outside AccionAnden makes no change and leaves _Err as the load set it.
    ''' </summary>
    Protected Sub _AccionAnden(ByVal iAccionAnden As Integer)

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _RecepcionTransporte.Comando = TransaccionDB.cmd
        _DatosRecepcionXRecepcion()
        If _Err = False Then
            Select Case iAccionAnden
                Case AccionAnden.AsignarAndenDescarga
                    _ControlaAsignaAndenDescarga()
                Case AccionAnden.AsignarAndenCarga
                    _ControlaAsignaAndenCarga()
                Case AccionAnden.DesasignarAndenDescarga
                    _ControlaDesasignaAndenDescarga()
                Case AccionAnden.DesasignarAndenCarga
                    _ControlaDesasignaAndenCarga()
                Case AccionAnden.ConfirmarAnden
                    _ControlaConfirmaAnden()
                Case AccionAnden.DesconfirmarAnden
                    _ControlaDesconfirmaAnden()
                Case AccionAnden.ComienzaDescarga
                    _ControlaComienzaDescarga()
                Case AccionAnden.ComienzaCarga
                    _ControlaComienzaCarga()
                Case AccionAnden.PendLiberarAndenDescarga
                    _ControlaPendLiberarAndenDescarga()
                Case AccionAnden.PendLiberarAndenCarga
                    _ControlaPendLiberarAndenCarga()
                Case AccionAnden.LiberarAnden
                    _ControlaLiberaAnden()
            End Select
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Entry for moving a reception from its slot to a loading dock. It needs the slot coordinates,
    ''' IDAnden and both load flags to be set.
    ''' </summary>
    Protected Sub _AccionMoverDeCajonAAndenCarga()

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _RecepcionTransporte.Comando = TransaccionDB.cmd
        _DatosRecepcionXRecepcion()
        If _Err = False Then
            _ControlaMoverDeCajonAAndenCarga()
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Entry for moving a reception from its slot to an unloading dock; the load flags are not read
    ''' on this path.
    ''' </summary>
    Protected Sub _AccionMoverDeCajonAAndenDescarga()

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _RecepcionTransporte.Comando = TransaccionDB.cmd
        _DatosRecepcionXRecepcion()
        If _Err = False Then
            _ControlaMoverDeCajonAAndenDescarga()
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Slot entry: loads the reception by ID and dispatches assign, confirm or release using the
    ''' class's slot coordinates.
    ''' </summary>
    Protected Sub _AccionCajon(ByVal iAccionCajon As Integer)

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _RecepcionTransporte.Comando = TransaccionDB.cmd
        _DatosRecepcionXRecepcion()
        If _Err = False Then
            Select Case iAccionCajon
                Case AccionCajon.AsignarCajon
                    _ControlaAsignaCajon()
                Case AccionCajon.ConfirmarCajon
                    _ControlaConfirmaCajon()
                Case AccionCajon.LiberarCajon
                    _ControlaLiberaCajon()
            End Select
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If

    End Sub

End Class
