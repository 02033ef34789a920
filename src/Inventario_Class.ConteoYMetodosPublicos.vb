' Closes inventory counts for a set (conjunto) and for a whole location, and exposes public
' wrappers around private routines of the partial class. Closing a set records its count through
' CuentaInventario_Class.Agrega. It then opens the next count, or compares the stored counts to
' decide whether the set goes to inventory or needs another count, or posts it straight to
' inventory. Closing a location walks each set returned for it, rebuilds each one from its
' previous count with a zero quantity, closes it, and then updates the location's inventory state.
' A transaction object is passed down the calls and committed or rolled back once by the outermost
' method, while errors travel through _Err and _ErrorStr, which later steps check before going on.
Partial Public Class Inventario_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Decides what follows once count 2 or 3 of a set has been recorded. With count 2 it loads
    ''' counts 1 and 2 and posts the set to inventory when _ComparaConteos accepts them; otherwise
    ''' it prepares another count. With any other count number it loads counts 1, 2 and 3 and posts
    ''' when count 3 agrees with count 1 or with count 2. For example, counts of 10, 12 and 12 fail
    ''' the first comparison and pass the second. A failed load skips the rest and leaves _Err set
    ''' for the caller to roll back.
    ''' </summary>
    Private Sub _VerificaEstadoInvConjunto(ByVal _DatosInventario As DatosInventario_Class, ByVal _TransaccionDB As Object)
        Dim oCuentaInventario As CuentaInventario_Class
        Dim oCuentaInventario2 As CuentaInventario_Class
        Dim oCuentaInventario3 As CuentaInventario_Class

        If _DatosInventario.NumeroConteo = 2 Then
            oCuentaInventario = New CuentaInventario_Class
            oCuentaInventario.IDConjunto = _DatosInventario.EtiquetaConjunto
            oCuentaInventario.NumeroConteo = 1
            oCuentaInventario.SeleccionaProceso()
            ' A load is treated as failed only when Err is raised together with Existe = -1; any
            ' other Err state lets the comparison go ahead.
            If oCuentaInventario.Err AndAlso oCuentaInventario.Existe = -1 Then
                _Err = True
                _ErrorStr = oCuentaInventario.ErrorStr
            End If
            If Not _Err Then
                oCuentaInventario2 = New CuentaInventario_Class
                oCuentaInventario2.IDConjunto = _DatosInventario.EtiquetaConjunto
                oCuentaInventario2.NumeroConteo = 2
                ' The latest count is read through the open transaction's command, the same one
                ' Agrega used to write the new count row.
                oCuentaInventario2.Comando = _TransaccionDB.cmd
                oCuentaInventario2.SeleccionaProceso()
                If oCuentaInventario2.Err AndAlso oCuentaInventario2.Existe = -1 Then
                    _Err = True
                    _ErrorStr = oCuentaInventario2.ErrorStr
                End If
            End If
            If Not _Err Then
                If _ComparaConteos(oCuentaInventario, oCuentaInventario2) Then
                    'pasa a inventario
                    _PasaAInventario(_DatosInventario, _TransaccionDB)
                Else
                    'pide tercer conteo
                    _PreparaSiguienteConteo(_DatosInventario, _TransaccionDB)
                End If
            End If
        Else
            oCuentaInventario = New CuentaInventario_Class
            oCuentaInventario.IDConjunto = _DatosInventario.EtiquetaConjunto
            oCuentaInventario.NumeroConteo = 1
            oCuentaInventario.SeleccionaProceso()
            If oCuentaInventario.Err AndAlso oCuentaInventario.Existe = -1 Then
                _Err = True
                _ErrorStr = oCuentaInventario.ErrorStr
            End If
            If Not _Err Then
                oCuentaInventario2 = New CuentaInventario_Class
                oCuentaInventario2.IDConjunto = _DatosInventario.EtiquetaConjunto
                oCuentaInventario2.NumeroConteo = 2
                oCuentaInventario2.SeleccionaProceso()
                If oCuentaInventario2.Err AndAlso oCuentaInventario2.Existe = -1 Then
                    _Err = True
                    _ErrorStr = oCuentaInventario2.ErrorStr
                End If
            End If
            If Not _Err Then
                oCuentaInventario3 = New CuentaInventario_Class
                oCuentaInventario3.IDConjunto = _DatosInventario.EtiquetaConjunto
                oCuentaInventario3.NumeroConteo = 3
                oCuentaInventario3.Comando = _TransaccionDB.cmd
                oCuentaInventario3.SeleccionaProceso()
                If oCuentaInventario3.Err AndAlso oCuentaInventario3.Existe = -1 Then
                    _Err = True
                    _ErrorStr = oCuentaInventario3.ErrorStr
                End If
            End If
            If Not _Err Then
                ' Count 1 against count 3 is tried first, and count 2 against count 3 is checked
                ' only when that fails; either match is enough to post the set.
                If _ComparaConteos(oCuentaInventario, oCuentaInventario3) Then
                    'pasa a inventario
                    _PasaAInventario(_DatosInventario, _TransaccionDB)
                ElseIf _ComparaConteos(oCuentaInventario2, oCuentaInventario3) Then
                    'pasa a inventario
                    _PasaAInventario(_DatosInventario, _TransaccionDB)
                Else
                    'pide tercer conteo
                    _PreparaSiguienteConteo(_DatosInventario, _TransaccionDB)
                End If
            End If
        End If
        oCuentaInventario = Nothing
        oCuentaInventario2 = Nothing
        oCuentaInventario3 = Nothing
    End Sub

    ''' <summary>
    ''' Copies thirteen shared fields (product, location, lot, packing, quantity and dates) through
    ''' late binding, so it works in either direction between DatosInventario_Class and
    ''' CuentaInventario_Class. Identity fields such as EtiquetaConjunto, IDConjunto and
    ''' NumeroConteo are left for the caller to set. Both arguments must expose every property used
    ''' here, or the call fails at run time.
    ''' </summary>
    Private Sub _CopiaDatosInventario(ByVal _DatosInventario As Object, ByRef _DatosInventario2 As Object)
        _DatosInventario2.IDCompania = _DatosInventario.IDCompania
        _DatosInventario2.IDProducto = _DatosInventario.IDProducto
        _DatosInventario2.IDTipoContenedor = _DatosInventario.IDTipoContenedor
        _DatosInventario2.IDEstadoCalidad = _DatosInventario.IDEstadoCalidad
        _DatosInventario2.IDBodega = _DatosInventario.IDBodega
        _DatosInventario2.IDUbicacion = _DatosInventario.IDUbicacion
        _DatosInventario2.LoteFabricante = _DatosInventario.LoteFabricante
        _DatosInventario2.LoteProveedor = _DatosInventario.LoteProveedor
        _DatosInventario2.UnidadXCaja = _DatosInventario.UnidadXCaja
        _DatosInventario2.CajaXConjunto = _DatosInventario.CajaXConjunto
        _DatosInventario2.Cantidad = _DatosInventario.Cantidad
        _DatosInventario2.FechaCaducidad = _DatosInventario.FechaCaducidad
        _DatosInventario2.FechaReanalisis = _DatosInventario.FechaReanalisis
    End Sub

    ''' <summary>
    ''' Closes a single set on its own: it opens a transaction on the "strConnSQL" connection,
    ''' records the count, runs the follow-up step and commits only if no step set _Err; otherwise
    ''' it rolls back everything written in that transaction.
    ''' </summary>
    Private Sub _CierraConteoConjunto(ByVal _DatosInventario As DatosInventario_Class)
        Dim oCuentaInventario As New CuentaInventario_Class
        Dim oConjuntoInventario As New ConjuntoInventario_Class
        Dim oTransaccionDB As Object

        oTransaccionDB = TipoTransaccionDB("strConnSQL")

        _CopiaDatosInventario(_DatosInventario, oCuentaInventario)
        oCuentaInventario.IDConjunto = _DatosInventario.EtiquetaConjunto
        ' The set label is stored both as set and as container identifier, so the count row
        ' describes the set as one container.
        oCuentaInventario.IDContenedor = _DatosInventario.EtiquetaConjunto
        oCuentaInventario.NumeroConteo = _DatosInventario.NumeroConteo
        oCuentaInventario.Comando = oTransaccionDB.Cmd
        oCuentaInventario.Agrega()
        If Not oCuentaInventario.Err Then
            ' Routing by count number: 1 prepares the next count (here through
            ' _PreparaConteoConjunto), 2 or 3 runs the comparison, and any other value, such as 4,
            ' posts the set straight to inventory.
            If _DatosInventario.NumeroConteo = 1 Then
                'prepara conteo 2
                _PreparaConteoConjunto(_DatosInventario, oTransaccionDB)
            ElseIf _DatosInventario.NumeroConteo = 2 Or _DatosInventario.NumeroConteo = 3 Then
                'verifica si pasa o pide un tercer conteo
                _VerificaEstadoInvConjunto(_DatosInventario, oTransaccionDB)
            Else
                'pasa a inventario
                _PasaAInventario(_DatosInventario, oTransaccionDB)
            End If
        Else
            _Err = oCuentaInventario.Err
            _ErrorStr = oCuentaInventario.ErrorStr
        End If

        ' _Err is tested rather than oCuentaInventario.Err, so a failure in the follow-up routines
        ' also causes a rollback.
        If Not _Err Then
            oTransaccionDB.Commit()
        Else
            oTransaccionDB.RollBack()
        End If
        oCuentaInventario = Nothing
    End Sub

    ''' <summary>
    ''' Variant used inside a larger transaction: it records and routes the same way, with count 1
    ''' going to _PreparaSiguienteConteo. It never commits or rolls back, leaving that to the
    ''' caller, which checks _Err afterwards.
    ''' </summary>
    Private Sub _CierraConteoConjunto(ByVal _DatosInventario As DatosInventario_Class, ByVal _TransaccionDB As Object)
        Dim oCuentaInventario As New CuentaInventario_Class
        Dim oConjuntoInventario As New ConjuntoInventario_Class

        _CopiaDatosInventario(_DatosInventario, oCuentaInventario)
        oCuentaInventario.IDConjunto = _DatosInventario.EtiquetaConjunto
        oCuentaInventario.IDContenedor = _DatosInventario.EtiquetaConjunto
        oCuentaInventario.NumeroConteo = _DatosInventario.NumeroConteo
        oCuentaInventario.Comando = _TransaccionDB.Cmd
        oCuentaInventario.Agrega()
        If Not oCuentaInventario.Err Then
            If _DatosInventario.NumeroConteo = 1 Then
                'prepara conteo 2
                _PreparaSiguienteConteo(_DatosInventario, _TransaccionDB)
            ElseIf _DatosInventario.NumeroConteo = 2 Or _DatosInventario.NumeroConteo = 3 Then
                'verifica si pasa o pide un tercer conteo
                _VerificaEstadoInvConjunto(_DatosInventario, _TransaccionDB)
            Else
                'pasa a inventario
                _PasaAInventario(_DatosInventario, _TransaccionDB)
            End If
        Else
            _Err = oCuentaInventario.Err
            _ErrorStr = oCuentaInventario.ErrorStr
        End If
        oCuentaInventario = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds a set's data for count _NumeroConteo from the stored row of the count before it.
    ''' For _NumeroConteo = 3 it loads count 2, copies its fields and label, resets Cantidad to 0
    ''' and sets NumeroConteo to 3. On failure the data object is left as it was and the error is
    ''' copied into _Err.
    ''' </summary>
    Public Sub _RecuperaConteoAnterior(ByVal _DatosInventario As DatosInventario_Class, ByVal _NumeroConteo As Integer, ByVal _IDConjunto As String)
        Dim oCuentaInventario As New CuentaInventario_Class

        oCuentaInventario.IDConjunto = _IDConjunto
        oCuentaInventario.NumeroConteo = _NumeroConteo - 1
        oCuentaInventario.SeleccionaProceso()
        If Not oCuentaInventario.Err Then
            _CopiaDatosInventario(oCuentaInventario, _DatosInventario)
            _DatosInventario.EtiquetaConjunto = oCuentaInventario.IDConjunto
            ' Quantity is zeroed so the count that _CierraConteoConjunto writes from this data
            ' carries zero rather than the previous count's quantity.
            _DatosInventario.Cantidad = 0
            _DatosInventario.NumeroConteo = _NumeroConteo
        Else
            _Err = oCuentaInventario.Err
            _ErrorStr = oCuentaInventario.ErrorStr
        End If

        oCuentaInventario = Nothing
    End Sub

    ''' <summary>
    ''' Sets a location's inventory state after its count is closed. Count 4 always gives state 10.
    ''' For other counts it asks ConjuntoInventario_Class how many sets at the location are still
    ''' pending a count, then chooses count + 1 when any remain and 10 when none do. For example,
    ''' count 2 with three pending sets gives state 3, and count 2 with none gives 10.
    ''' </summary>
    Public Sub _AfectaUbicacion(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDUbicacion As Int64, ByVal _NumeroConteo As Integer, ByVal _TransaccionDB As Object)
        Dim oUbicacionInventario As New UbicacionInventario_Class
        Dim oConjuntoInventario As New ConjuntoInventario_Class
        Dim dblConjsConteo As Double = 0

        If _NumeroConteo = 4 Then
            oUbicacionInventario.IDEstadoInventario = 10
        Else
            oConjuntoInventario.IDBodega = _IDBodega
            oConjuntoInventario.IDUbicacion = _IDUbicacion
            oConjuntoInventario.NumeroConteo = _NumeroConteo
            oConjuntoInventario.Comando = _TransaccionDB.Cmd
            dblConjsConteo = oConjuntoInventario.CuentaPorCondicion(ConjuntoInventario_Class.OpcionCuenta.CuentaPendienteConteoUbicacion)
            If Not oConjuntoInventario.Err Then
                If dblConjsConteo > 0 Then
                    oUbicacionInventario.IDEstadoInventario = _NumeroConteo + 1
                Else
                    oUbicacionInventario.IDEstadoInventario = 10
                End If
            Else
                _Err = oConjuntoInventario.Err
                _ErrorStr = oConjuntoInventario.ErrorStr
            End If
        End If

        ' The update goes through the caller's transaction command, so it commits or rolls back
        ' together with the set closings.
        If Not Err Then
            oUbicacionInventario.IDBodega = _IDBodega
            oUbicacionInventario.IDUbicacion = _IDUbicacion
            oUbicacionInventario.Comando = _TransaccionDB.Cmd
            oUbicacionInventario.Modifica(UbicacionInventario_Class.TipoModificacion.EstadoInventario)
            If oUbicacionInventario.Err Then
                _Err = oUbicacionInventario.Err
                _ErrorStr = oUbicacionInventario.ErrorStr
            End If
        End If

        oUbicacionInventario = Nothing
        oConjuntoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Closes a count for a whole location inside one transaction. It selects the location's sets
    ''' with the CierreUbicacion query and, for each, rebuilds its data from the previous count with
    ''' zero quantity, tags it with the user and closes it through the transaction-taking
    ''' _CierraConteoConjunto. It then updates the location state and commits only when no step left
    ''' an error.
    ''' </summary>
    Public Sub _CierraConteoUbicacion(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDUbicacion As Int64, ByVal _NumeroConteo As Integer)
        Dim oConjuntoInventario As New ConjuntoInventario_Class
        Dim oDatosInventario As New DatosInventario_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim i As Integer
        Dim cuenta As Integer
        Dim strIDConjunto As String
        Dim oTransaccionDB As Object

        oTransaccionDB = TipoTransaccionDB("strConnSQL")

        oConjuntoInventario.IDBodega = _IDBodega
        oConjuntoInventario.IDUbicacion = _IDUbicacion
        oConjuntoInventario.NumeroConteo = _NumeroConteo
        oConjuntoInventario.Comando = oTransaccionDB.Cmd
        ds = oConjuntoInventario.Selecciona(ConjuntoInventario_Class.TipoConsulta.CierreUbicacion)
        If Not oConjuntoInventario.Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                cuenta = dt.Rows.Count
                i = 0
                ' The loop stops at the first set that raises an error, so later sets are not
                ' processed and the whole transaction is rolled back below.
                While i < cuenta And Not Err
                    strIDConjunto = dt.Rows(i).Item("IDConjunto")
                    _RecuperaConteoAnterior(oDatosInventario, _NumeroConteo, strIDConjunto)
                    ' The same oDatosInventario object is reused on every pass;
                    ' _RecuperaConteoAnterior overwrites its copied fields, label, quantity and
                    ' count number each time before the user is set.
                    oDatosInventario.IDUsuario = _IDUsuario
                    If Not Err Then
                        _CierraConteoConjunto(oDatosInventario, oTransaccionDB)
                    End If
                    i = i + 1
                End While
            End If
            ' The location state is updated even when the query returned no sets, as long as
            ' nothing failed.
            If Not Err Then
                _AfectaUbicacion(_IDUsuario, _IDBodega, _IDUbicacion, _NumeroConteo, oTransaccionDB)
            End If
        Else
            _Err = oConjuntoInventario.Err
            _ErrorStr = oConjuntoInventario.ErrorStr
        End If

        If Not Err Then
            oTransaccionDB.Commit()
        Else
            oTransaccionDB.RollBack()
        End If

        oConjuntoInventario = Nothing
        oDatosInventario = Nothing
        ' ds and dt stay Nothing when the query fails or returns no tables, hence the checks
        ' before disposing.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Public Sub _LiberaEtiqueta(ByVal _EtiquetaConjunto As String)
    End Sub

    ''' <summary>
    ''' This and the following public members forward their arguments unchanged to the
    ''' underscore-prefixed private routines and add no logic of their own.
    ''' </summary>
    Public Function ValidaUbicacion(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDUbicacion As Int64, ByVal _NumeroConteo As Integer) As Boolean
        Return _ValidaUbicacion(_IDUsuario, _IDBodega, _IDUbicacion, _NumeroConteo)
    End Function

    Public Sub ApartaUbicacion(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDUbicacion As Int64, ByVal _NumeroConteo As Integer)
        _ApartaUbicacion(_IDUsuario, _IDBodega, _IDUbicacion, _NumeroConteo)
    End Sub

    Public Sub LiberaUbicacion(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDUbicacion As Int64, ByVal _NumeroConteo As Integer)
        _LiberaUbicacion(_IDUsuario, _IDBodega, _IDUbicacion, _NumeroConteo)
    End Sub

    Public Sub ConfirmaVacia(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDUbicacion As Int64, ByVal _NumeroConteo As Integer)
        _ConfirmaVacia(_IDUsuario, _IDBodega, _IDUbicacion, _NumeroConteo)
    End Sub

    Public Function ValidaEtiqueta(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDCompania As Int64, ByVal _EtiquetaConjunto As String, ByVal _NumeroConteo As Integer) As Boolean
        Return _ValidaEtiqueta(_IDUsuario, _IDBodega, _IDCompania, _EtiquetaConjunto, _NumeroConteo)
    End Function

    Public Sub ApartaConjunto(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDCompania As Int64, ByVal _EtiquetaConjunto As String, ByVal _NumeroConteo As Integer)
        _ApartaConjunto(_IDUsuario, _IDBodega, _IDCompania, _EtiquetaConjunto, _NumeroConteo)
    End Sub

    Public Sub AutorizaConteoConjunto(ByVal _EtiquetaConjunto As String, ByVal _IDBodega As Int64, ByVal _IDCompania As Int64, ByVal _NumeroConteo As Integer, ByVal _IDUsuario As String)
        _AutorizaConteoConjunto(_EtiquetaConjunto, _IDBodega, _IDCompania, _NumeroConteo, _IDUsuario)
    End Sub

    Public Sub CierraConteoConjunto(ByVal _DatosInventario As DatosInventario_Class)
        _CierraConteoConjunto(_DatosInventario)
    End Sub

    Public Sub CierraConteoUbicacion(ByVal _IDUsuario As String, ByVal _IDBodega As String, ByVal _IDUbicacion As Int64, ByVal _NumeroConteo As Integer)
        _CierraConteoUbicacion(_IDUsuario, _IDBodega, _IDUbicacion, _NumeroConteo)
    End Sub

    ''' <summary>
    ''' Releases the set with the given label and count through the LiberaConjunto modification and
    ''' copies any error into this object's fields.
    ''' </summary>
    Public Sub LiberaEtiqueta(ByVal _EtiquetaConjunto As String, ByVal _NumeroConteo As Integer)
        Dim oConjuntoInventario As New ConjuntoInventario_Class
        oConjuntoInventario.IDConjunto = _EtiquetaConjunto
        oConjuntoInventario.NumeroConteo = _NumeroConteo
        oConjuntoInventario.Modifica(ConjuntoInventario_Class.TipoModificacion.LiberaConjunto)
        If oConjuntoInventario.Err Then
            _Err = oConjuntoInventario.Err
            _ErrorStr = oConjuntoInventario.ErrorStr
        End If

        oConjuntoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Rolls back the class-level TransaccionDB and overwrites _Err and _ErrorStr only when the
    ''' rollback itself reports an error.
    ''' </summary>
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Ends the class-level transaction. With no pending error it commits and clears the error
    ''' state on success. If the commit fails it keeps the commit error, rolls back, and replaces
    ''' that error only if the rollback also fails. With an error already pending it only rolls
    ''' back, keeping the original message unless the rollback fails.
    ''' </summary>
    Private Sub _Procesa()
        If Not _Err Then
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

    ''' <summary>
    ''' Exports an internal movement document through the default interface and retries on transient
    ''' database failures. After the first attempt, up to five retries follow, each after a
    ''' two-second pause, and only while the error text matches a busy, deadlock or timeout message;
    ''' any other error ends the loop at once. In the worst case that is six calls and ten seconds
    ''' of waiting.
    ''' </summary>
    Private Sub InterfazDocumentoMovimientoInterno(ByVal _IDDocumentoMovimientoInterno As String)
        Dim oInterfaz As Interfaz_Class
        Dim i As Integer = 0

        oInterfaz = New Interfaz_Class
        oInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)

        If oInterfaz.Err Then
            While i < 5
                ' InStr with vbTextCompare finds each message anywhere in the error text, ignoring
                ' case.
                If InStr(oInterfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", vbTextCompare) > 0 _
                    Or InStr(oInterfaz.ErrorStr, "was deadlocked on lock resources", vbTextCompare) > 0 _
                    Or InStr(oInterfaz.ErrorStr, "The timeout period elapsed", vbTextCompare) > 0 Then

                    System.Threading.Thread.Sleep(2000)

                    oInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)
                    If Not oInterfaz.Err Then Exit While
                Else
                    Exit While
                End If
                i = i + 1
            End While
        End If

        oInterfaz = Nothing
    End Sub

    ''' <summary>
    ''' Exports an income document through the default interface as a cyclic-inventory income, in a
    ''' single attempt.
    ''' </summary>
    Public Sub InterfazDocumentoIngreso(ByVal _IDDocumentoIngreso As String)
        Dim oInterfaz As Interfaz_Class

        oInterfaz = New Interfaz_Class
        oInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoInventarioCiclico, _IDDocumentoIngreso, Nothing)
    End Sub

    ''' <summary>
    ''' Writes the given location state and mirrors the result into _Err and _ErrorStr, clearing
    ''' both on success.
    ''' </summary>
    Private Sub _ModificaUbicacion(ByVal Ubicacion As Ubicacion_Class, ByVal iEstadoUbicacion As Integer)

        Ubicacion.IDEstadoUbicacion = iEstadoUbicacion
        Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)

        If Not Ubicacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Counts pallets at the class-level IDBodega and IDUbicacion through the class transaction's
    ''' command. Callers check _Err before trusting the returned count.
    ''' </summary>
    Private Function _CuentaConjuntos() As Long
        Dim oConjunto As New Conjunto_Class
        Dim lCantidad As Long

        oConjunto.Comando = TransaccionDB.cmd

        oConjunto.IDBodega = IDBodega
        oConjunto.IDUbicacion = IDUbicacion

        lCantidad = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)

        If Not oConjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        Return lCantidad

    End Function

    ''' <summary>
    ''' For locations whose IDUsoUbicacion is 1, recomputes the occupancy state: 2 when the pallet
    ''' count reaches Capacidad, otherwise 1. For example, capacity 4 with 4 pallets gives 2 and
    ''' with 3 pallets gives 1. Locations with any other use are left unchanged.
    ''' </summary>
    Private Sub _DatosUbicacion()
        Dim oUbicacion As New Ubicacion_Class
        Dim lNumCantidad As Long

        oUbicacion.Comando = TransaccionDB.cmd

        oUbicacion.IDBodega = IDBodega
        oUbicacion.IDUbicacion = IDUbicacion
        oUbicacion.SeleccionaProceso()

        If Not oUbicacion.Err Then

            If oUbicacion.IDUsoUbicacion = 1 Then

                ' A counting error skips the state update and leaves _Err set by _CuentaConjuntos.
                lNumCantidad = _CuentaConjuntos()

                If Not _Err Then
                    If lNumCantidad >= oUbicacion.Capacidad Then
                        _ModificaUbicacion(oUbicacion, 2)
                    Else
                        _ModificaUbicacion(oUbicacion, 1)
                    End If
                End If
            End If
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If

        oUbicacion = Nothing

    End Sub

    ''' <summary>
    ''' Sets the inventory state to 12 within the class transaction, taking the warehouse from the
    ''' class field and the location from the argument.
    ''' </summary>
    Private Sub _ModificaEstadoUbicacionInventario(ByVal iIDUbicacion As Integer)

        Dim oUbicacionInventario As New UbicacionInventario_Class

        oUbicacionInventario.Comando = TransaccionDB.cmd

        oUbicacionInventario.IDBodega = IDBodega
        oUbicacionInventario.IDUbicacion = iIDUbicacion
        oUbicacionInventario.IDEstadoInventario = 12 'Aprobado con Diferencias

        oUbicacionInventario.Modifica(UbicacionInventario_Class.TipoModificacion.EstadoInventario)

        If Not oUbicacionInventario.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicacionInventario.Err
            _ErrorStr = oUbicacionInventario.ErrorStr
        End If

        oUbicacionInventario = Nothing

    End Sub

    ''' <summary>
    ''' Marks the document held in _IDDocumentoIngreso as closed (state 3) within the class
    ''' transaction and mirrors the outcome into the error fields.
    ''' </summary>
    Private Sub _ModificaEstadoDocumentoIngreso()
        Dim oDocumentoIngreso As New DocumentoIngreso_Class

        oDocumentoIngreso.Comando = TransaccionDB.cmd

        oDocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        oDocumentoIngreso.IDEstadoIngreso = 3 'Cerrado

        oDocumentoIngreso.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)

        If Not oDocumentoIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oDocumentoIngreso.Err
            _ErrorStr = oDocumentoIngreso.ErrorStr
        End If

        oDocumentoIngreso = Nothing

    End Sub

End Class
