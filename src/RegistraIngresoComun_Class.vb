' Registers a transport's entry into a warehouse yard. It loads the dock and box assignment modes,
' rejects plates already in the yard, and validates or assigns a dock (anden) or, failing that, a
' box (cajon). It then generates a reception ID, inserts the reception with its log rows and
' document links, and commits or rolls back. Every step reports through the inherited
' _Err/_ErrorStr pair, and callers check it before the next step. All data lives in
' _RecepcionTransporte, and the database work shares the command taken from TransaccionDB.
' _RegistroIngreso fixes the order of calls, and the "SI" flags in InicioTransaccion and
' FinTransaccion decide whether it opens and finishes the transaction itself.
Imports System.Web
Imports System.Configuration

''' <summary>
''' Status travels through _Err and _ErrorStr inherited from ErrorGenerica_Class. Each helper
''' overwrites them, so the message left is that of the first failing step, unless a later rollback
''' fails and replaces it.
''' </summary>
Public Class RegistraIngresoComun_Class
    Inherits ErrorGenerica_Class

#Region " Tipos "

    ''' <summary>
    ''' Each value is written as IDTipoTransaccion on a log row by _AgregaTransRecepcionTransporte.
    ''' _RegistroIngreso uses RegistroEntrada, and _RevisaEstadoRecepcion uses the others.
    ''' </summary>
    Protected Enum TipoTransaccion
        AsignacionAnden = 24
        ConfirmacionAnden = 26
        AsignacionCajon = 29
        ConfirmacionCajon = 31
        RegistroEntrada = 37
        EsperaAndenCajon = 39
    End Enum

    ''' <summary>
    ''' Only Ocupado is used in this class; it is passed to _ModificaEstadoCajon when a box is
    ''' taken.
    ''' </summary>
    Protected Enum EstadoCajon
        Libre = 1
        Ocupado = 2
        Bloqueado = 3
    End Enum

    ''' <summary>
    ''' Only Ocupado is used in this class; it is passed to _ModificaEstadoAnden when a dock is
    ''' taken.
    ''' </summary>
    Protected Enum EstadoAnden
        Libre = 1
        Ocupado = 2
        Bloqueado = 3
        Reservado = 4
    End Enum

    ''' <summary>
    ''' Stored in IDEstadoRecepcion. _VerificaEstadoRecepcion yields only EsperaAndenCajon,
    ''' AsignacionAnden or AsignacionCajon, and _RevisaEstadoRecepcion maps states to log rows.
    ''' </summary>
    Protected Enum EstadoRecepcion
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
    ''' Compared with TipoDocumento. Only DocumentoEntrada causes documents to be read or linked;
    ''' the other two values are accepted but do nothing here.
    ''' </summary>
    Protected Enum TpoDocumento
        DocumentoEntrada = 1
        DocumentoSalida = 2
        Embarque = 3
    End Enum

#End Region

#Region " Variables "

    ''' <summary>
    ''' Holds all reception data, and the public properties read and write it directly. It is never
    ''' created in this class, so it must be assigned before any property is used.
    ''' </summary>
    Protected _RecepcionTransporte As RecepcionTransporte_Class
    ''' <summary>
    ''' The two assignment modes are loaded by _ConfiguracionAndenPatio and compared against
    ''' "Automatico" and "Man/Auto". Any other value, including empty, turns automatic assignment
    ''' off.
    ''' </summary>
    Protected _IDUsuario, _AsignaAndenEnIngreso, _AsignaCajonEnIngreso As String
    Protected _IDTipoTransaccion, _TipoDocumento As Integer
    ''' <summary>
    ''' Comma-separated document IDs, split one at a time with ObtieneSubCadena.
    ''' </summary>
    Protected _ListaDocumentos As String
    ''' <summary>
    ''' InicioTransaccion and FinTransaccion hold "SI" to make _RegistroIngreso open, respectively
    ''' finish, the database transaction itself. Any other value leaves that step to the caller.
    ''' </summary>
    Protected _InicioTransaccion As String
    Protected _FinTransaccion As String
    ''' <summary>
    ''' Declared without a type, so it is Object, and its members cmd, commit, rollback, Err and
    ''' ErrorStr are resolved at run time.
    ''' </summary>
    Protected _TransaccionDB
