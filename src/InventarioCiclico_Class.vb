''' <summary>
''' Runs a cyclic inventory count of one warehouse location through its states, and reports every
''' outcome only through the inherited _Err and _ErrorStr fields. PreparaInventarioUbicacion has two
''' paths. It either opens a new count (validate the location, create its inventory record in state
''' 6, consolidate system stock and block the location, all in one transaction) or lets a user join
''' or resume an existing count. RegistraProducto then records counted quantities per product.
''' CierraConteoUbicacion moves the location and its product rows to state 10 and removes the last
''' counter in one transaction. SalirConteo lets a user leave, putting the location back to state 2
''' when that user was the only counter. Callers read _Err after each public call, because each
''' method stops at the first helper that reports Err.
''' </summary>
Public Class InventarioCiclico_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Removes a user from the count of a location. When the lookup finds exactly one counter, the
    ''' inventory state goes back to 2, which _PreparaInventarioUbicacion accepts to reopen the
    ''' count. The state change and the removal are separate writes with no shared transaction, so a
    ''' failed state change leaves the user record in place.
    ''' </summary>
    Private Sub _SalirConteo(_IDBodega As Long, _IDUbicacion As Long, _IDUsuario As String)
        Dim Cls As New UsuarioInventario_Class
        Dim Ds As DataSet

        Dim ClsUbicacionInventario As New UbicacionInventario_Class

        With Cls
            .IDBodega = _IDBodega
            .IDUbicacion = _IDUbicacion
            ' Only bodega and ubicacion are set at this point, so the lookup lists the counters of
            ' the whole location; IDUsuario is assigned only later for the delete.
            Ds = .SeleccionaBuscaGeneral
            If Not .Err Then

                ' With two or more counters the state is left unchanged and only the delete below
                ' runs; with zero rows the delete is still attempted.
                If Ds.Tables(0).Rows.Count = 1 Then
                    With ClsUbicacionInventario
                        .IDBodega = _IDBodega
                        .IDUbicacion = _IDUbicacion
                        .IDEstadoInventario = 2
                        .Modifica(UbicacionInventario_Class.TipoModificacion.EstadoInventario)
                        If .Err Then
                            _Err = True
                            _ErrorStr = .ErrorStr
                        End If
                    End With
                End If

                If Not _Err Then
                    .IDUsuario = _IDUsuario
                    .Elimina()
                    If .Err Then
                        _Err = True
                        _ErrorStr = .ErrorStr
                    End If
                End If

            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With


        Cls = Nothing
        ClsUbicacionInventario = Nothing
        ' The guard covers a lookup that returned no DataSet, so Dispose is never called on
        ' Nothing.
        If Not IsNothing(Ds) Then
            Ds.Dispose()
            Ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closes the count of a location in one database transaction. The location inventory, its
    ''' product inventory rows and its system product rows all move to state 10, then the counter's
    ''' user record is deleted. Commit happens only after all four steps succeed. The first failure
    ''' rolls back and copies that step's ErrorStr into _ErrorStr, so no partial state change
    ''' survives.
    ''' </summary>
    Private Sub _CierraConteoUbicacion(_IDBodega As Long, _IDUbicacion As Long, _IDUsuario As String)
        Dim Cls As New UsuarioInventario_Class
        Dim Ds As DataSet

        Dim ClsUbicacionInventario As New UbicacionInventario_Class
        Dim ClsUbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim ClsUbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class

        ' CnnX is late bound; its Cmd is handed to each object before its write so all four writes
        ' run on the same transaction's command, while the user lookup above runs outside it.
        Dim CnnX
        With Cls
            .IDBodega = _IDBodega
            .IDUbicacion = _IDUbicacion
            Ds = .SeleccionaBuscaGeneral
            If Not .Err Then
                ' Closing requires exactly one signed-in counter; any other count, including zero,
                ' falls to the error message in the Else branch.
                If Ds.Tables(0).Rows.Count = 1 Then
                    CnnX = TipoTransaccionDB("strConnSQL")

                    With ClsUbicacionInventario
                        .Comando = CnnX.Cmd
                        .IDBodega = _IDBodega
                        .IDUbicacion = _IDUbicacion
                        .IDUsuario1 = _IDUsuario
                        .IDEstadoInventario = 10 '-- 10. Inventariado No. 3. No le realizamos tareas y se envio a Ajustar 
                        .Modifica(UbicacionInventario_Class.TipoModificacion.EstadoInventario)

                        If Not .Err Then
                            With ClsUbicacionProductoInventario
                                .IDBodega = _IDBodega
                                .IDUbicacion = _IDUbicacion
                                .IDEstadoInventario = 10
                                .Comando = CnnX.Cmd
                                ' Only bodega and ubicacion are set on this object, so the state
                                ' change is keyed by the location rather than by any single
                                ' product.
                                .Modifica(UbicacionProductoInventario_Class.TipoModificacion.EstadoInvPorUbicacion)

                                If Not .Err Then
                                    With ClsUbicacionProductoInventarioSis
                                        .IDBodega = _IDBodega
                                        .IDUbicacion = _IDUbicacion
                                        .IDEstadoInventario = 10
                                        .Comando = CnnX.Cmd
                                        .Modifica(UbicacionProductoInventarioSis_Class.TipoModificacion.EstadoInvPorUbicacion)

                                        If Not .Err Then
                                            With Cls
                                                .IDUsuario = _IDUsuario
                                                .Comando = CnnX.Cmd
                                                ' The counter row is deleted inside the same
                                                ' transaction, so a failed delete also undoes the
                                                ' three state changes before it.
                                                .Elimina()

                                                If Not .Err Then
                                                    CnnX.Commit()
                                                Else
                                                    CnnX.Rollback()
                                                    _Err = True
                                                    _ErrorStr = .ErrorStr
                                                End If
                                            End With

                                        Else
                                            CnnX.Rollback()

                                            _Err = True
                                            _ErrorStr = .ErrorStr
                                        End If
                                    End With

                                Else
                                    CnnX.Rollback()

                                    _Err = True
                                    _ErrorStr = .ErrorStr
                                End If
                            End With

                        Else
                            CnnX.Rollback()

                            _Err = True
                            _ErrorStr = .ErrorStr
                        End If

                    End With
                Else
                    _Err = True
                    _ErrorStr = "Existen mas de un usuario contando la ubicación. Para poder cerrar el conteo de la "
                    _ErrorStr &= "ubicación solo debe quedarse un usuario firmado en ésta, los demas deben salir del inventario de la ubicación"
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With


        Cls = Nothing
        ClsUbicacionInventario = Nothing
        ClsUbicacionProductoInventario = Nothing
        ClsUbicacionProductoInventarioSis = Nothing
        If Not IsNothing(Ds) Then
            Ds.Dispose()
            Ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Records a counted quantity for one product at a location. Inputs are first normalized: a
    ''' Nothing cajas or unidades value stays Nothing while an empty string becomes 0, and an empty
    ''' or missing lot becomes Nothing. The product row is then looked up. An existing row is
    ''' updated with the Ajusta mode; otherwise a row is added in state 6. These writes use no
    ''' transaction.
    ''' </summary>
    Private Sub _RegistraProducto(_IDBodega As Long, _IDUbicacion As Long, _IDCompania As Long, _IDProducto As String,
                                  _CantidadProducto As Double, _FechaCaducidad As Date, _cajasConjunto As String, _unidadesCaja As String,
                                  Optional _LoteFabricante As String = "",
                                  Optional _LoteProveedor As String = "")

        Dim Cls As New UbicacionProductoInventario_Class

        With Cls
            .IDBodega = _IDBodega
            .IDUbicacion = _IDUbicacion
            .IDCompania = _IDCompania
            .IDProducto = _IDProducto
            ' Set on every product registered through this class, before any lookup or write of
            ' this object.
            ._banInventarioCiclico = True

            If Not IsNothing(_cajasConjunto) Then
                If _cajasConjunto.Length > 0 Then
                    ' For example "12" is passed through as given, "" becomes 0 and Nothing stays
                    ' Nothing, so a blank field and an absent field differ only for these two
                    ' count values.
                    ._CajasXConjunto = _cajasConjunto
                Else
                    ._CajasXConjunto = 0
                End If
            Else
                ._CajasXConjunto = Nothing
            End If

            If Not IsNothing(_unidadesCaja) Then
                If _unidadesCaja.Length > 0 Then
                    ._UnidadesXCaja = _unidadesCaja
                Else
                    ._UnidadesXCaja = 0
                End If
            Else
                ._UnidadesXCaja = Nothing
            End If

            If Not IsNothing(_LoteFabricante) Then
                If _LoteFabricante.Length > 0 Then
                    .LoteFabricante = _LoteFabricante
                Else
                    .LoteFabricante = Nothing
                End If
            Else
                .LoteFabricante = Nothing
            End If

            If Not IsNothing(_LoteProveedor) Then
                If _LoteProveedor.Length > 0 Then
                    .LoteProveedor = _LoteProveedor
                Else
                    .LoteProveedor = Nothing
                End If
            Else
                .LoteProveedor = Nothing
            End If

            If Not IsNothing(_FechaCaducidad) Then
                If IsDate(_FechaCaducidad) Then
                    .FechaCaducidad = _FechaCaducidad
                Else
                    .FechaCaducidad = Nothing
                End If
            Else
                .FechaCaducidad = Nothing
            End If

            ' The result of the lookup picks the branch: success adjusts the found row, while any
            ' lookup error is treated as a missing row and leads to an insert.
            .SeleccionaProceso()
            If Not .Err Then
                .Cantidad = _CantidadProducto
                .Modifica(UbicacionProductoInventario_Class.TipoModificacion.Ajusta)
                If .Err Then
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                End If
            Else
                .Cantidad = _CantidadProducto
                .IDEstadoInventario = 6
                ' If the insert fails the method retries as an Ajusta update and reports only the
                ' error of that retry; the insert's own ErrorStr is replaced.
                .Agrega(False)
                If .Err Then
                    .Modifica(UbicacionProductoInventario_Class.TipoModificacion.Ajusta)
                    If .Err Then
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End If
            End If
        End With

        Cls = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the location loads, its IDBloqueo equals 1 and no sets on it have
    ''' pallets with pending tasks. Each refusal sets _ErrorStr but never _Err, leaving the caller
    ''' to raise the flag.
    ''' </summary>
    Private Function _ValidaSituacionUbicacion(_IDBodega As Long, _IDUbicacion As Long) As Boolean
        Dim Cls As New Ubicacion_Class
        Dim ClsConj As New Conjunto_Class

        Dim Es As Boolean = False
        With Cls
            .IDBodega = _IDBodega
            .IDUbicacion = _IDUbicacion

            .SeleccionaProceso()
            If Not .Err Then
                If .IDBloqueo = 1 Then
                    With ClsConj
                        .IDBodega = _IDBodega
                        .IDUbicacion = _IDUbicacion
                        ' Any nonzero pallet count, even a single pallet with a pending task,
                        ' refuses the start of the count.
                        Dim curSal As Double = .CuentaPorCondicion(Conjunto_Class.OpcionCuenta.EnUbicacionPendienteTarea,
                                         Conjunto_Class.TipoCuenta.CuentaPallet)
                        If curSal = 0 Then
                            Es = True
                        Else
                            _ErrorStr = "La ubicación tiene conjuntos con tareas pendientes de finalizar. "
                        End If
                    End With
                Else
                    _ErrorStr = "La ubicación se encuentra bloqueada."
                End If
            Else
                _ErrorStr = .ErrorStr
            End If

        End With

        ClsConj = Nothing
        Cls = Nothing

        Return Es
    End Function

    ''' <summary>
    ''' Starts a new count for a location that has no inventory record yet. After the situation
    ''' check, one transaction adds the location inventory record in state 6, consolidates the
    ''' system product stock, sets the location block to 3 and signs in the first counter. A failure
    ''' at any step rolls back all earlier ones and stops. _UbicacionInventario arrives with
    ''' IDBodega and IDUbicacion already set by _PreparaInventarioUbicacion, so they are not
    ''' assigned here.
    ''' </summary>
    Private Sub _IniciaInventarioUbicacion(_IDBodega As Long, _IDUbicacion As Long, _IDUsuario As String,
                                           _UbicacionInventario As UbicacionInventario_Class)

        Dim ClsUbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class
        Dim Ubic As New Ubicacion_Class
        Dim ClsUsInv As New UsuarioInventario_Class

        If _ValidaSituacionUbicacion(_IDBodega, _IDUbicacion) Then
            Dim CnnX = TipoTransaccionDB("strConnSQL")

            With _UbicacionInventario
                .Comando = CnnX.Cmd
                .IDEstadoInventario = 6
                .Agrega(False)
                If Not .Err Then
                    With ClsUbicacionProductoInventarioSis
                        .Comando = CnnX.Cmd
                        .IDBodega = _IDBodega
                        .IDUbicacion = _IDUbicacion
                        ' Consolidation runs on the same command as the other writes, so it
                        ' commits or rolls back together with the record, the block and the
                        ' counter.
                        .ConsolidaInvUbicacion()
                        If Not .Err Then
                            With Ubic
                                .Comando = CnnX.Cmd
                                .IDBodega = _IDBodega
                                .IDUbicacion = _IDUbicacion
                                .IDBloqueo = 3 '-- Bloqueada x Inv. 
                                .Modifica(Ubicacion_Class.TipoModifica.Bloqueo)
                                If Not .Err Then
                                    With ClsUsInv
                                        .Comando = CnnX.Cmd
                                        .IDBodega = _IDBodega
                                        .IDUbicacion = _IDUbicacion
                                        .IDUsuario = _IDUsuario
                                        .Agrega()
                                        If Not .Err Then
                                            CnnX.commit()

                                        Else
                                            _Err = True
                                            _ErrorStr = .ErrorStr
                                            CnnX.Rollback()
                                        End If
                                    End With
                                Else
                                    _Err = True
                                    _ErrorStr = .ErrorStr
                                    CnnX.Rollback()
                                End If
                            End With
                        Else
                            _Err = True
                            _ErrorStr = .ErrorStr
                            CnnX.Rollback()
                        End If
                    End With

                Else
                    _Err = True
                    _ErrorStr = .ErrorStr
                    CnnX.Rollback()
                End If
            End With
        Else
            ' _ErrorStr was already filled by _ValidaSituacionUbicacion, so only the flag is
            ' raised here.
            _Err = True
        End If

        Ubic = Nothing
        ClsUbicacionProductoInventarioSis = Nothing
        ClsUsInv = Nothing
    End Sub

    ''' <summary>
    ''' Entry point for a user who wants to count a location; the path depends on the location's
    ''' inventory record. No record starts a new count. State 2 reopens the count as 6 and signs the
    ''' user in. State 6 adds the user as another counter. States 10, 11, 12 and any other state
    ''' refuse with a message.
    ''' </summary>
    Private Sub _PreparaInventarioUbicacion(_IDBodega As Long, _IDUbicacion As Long, _IDUsuario As String)
        Dim CLs As New UbicacionInventario_Class
        Dim ClsUsInv As New UsuarioInventario_Class

        With CLs
            .IDBodega = _IDBodega
            .IDUbicacion = _IDUbicacion
            ' A failed lookup is read as no inventory record for the location and leads to
            ' _IniciaInventarioUbicacion in the Else branch.
            .SeleccionaProceso()
            If Not .Err Then
                If .IDEstadoInventario = 2 Then
                    .IDEstadoInventario = 6
                    ' Reopening and signing in are separate writes without a transaction; if
                    ' Agrega fails, the location stays in state 6 with no counter added.
                    .Modifica()
                    If .Err Then
                        _Err = True
                        _ErrorStr = .ErrorStr
                    Else
                        With ClsUsInv
                            .IDBodega = _IDBodega
                            .IDUbicacion = _IDUbicacion
                            .IDUsuario = _IDUsuario
                            .Agrega()
                            If .Err Then
                                _Err = True
                                _ErrorStr = .ErrorStr
                            End If
                        End With
                    End If
                Else
                    _Err = True
                    Select Case .IDEstadoInventario
                        ' A count already in progress. The error raised above is cleared and the
                        ' user is added as another counter, unless already one (a user resuming).
                        Case 6
                            _Err = False
                            With ClsUsInv
                                .IDBodega = _IDBodega
                                .IDUbicacion = _IDUbicacion
                                .IDUsuario = _IDUsuario
                                .SeleccionaProceso()
                                If .Err Then
                                    .Agrega()
                                    If .Err Then
                                        _Err = True
                                        _ErrorStr = .ErrorStr
                                    End If
                                End If
                            End With
                        Case 10
                            _ErrorStr = "La ubicación se encuentra Inventariada. Lista para ajuste"
                        Case 11
                            _ErrorStr = "La ubicación ya fue inventariada y se encuentra en proceso de ajuste"
                        Case 12
                            _ErrorStr = "La ubicación ya fue inventariada y ajustada. Para volverse a inventariar "
                            _ErrorStr &= " debe limpiar los datos del inventario anterior de la ubicación"
                        Case Else
                            ' Unlisted states append to whatever _ErrorStr already holds instead
                            ' of replacing it.
                            _ErrorStr &= " Debe limpiar los datos del inventario anterior de la ubicación"
                    End Select
                End If
            Else
                ' CLs is passed on with its keys set, so the new record is created for the same
                ' bodega and ubicacion that were just looked up.
                _IniciaInventarioUbicacion(_IDBodega, _IDUbicacion, _IDUsuario, CLs)
            End If

        End With

        CLs = Nothing
        ClsUsInv = Nothing
    End Sub

    ''' <summary>
    ''' Forwards its arguments unchanged; the outcome is read from _Err and _ErrorStr afterwards.
    ''' </summary>
    Public Sub PreparaInventarioUbicacion(_IDBodega As Long, _IDUbicacion As Long, _IDUsuario As String)
        _PreparaInventarioUbicacion(_IDBodega, _IDUbicacion, _IDUsuario)
    End Sub

    ''' <summary>
    ''' The lots default to Nothing here while the private method defaults them to an empty string;
    ''' both values are normalized to Nothing there, so either form behaves the same.
    ''' </summary>
    Public Sub RegistraProducto(_IDBodega As Long, _IDUbicacion As Long, _IDCompania As Long, _IDProducto As String,
                                _CantidadProducto As Double, _FechaCaducidad As Date, _CajasConjunto As String, _UnidadesCaja As String,
                                Optional _LoteFabricante As String = Nothing,
                                Optional _LoteProveedor As String = Nothing)
        _RegistraProducto(_IDBodega, _IDUbicacion, _IDCompania, _IDProducto, _CantidadProducto, _FechaCaducidad, _CajasConjunto, _UnidadesCaja, _LoteFabricante, _LoteProveedor)
    End Sub

    ''' <summary>
    ''' Forwards to the transactional close; _Err tells whether the commit happened.
    ''' </summary>
    Public Sub CierraConteoUbicacion(_IDBodega As Long, _IDUbicacion As Long, _IDUsuario As String)
        _CierraConteoUbicacion(_IDBodega, _IDUbicacion, _IDUsuario)
    End Sub

    ''' <summary>
    ''' Forwards to the non-transactional exit; _Err reports the first failing write.
    ''' </summary>
    Public Sub SalirConteo(_IDBodega As Long, _IDUbicacion As Long, _IDUsuario As String)
        _SalirConteo(_IDBodega, _IDUbicacion, _IDUsuario)
    End Sub

End Class
