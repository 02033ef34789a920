' Drives the physical count of warehouse locations (ubicaciones) and of sets (conjuntos)
' identified by a label: it checks that an item may be counted, reserves it for a user, and moves
' its inventory state forward after each count. Every step reports failure through the _Err and
' _ErrorStr fields inherited from ErrorGenerica_Class, so later steps and callers read those
' fields rather than catching exceptions. One state scheme runs through all methods: states 1 to 4
' mean ready for count n, n + 4 means count n in progress, and 10 means inventoried, as the error
' texts spell out. A location goes through _ValidaUbicacion, then _ApartaUbicacion, and finally
' _LiberaUbicacion or _ConfirmaVacia. A set goes through _ValidaEtiqueta, then _ApartaConjunto or
' _AutorizaConteoConjunto, and then _PreparaConteoConjunto, _PreparaSiguienteConteo or
' _PasaAInventario, which run inside a transaction the caller passes in.
Imports System.web.UI.WebControls
Imports System.Data.SqlClient
Partial Public Class Inventario_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' From here on, the properties only store and return their backing field with no checks;
    ''' IDUsuario and IDDocumentoIngreso are the only Public ones, and all the others are Private.
    ''' </summary>
    Private _IDBodega As Long
    Private Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Private _IDCompania As Long
    Private Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Private _IDUsuario As String
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Private _IDRol As Integer
    Private Property IDRol() As Integer
        Get
            Return _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only from outside, so _IDDocumentoIngreso can be set only by code inside this class.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    Public ReadOnly Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
    End Property
    Private _IDDetalleIngreso As String
    Private _IDTipoTransaccion As Integer
    Private Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property
    Private _IDTipoIngreso As Integer
    Private Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property
    Private _IDOrigen As String
    Private Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property
    Private _IDUbicacion As Long
    Private Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Private _InicioTransaccion As String
    Private Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property
    Private _FinTransaccion As String
    Private Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property
    ''' <summary>
    ''' Typed Object, like the transaction parameters taken by the methods below, so members such as
    ''' Cmd and Commit are bound late at run time.
    ''' </summary>
    Private _TransaccionDB As Object
    Private Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property
    Private _ArregloProducto() As String
    Private _CriterioSurtido As CriterioSurtido
    Private _IDProducto As String
    Private Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Private _IDTipoContenedor As Integer
    Private Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    Private _IDEstadoCalidad As String
    Private Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Private _IDArmado As Integer
    Private Property IDArmado() As Integer
        Get
            Return _IDArmado
        End Get
        Set(ByVal Value As Integer)
            _IDArmado = Value
        End Set
    End Property
    Private _LoteFabricante As String
    Private Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property
    Private _LoteProveedor As String
    Private Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property
    Private _LoteFabricanteAux As String
    Private Property LoteFabricanteAux() As String
        Get
            Return _LoteFabricanteAux
        End Get
        Set(ByVal Value As String)
            _LoteFabricanteAux = Value
        End Set
    End Property
    Private _LoteProveedorAux As String
    Private Property LoteProveedorAux() As String
        Get
            Return _LoteProveedorAux
        End Get
        Set(ByVal Value As String)
            _LoteProveedorAux = Value
        End Set
    End Property
    Private _FacturaOriginal As String
    Private Property FacturaOriginal() As String
        Get
            Return _FacturaOriginal
        End Get
        Set(ByVal Value As String)
            _FacturaOriginal = Value
        End Set
    End Property
    Private _NumeroPartidaOriginal As Integer
    Private Property NumeroPartidaOriginal() As Integer
        Get
            Return _NumeroPartidaOriginal
        End Get
        Set(ByVal Value As Integer)
            _NumeroPartidaOriginal = Value
        End Set
    End Property
    Private _FechaFactura As Date
    Private Property FechaFactura() As Date
        Get
            Return _FechaFactura
        End Get
        Set(ByVal Value As Date)
            _FechaFactura = Value
        End Set
    End Property
    Private _FechaCaducidad As Date
    Private Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property
    Private _FechaCaducidadAux As Date
    Private Property FechaCaducidadAux() As Date
        Get
            Return _FechaCaducidadAux
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidadAux = Value
        End Set
    End Property
    Private _FechaReanalisis As Date
    Private _Cantidad As Double
    Private Property Cantidad() As Double
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Value
        End Set
    End Property
    Private _Observacion As String
    Private Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Private _IDNivelImpresionEtiqueta As Integer
    Private Property IDNivelImpresionEtiqueta() As Integer
        Get
            Return _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresionEtiqueta = Value
        End Set
    End Property
    Private _IDUnidadMedida As String
    Private _CajaXConjunto As Long
    Private _UnidadXCaja As Double
    Private _TipoAccion As Integer
    Private Property TipoAccion() As Integer
        Get
            Return _TipoAccion
        End Get
        Set(ByVal Value As Integer)
            _TipoAccion = Value
        End Set
    End Property
    ''' <summary>
    ''' Each instance gets its own pair of empty stacks when it is constructed.
    ''' </summary>
    Private _PilaIDMovimientosInterno As New System.Collections.Stack
    Private _pilaDocumentosIngresos As New System.Collections.Stack

    ''' <summary>
    ''' Marks a location as inventoried for the given user and count in a single update, with no
    ''' transaction command assigned. _Err is written only when that update fails, so a successful
    ''' call leaves any earlier error flag as it was.
    ''' </summary>
    Private Sub _ConfirmaVacia(ByVal _IDUsuario As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDUbicacion As Long, _
    ByVal _NumeroConteo As Integer)
        Dim _UbicacionInventario As New UbicacionInventario_Class
        _UbicacionInventario.IDBodega = _IDBodega
        _UbicacionInventario.IDUbicacion = _IDUbicacion
        _UbicacionInventario.IDUsuario = _IDUsuario
        ' 10 is the state the error texts call inventariada, so confirming an empty location
        ' closes it without passing through the counting states.
        _UbicacionInventario.IDEstadoInventario = 10
        _UbicacionInventario.NumeroConteo = _NumeroConteo
        _UbicacionInventario.Modifica(UbicacionInventario_Class.TipoModificacion.ApartaXInv2)
        If _UbicacionInventario.Err Then
            Me._Err = _UbicacionInventario.Err
            Me._ErrorStr = _UbicacionInventario.ErrorStr
        End If
        _UbicacionInventario = Nothing
    End Sub
    ''' <summary>
    ''' _ValidaUbicacion reaches this when the location's state equals the requested count number,
    ''' and clearing _Err here is what makes that validation return True.
    ''' </summary>
    Private Sub _VerificaFactibilidadConteo(ByVal _IDUsuario As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDUbicacion As Long, _
    ByVal _NumeroConteo As Integer, _
    ByVal _UbicacionInventario As UbicacionInventario_Class)
        _Err = False
    End Sub
    ''' <summary>
    ''' Always raises the error flag and appends a description of the current state to _ErrorStr;
    ''' _ValidaUbicacion calls it when the state does not match the count. For example, state 6 with
    ''' _NumeroConteo = 2 gives the text for a second count in progress by another user. A state
    ''' outside 1 to 12 leaves the sentence ending after "se encuentra".
    ''' </summary>
    Private Sub _VerificaEstadoUbicacion(ByVal _IDUsuario As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDUbicacion As Long, _
    ByVal _NumeroConteo As Integer, _
    ByVal _UbicacionInventario As UbicacionInventario_Class)
        _Err = True
        _ErrorStr = "La ubicación no puede ser contada. La ubicacion indicada se encuentra "
        Select Case _UbicacionInventario.IDEstadoInventario
            Case 1
                _ErrorStr &= "lista para primer conteo"
            Case 2
                _ErrorStr &= "lista para segundo conteo"
            Case 3
                _ErrorStr &= "lista para tercer conteo"
            Case 4
                _ErrorStr &= "lista para cuarto conteo"
            Case 5
                _ErrorStr &= "en proceso de primer conteo por otro usuario"
            Case 6
                _ErrorStr &= "en proceso de segundo conteo por otro usuario"
            Case 7
                _ErrorStr &= "en proceso de tercer conteo en proceso por otro usuario"
            Case 8
                _ErrorStr &= "en proceso de cuarto conteo en proceso por otro usuario"
            Case 9
                _ErrorStr &= "con conteo realizado"
            Case 10
                _ErrorStr &= "inventariada"
            Case 11
                _ErrorStr &= "en proceso de ajuste"
            Case 12
                _ErrorStr &= "ajustada"
        End Select
    End Sub
    ''' <summary>
    ''' Checks, in order, that the location loads, that its use code is 1, 2 or 7, that the user has
    ''' a permission record for the location's nave, and that an inventory record exists whose state
    ''' equals _NumeroConteo. The first check that fails sets _Err and _ErrorStr and skips the rest.
    ''' The function returns Not Err, so True means the location is ready for that count.
    ''' </summary>
    Private Function _ValidaUbicacion(ByVal _IDUsuario As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDUbicacion As Long, _
    ByVal _NumeroConteo As Integer) As Boolean
        Dim _Ubicacion As New Ubicacion_Class
        Dim _UbicacionInventario As New UbicacionInventario_Class
        Dim _PermisoNave As New PermisoNave_Class
        ' Reset first so that an error left by an earlier call cannot make this validation fail.
        _Err = False
        _Ubicacion.IDBodega = _IDBodega
        _Ubicacion.IDUbicacion = _IDUbicacion
        _Ubicacion.SeleccionaProceso()
        If Not _Ubicacion.Err Then
            ' Only use codes 1, 2 and 7 take part in inventory; any other use is rejected with its
            ' code and name in the message.
            If _Ubicacion.IDUsoUbicacion = 1 Or _Ubicacion.IDUsoUbicacion = 2 Or _Ubicacion.IDUsoUbicacion = 7 Then
                _PermisoNave.IDBodega = _IDBodega
                _PermisoNave.IDNave = _Ubicacion.IDNave
                _PermisoNave.IDUsuario = _IDUsuario
                _PermisoNave.SeleccionaProceso()
                ' Any error from the permission lookup is reported as the location lying outside
                ' the nave being worked.
                If Not _PermisoNave.Err Then
                    _UbicacionInventario.IDBodega = _IDBodega
                    _UbicacionInventario.IDUbicacion = _IDUbicacion
                    _UbicacionInventario.SeleccionaProceso()
                    If Not _UbicacionInventario.Err Then
                        ' A location ready for count n holds state n, so a match means it is free
                        ' for this count. For example, state 1 with _NumeroConteo = 1 passes,
                        ' while state 5 (first count in progress) gets a descriptive error.
                        If _UbicacionInventario.IDEstadoInventario <> _NumeroConteo Then
                            _VerificaEstadoUbicacion(_IDUsuario, _
                                            _IDBodega, _
                                            _IDUbicacion, _
                                            _NumeroConteo, _
                                            _UbicacionInventario)
                        Else
                            _VerificaFactibilidadConteo(_IDUsuario, _
                                            _IDBodega, _
                                            _IDUbicacion, _
                                            _NumeroConteo, _
                                            _UbicacionInventario)
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "La ubicación indicada no se encuentra preparada para inventario.  "
                    End If
                Else
                    _Err = True
                    _ErrorStr = "La ubicación indicada se encuentra fuera de la nave en donde se esta trabajando"
                End If

            Else
                _Err = True
                _ErrorStr = "La ubicación indicada es de un uso ubicación que no aplica inventario. UsoUbicacion " & _Ubicacion.IDUsoUbicacion.ToString & " " & _Ubicacion.NombreUso
            End If
        Else
            ' When the location itself fails to load, the lookup's own error flag and text are
            ' passed on unchanged.
            _Err = _Ubicacion.Err
            _ErrorStr = _Ubicacion.ErrorStr
        End If
        _Ubicacion = Nothing
        _UbicacionInventario = Nothing
        _PermisoNave = Nothing
        Return Not (Err)
    End Function

    ''' <summary>
    ''' Reserves a location for one user's count in two updates on the object returned by
    ''' TipoTransaccionDB. It first runs the ApartaXInv update, then re-reads the record, and only
    ''' if the state still equals _NumeroConteo does it write state _NumeroConteo + 4 with the user.
    ''' For example, count 2 on a location in state 2 moves it to 6; if the re-read shows any other
    ''' state, the location is reported as already taken by another user.
    ''' </summary>
    Private Sub _ApartaUbicacion(ByVal _IDUsuario As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDUbicacion As Long, _
    ByVal _NumeroConteo As Integer)
        Dim _UbicacionInventario As New UbicacionInventario_Class
        Dim _Transaccion As Object = TipoTransaccionDB("strConnSQL")

        _UbicacionInventario.IDBodega = _IDBodega
        _UbicacionInventario.IDUbicacion = _IDUbicacion
        ' Assigned before the first Modifica, so the whole reservation sequence is issued with
        ' this transaction's command object.
        _UbicacionInventario.Comando = _Transaccion.Cmd
        _UbicacionInventario.Modifica(UbicacionInventario_Class.TipoModificacion.ApartaXInv)
        If Not _UbicacionInventario.Err Then
            _UbicacionInventario.SeleccionaProceso()
            If Not _UbicacionInventario.Err Then
                If _UbicacionInventario.IDEstadoInventario = _NumeroConteo Then
                    _UbicacionInventario.IDEstadoInventario = _NumeroConteo + 4
                    _UbicacionInventario.IDUsuario = _IDUsuario
                    _UbicacionInventario.NumeroConteo = _NumeroConteo
                    _UbicacionInventario.Modifica(UbicacionInventario_Class.TipoModificacion.ApartaXInv2)
                    If _UbicacionInventario.Err Then
                        _Err = _UbicacionInventario.Err
                        _ErrorStr = _UbicacionInventario.ErrorStr
                    End If
                Else
                    _Err = True
                    _ErrorStr = "La localidad ya fue apartada por otro usuario"
                End If

            Else
                _Err = _UbicacionInventario.Err
                _ErrorStr = _UbicacionInventario.ErrorStr
            End If
        Else
            _Err = _UbicacionInventario.Err
            _ErrorStr = _UbicacionInventario.ErrorStr
        End If
        ' Reached on every path, success or failure, so the transaction is always committed before
        ' the method returns.
        _Transaccion.Commit()
        _UbicacionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Releases the location for the given count through the LiberaUbicacion update mode. No user
    ''' is placed on the record, and _Err is touched only when the update fails.
    ''' </summary>
    Private Sub _LiberaUbicacion(ByVal _IDUsuario As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDUbicacion As Long, _
    ByVal _NumeroConteo As Integer)
        Dim _UbicacionInventario As New UbicacionInventario_Class

        _UbicacionInventario.IDBodega = _IDBodega
        _UbicacionInventario.IDUbicacion = _IDUbicacion
        _UbicacionInventario.NumeroConteo = _NumeroConteo
        _UbicacionInventario.Modifica(UbicacionInventario_Class.TipoModificacion.LiberaUbicacion)
        If _UbicacionInventario.Err Then
            _Err = _UbicacionInventario.Err
            _ErrorStr = _UbicacionInventario.ErrorStr
        End If
        _UbicacionInventario = Nothing
    End Sub


    ''' <summary>
    ''' Builds the same state description as _VerificaEstadoUbicacion, but for a set. It writes only
    ''' _ErrorStr; _ValidaEtiqueta signals the failure through its return value, so _Err is not set
    ''' here.
    ''' </summary>
    Private Sub _ConfiguraMensajeError(ByVal _ConjuntoInventario As ConjuntoInventario_Class)
        _ErrorStr = "El conjunto no puede ser contada. El conjunto se encuentra "
        Select Case _ConjuntoInventario.IDEstadoInventario
            Case 1
                _ErrorStr &= "lista para primer conteo"
            Case 2
                _ErrorStr &= "lista para segundo conteo"
            Case 3
                _ErrorStr &= "lista para tercer conteo"
            Case 4
                _ErrorStr &= "lista para cuarto conteo"
            Case 5
                _ErrorStr &= "en proceso de primer conteo por otro usuario"
            Case 6
                _ErrorStr &= "en proceso de segundo conteo por otro usuario"
            Case 7
                _ErrorStr &= "en proceso de tercer conteo en proceso por otro usuario"
            Case 8
                _ErrorStr &= "en proceso de cuarto conteo en proceso por otro usuario"
            Case 9
                _ErrorStr &= "con conteo realizado"
            Case 10
                _ErrorStr &= "inventariada"
            Case 11
                _ErrorStr &= "en proceso de ajuste"
            Case 12
                _ErrorStr &= "ajustada"
        End Select
    End Sub
    ''' <summary>
    ''' Accepts an eight-digit year-month-day string and tries to turn it into a Date, returning
    ''' True if that works and False otherwise. CDate follows the current culture, so the method
    ''' first parses a fixed day-first string as a probe. If the probe parses, the parts are tried
    ''' as day/month/year; otherwise they are tried as month/day/year. A month part of 13, or a day
    ''' that the month does not have, makes the conversion throw, and the function returns False.
    ''' </summary>
    Private Function _ValidaCadenaFecha(ByVal _Fecha As String) As Boolean
        Dim _Dia As String
        Dim _Mes As String
        Dim _Ano As String
        Dim _FechaPrueba As Date
        ' Non-numeric input is rejected up front. The Substring calls expect at least eight
        ' characters, which _ValidaFormato always supplies.
        If IsNumeric(_Fecha) Then
            _Ano = _Fecha.Substring(0, 4)
            _Mes = _Fecha.Substring(4, 2)
            _Dia = _Fecha.Substring(6, 2)
            Try
                ' The probe succeeds only where the current culture reads the day first, and that
                ' decides the part order used below.
                _FechaPrueba = CDate("31/12/2005")
                Try
                    _FechaPrueba = CDate(_Dia & "/" & _Mes & "/" & _Ano)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            Catch ex As Exception
                ' The probe failed, so the culture is taken as month first and the parts are
                ' reordered to match.
                Try
                    _FechaPrueba = CDate(_Mes & "/" & _Dia & "/" & _Ano)
                    Return True
                Catch ex2 As Exception
                    Return False
                End Try
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the set-label sequence configured for the warehouse and company, then splits the label
    ''' into prefix, date and consecutive number. The label is accepted only if the prefix equals
    ''' the configured one, the date part passes _ValidaCadenaFecha and the consecutive part is
    ''' numeric. A rejection sets _ErrorStr but never _Err, so the Boolean result is the only
    ''' failure signal.
    ''' </summary>
    Private Function _ValidaFormato( _
    ByVal _IDBodega As Long, _
    ByVal _IDCompania As Long, _
    ByVal _EtiquetaConjunto As String) As Boolean
        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        Dim _Prefijo As String = ""
        Dim _Fecha As String = ""
        Dim _Consecutivo As String = ""

        Dim _Valida As Boolean = False
        _Secuencia.IDBodega = _IDBodega
        _Secuencia.IDCompania = _IDCompania
        _Secuencia.SeleccionaProceso()
        If Not _Secuencia.Err Then
            ' A label is 15 characters in both layouts: 1 + 8 + 6 with a one-character prefix, or
            ' 2 + 8 + 5 otherwise. Any configured prefix that is not one character long is read as
            ' two characters. A shorter label is rejected as a bad format.
            If _EtiquetaConjunto.Length < 15 Then
                _Valida = False
            ElseIf _Secuencia.Prefijo.Length = 1 Then
                _Prefijo = _EtiquetaConjunto.Substring(0, 1)
                _Fecha = _EtiquetaConjunto.Substring(1, 8)
                _Consecutivo = _EtiquetaConjunto.Substring(9, 6)
            Else
                _Prefijo = _EtiquetaConjunto.Substring(0, 2)
                _Fecha = _EtiquetaConjunto.Substring(2, 8)
                _Consecutivo = _EtiquetaConjunto.Substring(10, 5)
            End If
            ' With a one-character configured prefix, a label made of that character, an
            ' eight-digit valid date and a six-digit number passes all three checks below.
            If _Prefijo = _Secuencia.Prefijo Then
                If _ValidaCadenaFecha(_Fecha) Then
                    If IsNumeric(_Consecutivo) Then
                        _Valida = True
                    End If
                End If
            End If
            If Not _Valida Then
                _ErrorStr = "El formato de la etiqueta no corresponde a una  secuencia de conjunto"
            End If
        Else
            ' A failed sequence lookup leaves _Valida False and copies the sequence's message.
            _ErrorStr = _Secuencia.ErrorStr
        End If
        _Secuencia = Nothing
        Return _Valida
    End Function

    ''' <summary>
    ''' Combines the format check with a lookup of the set by its label, and what counts as valid
    ''' depends on the count number. For count 1 the label must not belong to an existing set: a
    ''' lookup that reports an error keeps the label valid, while a found set is rejected. For later
    ''' counts a found set must be in the state equal to the count, for example state 3 for count 3.
    ''' If the lookup errors on a later count, the result stays True and _ErrorStr carries the
    ''' marker SUPERVISOR.
    ''' </summary>
    Private Function _ValidaEtiqueta(ByVal _IDUsuario As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDCompania As Long, _
    ByVal _EtiquetaConjunto As String, _
    ByVal _NumeroConteo As Integer) As Boolean
        Dim _ConjuntoInventario As New ConjuntoInventario_Class
        Dim _Valida As Boolean = _ValidaFormato(_IDBodega, _
        _IDCompania, _
        _EtiquetaConjunto)
        If _Valida Then
            _ConjuntoInventario.IDConjunto = _EtiquetaConjunto
            _ConjuntoInventario.SeleccionaProceso()
            If _ConjuntoInventario.Err Then
                If _NumeroConteo <> 1 Then
                    _ErrorStr = "SUPERVISOR"
                End If
            Else
                If _NumeroConteo <> 1 Then
                    If _ConjuntoInventario.IDEstadoInventario <> _NumeroConteo Then
                        _Valida = False
                        _ConfiguraMensajeError(_ConjuntoInventario)
                    End If
                Else
                    _Valida = False
                    _ErrorStr = "La etiqueta ya existe asociada a un conjunto"
                End If

            End If
        End If
        _ConjuntoInventario = Nothing
        Return _Valida
    End Function

    ''' <summary>
    ''' Applies the same two-step reservation as _ApartaUbicacion to a set addressed only by its
    ''' IDConjunto. It runs the ApartaXInv update, re-reads the record, and only when the state
    ''' still equals _NumeroConteo writes state _NumeroConteo + 4 with the user. For example, count
    ''' 1 on a set in state 1 moves it to 5.
    ''' </summary>
    Private Sub _ApartaConjunto(ByVal _IDUsuario As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDCompania As Long, _
    ByVal _EtiquetaConjunto As String, _
    ByVal _NumeroConteo As Integer)
        Dim _ConjuntoInventario As New ConjuntoInventario_Class
        Dim _Transaccion As Object = TipoTransaccionDB("strConnSQL")

        _ConjuntoInventario.IDConjunto = _EtiquetaConjunto
        _ConjuntoInventario.Comando = _Transaccion.Cmd
        _ConjuntoInventario.Modifica(ConjuntoInventario_Class.TipoModificacion.ApartaXInv)
        If Not _ConjuntoInventario.Err Then
            _ConjuntoInventario.SeleccionaProceso()
            If Not _ConjuntoInventario.Err Then
                If _ConjuntoInventario.IDEstadoInventario = _NumeroConteo Then
                    _ConjuntoInventario.IDEstadoInventario = _NumeroConteo + 4
                    _ConjuntoInventario.IDUsuario = _IDUsuario
                    _ConjuntoInventario.NumeroConteo = _NumeroConteo
                    _ConjuntoInventario.Modifica(ConjuntoInventario_Class.TipoModificacion.ApartaXInv2)
                    If _ConjuntoInventario.Err Then
                        _Err = _ConjuntoInventario.Err
                        _ErrorStr = _ConjuntoInventario.ErrorStr
                    End If
                Else
                    _Err = True
                    _ErrorStr = "El conjunto ya fue apartado por otro usuario"
                End If

            Else
                _Err = _ConjuntoInventario.Err
                _ErrorStr = _ConjuntoInventario.ErrorStr
            End If
        Else
            _Err = _ConjuntoInventario.Err
            _ErrorStr = _ConjuntoInventario.ErrorStr
        End If
        ' Committed on every path, as in _ApartaUbicacion.
        _Transaccion.Commit()
        _ConjuntoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Inserts the set directly in the in-progress state for this count, so count 1 gives state 5,
    ''' and stores the counting user in the matching slot IDUsuario1 to IDUsuario4. A count outside
    ''' 1 to 4 still inserts the record but fills no user slot. This insert is made without
    ''' assigning a transaction command.
    ''' </summary>
    Private Sub _AutorizaConteoConjunto( _
    ByVal _EtiquetaConjunto As String, _
    ByVal _IDBodega As Long, _
    ByVal _IDCompania As Long, _
    ByVal _NumeroConteo As Integer, _
    ByVal _IDUsuario As String)
        Dim _ConjuntoInventario As New ConjuntoInventario_Class
        _ConjuntoInventario.IDConjunto = _EtiquetaConjunto
        _ConjuntoInventario.IDEstadoInventario = _NumeroConteo + 4
        Select Case _NumeroConteo
            Case 1
                _ConjuntoInventario.IDUsuario1 = _IDUsuario
            Case 2
                _ConjuntoInventario.IDUsuario2 = _IDUsuario
            Case 3
                _ConjuntoInventario.IDUsuario3 = _IDUsuario
            Case 4
                _ConjuntoInventario.IDUsuario4 = _IDUsuario
        End Select
        _ConjuntoInventario.IDBodega = _IDBodega
        _ConjuntoInventario.IDCompania = _IDCompania
        _ConjuntoInventario.Agrega()
        If _ConjuntoInventario.Err Then
            _Err = _ConjuntoInventario.Err
            _ErrorStr = _ConjuntoInventario.ErrorStr
        End If
        _ConjuntoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Decides whether two counts of the same item agree. When the first count's Existe flag is 1
    ''' (the case the existing note describes), they agree only if the second count's quantity is 0.
    ''' Otherwise all fourteen fields must be equal, covering identity, lot, packing, quantity,
    ''' expiry and reanalysis date.
    ''' </summary>
    Private Function _ComparaConteos( _
    ByVal _CuentaInventario1 As CuentaInventario_Class, _
    ByVal _CuentaInventario2 As CuentaInventario_Class) As Boolean
        If _CuentaInventario1.Existe = 1 Then 'Existe en el conteo dos pero No en el uno
            If _CuentaInventario2.Cantidad = 0 Then
                Return True
            Else
                Return False
            End If
        Else
            ' The comparisons are joined with And rather than AndAlso, so every one is evaluated
            ' even after a mismatch; the result is the same either way.
            Return (_CuentaInventario1.IDCompania = _CuentaInventario2.IDCompania And _
                    _CuentaInventario1.IDProducto = _CuentaInventario2.IDProducto And _
                    _CuentaInventario1.IDTipoContenedor = _CuentaInventario2.IDTipoContenedor And _
                    _CuentaInventario1.IDContenedor = _CuentaInventario2.IDContenedor And _
                    _CuentaInventario1.IDEstadoCalidad = _CuentaInventario2.IDEstadoCalidad And _
                    _CuentaInventario1.IDBodega = _CuentaInventario2.IDBodega And _
                    _CuentaInventario1.IDUbicacion = _CuentaInventario2.IDUbicacion And _
                    _CuentaInventario1.LoteFabricante = _CuentaInventario2.LoteFabricante And _
                    _CuentaInventario1.LoteProveedor = _CuentaInventario2.LoteProveedor And _
                    _CuentaInventario1.UnidadXCaja = _CuentaInventario2.UnidadXCaja And _
                    _CuentaInventario1.CajaXConjunto = _CuentaInventario2.CajaXConjunto And _
                    _CuentaInventario1.Cantidad = _CuentaInventario2.Cantidad And _
                    _CuentaInventario1.FechaCaducidad = _CuentaInventario2.FechaCaducidad And _
                    _CuentaInventario1.FechaReanalisis = _CuentaInventario2.FechaReanalisis)

        End If
    End Function

    ''' <summary>
    ''' Moves a set from count n to the state ready for count n + 1, inside the caller's
    ''' transaction. For example, after count 1 the state becomes 2, which the error texts describe
    ''' as ready for a second count. The user and the finished count number are sent along with the
    ''' EstadoInventario update.
    ''' </summary>
    Private Sub _PreparaSiguienteConteo(ByVal _DatosInventario As DatosInventario_Class, _
    ByVal _TransaccionDB As Object)
        Dim _ConjuntoInventario As New ConjuntoInventario_Class
        _ConjuntoInventario.IDConjunto = _DatosInventario.EtiquetaConjunto
        _ConjuntoInventario.IDEstadoInventario = _DatosInventario.NumeroConteo + 1
        _ConjuntoInventario.IDUsuario = _DatosInventario.IDUsuario
        _ConjuntoInventario.NumeroConteo = _DatosInventario.NumeroConteo
        _ConjuntoInventario.Comando = _TransaccionDB.Cmd
        _ConjuntoInventario.Modifica(ConjuntoInventario_Class.TipoModificacion.EstadoInventario)
        If _ConjuntoInventario.Err Then
            _Err = _ConjuntoInventario.Err
            _ErrorStr = _ConjuntoInventario.ErrorStr
        End If
        _ConjuntoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Inserts a new set in state NumeroConteo + 1, with the counting user as IDUsuario1, inside
    ''' the caller's transaction; with NumeroConteo 1 the new set lands in state 2. If the
    ''' warehouse-company configuration has InventarioInicialAUnConteo set to SI, the set goes
    ''' straight to inventory through _PasaAInventario in the same transaction. A failure to insert
    ''' or to load the configuration is copied into _Err and _ErrorStr.
    ''' </summary>
    Private Sub _PreparaConteoConjunto( _
    ByVal _DatosInventario As DatosInventario_Class, _
    ByVal _TransaccionDB As Object)
        Dim _ConjuntoInventario As New ConjuntoInventario_Class
        Dim _ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        _ConjuntoInventario.IDConjunto = _DatosInventario.EtiquetaConjunto
        _ConjuntoInventario.IDBodega = _DatosInventario.IDBodega
        _ConjuntoInventario.IDCompania = _DatosInventario.IDCompania
        _ConjuntoInventario.IDUsuario1 = _DatosInventario.IDUsuario
        _ConjuntoInventario.IDEstadoInventario = _DatosInventario.NumeroConteo + 1
        _ConjuntoInventario.Comando = _TransaccionDB.Cmd
        _ConjuntoInventario.Agrega()
        If Not _ConjuntoInventario.Err Then
            _ConfiguracionBodegaCompania.IDBodega = _DatosInventario.IDBodega
            _ConfiguracionBodegaCompania.IDCompania = _DatosInventario.IDCompania
            _ConfiguracionBodegaCompania.SeleccionaProceso()
            If Not _ConfiguracionBodegaCompania.Err Then
                ' Only the exact text SI enables the one-count shortcut; any other value leaves
                ' the set waiting for its next count.
                If _ConfiguracionBodegaCompania.InventarioInicialAUnConteo = "SI" Then
                    _PasaAInventario(_DatosInventario, _TransaccionDB)
                End If
            Else
                _Err = _ConfiguracionBodegaCompania.Err
                _ErrorStr = _ConfiguracionBodegaCompania.ErrorStr
            End If
        Else
            _Err = _ConjuntoInventario.Err
            _ErrorStr = _ConjuntoInventario.ErrorStr
        End If
        _ConjuntoInventario = Nothing
        _ConfiguracionBodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' Closes a set by updating it to state 10 in the caller's transaction. When the counted
    ''' quantity is not zero, it also inserts an initial-inventory row in the same transaction. A
    ''' zero quantity still closes the set but adds no row, and a failed state update skips the
    ''' insert.
    ''' </summary>
    Private Sub _PasaAInventario(ByVal _DatosInventario As DatosInventario_Class, _
    ByVal _TransaccionDB As Object)
        Dim _InventarioInicial As New InventarioInicial_Class
        Dim _ConjuntoInventario As New ConjuntoInventario_Class

        _ConjuntoInventario.IDConjunto = _DatosInventario.EtiquetaConjunto
        _ConjuntoInventario.IDUsuario = _DatosInventario.IDUsuario
        _ConjuntoInventario.NumeroConteo = _DatosInventario.NumeroConteo
        _ConjuntoInventario.IDEstadoInventario = 10
        _ConjuntoInventario.Comando = _TransaccionDB.Cmd()
        _ConjuntoInventario.Modifica(ConjuntoInventario_Class.TipoModificacion.EstadoInventario)
        If Not _ConjuntoInventario.Err Then
            If _DatosInventario.Cantidad <> 0 Then

                ' IDConjunto and IDContenedor are written after the copy, so both always hold the
                ' set label whatever the copy placed there.
                _CopiaDatosInventario(_DatosInventario, _InventarioInicial)
                _InventarioInicial.IDConjunto = _DatosInventario.EtiquetaConjunto
                _InventarioInicial.IDContenedor = _DatosInventario.EtiquetaConjunto
                _InventarioInicial.Comando = _TransaccionDB.Cmd
                _InventarioInicial.Agrega()
                If _InventarioInicial.Err Then
                    _Err = _InventarioInicial.Err
                    _ErrorStr = _InventarioInicial.ErrorStr
                End If
            End If
        Else
            _Err = _ConjuntoInventario.Err
            _ErrorStr = _ConjuntoInventario.ErrorStr
        End If
        _InventarioInicial = Nothing
        _ConjuntoInventario = Nothing
    End Sub
End Class