#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Every public property below passes straight through to _RecepcionTransporte, so using one
    ''' before that field is set raises a NullReferenceException.
    ''' </summary>
    Public Property IDRecepcionTransporte() As String
        Get
            Return _RecepcionTransporte.IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.IDRecepcionTransporte = Value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _RecepcionTransporte.IDBodega
        End Get
        Set(ByVal value As Long)
            _RecepcionTransporte.IDBodega = value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return _RecepcionTransporte.IDCompania
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDCompania = Value
        End Set
    End Property

    Public Property IDTipoRecepcion() As Integer
        Get
            Return _RecepcionTransporte.IDTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDTipoRecepcion = Value
        End Set
    End Property

    Public Property IDSubTipoRecepcion() As Integer
        Get
            Return _RecepcionTransporte.IDSubTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDSubTipoRecepcion = Value
        End Set
    End Property

    Public Property IDEstadoRecepcion() As Integer
        Get
            Return _RecepcionTransporte.IDEstadoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDEstadoRecepcion = Value
        End Set
    End Property

    Public Property IDEstadoOperacion() As Integer
        Get
            Return _RecepcionTransporte.IDEstadoOperacion
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDEstadoOperacion = Value
        End Set
    End Property

    Public Property IDTipoTransporte() As Integer
        Get
            Return _RecepcionTransporte.IDTipoTransporte
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDTipoTransporte = Value
        End Set
    End Property

    Public Property IDUnidadTransporte() As Integer
        Get
            Return _RecepcionTransporte.IDUnidadTransporte
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDUnidadTransporte = Value
        End Set
    End Property

    Public Property IDCitaTransporte() As String
        Get
            Return _RecepcionTransporte.IDCitaTransporte
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.IDCitaTransporte = Value
        End Set
    End Property

    Public Property IDAnden() As Integer
        Get
            Return _RecepcionTransporte.IDAnden
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDAnden = Value
        End Set
    End Property

    Public Property IDAreaCajon() As Integer
        Get
            Return _RecepcionTransporte.IDAreaCajon
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDAreaCajon = Value
        End Set
    End Property

    Public Property IDPasilloCajon() As String
        Get
            Return _RecepcionTransporte.IDPasilloCajon
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.IDPasilloCajon = Value
        End Set
    End Property

    Public Property IDLadoCajon() As Integer
        Get
            Return _RecepcionTransporte.IDLadoCajon
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDLadoCajon = Value
        End Set
    End Property

    Public Property IDCajon() As Integer
        Get
            Return _RecepcionTransporte.IDCajon
        End Get
        Set(ByVal Value As Integer)
            _RecepcionTransporte.IDCajon = Value
        End Set
    End Property

    Public Property NombreOperador() As String
        Get
            Return _RecepcionTransporte.NombreOperador
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.NombreOperador = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounded to nDECIMALES places on both read and write, using Math.Round's default midpoint
    ''' rule, which rounds halves to the even digit.
    ''' </summary>
    Public Property Peso() As Double
        Get
            Return Math.Round(_RecepcionTransporte.Peso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _RecepcionTransporte.Peso = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property PlacaTractor() As String
        Get
            Return _RecepcionTransporte.PlacaTractor
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.PlacaTractor = Value
        End Set
    End Property

    Public Property PlacaRemolque1() As String
        Get
            Return _RecepcionTransporte.PlacaRemolque1
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.PlacaRemolque1 = Value
        End Set
    End Property

    Public Property PlacaRemolque2() As String
        Get
            Return _RecepcionTransporte.PlacaRemolque2
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.PlacaRemolque2 = Value
        End Set
    End Property

    Public Property NoEcoTractor() As String
        Get
            Return _RecepcionTransporte.NoEcoTractor
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.NoEcoTractor = Value
        End Set
    End Property

    Public Property NoEcoRemolque1() As String
        Get
            Return _RecepcionTransporte.NoEcoRemolque1
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.NoEcoRemolque1 = Value
        End Set
    End Property

    Public Property NoEcoRemolque2() As String
        Get
            Return _RecepcionTransporte.NoEcoRemolque2
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.NoEcoRemolque2 = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return _RecepcionTransporte.Observacion
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.Observacion = Value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return _RecepcionTransporte.Nota1
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return _RecepcionTransporte.Nota2
        End Get
        Set(ByVal Value As String)
            _RecepcionTransporte.Nota2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Stamped on every log row by _AgregaTransRecepcionTransporte and passed to the dock and box
    ''' confirmations.
    ''' </summary>
    Protected Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Protected Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

    Protected Property TipoDocumento() As Integer
        Get
            Return _TipoDocumento
        End Get
        Set(ByVal Value As Integer)
            _TipoDocumento = Value
        End Set
    End Property

    Protected Property ListaDocumentos() As String
        Get
            Return _ListaDocumentos
        End Get
        Set(ByVal Value As String)
            _ListaDocumentos = Value
        End Set
    End Property

    Protected Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property

    Protected Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property

    Protected Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property
#End Region

#Region " Metodos "

    ''' <summary>
    ''' Keeps the error already in _Err unless the rollback itself fails, in which case the rollback
    ''' error replaces it.
    ''' </summary>
    Protected Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Commits when no step failed, otherwise rolls back. A failed commit is recorded and then
    ''' rolled back, and a failing rollback overrides what was recorded, so _ErrorStr ends with the
    ''' last database failure.
    ''' </summary>
    Protected Sub _Procesa()
        If _Err = False Then
            TransaccionDB.commit()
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
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub

#Region " Agrega "

    ''' <summary>
    ''' Writes one log row: a copy of the reception's current data plus the timestamp, the user and
    ''' the current IDTipoTransaccion, so callers set IDTipoTransaccion before each call. It uses
    ''' the reception's Comando, which _RegistroIngreso takes from TransaccionDB.
    ''' </summary>
    Protected Sub _AgregaTransRecepcionTransporte()

        Dim oTrans As New TransRecepcionTransporte_Class
        oTrans.Comando = _RecepcionTransporte.Comando
        oTrans.CopiaRecepcion(_RecepcionTransporte)
        oTrans.FechaHora = Date.Now
        oTrans.IDUsuario = IDUsuario
        oTrans.IDTipoTransaccion = IDTipoTransaccion
        oTrans.Agrega()

        ' Success clears _Err and _ErrorStr; each caller checks _Err before calling, so no earlier
        ' error is wiped.
        If oTrans.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oTrans.Err
            _ErrorStr = oTrans.ErrorStr
        End If

        oTrans = Nothing

    End Sub

#End Region

#Region " Modifica "

    ''' <summary>
    ''' Sets the status of the dock keyed by IDBodega and IDAnden, through the shared command.
    ''' </summary>
    Protected Sub _ModificaEstadoAnden(ByVal iEstadoAnden As Integer)

        Dim oAnden As New Anden_Class
        oAnden.Comando = _RecepcionTransporte.Comando
        oAnden.IDBodega = IDBodega
        oAnden.IDAnden = IDAnden
        oAnden.IDEstadoAnden = iEstadoAnden
        oAnden.Modifica(Anden_Class.TipoModificacion.EstadoAnden)

        If oAnden.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oAnden.Err
            _ErrorStr = oAnden.ErrorStr
        End If

        oAnden = Nothing

    End Sub

    ''' <summary>
    ''' The box is keyed by IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon and IDCajon, all
    ''' taken from the current properties.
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

#End Region

#Region " Confirma "

    ''' <summary>
    ''' Confirms the box through AndenPatio_Class only when IDCajon is nonzero and the strProyecto
    ''' setting is "TMCa". "4UL" or any other value clears the error and returns, and with IDCajon
    ''' at 0 nothing runs and _Err keeps its value.
    ''' </summary>
    Protected Sub _VerificaConfirmaCajon()

        Dim strProyecto As String

        ' Takes the first value of the strProyecto appSettings key.
        strProyecto = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        If Not IDCajon = Nothing Then
            Select Case strProyecto
                Case "4UL"
                    _Err = False
                    _ErrorStr = Nothing
                    Return
                ' The empty Case lets "TMCa" leave the Select and go on to the confirmation below.
                Case "TMCa"
                Case Else
                    _Err = False
                    _ErrorStr = Nothing
                    Return
            End Select
            ' No Comando is given to this object; _RegistroIngreso calls this path only after
            ' _Procesa finished without error.
            Dim oAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
            oAndenPatio.ConfirmaCajon(IDRecepcionTransporte, IDBodega, IDUsuario, _
                                            IDAreaCajon, IDPasilloCajon, IDLadoCajon, _
                                                IDCajon)
            If oAndenPatio.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oAndenPatio.Err
                _ErrorStr = oAndenPatio.ErrorStr
            End If
            oAndenPatio = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Dock counterpart of _VerificaConfirmaCajon: only "TMCa" with a nonzero IDAnden reaches
    ''' ConfirmaAnden.
    ''' </summary>
    Protected Sub _VerificaConfirmaAnden()

        Dim strProyecto As String

        strProyecto = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        If Not IDAnden = Nothing Then
            Select Case strProyecto
                Case "4UL"
                    _Err = False
                    _ErrorStr = Nothing
                    Return
                Case "TMCa"
                Case Else
                    _Err = False
                    _ErrorStr = Nothing
                    Return
            End Select
            Dim oAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
            oAndenPatio.ConfirmaAnden(IDRecepcionTransporte, IDBodega, IDUsuario, IDAnden)
            If oAndenPatio.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oAndenPatio.Err
                _ErrorStr = oAndenPatio.ErrorStr
            End If
            oAndenPatio = Nothing
        End If

    End Sub

    ''' <summary>
    ''' A dock takes precedence, so a box is confirmed only when IDAnden is 0. Comparing an Integer
    ''' with Nothing compares it with 0.
    ''' </summary>
    Protected Sub _VerificaConfirma()
        If Not IDAnden = Nothing Then
            _VerificaConfirmaAnden()
        ElseIf IDCajon <> Nothing Then
            _VerificaConfirmaCajon()
        End If
    End Sub

#End Region

#Region " Control "

    ''' <summary>
    ''' Links each document in ListaDocumentos to this reception and stops at the first failed
    ''' insert. The loop condition changes only through oRDI.Err or ListaDocumentos, so it relies on
    ''' ObtieneSubCadena shortening ListaDocumentos through a ByRef parameter; VB copies a ByRef
    ''' property argument back after the call.
    ''' </summary>
    Protected Sub _AgregaRecepcionDoctoIngreso()
        Dim oRDI As New RecepcionDoctoIngreso_Class
        oRDI.Comando = _RecepcionTransporte.Comando
        Dim strDocumento As String
        ' A String that is Nothing or empty both compare equal to Nothing here.
        While Not ListaDocumentos = Nothing And _
                oRDI.Err = False
            strDocumento = ObtieneSubCadena(ListaDocumentos, ",")
            oRDI.IDRecepcionTransporte = IDRecepcionTransporte
            oRDI.IDDocumentoIngreso = strDocumento
            oRDI.Agrega()
        End While

        If oRDI.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oRDI.Err
            _ErrorStr = oRDI.ErrorStr
        End If

        oRDI = Nothing
    End Sub

    ''' <summary>
    ''' Adds the log rows for the state set by _AsignaPropiedades, after _ControlaRecepcion's
    ''' RegistroEntrada row. Example: IDAnden 5 gives AsignacionAnden, so the reception gets rows 37
    ''' then 24. The confirmation states write the assignment row before the confirmation row and
    ''' skip the second row if the first fails.
    ''' </summary>
    Protected Sub _RevisaEstadoRecepcion()
        Select Case _RecepcionTransporte.IDEstadoRecepcion
            Case EstadoRecepcion.AsignacionAnden
                IDTipoTransaccion = TipoTransaccion.AsignacionAnden
                _AgregaTransRecepcionTransporte()
            Case EstadoRecepcion.ConfirmacionAnden
                IDTipoTransaccion = TipoTransaccion.AsignacionAnden
                _AgregaTransRecepcionTransporte()
                If _Err Then Return
                IDTipoTransaccion = TipoTransaccion.ConfirmacionAnden
                _AgregaTransRecepcionTransporte()
            Case EstadoRecepcion.AsignacionCajon
                IDTipoTransaccion = TipoTransaccion.AsignacionCajon
                _AgregaTransRecepcionTransporte()
            Case EstadoRecepcion.ConfirmacionCajon
                IDTipoTransaccion = TipoTransaccion.AsignacionCajon
                _AgregaTransRecepcionTransporte()
                If _Err Then Return
                IDTipoTransaccion = TipoTransaccion.ConfirmacionCajon
                _AgregaTransRecepcionTransporte()
            Case EstadoRecepcion.EsperaAndenCajon
                IDTipoTransaccion = TipoTransaccion.EsperaAndenCajon
                _AgregaTransRecepcionTransporte()
            ' These states get no extra log row, and any state not listed also falls through
            ' without writing.
            Case EstadoRecepcion.ComienzaDescarga, EstadoRecepcion.ComienzaCarga, _
                    EstadoRecepcion.PendientePorLiberar, EstadoRecepcion.RegistraEntrada
                Return
        End Select

    End Sub

    ''' <summary>
    ''' Both dock and box at 0 gives EsperaAndenCajon (6), and a nonzero dock gives AsignacionAnden
    ''' (1) even when a box is also set. Otherwise the result is AsignacionCajon (7). Example:
    ''' IDAnden 0 and IDCajon 12 give 7.
    ''' </summary>
    Protected Function _VerificaEstadoRecepcion() As Integer
        If IDAnden = Nothing And IDCajon = Nothing Then
            Return EstadoRecepcion.EsperaAndenCajon
        ElseIf IDAnden <> Nothing Then
            Return EstadoRecepcion.AsignacionAnden
        ElseIf IDCajon <> Nothing Then
            Return EstadoRecepcion.AsignacionCajon
        End If
    End Function

    ''' <summary>
    ''' Each property already reads and writes _RecepcionTransporte, so these lines keep the values
    ''' as they are. The exceptions are IDEstadoRecepcion, which is recomputed, and Peso, which is
    ''' rounded again.
    ''' </summary>
    Protected Sub _AsignaPropiedades()
        _RecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte
        _RecepcionTransporte.IDBodega = IDBodega
        _RecepcionTransporte.IDCompania = IDCompania
        _RecepcionTransporte.IDTipoRecepcion = IDTipoRecepcion
        _RecepcionTransporte.IDSubTipoRecepcion = IDSubTipoRecepcion
        _RecepcionTransporte.IDEstadoRecepcion = _VerificaEstadoRecepcion()
        _RecepcionTransporte.IDEstadoOperacion = IDEstadoOperacion
        _RecepcionTransporte.IDTipoTransporte = IDTipoTransporte
        _RecepcionTransporte.IDUnidadTransporte = IDUnidadTransporte
        _RecepcionTransporte.IDCitaTransporte = IDCitaTransporte
        _RecepcionTransporte.IDAnden = IDAnden
        _RecepcionTransporte.IDAreaCajon = IDAreaCajon
        _RecepcionTransporte.IDPasilloCajon = IDPasilloCajon
        _RecepcionTransporte.IDLadoCajon = IDLadoCajon
        _RecepcionTransporte.IDCajon = IDCajon
        _RecepcionTransporte.NombreOperador = NombreOperador
        _RecepcionTransporte.Peso = Peso
        _RecepcionTransporte.PlacaTractor = PlacaTractor
        _RecepcionTransporte.PlacaRemolque1 = PlacaRemolque1
        _RecepcionTransporte.PlacaRemolque2 = PlacaRemolque2
        _RecepcionTransporte.NoEcoTractor = NoEcoTractor
        _RecepcionTransporte.NoEcoRemolque1 = NoEcoRemolque1
        _RecepcionTransporte.NoEcoRemolque2 = NoEcoRemolque2
        _RecepcionTransporte.Observacion = Observacion
        _RecepcionTransporte.Nota1 = Nota1
        _RecepcionTransporte.Nota2 = Nota2
    End Sub

    ''' <summary>
    ''' Asks Secuencia_Class for the next reception ID for the current IDBodega and IDCompania. The
    ''' ID is returned even when generation fails, so callers must check _Err before using it.
    ''' </summary>
    Protected Function _SecuenciaRecepcion() As String

        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaRecepcionTransporte)
        oSecuencia.IDBodega = IDBodega
        oSecuencia.IDCompania = IDCompania
        Dim strIDRecepcion As String = oSecuencia.GeneraSecuencia()

        If oSecuencia.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If

        oSecuencia = Nothing

        Return strIDRecepcion

    End Function

    ''' <summary>
    ''' Order: new ID, copy of state, insert, RegistroEntrada log row, state log rows, then document
    ''' links. Each step runs only if the previous one left no error.
    ''' </summary>
    Protected Sub _ControlaRecepcion()

        IDRecepcionTransporte = _SecuenciaRecepcion()
        If _Err = True Then Return

        _AsignaPropiedades()
        _RecepcionTransporte.Agrega()
        If _RecepcionTransporte.Err = False Then
            _AgregaTransRecepcionTransporte()
            If Err = True Then Return
            _RevisaEstadoRecepcion()
            If _Err = True Then Return
            ' An empty or Nothing list skips document linking.
            If ListaDocumentos = Nothing Then Return
            Select Case TipoDocumento
                Case TpoDocumento.DocumentoEntrada
                    _AgregaRecepcionDoctoIngreso()
                ' Embarque and DocumentoSalida lists are accepted but not linked here.
                Case TpoDocumento.Embarque, TpoDocumento.DocumentoSalida
                Case Else
                    Return
            End Select
        Else
            ' An insert failure is copied from _RecepcionTransporte, and no log rows are written.
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If

    End Sub

#End Region

#Region " Cajon "

    ''' <summary>
    ''' Looks up the reception already holding the box so the message can name it. The method always
    ''' leaves _Err True: either the lookup succeeds and the box-taken message is set, or the
    ''' lookup's own error is copied.
    ''' </summary>
    Protected Sub _DatosCajonOcupado()

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.IDBodega = IDBodega
        oRecepcionTransporte.IDAreaCajon = IDAreaCajon
        oRecepcionTransporte.IDPasilloCajon = IDPasilloCajon
        oRecepcionTransporte.IDLadoCajon = IDLadoCajon
        oRecepcionTransporte.IDCajon = IDCajon
        oRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCajonOcupado)

        If oRecepcionTransporte.Err = False Then
            _Err = True
            _ErrorStr = "No se puede asignar el cajon, la recepcion " & _
                            oRecepcionTransporte.IDRecepcionTransporte & " con placas " & _
                            oRecepcionTransporte.PlacaTractor & " tiene asignado el cajon " & _
                            IDCajon.ToString & " de la bodega " & IDBodega.ToString
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If

        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Counts receptions holding this box. A count of 0 marks the box occupied; more than 0 reports
    ''' the holder through _DatosCajonOcupado.
    ''' </summary>
    Protected Sub _ValidaCajon()

        Dim oRecepcionTransporte As New RecepcionTransporte_Class

        oRecepcionTransporte.IDBodega = IDBodega
        oRecepcionTransporte.IDAreaCajon = IDAreaCajon
        oRecepcionTransporte.IDPasilloCajon = IDPasilloCajon
        oRecepcionTransporte.IDLadoCajon = IDLadoCajon
        oRecepcionTransporte.IDCajon = IDCajon

        Dim iExiste As Long
        iExiste = oRecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorCajonOcupado)
        If oRecepcionTransporte.Err = False Then
            If iExiste > 0 Then
                _DatosCajonOcupado()
            Else
                _ModificaEstadoCajon(EstadoCajon.Ocupado)
            End If
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If

        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Runs only when no dock is set, so a reception that got a dock in _VerificaAnden gets no box.
    ''' A given box is validated; with no box and an automatic mode, AsignaCajon_Class is asked for
    ''' one using the shared TransaccionDB.
    ''' </summary>
    Protected Sub _VerificaCajon()
        Dim oAsignaCajon As New AsignaCajon_Class
        If IDAnden = Nothing Then
            If Not IDCajon = Nothing Then
                _ValidaCajon()
            ElseIf _AsignaCajonEnIngreso = "Automatico" Or _AsignaCajonEnIngreso = "Man/Auto" Then
                oAsignaCajon.AsignacionCajon(IDBodega, IDCompania, IDTipoTransporte, _
                                                InicioTransaccion, _
                                                    FinTransaccion, _
                                                        IDAreaCajon, _
                                                    IDPasilloCajon, _
                                                        IDLadoCajon, _
                                                            IDCajon, _
                                                                TransaccionDB)
                If oAsignaCajon.Err = False Then
                    ' If IDCajon is above 0 after the call, that box is marked occupied. At 0
                    ' nothing changes and no error is raised, so the state later becomes
                    ' EsperaAndenCajon.
                    If IDCajon > Nothing Then
                        _ModificaEstadoCajon(EstadoCajon.Ocupado)
                    End If
                Else
                    _Err = oAsignaCajon.Err
                    _ErrorStr = oAsignaCajon.ErrorStr
                End If
            End If
        End If
        oAsignaCajon = Nothing
        Return
    End Sub

#End Region

#Region " Anden "

    ''' <summary>
    ''' Dock counterpart of _DatosCajonOcupado; it likewise always ends with _Err True.
    ''' </summary>
    Protected Sub _DatosAndenOcupado()

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.IDBodega = IDBodega
        oRecepcionTransporte.IDAnden = IDAnden
        oRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAndenOcupado)

        If oRecepcionTransporte.Err = False Then
            _Err = True
            _ErrorStr = "No se puede asignar el anden, la recepcion " & _
                            oRecepcionTransporte.IDRecepcionTransporte & " con placas " & _
                            oRecepcionTransporte.PlacaTractor & " tiene asignado el anden " & _
                                IDAnden.ToString & " de la bodega " & IDBodega.ToString
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If

        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Counts receptions holding this dock in the warehouse. A count of 0 marks the dock occupied;
    ''' any more reports the holder through _DatosAndenOcupado.
    ''' </summary>
    Protected Sub _ValidaAnden()

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.IDBodega = IDBodega
        oRecepcionTransporte.IDAnden = IDAnden

        Dim iExiste As Long
        iExiste = oRecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAndenOcupado)
        If oRecepcionTransporte.Err = False Then
            If iExiste > 0 Then
                _DatosAndenOcupado()
            Else
                _ModificaEstadoAnden(EstadoAnden.Ocupado)
            End If
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If

        oRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Walks ListaDocumentos until a document has detail rows and takes IDCompania and IDProducto
    ''' from its first row. It then looks that product up and returns its IDDefinicionAlmacenaje in
    ''' iIDTipoAnden, which is set only when the product lookup succeeds.
    ''' </summary>
    Protected Sub _DatosDoctoIngreso(ByRef iIDTipoAnden As Integer)
        Dim oDetalleIngreso As New DetalleIngreso_Class
        Dim oProducto As New Producto_Class

        Dim oDs As DataSet
        Dim oDt As DataTable
        Dim oDr As DataRow
        Dim iCompania As Long
        Dim strProducto As String
        ' i is never changed, so row 0 is always read; the For Each only serves to enter once and
        ' leave the While.
        Dim i As Integer = Nothing

        Dim strIDDoctoIngreso As String

        ' Working on a local copy leaves ListaDocumentos whole for _AgregaRecepcionDoctoIngreso,
        ' which runs later in _ControlaRecepcion.
        strIDDoctoIngreso = ListaDocumentos
        While Not strIDDoctoIngreso = Nothing And _
                    oDetalleIngreso.Err = False

            Dim strDocumento As String
            strDocumento = ObtieneSubCadena(strIDDoctoIngreso, ",")
            oDetalleIngreso.IDDocumentoIngreso = strDocumento
            oDs = oDetalleIngreso.Selecciona()
            If oDetalleIngreso.Err = False Then
                oDt = oDs.Tables.Item(0)
                ' The count is compared with 0; a document with no rows is skipped and the next
                ' one is tried.
                If oDt.Rows.Count > Nothing Then
                    For Each oDr In oDt.Rows
                        iCompania = oDt.Rows(i).Item("IDCompania")
                        strProducto = oDt.Rows(i).Item("IDProducto")
                        Exit While
                    Next
                End If
            Else
                _Err = oDetalleIngreso.Err
                _ErrorStr = oDetalleIngreso.ErrorStr
                Exit While
            End If

        End While
        ' If no document had rows, the product lookup runs with iCompania 0 and strProducto
        ' Nothing.
        If _Err = False Then
            oProducto.IDCompania = iCompania
            oProducto.IDProducto = strProducto
            oProducto.SeleccionaProceso()
            If oProducto.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                iIDTipoAnden = oProducto.IDDefinicionAlmacenaje
            Else
                _Err = oProducto.Err
                _ErrorStr = oProducto.ErrorStr
            End If
        End If
        ' oDs and oDt are set only once a document was read, hence the Nothing checks before
        ' disposing.
        If Not oDs Is Nothing Then
            oDs.Dispose()
            oDs = Nothing
        End If
        If Not oDt Is Nothing Then
            oDt.Dispose()
            oDt = Nothing
        End If
        oProducto = Nothing
        oDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' The dock type is read from the documents only when strProyecto is "TMCa" and TipoDocumento
    ''' is DocumentoEntrada with a nonempty list. Every other case returns with iIDTipoAnden
    ''' unchanged.
    ''' </summary>
    Protected Sub _VerificaAndenPorProyecto(ByRef iIDTipoAnden As Integer)
        Dim strProyecto As String

        strProyecto = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        Select Case strProyecto
            Case "4UL"
                _Err = False
                _ErrorStr = Nothing
                Return
            Case "TMCa"
            Case Else
                _Err = False
                _ErrorStr = Nothing
                Return
        End Select
        If Not ListaDocumentos = Nothing Then
            Select Case TipoDocumento
                Case TpoDocumento.DocumentoEntrada
                    _DatosDoctoIngreso(iIDTipoAnden)
                Case TpoDocumento.Embarque, TpoDocumento.DocumentoSalida
                Case Else
                    Return
            End Select
        Else
            _Err = False
            _ErrorStr = Nothing
        End If
        Return
    End Sub

    ''' <summary>
    ''' From _VerificaAnden this is reached only with IDAnden 0, so the automatic branch runs. It
    ''' reads the dock type, then calls AsignacionAndenDescarga within the shared transaction with
    ''' iIDTipoAnden, which stays 0 unless _VerificaAndenPorProyecto set it.
    ''' </summary>
    Protected Sub _VerificaAsignaAndenAutomatico()

        Dim oAsignaAnden As New AsignaAnden_Class
        Dim iIDTipoAnden As Int32
        If Not IDAnden = Nothing Then
            _ValidaAnden()
        ElseIf _AsignaAndenEnIngreso = "Automatico" Or _AsignaAndenEnIngreso = "Man/Auto" Then
            _VerificaAndenPorProyecto(iIDTipoAnden)
            If Err = True Then Return
            oAsignaAnden.AsignacionAndenDescarga(IDBodega, IDCompania, IDTipoTransporte, _
                                                    InicioTransaccion, FinTransaccion, IDAnden, _
                                                        _TransaccionDB, iIDTipoAnden)
            If oAsignaAnden.Err = False Then
                ' If IDAnden is above 0 after the call, that dock is marked occupied. At 0 no
                ' error is raised, and _VerificaCajon then gets its chance to assign a box.
                If IDAnden > Nothing Then
                    _ModificaEstadoAnden(EstadoAnden.Ocupado)
                End If
            Else
                _Err = oAsignaAnden.Err
                _ErrorStr = oAsignaAnden.ErrorStr
            End If
        End If

        oAsignaAnden = Nothing

    End Sub

    ''' <summary>
    ''' A given dock is validated. With none, a dock is assigned only when the mode is "Automatico"
    ''' or "Man/Auto"; otherwise IDAnden stays 0.
    ''' </summary>
    Protected Sub _VerificaAnden()

        If Not IDAnden = Nothing Then
            _ValidaAnden()
        ElseIf _AsignaAndenEnIngreso = "Automatico" Or _AsignaAndenEnIngreso = "Man/Auto" Then
            _VerificaAsignaAndenAutomatico()
        End If

    End Sub

#End Region

#Region " Placas "

    ''' <summary>
    ''' Counts receptions in the warehouse carrying sPlacas, and any count other than 0 is reported
    ''' as plates already in the yard. The caller's RecepcionTransporte object is reused for each
    ''' plate.
    ''' </summary>
    Protected Sub _PlacasRecepcion(ByVal sPlacas As String, _
                                ByVal RecepcionTransporte As RecepcionTransporte_Class)

        Dim iExiste As Long
        iExiste = RecepcionTransporte.CuentaPorPlacas(IDBodega, sPlacas)
        If RecepcionTransporte.Err = False Then
            If iExiste = Nothing Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "Las placas " & sPlacas & " se encuentran ya ingresadas en el patio"
            End If
        Else
            _Err = RecepcionTransporte.Err
            _ErrorStr = RecepcionTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' The tractor plate is always checked, even when empty. The second trailer is checked only
    ''' when the first trailer has a plate, so PlacaRemolque2 alone is never checked. Checking stops
    ''' at the first plate found in use.
    ''' </summary>
    Protected Sub _ValidaPlacas()

        Dim oRecepcionTransporte As New RecepcionTransporte_Class

        _PlacasRecepcion(PlacaTractor, oRecepcionTransporte)
        If _Err = True Then Return

        If PlacaRemolque1 <> Nothing Then
            _PlacasRecepcion(PlacaRemolque1, oRecepcionTransporte)
            If _Err = True Then Return
            If PlacaRemolque2 <> Nothing Then
                _PlacasRecepcion(PlacaRemolque2, oRecepcionTransporte)
                If _Err = True Then Return
            End If
        End If

        oRecepcionTransporte = Nothing

    End Sub

#End Region

#Region " Configuraciones "

    ''' <summary>
    ''' Loads the dock and box assignment modes for the warehouse, company and reception type. On
    ''' failure the modes keep their previous values, but _RegistroIngreso stops at the error.
    ''' </summary>
    Protected Sub _ConfiguracionAndenPatio()
        Dim oConfiguracionAndenPatio As New ConfiguracionAndenPatio_Class
        oConfiguracionAndenPatio.IDBodega = IDBodega
        oConfiguracionAndenPatio.IDCompania = IDCompania
        oConfiguracionAndenPatio.IDTipoRecepcion = IDTipoRecepcion
        oConfiguracionAndenPatio.SeleccionaProceso()
        If oConfiguracionAndenPatio.Err = False Then
            _AsignaAndenEnIngreso = oConfiguracionAndenPatio.AsignaAndenEnIngreso
            _AsignaCajonEnIngreso = oConfiguracionAndenPatio.AsignaCajonEnIngreso
        Else
            _Err = oConfiguracionAndenPatio.Err
            _ErrorStr = oConfiguracionAndenPatio.ErrorStr
        End If
        oConfiguracionAndenPatio = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Each step runs only if none before it failed: configuration, plates, dock, box, then the
    ''' insert. The dock goes before the box because _VerificaCajon does nothing once IDAnden is
    ''' nonzero. _Err is not reset first, so an error left from earlier skips every step.
    ''' </summary>
    Protected Sub _RegistroIngreso()
        IDTipoTransaccion = TipoTransaccion.RegistroEntrada
        ' With "SI" a new transaction is opened for the strConnSQL connection. Otherwise
        ' TransaccionDB must already be set, since its cmd is read next.
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _RecepcionTransporte.Comando = TransaccionDB.cmd
        _ConfiguracionAndenPatio()
        If _Err = False Then
            _ValidaPlacas()
            If _Err = False Then
                _VerificaAnden()
                If _Err = False Then
                    _VerificaCajon()
                    If _Err = False Then
                        _ControlaRecepcion()
                    End If
                End If
            End If
        End If
        ' With FinTransaccion "SI", _Procesa commits or rolls back, and a successful commit is
        ' followed by the dock or box confirmation. Otherwise an error triggers a rollback, while
        ' success leaves the transaction open for the caller to finish.
        If FinTransaccion = "SI" Then
            _Procesa()
            If Not Err Then
                _VerificaConfirma()
            End If
        ElseIf _Err = True Then
            _Rollback()
        End If
    End Sub

#End Region

End Class
