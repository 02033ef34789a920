' Chooses a storage location for a pallet (Conjunto) and records the assignment, usually inside
' one database transaction. Public entry points check their arguments, set shared fields such as
' IDConjunto, IDUsuario, IDRol and the InicioTransaccion/FinTransaccion flags, and then call a
' private workflow that reserves, releases, queries or assigns. Assignment loads the pallet and
' its entry document, then walks ConfiguracionUbicacion rows; each row's use type selects either
' the fixed-picking search or the general-storage search (row filling and range search), which
' loops over criteria and candidate locations until one sets _IDUbicacion above 0. The steps share
' _Conjunto, _Ubicacion, _CriterioAlmacenaProducto, _RangoUbicacion, _IDUbicacion and
' _Err/_ErrorStr, and each caller checks _Err after every call, stopping at the first error or the
' first accepted location. A found location is written to the pallet, a movement record and the
' pallet's task, and _Procesa then commits or rolls back.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math

Public Class Ubica_Class
    Inherits UbicaComun_Class

    ''' <summary>
    ''' A Simple location takes a single pallet. It is accepted only when no pallet is stored there
    ''' and none is on its way in a task, and it is then marked Ocupado at once.
    ''' </summary>
    Private Sub _RevisaSimple()
        Dim dConjunto As Double

        ' Stored pallets are counted first and the pending-task count is queried only when that
        ' count is zero, so a location that already holds a pallet is rejected after a single
        ' query.
        dConjunto = _CuentaConjuntoPorUbicacionEnDestino()
        If Not _Err Then
            If dConjunto = 0 Then
                dConjunto = _CuentaConjuntoTareaPorUbicacionEnDestino()
                If _Err = False AndAlso dConjunto = 0 Then
                    ' The state is written before _IDUbicacion is set, so when the update fails
                    ' _Err is raised and _IDUbicacion keeps the 0 it entered with; callers test
                    ' _Err before _IDUbicacion.
                    _ModificaEstadoUbicacion(UbicaComun_Class.EstadoUbicacion.Ocupado)
                    If Not _Err Then _IDUbicacion = _Ubicacion.IDUbicacion
                Else
                    ' This branch also runs when the task count itself failed, so an error there
                    ' leaves _IDUbicacion at 0 as well as _Err set.
                    _IDUbicacion = 0
                End If
            Else
                _IDUbicacion = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fixed-picking check for multi-pallet location types. Pallets already stored and then pallets
    ''' on their way in tasks must both pass the mix test for the current criterion; a False result
    ''' from either rejects the location at once. Counting and the capacity comparison are left to
    ''' _CuentaCajaUnidadSurtidoFijo, so unlike _RevisaNoSimple no pallet counts are read here.
    ''' </summary>
    Private Sub _RevisaNoSimpleSurtidoFijo()
        Dim bMezcla As Boolean

        bMezcla = _MezclaConjuntoEnDestino()
        If Not _Err Then
            If bMezcla Then
                bMezcla = _MezclaConjuntoTareaEnDestino()
                If Not _Err Then
                    If bMezcla Then
                        ' Only reached when both mix tests pass; acceptance or rejection is
                        ' decided inside the capacity step, which may also write the location's
                        ' state.
                        _CuentaCajaUnidadSurtidoFijo()
                    Else
                        _IDUbicacion = 0
                    End If
                End If
            Else
                _IDUbicacion = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Several criteria may share a location type. Each criterion whose IDTipoUbicacion matches the
    ''' location is loaded in turn and the location is rechecked under it, so a location refused
    ''' under the first matching criterion can still be accepted under the second. Criteria of other
    ''' types are skipped, and the loop ends at the first error or acceptance.
    ''' </summary>
    Private Sub _BuscaTipoUbicacionSurtidoFijo(ByVal iIDTipoUbicacion As Int32, ByVal ArregloCriterioAlmacenaje() As UbicaComun_Class.Criterio)
        Dim iCriterio As Int32

        For iCriterio = 0 To ArregloCriterioAlmacenaje.Length - 1
            If ArregloCriterioAlmacenaje(iCriterio).IDTipoUbicacion = iIDTipoUbicacion Then
                ' _RevisaNoSimpleSurtidoFijo takes no criterion parameter, so the current
                ' criterion reaches it and its helpers only through this shared field, which is
                ' reset and reloaded for every match.
                _CriterioAlmacenaProducto.Reinicia()
                _CriterioAlmacenaProducto.AsignaDeArreglo(ArregloCriterioAlmacenaje(iCriterio))
                _RevisaNoSimpleSurtidoFijo()
                If _Err Then Exit For
                If _IDUbicacion > 0 Then Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Dispatches on the type of the location now held in _Ubicacion. Simple goes to
    ''' _RevisaSimpleSurtidoFijo, which measures quantity against the picking slot, while Fondo,
    ''' Fila, Multiple and Tunel all search the matching criteria. A type not listed falls through,
    ''' leaving _IDUbicacion at 0 so the caller moves on to the next location.
    ''' </summary>
    Private Sub _RevisaUbicacionSurtidoFijo(ByVal ArregloCriterioAlmacenaje() As UbicaComun_Class.Criterio)
        Select Case _Ubicacion.IDTipoUbicacion
            Case UbicaComun_Class.TipoUbicacion.Simple
                _RevisaSimpleSurtidoFijo()
            Case UbicaComun_Class.TipoUbicacion.Fondo
                _BuscaTipoUbicacionSurtidoFijo(_Ubicacion.IDTipoUbicacion, ArregloCriterioAlmacenaje)
            Case UbicaComun_Class.TipoUbicacion.Fila
                _BuscaTipoUbicacionSurtidoFijo(_Ubicacion.IDTipoUbicacion, ArregloCriterioAlmacenaje)
            Case UbicaComun_Class.TipoUbicacion.Multiple
                _BuscaTipoUbicacionSurtidoFijo(_Ubicacion.IDTipoUbicacion, ArregloCriterioAlmacenaje)
            Case UbicaComun_Class.TipoUbicacion.Tunel
                _BuscaTipoUbicacionSurtidoFijo(_Ubicacion.IDTipoUbicacion, ArregloCriterioAlmacenaje)
        End Select
    End Sub

    ''' <summary>
    ''' General-storage check for multi-pallet types. The stored count and the stored mix test come
    ''' first; only when the mix passes are the pending-task count and the task mix test read, and
    ''' _ComparaConjunto then decides with both counts. Either mix failure zeroes _IDUbicacion. The
    ''' same sequence is repeated by _CapacidadValida as the final check on any chosen location.
    ''' </summary>
    Private Sub _RevisaNoSimple()
        Dim dConjuntoUbica As Double
        Dim dConjuntoUbicaTarea As Double
        Dim bMezcla As Boolean

        dConjuntoUbica = _CuentaConjuntoPorUbicacionEnDestino()
        If Not _Err Then
            bMezcla = _MezclaConjuntoEnDestino()
            If Not _Err Then
                If bMezcla Then
                    dConjuntoUbicaTarea = _CuentaConjuntoTareaPorUbicacionEnDestino()
                    If Not _Err Then
                        bMezcla = _MezclaConjuntoTareaEnDestino()
                        If Not _Err Then
                            If bMezcla Then
                                ' Acceptance, if any, comes from this call, because every other
                                ' branch of this method leaves _IDUbicacion at 0 or sets it to 0;
                                ' it receives stored and in-transit counts separately.
                                _ComparaConjunto(dConjuntoUbica, dConjuntoUbicaTarea)
                            Else
                                _IDUbicacion = 0
                            End If
                        End If
                    End If
                Else
                    _IDUbicacion = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' General-storage twin of _BuscaTipoUbicacionSurtidoFijo: each criterion matching the
    ''' location's type is loaded into _CriterioAlmacenaProducto and the location is checked with
    ''' _RevisaNoSimple, stopping at the first error or acceptance.
    ''' </summary>
    Private Sub _BuscaTipoUbicacion(ByVal iIDTipoUbicacion As Int32, ByVal ArregloCriterioAlmacenaje() As UbicaComun_Class.Criterio)
        Dim iCriterio As Int32

        For iCriterio = 0 To ArregloCriterioAlmacenaje.Length - 1
            If ArregloCriterioAlmacenaje(iCriterio).IDTipoUbicacion = iIDTipoUbicacion Then
                _CriterioAlmacenaProducto.Reinicia()
                _CriterioAlmacenaProducto.AsignaDeArreglo(ArregloCriterioAlmacenaje(iCriterio))
                _RevisaNoSimple()
                If _Err Then Exit For
                If _IDUbicacion > 0 Then Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Simple locations use the one-pallet rule of _RevisaSimple, which marks the location Ocupado
    ''' as soon as it is accepted; the four multi-pallet types search matching criteria. Any other
    ''' type leaves _IDUbicacion at 0.
    ''' </summary>
    Private Sub _RevisaUbicacion(ByVal ArregloCriterioAlmacenaje() As UbicaComun_Class.Criterio)
        Select Case _Ubicacion.IDTipoUbicacion
            Case UbicaComun_Class.TipoUbicacion.Simple
                _RevisaSimple()
            Case UbicaComun_Class.TipoUbicacion.Fondo
                _BuscaTipoUbicacion(_Ubicacion.IDTipoUbicacion, ArregloCriterioAlmacenaje)
            Case UbicaComun_Class.TipoUbicacion.Fila
                _BuscaTipoUbicacion(_Ubicacion.IDTipoUbicacion, ArregloCriterioAlmacenaje)
            Case UbicaComun_Class.TipoUbicacion.Multiple
                _BuscaTipoUbicacion(_Ubicacion.IDTipoUbicacion, ArregloCriterioAlmacenaje)
            Case UbicaComun_Class.TipoUbicacion.Tunel
                _BuscaTipoUbicacion(_Ubicacion.IDTipoUbicacion, ArregloCriterioAlmacenaje)
        End Select
    End Sub

    ''' <summary>
    ''' Pallet-count replenishment test. iConjuntos counts every pallet stored or incoming plus the
    ''' new one and must fit the location's Capacidad; iConjuntosDelProducto counts only this
    ''' product and must fit dCapacidad, the slot's Minimo plus Reordenar. Example: Capacidad 4 with
    ''' 3 pallets present or incoming gives 4, accepted and set Ocupado; with dCapacidad 2 and 2
    ''' pallets of the product already there, the product count is 3 and the location is refused.
    ''' </summary>
    Private Sub _AsignaUbicacionSurtidoFijoConjunto(ByVal iConjuntos As Int32, ByVal iConjuntosDelProducto As Int32, ByVal dCapacidad As Double)
        Dim iEstadoUbicacion As Int32

        If iConjuntos <= _Ubicacion.Capacidad Then
            ' Reaching Capacidad exactly marks the location Ocupado, so later searches that filter
            ' on Libre skip it.
            If iConjuntos = _Ubicacion.Capacidad Then
                iEstadoUbicacion = UbicaComun_Class.EstadoUbicacion.Ocupado
            Else
                iEstadoUbicacion = UbicaComun_Class.EstadoUbicacion.Libre
            End If

            ' The state chosen above is written only when the product count also fits; otherwise
            ' nothing is changed on the location.
            If iConjuntosDelProducto <= dCapacidad Then
                _ModificaEstadoUbicacion(iEstadoUbicacion)
                If Not _Err Then _IDUbicacion = _Ubicacion.IDUbicacion
            Else
                _IDUbicacion = 0
            End If
        Else
            _IDUbicacion = 0
        End If
    End Sub

    ''' <summary>
    ''' Shared by the Caja and Unidad replenishment types. iCantidadTotal is boxes or units and
    ''' already includes the incoming pallet; it is compared with the slot capacity Minimo plus
    ''' Reordenar. Example: dCapacidad 50 boxes, 30 present and a new pallet of 20 gives 50,
    ''' accepted; a new pallet of 21 gives 51, refused with _IDUbicacion 0.
    ''' </summary>
    Private Sub _AsignaUbicacionSurtidoFijoCajaUnidad(ByVal iCantidadTotal As Int32, ByVal dCapacidad As Double)
        Dim iEstadoUbicacion As Int32

        If iCantidadTotal <= dCapacidad Then
            ' Both branches set Libre, so a box or unit slot that reaches its capacity is not
            ' marked Ocupado here.
            If iCantidadTotal = dCapacidad Then
                iEstadoUbicacion = UbicaComun_Class.EstadoUbicacion.Libre
            Else
                iEstadoUbicacion = UbicaComun_Class.EstadoUbicacion.Libre
            End If

            _ModificaEstadoUbicacion(iEstadoUbicacion)
            If Not _Err Then _IDUbicacion = _Ubicacion.IDUbicacion
        Else
            _IDUbicacion = 0
        End If
    End Sub

    ''' <summary>
    ''' Counts pending PorConfirmarUbicacion and Traspaso tasks whose final location is this one. Every task
    ''' adds to iConjuntos, but only pallets of this product add to the product count, boxes and
    ''' units.
    ''' </summary>
    Private Sub _ConjuntoCajaUnidadTareaEnDestino(ByRef iConjuntos As Int32, ByRef iConjuntosDelProducto As Int32, ByRef iCajas As Int32, ByRef iUnidades As Int32)
        Dim oDsConjuntoTarea As DataSet
        Dim oDtConjuntoTarea As DataTable
        Dim oRwConjuntoTarea As DataRow
        Dim oConjuntoTarea As ConjuntoTarea_Class
        Dim oConjunto As Conjunto_Class
        Dim lFila As Int32 = 0

        oConjuntoTarea = New ConjuntoTarea_Class
        oConjunto = New Conjunto_Class

        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDBodega = _Ubicacion.IDBodega
        oConjuntoTarea.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ' Both task types are sent as one comma-joined list, so a single query returns every
        ' PorConfirmarUbicacion or Traspaso task ending at this location.
        oConjuntoTarea.ListaTipoTarea = UbicaComun_Class.TipoTarea.PorConfirmarUbicacion & "," & UbicaComun_Class.TipoTarea.Traspaso
        oDsConjuntoTarea = oConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacion)
        If Not oConjuntoTarea.Err Then
            oDtConjuntoTarea = oDsConjuntoTarea.Tables(0)
            If oDtConjuntoTarea.Rows.Count > 0 Then
                ' iConjuntos is assigned the row count, while the product-filtered outputs are
                ' added to with +=, so callers must pass variables that start at 0.
                iConjuntos = oDtConjuntoTarea.Rows.Count
                For Each oRwConjuntoTarea In oDtConjuntoTarea.Rows
                    ' Rows are read through lFila rather than through the loop variable; lFila
                    ' advances only after a successful lookup and a failed lookup leaves the loop,
                    ' so the index never runs past the row in hand.
                    oConjuntoTarea.IDConjunto = oDtConjuntoTarea.Rows(lFila).Item("IDConjunto")
                    oConjunto.Reinicia()
                    oConjunto.Comando = _Conjunto.Comando
                    oConjunto.IDConjunto = oConjuntoTarea.IDConjunto
                    ' A task row supplies only the pallet id, so each pallet is read by key to
                    ' learn its product, quantity and units per box, one query per task.
                    oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If Not oConjunto.Err Then
                        If _Conjunto.IDProducto = oConjunto.IDProducto Then
                            iConjuntosDelProducto += 1
                            ' Boxes are worked out per pallet from its quantity and units per box
                            ' and then summed, whereas units are summed from raw quantities.
                            iCajas += _CuentaCajas(oConjunto.Cantidad, oConjunto.UnidadXCaja)
                            iUnidades += oConjunto.Cantidad
                        End If
                        lFila += 1
                    Else
                        _Err = oConjunto.Err
                        _ErrorStr = oConjunto.ErrorStr
                        ' The jump skips the remaining rows but still runs the shared cleanup at
                        ' Salir.
                        GoTo Salir
                    End If
                Next
            Else
                iConjuntos = 0
                iConjuntosDelProducto = 0
                iCajas = 0
                iUnidades = 0
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If
' Reached both on normal completion and from the error jump, so the objects and the DataSet are
' released on every path.
Salir:
        oConjuntoTarea = Nothing
        oConjunto = Nothing
        If Not oDsConjuntoTarea Is Nothing Then
            oDsConjuntoTarea.Dispose()
            oDsConjuntoTarea = Nothing
        End If
        If Not oDtConjuntoTarea Is Nothing Then
            oDtConjuntoTarea.Dispose()
            oDtConjuntoTarea = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same tally as _ConjuntoCajaUnidadTareaEnDestino for pallets already stored at the location:
    ''' iConjuntos gets every stored pallet, while iConjuntosDelProducto, iCajas and iUnidades count
    ''' only pallets of the product in _Conjunto. The stored rows already carry product, units per
    ''' box and quantity, so no per-pallet lookup is needed. On a query error the outputs stay as
    ''' passed in and _Err is set.
    ''' </summary>
    Private Sub _ConjuntoCajaUnidadEnDestino(ByRef iConjuntos As Int32, ByRef iConjuntosDelProducto As Int32, ByRef iCajas As Int32, ByRef iUnidades As Int32)
        Dim oConjunto As Conjunto_Class
        Dim oDsConjunto As DataSet
        Dim oDtConjunto As DataTable
        Dim lFila As Int32 = 0
        Dim oRwConjunto As DataRow

        oConjunto = New Conjunto_Class
        oConjunto.Comando = _Conjunto.Comando
        oConjunto.IDBodega = _Ubicacion.IDBodega
        oConjunto.IDUbicacion = _Ubicacion.IDUbicacion
        oDsConjunto = oConjunto.SeleccionaBuscaGeneral(False)
        If Not oConjunto.Err Then
            oDtConjunto = oDsConjunto.Tables(0)
            If oDtConjunto.Rows.Count > 0 Then
                iConjuntos = oDtConjunto.Rows.Count
                For Each oRwConjunto In oDtConjunto.Rows
                    ' oConjunto is reused only as a holder for the current row's values; its
                    ' fields are overwritten on every pass before the product comparison.
                    oConjunto.IDProducto = oDtConjunto.Rows(lFila).Item("IDProducto")
                    oConjunto.UnidadXCaja = oDtConjunto.Rows(lFila).Item("UnidadXCaja")
                    oConjunto.Cantidad = oDtConjunto.Rows(lFila).Item("Cantidad")
                    If _Conjunto.IDProducto = oConjunto.IDProducto Then
                        iConjuntosDelProducto += 1
                        iCajas += _CuentaCajas(oConjunto.Cantidad, oConjunto.UnidadXCaja)
                        iUnidades += oConjunto.Cantidad
                    End If
                    lFila += 1
                Next
            Else
                iConjuntos = 0
                iConjuntosDelProducto = 0
                iCajas = 0
                iUnidades = 0
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If
        oConjunto = Nothing
        If Not oDsConjunto Is Nothing Then
            oDsConjunto.Dispose()
            oDsConjunto = Nothing
        End If
        If Not oDtConjunto Is Nothing Then
            oDtConjunto.Dispose()
            oDtConjunto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Capacity check for multi-pallet fixed-picking locations. Stored and in-transit tallies are
    ''' added together, the incoming pallet is counted as one more pallet and one more of this
    ''' product, and the slot's replenishment type decides which measure is compared. Example: 2
    ''' stored pallets and 1 task give 4 pallets including the new one, and for the Conjunto type
    ''' that 4 is checked against Capacidad.
    ''' </summary>
    Private Sub _CuentaCajaUnidadSurtidoFijo()
        Dim iConjutosUbicados As Int32
        Dim iConjutosUbicadosDelProducto As Int32
        Dim iCajasUbicadas As Int32
        Dim iUnidadesUbicadas As Int32

        Dim iConjutosUbicadosTarea As Int32
        Dim iConjutosUbicadosDelProductoTarea As Int32
        Dim iCajasUbicadasTarea As Int32
        Dim iUnidadesUbicadasTarea As Int32

        Dim dCapacidad As Double
        Dim iIDTipoReposicion As Int32

        _ConjuntoCajaUnidadEnDestino(iConjutosUbicados, iConjutosUbicadosDelProducto, iCajasUbicadas, iUnidadesUbicadas)
        If _Err Then Exit Sub

        _ConjuntoCajaUnidadTareaEnDestino(iConjutosUbicadosTarea, iConjutosUbicadosDelProductoTarea, iCajasUbicadasTarea, iUnidadesUbicadasTarea)
        If _Err Then Exit Sub

        ' The +1 is the pallet being placed: a location with Capacidad 3 and 3 pallets present or
        ' incoming reaches 4 and is refused.
        iConjutosUbicados += (iConjutosUbicadosTarea + 1)
        iConjutosUbicadosDelProducto += (iConjutosUbicadosDelProductoTarea + 1)
        iCajasUbicadas += iCajasUbicadasTarea
        iUnidadesUbicadas += iUnidadesUbicadasTarea

        ' Replenishment settings come from PasilloSurtido for this location and product; a type
        ' other than Conjunto, Caja or Unidad falls through the Select below and leaves
        ' _IDUbicacion at 0.
        _DatosPasilloSurtido(dCapacidad, iIDTipoReposicion)
        If _Err Then Exit Sub

        Select Case iIDTipoReposicion
            Case UbicaComun_Class.TipoReposicion.Conjunto
                _AsignaUbicacionSurtidoFijoConjunto(iConjutosUbicados, iConjutosUbicadosDelProducto, dCapacidad)
            Case UbicaComun_Class.TipoReposicion.Caja
                ' The new pallet's boxes are added only for this type. The Unidad type adds its
                ' quantity below instead.
                iCajasUbicadas = iCajasUbicadas + _CuentaCajas(_Conjunto.Cantidad, _Conjunto.UnidadXCaja)
                _AsignaUbicacionSurtidoFijoCajaUnidad(iCajasUbicadas, dCapacidad)
            Case UbicaComun_Class.TipoReposicion.Unidad
                ' For the Unidad type the new pallet adds its raw Cantidad, matching how stored
                ' and in-transit units were summed.
                iUnidadesUbicadas += _Conjunto.Cantidad
                _AsignaUbicacionSurtidoFijoCajaUnidad(iUnidadesUbicadas, dCapacidad)
        End Select
    End Sub

    ''' <summary>
    ''' Reads the fixed-picking slot for this warehouse, location, company and product on the
    ''' pallet's command. Capacity is Minimo plus Reordenar, for example 20 plus 30 gives 50,
    ''' measured in whichever unit IDTipoReposicion names. On error both ByRef outputs keep the
    ''' values passed in and _Err carries the slot's error.
    ''' </summary>
    Private Sub _DatosPasilloSurtido(ByRef dCapacidad As Double, ByRef iIDTipoReposicion As Int32)
        Dim oPasilloSurtido As PasilloSurtido_Class

        oPasilloSurtido = New PasilloSurtido_Class
        oPasilloSurtido.Comando = _Conjunto.Comando
        oPasilloSurtido.IDBodega = _Ubicacion.IDBodega
        oPasilloSurtido.IDUbicacion = _Ubicacion.IDUbicacion
        oPasilloSurtido.IDCompania = _Conjunto.IDCompania
        oPasilloSurtido.IDProducto = _Conjunto.IDProducto
        oPasilloSurtido.SeleccionaProceso()
        If Not oPasilloSurtido.Err Then
            dCapacidad = oPasilloSurtido.Minimo + oPasilloSurtido.Reordenar
            iIDTipoReposicion = oPasilloSurtido.IDTipoReposicion
        Else
            _Err = oPasilloSurtido.Err
            _ErrorStr = oPasilloSurtido.ErrorStr
        End If
        oPasilloSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Returns 0 when no pending task brings this product to the location. Any type other than
    ''' Caja or Unidad also returns 0.
    ''' </summary>
    Private Function _CajasUnidadesConjuntoTareaEnDestino(ByVal iIDTipoReposicion As Int32) As Int32
        Dim iConjunto As Int32
        Dim iCantidadUnidadXCaja As Int32
        Dim dCantidad As Double, dUnidadXCaja As Double

        ' The product-specific task count only gates the work; the amount itself comes from
        ' _CantidadUnidadXCajaConjuntoTareaEnDestino as one quantity and one units-per-box figure.
        iConjunto = _CuentaConjuntoTareaPorUbicacionProductoEnDestino()
        ' On error Exit Function returns the Int32 default 0; every caller in this class tests
        ' _Err before using the value.
        If _Err Then Exit Function
        If iConjunto > 0 Then
            _CantidadUnidadXCajaConjuntoTareaEnDestino(dCantidad, dUnidadXCaja)
            If _Err Then Exit Function
            Select Case iIDTipoReposicion
                Case UbicaComun_Class.TipoReposicion.Caja
                    iCantidadUnidadXCaja = _CuentaCajas(dCantidad, dUnidadXCaja)
                Case UbicaComun_Class.TipoReposicion.Unidad
                    ' Assigning the Double quantity to an Int32 converts it with VB rounding to
                    ' the nearest integer, ties going to the even value.
                    iCantidadUnidadXCaja = dCantidad
            End Select
            Return iCantidadUnidadXCaja
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Stored-stock counterpart of _CajasUnidadesConjuntoTareaEnDestino: returns the boxes or units
    ''' of this product already at the location, or 0 when none are stored or the type is neither
    ''' Caja nor Unidad.
    ''' </summary>
    Private Function _CajasUnidadesConjuntoEnDestino(ByVal iIDTipoReposicion As Int32) As Int32
        Dim iConjunto As Int32
        Dim iCantidadUnidadXCaja As Int32
        Dim dCantidad As Double, dUnidadXCaja As Double

        iConjunto = _CuentaConjuntoPorUbicacionProductoEnDestino()
        If _Err Then Exit Function
        If iConjunto > 0 Then
            _CantidadUnidadXCajaConjuntoEnDestino(dCantidad, dUnidadXCaja)
            If _Err Then Exit Function
            Select Case iIDTipoReposicion
                Case UbicaComun_Class.TipoReposicion.Caja
                    iCantidadUnidadXCaja = _CuentaCajas(dCantidad, dUnidadXCaja)
                Case UbicaComun_Class.TipoReposicion.Unidad
                    iCantidadUnidadXCaja = dCantidad
            End Select
            Return iCantidadUnidadXCaja
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Single-pallet fixed-picking check. For the Conjunto type the ordinary one-pallet rule of
    ''' _RevisaSimple applies. For Caja and Unidad the new pallet's boxes or units are added to
    ''' those stored and those on the way, and the total must fit Minimo plus Reordenar. Example
    ''' with Caja: if the new pallet gives 10 boxes, with 15 stored and 5 incoming the total is 30,
    ''' accepted when capacity is at least 30.
    ''' </summary>
    Private Sub _RevisaSimpleSurtidoFijo()
        Dim dCapacidadPasilloSurtido As Double
        Dim iIDTipoReposicion As Int32
        Dim iCantidadTotal As Int32
        Dim iCantidadConjunto As Int32

        _DatosPasilloSurtido(dCapacidadPasilloSurtido, iIDTipoReposicion)
        If _Err Then Exit Sub

        ' A replenishment type other than the three listed leaves _IDUbicacion at 0 and the
        ' location is passed over.
        Select Case iIDTipoReposicion
            Case UbicaComun_Class.TipoReposicion.Conjunto
                _RevisaSimple()
            Case UbicaComun_Class.TipoReposicion.Caja
                iCantidadTotal = _CuentaCajas(_Conjunto.Cantidad, _Conjunto.UnidadXCaja)
                If _Err Then Exit Sub
                iCantidadConjunto = _CajasUnidadesConjuntoEnDestino(iIDTipoReposicion)
                If _Err Then Exit Sub
                iCantidadTotal = iCantidadTotal + iCantidadConjunto
                iCantidadConjunto = _CajasUnidadesConjuntoTareaEnDestino(iIDTipoReposicion)
                If _Err Then Exit Sub
                iCantidadTotal = iCantidadTotal + iCantidadConjunto
                _AsignaUbicacionSurtidoFijoCajaUnidad(iCantidadTotal, dCapacidadPasilloSurtido)
            Case UbicaComun_Class.TipoReposicion.Unidad
                iCantidadTotal = _Conjunto.Cantidad
                If _Err Then Exit Sub
                iCantidadConjunto = _CajasUnidadesConjuntoEnDestino(iIDTipoReposicion)
                If _Err Then Exit Sub
                iCantidadTotal = iCantidadTotal + iCantidadConjunto
                iCantidadConjunto = _CajasUnidadesConjuntoTareaEnDestino(iIDTipoReposicion)
                If _Err Then Exit Sub
                iCantidadTotal = iCantidadTotal + iCantidadConjunto
                _AsignaUbicacionSurtidoFijoCajaUnidad(iCantidadTotal, dCapacidadPasilloSurtido)
        End Select
    End Sub

    ''' <summary>
    ''' Walks every free, Libre fixed-picking location of this product, in query order, until
    ''' one is accepted or an error occurs.
    ''' </summary>
    Private Sub _UbicacionPasilloSurtido(ByVal ArregloCriterioAlmacenaje() As UbicaComun_Class.Criterio)
        Dim oUbicacion As Ubicacion_Class
        Dim oDsUbicacion As DataSet
        Dim oDtUbicacion As DataTable
        Dim lFila As Int32 = 0
        Dim oRwUbicacion As DataRow

        oUbicacion = New Ubicacion_Class
        oUbicacion.Comando = _Conjunto.Comando
        oUbicacion.IDBodega = _Conjunto.IDBodega
        oUbicacion.IDBloqueo = UbicaComun_Class.Bloqueo.SinBloqueo
        oUbicacion.IDUsoUbicacion = UbicaComun_Class.UsoUbicacion.SurtidoFijo
        oUbicacion.IDEstadoUbicacion = UbicaComun_Class.EstadoUbicacion.Libre
        oUbicacion.IDCompania = _Conjunto.IDCompania
        oUbicacion.IDProducto = _Conjunto.IDProducto
        ' Product and company are set before the query together with the unblocked, fixed-picking
        ' and Libre filters, so the candidates are free picking locations considered for this
        ' product.
        oDsUbicacion = oUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.PasilloSurtido)
        If Not oUbicacion.Err Then
            oDtUbicacion = oDsUbicacion.Tables(0)
            If oDtUbicacion.Rows.Count > 0 Then
                For Each oRwUbicacion In oDtUbicacion.Rows
                    ' Each row is loaded into the reusable oUbicacion and then into the shared
                    ' _Ubicacion, which every check below reads; Volumen is not read in this
                    ' search, unlike the general-storage one.
                    oUbicacion.IDBodega = oDtUbicacion.Rows(lFila).Item("IDBodega")
                    oUbicacion.IDUbicacion = oDtUbicacion.Rows(lFila).Item("IDUbicacion")
                    oUbicacion.IDNave = oDtUbicacion.Rows(lFila).Item("IDNave")
                    oUbicacion.IDArea = oDtUbicacion.Rows(lFila).Item("IDArea")
                    oUbicacion.IDSector = oDtUbicacion.Rows(lFila).Item("IDSector")
                    oUbicacion.IDPasillo = oDtUbicacion.Rows(lFila).Item("IDPasillo")
                    oUbicacion.IDLado = oDtUbicacion.Rows(lFila).Item("IDLado")
                    oUbicacion.IDBloqueo = oDtUbicacion.Rows(lFila).Item("IDBloqueo")
                    oUbicacion.IDUsoUbicacion = oDtUbicacion.Rows(lFila).Item("IDUsoUbicacion")
                    oUbicacion.IDTipoUbicacion = oDtUbicacion.Rows(lFila).Item("IDTipoUbicacion")
                    oUbicacion.PosX = oDtUbicacion.Rows(lFila).Item("PosX")
                    oUbicacion.PosY = oDtUbicacion.Rows(lFila).Item("PosY")
                    ' IIf evaluates both arguments, so Item is read even for a null name; the
                    ' IsNull test only decides whether Nothing or that value is stored.
                    oUbicacion.NombreUbicacion = IIf(oDtUbicacion.Rows(lFila).IsNull("NombreUbicacion"), Nothing, oDtUbicacion.Rows(lFila).Item("NombreUbicacion"))
                    oUbicacion.Capacidad = oDtUbicacion.Rows(lFila).Item("Capacidad")
                    _Ubicacion.Reinicia()
                    _Ubicacion.Asigna(oUbicacion)
                    _RevisaUbicacionSurtidoFijo(ArregloCriterioAlmacenaje)
                    If _Err Then Exit For
                    ' An accepted location jumps straight to Salir, skipping the rest of the rows;
                    ' an error leaves the loop and reaches the same cleanup.
                    If _IDUbicacion > 0 Then GoTo Salir
                    lFila += 1
                Next
            End If
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If
Salir:
        oUbicacion = Nothing
        If Not oDsUbicacion Is Nothing Then
            oDsUbicacion.Dispose()
            oDsUbicacion = Nothing
        End If
        If Not oDtUbicacion Is Nothing Then
            oDtUbicacion.Dispose()
            oDtUbicacion = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Counts PasilloSurtido rows for this warehouse, company and product; a count of 0 means the
    ''' product has no picking slot and _SurtidoFijo does nothing. On success it sets _Err to False
    ''' and clears _ErrorStr, so any earlier error state is wiped.
    ''' </summary>
    Private Function _ValidaPasilloSurtido() As Double
        Dim oPasilloSurtido As PasilloSurtido_Class
        Dim iCuentaPasilloSurtido As Double

        oPasilloSurtido = New PasilloSurtido_Class
        oPasilloSurtido.IDBodega = _Conjunto.IDBodega
        oPasilloSurtido.IDCompania = _Conjunto.IDCompania
        oPasilloSurtido.IDProducto = _Conjunto.IDProducto
        iCuentaPasilloSurtido = oPasilloSurtido.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorBodegaProducto)
        If Not oPasilloSurtido.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oPasilloSurtido.Err
            _ErrorStr = oPasilloSurtido.ErrorStr
        End If
        oPasilloSurtido = Nothing
        Return iCuentaPasilloSurtido
    End Function

    ''' <summary>
    ''' Fixed-picking entry point. After confirming the product has a picking slot, each
    ''' fixed-picking criterion is loaded in turn and the whole list of candidate picking locations
    ''' is scanned for it, so with two criteria one location may be examined twice. For multi-pallet
    ''' locations the criterion loaded here is replaced by the matching ones inside
    ''' _BuscaTipoUbicacionSurtidoFijo.
    ''' </summary>
    Private Sub _SurtidoFijo()
        Dim ArregloCriterioAlmacenaje(0) As UbicaComun_Class.Criterio
        Dim iEntro As Int32 = 0
        Dim dCuentaPasilloSurtido As Double = 0

        dCuentaPasilloSurtido = _ValidaPasilloSurtido()
        ' With no picking slot the search is skipped without any error, leaving _IDUbicacion at 0
        ' so the next configuration row can be tried.
        If _Err = False And dCuentaPasilloSurtido > 0 Then
            ' The one-element array is handed to _DatosCriterioAlmacenaje to be filled with the
            ' criteria for the fixed-picking use.
            _DatosCriterioAlmacenaje(UbicaComun_Class.UsoUbicacion.SurtidoFijo, ArregloCriterioAlmacenaje)
            If Not _Err Then
                For iEntro = 0 To ArregloCriterioAlmacenaje.Length - 1
                    _CriterioAlmacenaProducto.Reinicia()
                    _CriterioAlmacenaProducto.AsignaDeArreglo(ArregloCriterioAlmacenaje(iEntro))
                    _UbicacionPasilloSurtido(ArregloCriterioAlmacenaje)
                    If _Err Then Exit For
                    If _IDUbicacion > 0 Then Exit For
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches free, Libre locations of the current criterion's type and use inside the
    ''' current range. It stops at the first location accepted by _RevisaUbicacion.
    ''' </summary>
    Private Sub _UbicacionEnRango(ByVal iIDUsoUbicacion As Int32, ByVal ArregloCriterioAlmacenaje() As UbicaComun_Class.Criterio)
        Dim oUbicacion As Ubicacion_Class
        Dim oDsUbicacion As DataSet
        Dim oDtUbicacion As DataTable
        Dim lFila As Int32 = 0
        Dim oRwUbicacion As DataRow

        oUbicacion = New Ubicacion_Class
        oUbicacion.Comando = _Conjunto.Comando
        oUbicacion.IDBodega = _Conjunto.IDBodega
        ' The current range's IDNave, IDArea, IDSector, IDPasillo, IDLado and X/Y bounds become
        ' query filters, so only locations inside this entry of _RangoUbicacion are returned.
        oUbicacion.IDNave = _RangoUbicacion.IDNave
        oUbicacion.IDArea = _RangoUbicacion.IDArea
        oUbicacion.IDSector = _RangoUbicacion.IDSector
        oUbicacion.IDPasillo = _RangoUbicacion.IDPasillo
        oUbicacion.IDLado = _RangoUbicacion.IDLado
        oUbicacion.IDBloqueo = UbicaComun_Class.Bloqueo.SinBloqueo
        oUbicacion.IDUsoUbicacion = iIDUsoUbicacion
        ' The type comes from the current criterion, so each criterion and range pair queries a
        ' single location type.
        oUbicacion.IDTipoUbicacion = _CriterioAlmacenaProducto.IDTipoUbicacion
        oUbicacion.IDEstadoUbicacion = UbicaComun_Class.EstadoUbicacion.Libre
        oUbicacion.PosXI = _RangoUbicacion.PosXI
        oUbicacion.PosXF = _RangoUbicacion.PosXF
        oUbicacion.PosYI = _RangoUbicacion.PosYI
        oUbicacion.PosYF = _RangoUbicacion.PosYF
        oUbicacion.IDCompania = _Conjunto.IDCompania
        oUbicacion.IDProducto = _Conjunto.IDProducto
        oDsUbicacion = oUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.AlmacenGeneral)
        If Not oUbicacion.Err Then
            oDtUbicacion = oDsUbicacion.Tables(0)
            If oDtUbicacion.Rows.Count > 0 Then
                For Each oRwUbicacion In oDtUbicacion.Rows
                    oUbicacion.IDBodega = oDtUbicacion.Rows(lFila).Item("IDBodega")
                    oUbicacion.IDUbicacion = oDtUbicacion.Rows(lFila).Item("IDUbicacion")
                    oUbicacion.IDNave = oDtUbicacion.Rows(lFila).Item("IDNave")
                    oUbicacion.IDArea = oDtUbicacion.Rows(lFila).Item("IDArea")
                    oUbicacion.IDSector = oDtUbicacion.Rows(lFila).Item("IDSector")
                    oUbicacion.IDPasillo = oDtUbicacion.Rows(lFila).Item("IDPasillo")
                    oUbicacion.IDLado = oDtUbicacion.Rows(lFila).Item("IDLado")
                    oUbicacion.IDBloqueo = oDtUbicacion.Rows(lFila).Item("IDBloqueo")
                    oUbicacion.IDUsoUbicacion = oDtUbicacion.Rows(lFila).Item("IDUsoUbicacion")
                    oUbicacion.IDTipoUbicacion = oDtUbicacion.Rows(lFila).Item("IDTipoUbicacion")
                    oUbicacion.PosX = oDtUbicacion.Rows(lFila).Item("PosX")
                    oUbicacion.PosY = oDtUbicacion.Rows(lFila).Item("PosY")
                    oUbicacion.NombreUbicacion = IIf(oDtUbicacion.Rows(lFila).IsNull("NombreUbicacion"), Nothing, oDtUbicacion.Rows(lFila).Item("NombreUbicacion"))
                    oUbicacion.Capacidad = oDtUbicacion.Rows(lFila).Item("Capacidad")
                    oUbicacion.Volumen = oDtUbicacion.Rows(lFila).Item("Volumen")
                    _Ubicacion.Reinicia()
                    _Ubicacion.Asigna(oUbicacion)
                    _RevisaUbicacion(ArregloCriterioAlmacenaje)
                    If _Err Then Exit For
                    ' Acceptance jumps to Salir; rows are tried in the order the AlmacenGeneral
                    ' query returns them.
                    If _IDUbicacion > 0 Then GoTo Salir
                    lFila += 1
                Next
            End If
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If
Salir:
        oUbicacion = Nothing
        If Not oDsUbicacion Is Nothing Then
            oDsUbicacion.Dispose()
            oDsUbicacion = Nothing
        End If
        If Not oDtUbicacion Is Nothing Then
            oDtUbicacion.Dispose()
            oDtUbicacion = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Ranges are tried in array order, which follows the ascending Prioridad sort requested when
    ''' they were loaded; the first range yielding a location ends the loop. _RangoUbicacion is
    ''' reset and reloaded for each entry because _UbicacionEnRango reads the shared field rather
    ''' than a parameter.
    ''' </summary>
    Private Sub _UbicacionAlmacenGeneral(ByVal iIDUsoUbicacion As Int32, ByVal ArregloCriterioAlmacenaje() As UbicaComun_Class.Criterio, ByVal ArregloRangoUbicacion() As UbicaComun_Class.Rango)
        Dim iEntro As Int32

        For iEntro = 0 To ArregloRangoUbicacion.Length - 1
            _RangoUbicacion.Reinicia()
            _RangoUbicacion.AsignaDeArreglo(ArregloRangoUbicacion(iEntro))
            _UbicacionEnRango(iIDUsoUbicacion, ArregloCriterioAlmacenaje)
            If _Err Then Exit For
            If _IDUbicacion > 0 Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Loads the origin ranges for the entry document's origin, the warehouse, company and the
    ''' pallet's quality state, sorted ascending with Prioridad last. An empty result is an error
    ''' naming those keys, so a missing setup stops the search instead of silently finding nothing.
    ''' </summary>
    Private Sub _DatosRangoOrigen(ByVal sIDOrigen As String, ByRef ArregloRangoOrigen() As UbicaComun_Class.Rango)
        Dim oRangoOrigen As RangoOrigen_Class
        Dim oDsRangoOrigen As DataSet
        Dim oDtRangoOrigen As DataTable
        Dim lFila As Int32 = 0
        Dim oRwRangoOrigen As DataRow

        oRangoOrigen = New RangoOrigen_Class
        oRangoOrigen.IDBodega = _Conjunto.IDBodega
        oRangoOrigen.IDCompania = _Conjunto.IDCompania
        oRangoOrigen.IDOrigen = sIDOrigen
        oRangoOrigen.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        oRangoOrigen.CampoOrdena = "IDBodega, IDCompania, IDOrigen, IDEstadoCalidad, Prioridad"
        oRangoOrigen.TipoOrdena = "ASC"
        oDsRangoOrigen = oRangoOrigen.SeleccionaBuscaGeneral()
        If Not oRangoOrigen.Err Then
            oDtRangoOrigen = oDsRangoOrigen.Tables(0)
            If oDtRangoOrigen.Rows.Count > 0 Then
                ' The array is reset to one element and then grown with ReDim Preserve to lFila,
                ' so after n rows it holds exactly n entries at indexes 0 to n-1.
                ReDim ArregloRangoOrigen(0)
                For Each oRwRangoOrigen In oDtRangoOrigen.Rows
                    oRangoOrigen.IDNave = oDtRangoOrigen.Rows(lFila).Item("IDNave")
                    oRangoOrigen.IDArea = oDtRangoOrigen.Rows(lFila).Item("IDArea")
                    oRangoOrigen.IDSector = oDtRangoOrigen.Rows(lFila).Item("IDSector")
                    oRangoOrigen.IDPasillo = oDtRangoOrigen.Rows(lFila).Item("IDPasillo")
                    oRangoOrigen.IDLado = oDtRangoOrigen.Rows(lFila).Item("IDLado")
                    oRangoOrigen.PosXI = oDtRangoOrigen.Rows(lFila).Item("PosXI")
                    oRangoOrigen.PosYI = oDtRangoOrigen.Rows(lFila).Item("PosYI")
                    oRangoOrigen.PosXF = oDtRangoOrigen.Rows(lFila).Item("PosXF")
                    oRangoOrigen.PosYF = oDtRangoOrigen.Rows(lFila).Item("PosYF")
                    ReDim Preserve ArregloRangoOrigen(lFila)
                    ArregloRangoOrigen(lFila).Reinicia()
                    ' The slot is reset and then loaded from the row holder before the holder
                    ' receives the next row's values.
                    ArregloRangoOrigen(lFila).AsignaOrigen(oRangoOrigen)
                    lFila += 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RangoOrigen para la " & _
                            " IDBodega " & oRangoOrigen.IDBodega.ToString & _
                            " IDCompania " & oRangoOrigen.IDCompania.ToString & _
                            " IDOrigen " & oRangoOrigen.IDOrigen & _
                            " IDEstadoCalidad " & oRangoOrigen.IDEstadoCalidad
            End If
        Else
            _Err = oRangoOrigen.Err
            _ErrorStr = oRangoOrigen.ErrorStr
        End If
        oRangoOrigen = Nothing
        If Not oDsRangoOrigen Is Nothing Then
            oDsRangoOrigen.Dispose()
            oDsRangoOrigen = Nothing
        End If
        If Not oDtRangoOrigen Is Nothing Then
            oDtRangoOrigen.Dispose()
            oDtRangoOrigen = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Destination counterpart of _DatosRangoOrigen, keyed on the pallet's IDDestino; the array is
    ''' built the same way and an empty result is likewise an error naming the keys.
    ''' </summary>
    Private Sub _DatosRangoDestino(ByVal sIDDestino As String, ByRef ArregloRangoDestino() As UbicaComun_Class.Rango)
        Dim oRangoDestino As RangoDestino_Class
        Dim oDsRangoDestino As DataSet
        Dim oDtRangoDestino As DataTable
        Dim lFila As Int32 = 0
        Dim oRwRangoDestino As DataRow

        oRangoDestino = New RangoDestino_Class
        oRangoDestino.IDBodega = _Conjunto.IDBodega
        oRangoDestino.IDCompania = _Conjunto.IDCompania
        oRangoDestino.IDDestino = sIDDestino
        oRangoDestino.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        oRangoDestino.CampoOrdena = "IDBodega, IDCompania, IDDestino, IDEstadoCalidad, Prioridad"
        oRangoDestino.TipoOrdena = "ASC"
        oDsRangoDestino = oRangoDestino.SeleccionaBuscaGeneral()
        If Not oRangoDestino.Err Then
            oDtRangoDestino = oDsRangoDestino.Tables(0)
            If oDtRangoDestino.Rows.Count > 0 Then
                ReDim ArregloRangoDestino(0)
                For Each oRwRangoDestino In oDtRangoDestino.Rows
                    oRangoDestino.IDNave = oDtRangoDestino.Rows(lFila).Item("IDNave")
                    oRangoDestino.IDArea = oDtRangoDestino.Rows(lFila).Item("IDArea")
                    oRangoDestino.IDSector = oDtRangoDestino.Rows(lFila).Item("IDSector")
                    oRangoDestino.IDPasillo = oDtRangoDestino.Rows(lFila).Item("IDPasillo")
                    oRangoDestino.IDLado = oDtRangoDestino.Rows(lFila).Item("IDLado")
                    oRangoDestino.PosXI = oDtRangoDestino.Rows(lFila).Item("PosXI")
                    oRangoDestino.PosYI = oDtRangoDestino.Rows(lFila).Item("PosYI")
                    oRangoDestino.PosXF = oDtRangoDestino.Rows(lFila).Item("PosXF")
                    oRangoDestino.PosYF = oDtRangoDestino.Rows(lFila).Item("PosYF")
                    ReDim Preserve ArregloRangoDestino(lFila)
                    ArregloRangoDestino(lFila).Reinicia()
                    ArregloRangoDestino(lFila).AsignaDestino(oRangoDestino)
                    lFila += 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RangoDestino para la " & _
                            " IDBodega " & oRangoDestino.IDBodega.ToString & _
                            " IDCompania " & oRangoDestino.IDCompania.ToString & _
                            " IDDestino " & oRangoDestino.IDDestino & _
                            " IDEstadoCalidad " & oRangoDestino.IDEstadoCalidad
            End If
        Else
            _Err = oRangoDestino.Err
            _ErrorStr = oRangoDestino.ErrorStr
        End If
        oRangoDestino = Nothing
        If Not oDsRangoDestino Is Nothing Then
            oDsRangoDestino.Dispose()
            oDsRangoDestino = Nothing
        End If
        If Not oDtRangoDestino Is Nothing Then
            oDtRangoDestino.Dispose()
            oDtRangoDestino = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the storage-definition ranges for the product's IDDefinicionAlmacenaje, warehouse,
    ''' company and quality state, normally in ascending Prioridad order. For one configured
    ''' sub-project, and unless iIDRotacionABC is -1, the query is narrowed to sectors with spare
    ''' room for the product's ABC rotation class and reordered by sector priority and by whether
    ''' the product already sits in a range. An empty result is an error.
    ''' </summary>
    Private Sub _DatosRangoDefinicionAlmacenaje(ByVal iIDDefinicionAlmacenaje As Int32, ByRef ArregloRangoDefinicionAlmacenaje() As UbicaComun_Class.Rango, Optional ByRef iIDRotacionABC As Int32 = 0)
        Dim oRangoDefinicionAlmacenaje As RangoDefinicionAlmacenaje_Class
        Dim oDsRangoDefinicionAlmacenaje As DataSet
        Dim oDtRangoDefinicionAlmacenaje As DataTable
        Dim lFila As Int32 = 0
        Dim oRwRangoDefinicionAlmacenaje As DataRow

        oRangoDefinicionAlmacenaje = New RangoDefinicionAlmacenaje_Class
        oRangoDefinicionAlmacenaje.IDBodega = _Conjunto.IDBodega
        oRangoDefinicionAlmacenaje.IDCompania = _Conjunto.IDCompania
        oRangoDefinicionAlmacenaje.IDDefinicionAlmacenaje = iIDDefinicionAlmacenaje
        oRangoDefinicionAlmacenaje.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        oRangoDefinicionAlmacenaje.CampoOrdena = "IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, Prioridad"
        oRangoDefinicionAlmacenaje.TipoOrdena = "ASC"
        ' The sub-project name of the company decides the branch; every other company keeps the
        ' plain key and Prioridad order set above.
        If Common_Class.ObtieneSubProyecto(_Conjunto.IDCompania) = "SolmeFen" _
        AndAlso iIDRotacionABC <> -1 Then
            Dim oDb As DBNew_Class
            Dim sCmd As String
            Dim sSector As String
            Dim sCampoOrdena As String

            oDb = New DBNew_Class

            ' The batch appends each qualifying sector and a comma to one variable and finally
            ' appends '0', so sectors 3 and 7 give '3,7,0' and no sector gives just '0'.
            sCmd = "DECLARE @IDSector VARCHAR(1000)" & ControlChars.NewLine
            sCmd = sCmd & "SET @IDSector=''" & ControlChars.NewLine
            sCmd = sCmd & "SELECT @IDSector=@IDSector+CAST(RS.IDSector AS VARCHAR(4))+ ','" & ControlChars.NewLine
            sCmd = sCmd & "FROM RotacionSector RS(NOLOCK)" & ControlChars.NewLine
            sCmd = sCmd & ControlChars.Tab & "LEFT JOIN (SELECT U.IDBodega,U.IDNave,U.IDArea,U.IDSector,COUNT(DISTINCT C.IDUbicacion) AS Ubicaciones" & ControlChars.NewLine
            sCmd = sCmd & ControlChars.Tab & ControlChars.Tab & "FROM Conjunto AS C(NOLOCK)" & ControlChars.NewLine
            sCmd = sCmd & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & "INNER JOIN Ubicacion U(NOLOCK)ON C.IDBodega=U.IDbodega AND C.IDUbicacion=U.IDUbicacion" & ControlChars.NewLine
            ' Single quotes in the product id are doubled before it is placed inside the SQL
            ' literal.
            sCmd = sCmd & ControlChars.Tab & ControlChars.Tab & "WHERE C.IDProducto='" & Replace(_Conjunto.IDProducto, "'", "''") & "'" & ControlChars.NewLine
            sCmd = sCmd & ControlChars.Tab & ControlChars.Tab & "GROUP BY U.IDBodega,U.IDNave,U.IDArea,U.IDSector)tmp ON tmp.IDBodega=RS.IDBodega AND tmp.IDNave=RS.IDNave AND tmp.IDArea=RS.IDArea AND tmp.IDSector=RS.IDSector" & ControlChars.NewLine
            ' A sector qualifies when its RotacionSector row has the product's rotation class and
            ' its Capacidad exceeds the number of distinct locations in that sector already
            ' holding the product; ISNULL counts sectors without such locations as 0.
            sCmd = sCmd & "WHERE RS.IDRotacionABC=" & iIDRotacionABC.ToString & " AND RS.Capacidad>ISNULL(tmp.Ubicaciones,0)" & ControlChars.NewLine
            sCmd = sCmd & "SELECT @IDSector+'0'" & ControlChars.NewLine
            sSector = oDb.ObtienePrimerDato(sCmd)
            ' A result of '0' alone means no sector qualified, and then ListaSector is left unset,
            ' so no sector restriction is applied.
            If sSector <> "0" Then
                oRangoDefinicionAlmacenaje.ListaSector = sSector
            End If

            'Se pone el producto para que entre por la condicion de menos ubicaciones
            oRangoDefinicionAlmacenaje.IDProducto = _Conjunto.IDProducto

            ' The ORDER BY puts ranges in sectors with lower RotacionSector.Prioridad first, then
            ' ranges already holding the product (1) ahead of ranges without it (9999), then the
            ' usual key and Prioridad order. Example: two ranges in one sector, only the second
            ' holding the product, are returned second first.
            sCampoOrdena = "   (SELECT TOP 1 RS.Prioridad FROM RotacionSector RS(NOLOCK)"
            sCampoOrdena = sCampoOrdena & "       WHERE RS.IDBodega=RDA.IDBodega AND RS.IDNave=RDA.IDNave AND RS.IDArea=RDA.IDArea AND RS.IDSector=RDA.IDSector)ASC,"
            sCampoOrdena = sCampoOrdena & "   (SELECT CASE COUNT(*)WHEN 0 THEN 9999 ELSE 1 END "
            sCampoOrdena = sCampoOrdena & "    FROM Conjunto C(NOLOCK)"
            sCampoOrdena = sCampoOrdena & "       INNER JOIN Ubicacion U(NOLOCK)ON C.IDBodega=U.IDBodega AND C.IDUbicacion=U.IDUbicacion"
            sCampoOrdena = sCampoOrdena & "    WHERE C.IDBodega=RDA.IDBodega AND C.IDProducto='" & Replace(_Conjunto.IDProducto, "'", "''") & "' AND U.IDNave=RDA.IDNave AND U.IDArea=RDA.IDArea"
            sCampoOrdena = sCampoOrdena & "       AND U.IDSector=RDA.IDSector AND U.IDPasillo=RDA.IDPasillo AND U.IDLado=RDA.IDLado "
            sCampoOrdena = sCampoOrdena & "       AND U.PosX >= RDA.PosXI AND U.PosX <= RDA.PosXF AND U.PosY >= RDA.PosYI AND U.PosY <= RDA.PosYF)ASC,"
            sCampoOrdena = sCampoOrdena & " IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, Prioridad"
            oRangoDefinicionAlmacenaje.CampoOrdena = sCampoOrdena
        End If

        oDsRangoDefinicionAlmacenaje = oRangoDefinicionAlmacenaje.SeleccionaBuscaGeneral()
        If Not oRangoDefinicionAlmacenaje.Err Then
            oDtRangoDefinicionAlmacenaje = oDsRangoDefinicionAlmacenaje.Tables(0)
            If oDtRangoDefinicionAlmacenaje.Rows.Count > 0 Then
                ReDim ArregloRangoDefinicionAlmacenaje(0)
                For Each oRwRangoDefinicionAlmacenaje In oDtRangoDefinicionAlmacenaje.Rows
                    oRangoDefinicionAlmacenaje.IDNave = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("IDNave")
                    oRangoDefinicionAlmacenaje.IDArea = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("IDArea")
                    oRangoDefinicionAlmacenaje.IDSector = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("IDSector")
                    oRangoDefinicionAlmacenaje.IDPasillo = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("IDPasillo")
                    oRangoDefinicionAlmacenaje.IDLado = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("IDLado")
                    oRangoDefinicionAlmacenaje.PosXI = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("PosXI")
                    oRangoDefinicionAlmacenaje.PosYI = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("PosYI")
                    oRangoDefinicionAlmacenaje.PosXF = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("PosXF")
                    oRangoDefinicionAlmacenaje.PosYF = oDtRangoDefinicionAlmacenaje.Rows(lFila).Item("PosYF")
                    ReDim Preserve ArregloRangoDefinicionAlmacenaje(lFila)
                    ArregloRangoDefinicionAlmacenaje(lFila).Reinicia()
                    ArregloRangoDefinicionAlmacenaje(lFila).AsignaDefinicionAlmacenaje(oRangoDefinicionAlmacenaje)
                    lFila += 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RangoDefinicionAlmacenaje para la" & _
                            " IDBodega " & oRangoDefinicionAlmacenaje.IDBodega.ToString & _
                            " IDCompania " & oRangoDefinicionAlmacenaje.IDCompania.ToString & _
                            " IDDefinicionAlmacenaje " & oRangoDefinicionAlmacenaje.IDDefinicionAlmacenaje.ToString & _
                            " IDEstadoCalidad " & oRangoDefinicionAlmacenaje.IDEstadoCalidad
            End If
        Else
            _Err = oRangoDefinicionAlmacenaje.Err
            _ErrorStr = oRangoDefinicionAlmacenaje.ErrorStr
        End If
        oRangoDefinicionAlmacenaje = Nothing
        If Not oDsRangoDefinicionAlmacenaje Is Nothing Then
            oDsRangoDefinicionAlmacenaje.Dispose()
            oDsRangoDefinicionAlmacenaje = Nothing
        End If
        If Not oDtRangoDefinicionAlmacenaje Is Nothing Then
            oDtRangoDefinicionAlmacenaje.Dispose()
            oDtRangoDefinicionAlmacenaje = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads the product's storage definition and ABC rotation class into the ByRef arguments; on
    ''' error neither is changed and _Err carries the product's error.
    ''' </summary>
    Private Sub _DatosProducto(ByRef iIDDefinicionAlmacenaje As Int32, Optional ByRef iIDRotacionABC As Int32 = 0)
        Dim oProducto As Producto_Class

        oProducto = New Producto_Class
        oProducto.IDCompania = _Conjunto.IDCompania
        oProducto.IDProducto = _Conjunto.IDProducto
        oProducto.SeleccionaProceso()
        If Not oProducto.Err Then
            iIDDefinicionAlmacenaje = oProducto.IDDefinicionAlmacenaje
            iIDRotacionABC = oProducto.IDRotacionABC
        Else
            _Err = oProducto.Err
            _ErrorStr = oProducto.ErrorStr
        End If
        oProducto = Nothing
    End Sub

    ''' <summary>
    ''' Chooses where the ranges for the current criterion come from: the product's storage
    ''' definition, the pallet's IDDestino or the entry document's _IDOrigen, and then runs the
    ''' range search over them. A missing IDDestino or IDOrigen is only written to Bitacora and the
    ''' method returns without setting _Err here, so the caller goes on to the next criterion.
    ''' </summary>
    Private Sub _TipoRangoUbicacion(ByVal iIDUsoUbicacion As Int32, ByVal iIDTipoRangoUbicacion As Int32, _
                                    ByVal ArregloCriterioAlmacenaje() As UbicaComun_Class.Criterio)
        Dim iIDDefinicionAlmacenaje As Int32
        Dim ArregloRangoDefinicionAlmacenaje(0) As UbicaComun_Class.Rango
        Dim ArregloRangoDestino(0) As UbicaComun_Class.Rango
        Dim ArregloRangoOrigen(0) As UbicaComun_Class.Rango
        Dim iIDRotacionABC As Int32

        Select Case iIDTipoRangoUbicacion
            Case UbicaComun_Class.TipoRangoUbicacion.CriterioAlmacenaje
                ' The rotation class read with the product is passed on so the sub-project
                ' ordering in _DatosRangoDefinicionAlmacenaje can use it.
                _DatosProducto(iIDDefinicionAlmacenaje, iIDRotacionABC)
                If _Err Then Exit Sub
                _DatosRangoDefinicionAlmacenaje(iIDDefinicionAlmacenaje, ArregloRangoDefinicionAlmacenaje, iIDRotacionABC)
                If _Err Then Exit Sub
                _UbicacionAlmacenGeneral(iIDUsoUbicacion, ArregloCriterioAlmacenaje, ArregloRangoDefinicionAlmacenaje)
            Case UbicaComun_Class.TipoRangoUbicacion.Destino
                If _Conjunto.IDDestino <> Nothing Then
                    _DatosRangoDestino(_Conjunto.IDDestino, ArregloRangoDestino)
                    If _Err Then Exit Sub
                    _UbicacionAlmacenGeneral(iIDUsoUbicacion, ArregloCriterioAlmacenaje, ArregloRangoDestino)
                Else
                    Bitacora_Class.EscribeBitacora(IDBodega, General_Module.BITACORAASIGNAUBICACION, IDUsuario, -1, Nothing, "Ubica_Class._TipoRangoUbicacion._UbicaSurtidoEnAnden", _
                                                    "No hay valor en IDDestino para obtener la información de RangoDestino para el IDConjunto " & _Conjunto.IDConjunto, ErrorStr)
                    Exit Sub
                End If
            Case UbicaComun_Class.TipoRangoUbicacion.Origen
                If _IDOrigen <> Nothing Then
                    _DatosRangoOrigen(_IDOrigen, ArregloRangoOrigen)
                    If _Err Then Exit Sub
                    _UbicacionAlmacenGeneral(iIDUsoUbicacion, ArregloCriterioAlmacenaje, ArregloRangoOrigen)
                Else
                    Bitacora_Class.EscribeBitacora(IDBodega, General_Module.BITACORAASIGNAUBICACION, IDUsuario, -1, Nothing, "Ubica_Class._TipoRangoUbicacion._UbicaSurtidoEnAnden", _
                                                    "No hay valor en IDOrigen para obtener la información de RangoOrigen para el IDDocumentoIngreso " & _Conjunto.IDDocumentoIngreso, ErrorStr)
                    Exit Sub
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Loads the criteria for the use type and, for each, runs the range search selected by
    ''' iIDTipoRangoUbicacion. Range lists are reloaded inside _TipoRangoUbicacion for every
    ''' criterion, so n criteria cost n range queries. The loop stops at the first error or accepted
    ''' location.
    ''' </summary>
    Private Sub _AlmacenGeneral(ByVal iIDUsoUbicacion As Int32, ByVal iIDTipoRangoUbicacion As Int32)
        Dim ArregloCriterioAlmacenaje(0) As UbicaComun_Class.Criterio
        Dim iCriterio As Int32 = 0

        _DatosCriterioAlmacenaje(iIDUsoUbicacion, ArregloCriterioAlmacenaje)
        If _Err Then Exit Sub
        For iCriterio = 0 To ArregloCriterioAlmacenaje.Length - 1
            _CriterioAlmacenaProducto.Reinicia()
            _CriterioAlmacenaProducto.AsignaDeArreglo(ArregloCriterioAlmacenaje(iCriterio))
            _TipoRangoUbicacion(iIDUsoUbicacion, iIDTipoRangoUbicacion, ArregloCriterioAlmacenaje)
            If _Err Then Exit For
            If _IDUbicacion > 0 Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Row-filling search. iTipoRellenaFila 0 uses the EnFila query and any other value NoEnFila,
    ''' both filtered to unblocked, Libre locations of the criterion's type for this product and
    ''' company, with no range bounds. Candidates go straight to _RevisaNoSimple rather than
    ''' _RevisaUbicacion, since only Fila criteria reach this method.
    ''' </summary>
    Private Sub _UbicacionFilaCompleta(ByVal iIDUsoUbicacion As Int32, ByVal iTipoRellenaFila As Int32)
        Dim oUbicacion As Ubicacion_Class
        Dim oDsUbicacion As DataSet
        Dim oDtUbicacion As DataTable
        Dim lFila As Int32 = 0
        Dim oRwUbicacion As DataRow

        oUbicacion = New Ubicacion_Class
        oUbicacion.Comando = _Conjunto.Comando
        oUbicacion.IDBodega = _Conjunto.IDBodega
        oUbicacion.IDBloqueo = UbicaComun_Class.Bloqueo.SinBloqueo
        oUbicacion.IDUsoUbicacion = iIDUsoUbicacion
        oUbicacion.IDTipoUbicacion = _CriterioAlmacenaProducto.IDTipoUbicacion
        oUbicacion.IDEstadoUbicacion = UbicaComun_Class.EstadoUbicacion.Libre
        oUbicacion.IDCompania = _Conjunto.IDCompania
        oUbicacion.IDProducto = _Conjunto.IDProducto
        If iTipoRellenaFila = 0 Then
            oDsUbicacion = oUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.EnFila)
        Else
            oDsUbicacion = oUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.NoEnFila)
        End If
        If Not oUbicacion.Err Then
            oDtUbicacion = oDsUbicacion.Tables(0)
            If oDtUbicacion.Rows.Count > 0 Then
                For Each oRwUbicacion In oDtUbicacion.Rows
                    oUbicacion.IDBodega = oDtUbicacion.Rows(lFila).Item("IDBodega")
                    oUbicacion.IDUbicacion = oDtUbicacion.Rows(lFila).Item("IDUbicacion")
                    oUbicacion.IDNave = oDtUbicacion.Rows(lFila).Item("IDNave")
                    oUbicacion.IDArea = oDtUbicacion.Rows(lFila).Item("IDArea")
                    oUbicacion.IDSector = oDtUbicacion.Rows(lFila).Item("IDSector")
                    oUbicacion.IDPasillo = oDtUbicacion.Rows(lFila).Item("IDPasillo")
                    oUbicacion.IDLado = oDtUbicacion.Rows(lFila).Item("IDLado")
                    oUbicacion.IDBloqueo = oDtUbicacion.Rows(lFila).Item("IDBloqueo")
                    oUbicacion.IDUsoUbicacion = oDtUbicacion.Rows(lFila).Item("IDUsoUbicacion")
                    oUbicacion.IDTipoUbicacion = oDtUbicacion.Rows(lFila).Item("IDTipoUbicacion")
                    oUbicacion.PosX = oDtUbicacion.Rows(lFila).Item("PosX")
                    oUbicacion.PosY = oDtUbicacion.Rows(lFila).Item("PosY")
                    oUbicacion.NombreUbicacion = IIf(oDtUbicacion.Rows(lFila).IsNull("NombreUbicacion"), Nothing, oDtUbicacion.Rows(lFila).Item("NombreUbicacion"))
                    oUbicacion.Capacidad = oDtUbicacion.Rows(lFila).Item("Capacidad")
                    oUbicacion.Volumen = oDtUbicacion.Rows(lFila).Item("Volumen")
                    _Ubicacion.Reinicia()
                    _Ubicacion.Asigna(oUbicacion)
                    _RevisaNoSimple()
                    If _Err Then Exit For
                    ' Acceptance jumps to Salir, which releases the DataSet, table and query
                    ' object on every path.
                    If _IDUbicacion > 0 Then GoTo Salir
                    lFila += 1
                Next
            End If
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If
Salir:
        If Not oDsUbicacion Is Nothing Then
            oDsUbicacion.Dispose()
            oDsUbicacion = Nothing
        End If
        If Not oDtUbicacion Is Nothing Then
            oDtUbicacion.Dispose()
            oDtUbicacion = Nothing
        End If
        oUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Row filling uses only Fila criteria; other location types are left to the range search.
    ''' </summary>
    Private Sub _RellenaFila(ByVal iIDUsoUbicacion As Int32, ByVal iTipoRellenaFila As Int32)
        Dim ArregloCriterioAlmacenaje(0) As UbicaComun_Class.Criterio
        Dim iCriterio As Int32 = 0

        _DatosCriterioAlmacenaje(iIDUsoUbicacion, ArregloCriterioAlmacenaje)
        If _Err Then Exit Sub
        For iCriterio = 0 To ArregloCriterioAlmacenaje.Length - 1
            If ArregloCriterioAlmacenaje(iCriterio).IDTipoUbicacion = UbicaComun_Class.TipoUbicacion.Fila Then
                _CriterioAlmacenaProducto.Reinicia()
                _CriterioAlmacenaProducto.AsignaDeArreglo(ArregloCriterioAlmacenaje(iCriterio))
                _UbicacionFilaCompleta(iIDUsoUbicacion, iTipoRellenaFila)
                If _Err Then Exit For
                If _IDUbicacion > 0 Then Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rolls back the shared transaction; only a failing rollback replaces the current error, so
    ''' the caller's original error text otherwise survives.
    ''' </summary>
    Private Sub _Rollback()

        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Ends the shared transaction: commit when no error is pending, rollback otherwise. A failed
    ''' commit records the commit error and then tries a rollback, whose own failure would replace
    ''' that error text.
    ''' </summary>
    Private Sub _Procesa()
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

    ''' <summary>
    ''' Sets type, final location, state and user on a task already loaded with SeleccionaProceso
    ''' and saves it; its remaining fields are those loaded there. The save result becomes this
    ''' object's error state.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iTipoTarea As Int32, ByVal iEstadoTarea As Int32, ByVal sIDUsuario As String, ByVal iUbicacion As Int32)

        ConjuntoTarea.IDTipoTarea = iTipoTarea
        ConjuntoTarea.IDUbicacionFinal = iUbicacion
        ConjuntoTarea.IDEstadoTarea = iEstadoTarea
        ConjuntoTarea.IDUsuario = sIDUsuario
        ConjuntoTarea.Modifica()
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Tries IDConjunto as a container key: when a container with that key exists, IDContenedor
    ''' takes the same value and Contenedor becomes True. A count error leaves Contenedor False
    ''' without setting _Err.
    ''' </summary>
    Private Sub _ExisteContenedor()

        Dim oContenedor As Contenedor_Class
        Dim lContenedor As Long

        'Verifica que sea contenedor
        oContenedor = New Contenedor_Class
        oContenedor.IDContenedor = IDConjunto
        lContenedor = oContenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)
        If Not oContenedor.Err Then
            If lContenedor > 0 Then
                IDContenedor = IDConjunto
                Contenedor = True
            Else
                Contenedor = False
            End If
        Else
            Contenedor = False
        End If

    End Sub

    ''' <summary>
    ''' PorAsignarUbicacion is tried before PorConfirmarUbicacion. If neither fits, the id may be a container, which is then
    ''' allowed with _Err cleared.
    ''' </summary>
    Private Sub _DatosConjunto()

        ' Pide la información del Conjunto
        _Conjunto.IDConjunto = IDConjunto
        ' _ArmadoConjunto runs right after a successful read because the completeness state
        ' depends on CajaXConjunto, UnidadXCaja and Cantidad of the pallet just loaded.
        _Conjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorAsignarUbicacion
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
        If _Conjunto.Err = False Then
            _ArmadoConjunto()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
        End If
        _Conjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorConfirmarUbicacion
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
        If _Conjunto.Err = False Then
            _ArmadoConjunto()
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr

            ' Si es contenedor permite seguir en proceso
            _ExisteContenedor()
            If Contenedor = True Then
                _Err = False
                _ErrorStr = Nothing
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the pallet by key alone, whatever its task type, and takes over the pallet object's
    ''' error state; the query workflow uses it before probing task types.
    ''' </summary>
    Private Sub _DatosConjunto(ByVal bConjunto As Boolean)
        ' Pide la información del Conjunto
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If _Conjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Container counterpart of _ApartaDatosConjuntoTarea, delegated to UbicaContenedor_Class with
    ''' the same TransaccionDB so its changes commit or roll back with the caller's _Procesa.
    ''' </summary>
    Private Sub _ApartaDatosConjuntoTareaContenedor()

        Dim oUbicaContenedor As UbicaContenedor_Class

        oUbicaContenedor = New UbicaContenedor_Class
        oUbicaContenedor.ApartaContenedorParaUbica(IDContenedor, IDUsuario, TransaccionDB)
        If oUbicaContenedor.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicaContenedor.Err
            _ErrorStr = oUbicaContenedor.ErrorStr
        End If
        oUbicaContenedor = Nothing

    End Sub

    ''' <summary>
    ''' Reserves the pallet's task for the user. A pending or completed task moves to PorAsignarUbicacion,
    ''' EnProcesoUsuario; a task already held by the same user passes unchanged; a task held by
    ''' another user fails.
    ''' </summary>
    Private Sub _ApartaDatosConjuntoTarea()

        Dim oConjuntoTarea As ConjuntoTarea_Class

        oConjuntoTarea = New ConjuntoTarea_Class
        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        oConjuntoTarea.SeleccionaProceso()
        If oConjuntoTarea.Err = False Then
            If oConjuntoTarea.IDEstadoTarea = UbicaComun_Class.EstadoTarea.PorEjecutarPorUsuario Or _
                oConjuntoTarea.IDEstadoTarea = UbicaComun_Class.EstadoTarea.PorProcesarPorColaDePeticiones Then
                ' Only the type, state and user change; the task's current final location is
                ' passed back as it was.
                _ModificaConjuntoTarea(oConjuntoTarea, UbicaComun_Class.TipoTarea.PorAsignarUbicacion, UbicaComun_Class.EstadoTarea.EnProcesoUsuario, IDUsuario, oConjuntoTarea.IDUbicacionFinal)
            ElseIf oConjuntoTarea.IDEstadoTarea = UbicaComun_Class.EstadoTarea.EnProcesoUsuario Then
                If oConjuntoTarea.IDUsuario = IDUsuario Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & oConjuntoTarea.IDUsuario
                End If
            Else
                _Err = True
                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & UbicaComun_Class.EstadoTarea.PorProcesarPorColaDePeticiones.ToString
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If
        oConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Reservation workflow: opens a transaction when InicioTransaccion is SI and points _Conjunto
    ''' at its command so every read and write shares it, loads the pallet or detects a container,
    ''' reserves the task, then commits or rolls back. _Procesa runs even when loading failed, so
    ''' the transaction is closed on every path.
    ''' </summary>
    Private Sub _ApartaConjunto()

        Contenedor = False
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")
        _Conjunto.Comando = TransaccionDB.cmd

        _DatosConjunto()
        If _Err = False Then
            If Contenedor = False Then
                _ApartaDatosConjuntoTarea()
            Else
                _ApartaDatosConjuntoTareaContenedor()
            End If
        End If
        _Procesa()

    End Sub

    ''' <summary>
    ''' Same stages as _DatosConjuntoConsulta, for a pallet inside a container. Without a PorConfirmarUbicacion
    ''' task, a stored location means the container is already placed.
    ''' </summary>
    Private Sub _DatosConjuntoEnContenedorConsulta(ByVal sIDConjunto As String)

        Dim oConjunto As Conjunto_Class

        oConjunto = New Conjunto_Class
        oConjunto.IDConjunto = sIDConjunto
        oConjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorVerificarConjunto
        oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
        ' A pallet still in PorVerificarConjunto has not been verified and cannot be placed.
        If oConjunto.Err = False Then
            _Err = True
            _ErrorStr = "Falta el proceso de verificacion del pallet " & oConjunto.IDConjunto
        Else
            oConjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorAsignarUbicacion
            oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
            If oConjunto.Err = False Then
                _Err = False
                ' A PorAsignarUbicacion pallet has no location yet, so 0 is returned without error.
                _ErrorStr = Nothing
                _IDUbicacion = 0
            Else
                oConjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorConfirmarUbicacion
                oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
                If oConjunto.Err = False Then
                    ' A PorConfirmarUbicacion pallet must carry a positive location, whose
                    ' coordinates then become the result.
                    If oConjunto.IDUbicacion > 0 Then
                        _DatosCoordenadasUbicacion(oConjunto.IDBodega, oConjunto.IDUbicacion)
                    Else
                        _Err = True
                        _ErrorStr = "La ubicacion no es válida en la entidad Conjunto para el IDConjunto " & oConjunto.IDConjunto
                    End If
                Else
                    ' No matching task type: a pallet already holding a location means the
                    ' container was placed, which is reported as an error naming that location.
                    If oConjunto.IDUbicacion > 0 Then
                        _Err = True
                        _ErrorStr = "El contenedor ya tiene la ubicacion " & oConjunto.IDUbicacion.ToString
                    Else
                        _Err = oConjunto.Err
                        _ErrorStr = oConjunto.ErrorStr
                    End If
                End If
            End If
        End If
        oConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Answers a location query for a container through its pallets: they are counted by container,
    ''' listed, and only the first row is passed to _DatosConjuntoEnContenedorConsulta before the
    ''' jump to cleanup. A container with no pallets, by count or by listing, is an error.
    ''' </summary>
    Private Sub DatosConjuntoEnContenedor()

        Dim oConjunto As Conjunto_Class
        Dim lContConjunto As Long
        Dim oDsConjunto As DataSet
        Dim oDtConjunto As DataTable
        Dim lFila As Int32 = 0
        Dim oRwConjunto As DataRow

        oConjunto = New Conjunto_Class
        oConjunto.IDContenedor = IDContenedor
        lContConjunto = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not oConjunto.Err Then
            If lContConjunto > 0 Then
                oDsConjunto = oConjunto.SeleccionaBuscaGeneral(False)
                If Not oConjunto.Err Then
                    oDtConjunto = oDsConjunto.Tables(0)
                    If oDtConjunto.Rows.Count > 0 Then
                        For Each oRwConjunto In oDtConjunto.Rows
                            oConjunto.IDConjunto = oDtConjunto.Rows(lFila).Item("IDConjunto")
                            _DatosConjuntoEnContenedorConsulta(oConjunto.IDConjunto)
                            ' The jump inside the loop means only the first pallet's state decides
                            ' the container's answer.
                            GoTo Salir
                        Next
                    Else
                        _Err = True
                        _ErrorStr = "El contenedor no tiene asociado ningun pallet"
                    End If
                Else
                    _Err = oConjunto.Err
                    _ErrorStr = oConjunto.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "El contenedor no tiene asociado ningun pallet"
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If
Salir:
        oConjunto = Nothing
        If Not oDsConjunto Is Nothing Then
            oDsConjunto.Dispose()
            oDsConjunto = Nothing
        End If
        If Not oDtConjunto Is Nothing Then
            oDtConjunto.Dispose()
            oDtConjunto = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Fills the result fields from the location record: id, IDNave through IDLado, PosX, PosY and
    ''' name. These are the values a query leaves for the caller.
    ''' </summary>
    Private Sub _DatosCoordenadasUbicacion(ByVal lIDBodega As Int64, ByVal lIDUbicacion As Int64)
        Dim oUbicacion As Ubicacion_Class

        oUbicacion = New Ubicacion_Class
        oUbicacion.IDBodega = lIDBodega
        oUbicacion.IDUbicacion = lIDUbicacion
        oUbicacion.SeleccionaProceso()
        If Not oUbicacion.Err Then
            _Err = False
            _ErrorStr = Nothing
            _IDUbicacion = oUbicacion.IDUbicacion
            _IDNave = oUbicacion.IDNave
            _IDArea = oUbicacion.IDArea
            _IDSector = oUbicacion.IDSector
            _IDPasillo = oUbicacion.IDPasillo
            _IDLado = oUbicacion.IDLado
            _PosX = oUbicacion.PosX
            _PosY = oUbicacion.PosY
            _NombreUbicacion = oUbicacion.NombreUbicacion
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If
        oUbicacion = Nothing
    End Sub
    ''' <summary>
    ''' Result for a single pallet. PorVerificarConjunto is an error, PorAsignarUbicacion returns location 0, and PorConfirmarUbicacion
    ''' returns the stored location's coordinates.
    ''' </summary>
    Private Sub _DatosConjuntoConsulta()
        ' Pide la información del Conjunto
        _Conjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorVerificarConjunto
        ' Task types are probed in workflow order on the _Conjunto already loaded by key; the
        ' first SeleccionaTipoTarea that succeeds decides the answer.
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
        If _Conjunto.Err = False Then
            _Err = True
            _ErrorStr = "Falta el proceso de verificacion del pallet " & _Conjunto.IDConjunto
        Else
            _Conjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorAsignarUbicacion
            _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
            If _Conjunto.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                _IDUbicacion = 0
            Else
                _Conjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorConfirmarUbicacion
                _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
                If _Conjunto.Err = False Then
                    If _Conjunto.IDUbicacion > 0 Then
                        _DatosCoordenadasUbicacion(_Conjunto.IDBodega, _Conjunto.IDUbicacion)
                    Else
                        _Err = True
                        _ErrorStr = "La ubicacion no es válida en la entidad Conjunto para el IDConjunto " & _Conjunto.IDConjunto
                    End If
                Else
                    _Err = _Conjunto.Err
                    _ErrorStr = _Conjunto.ErrorStr
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Query workflow: a pallet id is answered through _DatosConjuntoConsulta; if the key read
    ''' fails, the id is tried as a container and answered through its first pallet. If it is
    ''' neither, the key read's error remains.
    ''' </summary>
    Private Sub _ConsultaConjunto()

        Dim oContenedor As New Contenedor_Class

        _DatosConjunto(True)
        If Err = False Then
            _DatosConjuntoConsulta()
        Else
            ' Si es contenedor debe de buscar el primer Conjunto que traiga la ubicacion
            _ExisteContenedor()
            If Contenedor = True Then
                DatosConjuntoEnContenedor()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Delegates the whole container placement to UbicaContenedor_Class on the shared transaction
    ''' and copies its chosen location and coordinates into this object's result fields.
    ''' </summary>
    Private Sub AsignaUbicacionContenedor()

        Dim oUbicaContenedor As UbicaContenedor_Class

        oUbicaContenedor = New UbicaContenedor_Class
        oUbicaContenedor.AsignaUbicacion(IDContenedor, IDUsuario, IDRol, TransaccionDB)
        If oUbicaContenedor.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            _IDUbicacion = oUbicaContenedor.IDUbicacion
            _IDNave = oUbicaContenedor.IDNave
            _IDArea = oUbicaContenedor.IDArea
            _IDSector = oUbicaContenedor.IDSector
            _IDPasillo = oUbicaContenedor.IDPasillo
            _IDLado = oUbicaContenedor.IDLado
            _PosX = oUbicaContenedor.PosX
            _PosY = oUbicaContenedor.PosY
            _NombreUbicacion = oUbicaContenedor.NombreUbicacion
        Else
            _Err = oUbicaContenedor.Err
            _ErrorStr = oUbicaContenedor.ErrorStr
        End If
        oUbicaContenedor = Nothing

    End Sub

    ''' <summary>
    ''' Adds the entry-detail row for a new task, pending in the request queue with no user,
    ''' equipment, source or target location or dock; IDTipoIngreso is the one read earlier from the
    ''' entry document.
    ''' </summary>
    Private Sub _AgregaDetalleTareaIngreso(ByVal sIDTarea As String)

        Dim oDetalleTareaIngreso As DetalleTareaIngreso_Class

        oDetalleTareaIngreso = New DetalleTareaIngreso_Class
        oDetalleTareaIngreso.Comando = _Conjunto.Comando
        oDetalleTareaIngreso.IDTarea = sIDTarea
        oDetalleTareaIngreso.IDBodega = _Conjunto.IDBodega
        oDetalleTareaIngreso.IDCompania = _Conjunto.IDCompania
        oDetalleTareaIngreso.IDTipoIngreso = IDTipoIngreso
        oDetalleTareaIngreso.IDEstadoTarea = UbicaComun_Class.EstadoTarea.PorProcesarPorColaDePeticiones
        oDetalleTareaIngreso.IDUsuario = Nothing
        oDetalleTareaIngreso.IDEquipo = 0
        oDetalleTareaIngreso.IDUbicacionOrigen = 0
        oDetalleTareaIngreso.IDUbicacionDestino = 0
        oDetalleTareaIngreso.IDAnden = 0
        oDetalleTareaIngreso.Agrega()
        If oDetalleTareaIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oDetalleTareaIngreso.Err
            _ErrorStr = oDetalleTareaIngreso.ErrorStr
        End If
        oDetalleTareaIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Creates a follow-up PorAsignarUbicacion task: a new id from the task sequence for this
    ''' warehouse and company, queued at priority 1 with no user, and then its entry-detail row.
    ''' _ArmadoConjunto is rerun first so IDEstadoArmado matches the current pallet.
    ''' </summary>
    Private Sub _AgregaTarea()

        Dim oSecuencia As Secuencia_Class
        Dim oTarea As Tarea_Class

        oSecuencia = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)
        oTarea = New Tarea_Class

        _ArmadoConjunto()

        oSecuencia.IDBodega = _Conjunto.IDBodega
        oSecuencia.IDCompania = _Conjunto.IDCompania
        oTarea.IDTarea = oSecuencia.GeneraSecuencia()
        If oSecuencia.Err = False Then
            oTarea.Comando = _Conjunto.Comando
            oTarea.IDBodega = _Conjunto.IDBodega
            oTarea.IDCompania = _Conjunto.IDCompania
            oTarea.IDTipoTarea = UbicaComun_Class.TipoTarea.PorAsignarUbicacion
            oTarea.IDEstadoArmado = _IDEstadoArmado
            oTarea.IDEquipo = 0
            oTarea.FechaHora = Date.Now
            oTarea.Prioridad = 1
            oTarea.IDEstadoTarea = UbicaComun_Class.EstadoTarea.PorProcesarPorColaDePeticiones
            oTarea.IDUsuario = Nothing
            oTarea.Agrega()
            If oTarea.Err = False Then
                ' The detail row needs the generated id, so it is added only after the task itself
                ' was saved.
                _AgregaDetalleTareaIngreso(oTarea.IDTarea)
            Else
                _Err = oTarea.Err
                _ErrorStr = oTarea.ErrorStr
            End If
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If
        oSecuencia = Nothing
        oTarea = Nothing

    End Sub

    ''' <summary>
    ''' Only warehouses with ProcesadorEnArrastre "SI" and ProcesadorAsignaUbicacion "NO" get a
    ''' follow-up. The pallet task reopens as PorConfirmarUbicacion, pending, and a new PorAsignarUbicacion task is added.
    ''' </summary>
    Private Sub _ConfiguracionBodega()

        Dim oConfiguracionBodega As ConfiguracionBodega_Class

        oConfiguracionBodega = New ConfiguracionBodega_Class
        oConfiguracionBodega.IDBodega = _Conjunto.IDBodega
        oConfiguracionBodega.SeleccionaProceso()
        If Not oConfiguracionBodega.Err Then
            If oConfiguracionBodega.ProcesadorEnArrastre = "SI" _
            AndAlso oConfiguracionBodega.ProcesadorAsignaUbicacion = "NO" Then
                ' The pallet task first points at the chosen location in the queue state; if that
                ' update fails, no new task is added.
                _DatosConjuntoTarea(UbicaComun_Class.EstadoTarea.PorProcesarPorColaDePeticiones)
                If Not _Err Then _AgregaTarea()
            End If
        Else
            _Err = oConfiguracionBodega.Err
            _ErrorStr = oConfiguracionBodega.ErrorStr
        End If
        oConfiguracionBodega = Nothing
    End Sub

    ''' <summary>
    ''' Sets the pallet task to PorConfirmarUbicacion in the given state, pointing at _IDUbicacion, with the
    ''' user cleared.
    ''' </summary>
    Private Sub _DatosConjuntoTarea(ByVal iEstadoTarea As Int32)

        Dim oConjuntoTarea As ConjuntoTarea_Class
        ' A local String named DBNull, left as Nothing, is passed as the user so the task carries
        ' no user; inside this method it hides the System.DBNull type name.
        Dim DBNull As String = Nothing
        oConjuntoTarea = New ConjuntoTarea_Class
        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        oConjuntoTarea.SeleccionaProceso()
        If oConjuntoTarea.Err = False Then
            _ModificaConjuntoTarea(oConjuntoTarea, UbicaComun_Class.TipoTarea.PorConfirmarUbicacion, iEstadoTarea, DBNull, _IDUbicacion)
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If
        oConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Writes a movement record from the current pallet with the chosen location and the user, role
    ''' and IDTipoTransaccion set by the caller; sale and internal-movement references are left
    ''' empty and equipment is 0.
    ''' </summary>
    Private Sub _AgregaTransConjunto()

        Dim oTransConjunto As TransConjunto_Class

        oTransConjunto = New TransConjunto_Class
        oTransConjunto.Comando = _Conjunto.Comando
        oTransConjunto.CopiaConjunto(_Conjunto)
        oTransConjunto.FechaHora = Date.Now
        oTransConjunto.IDUsuario = IDUsuario
        oTransConjunto.IDTipoTransaccion = IDTipoTransaccion
        oTransConjunto.IDDocumentoMovimientoInterno = Nothing
        oTransConjunto.IDDocumentoSalida = Nothing
        oTransConjunto.IDDetalleSalida = 0
        oTransConjunto.IDSubdetalleSalida = 0
        oTransConjunto.IDUbicacion = _IDUbicacion
        oTransConjunto.IDRol = IDRol
        oTransConjunto.IDEquipo = 0
        oTransConjunto.Agrega()
        If oTransConjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oTransConjunto.Err
            _ErrorStr = oTransConjunto.ErrorStr
        End If
        oTransConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Persists an accepted location in a fixed order: the pallet row (IDUbicacion, with
    ''' IDContenedor set to the pallet's own id), the movement record, the task moved to
    ''' PorConfirmarUbicacion awaiting the user, then the warehouse follow-up. Each step runs only
    ''' if the previous one succeeded, and the caller's transaction handling commits or rolls back
    ''' all of them together.
    ''' </summary>
    Private Sub _AsignacionUbicacion()
        _Conjunto.IDUbicacion = _IDUbicacion
        _Conjunto.IDContenedor = _Conjunto.IDConjunto
        _Conjunto.Modifica()
        If _Conjunto.Err = False Then
            _AgregaTransConjunto()
            If Not _Err Then
                _DatosConjuntoTarea(UbicaComun_Class.EstadoTarea.PorEjecutarPorUsuario)
                If Not _Err Then
                    ' When the warehouse follow-up applies, it rewrites the task state just set
                    ' and adds a new task.
                    _ConfiguracionBodega()
                End If
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Reads strProyecto from the application settings. For one configured project, a pallet-type
    ''' container gets _IDUbicacion preset to a fixed value, which makes _RecorreUsoUbicacion skip
    ''' every search; the other listed project and any unknown name do nothing.
    ''' </summary>
    Private Sub ExcepcionPorProyecto()
        Dim sProyecto As String

        sProyecto = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Select Case sProyecto
            Case Is = "VELLERA"
            Case Is = "LANLATIX"
                If _Conjunto.IDTipoContenedor = TipoContenedor_Class.TipoContenedorEnum.Pallet Then
                    _IDUbicacion = 15308
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Runs the search for one use type. Fixed picking uses _SurtidoFijo alone; any other use tries
    ''' row filling in NoEnFila mode (1), then the range search, then row filling in EnFila mode
    ''' (0), each only while no location has been found. Any location found, including the preset
    ''' one, must then pass _CapacidadValida or _IDUbicacion is reset to 0.
    ''' </summary>
    Private Sub _RecorreUsoUbicacion(ByVal iIDUsoUbicacion As Int32, ByVal iIDTipoRangoUbicacion As Int32)
        ExcepcionPorProyecto()
        If _IDUbicacion = 0 Then
            If iIDUsoUbicacion = UbicaComun_Class.UsoUbicacion.SurtidoFijo Then
                _SurtidoFijo()
            Else
                _RellenaFila(iIDUsoUbicacion, 1)
                If _IDUbicacion = 0 Then
                    _AlmacenGeneral(iIDUsoUbicacion, iIDTipoRangoUbicacion)
                End If
                If _Err = False Then
                    If _IDUbicacion = 0 Then _RellenaFila(iIDUsoUbicacion, 0)
                End If
            End If
        End If
        ' Revisa que la capacidad este correcta
        If _IDUbicacion <> 0 Then
            ' A refused location returns 0, so _DatosConfiguracionUbicacion moves on to its next
            ' configuration row.
            If _CapacidadValida() = False Then _IDUbicacion = 0
        End If
    End Sub
    ''' <summary>
    ''' Public search without the assignment records: loads the pallet by company, warehouse and key
    ''' and runs only the general-storage search by storage criteria, leaving the result in
    ''' _IDUbicacion. No transaction is opened or closed here, although accepting a location can
    ''' update its state.
    ''' </summary>
    Public Sub UbicaManualGeneral(ByVal _IDConjunto As String, ByVal _IDUsuario As String, ByVal _IDRol As Int32, ByVal IDCompania As Int32, ByVal IDBodega As Int32)
        ' Pone la informacion necesaria para ubicar
        Me._IDUsuario = _IDUsuario
        Me._IDContenedor = _IDConjunto
        Me._IDRol = _IDRol

        Dim oConjunto = _Conjunto
        With oConjunto
            .IDConjunto = _IDConjunto
            .IDCompania = IDCompania
            .IDBodega = IDBodega
            .SeleccionaLlave()
            If Not (.Err) Then
                _RecorreUsoUbicacion(UbicaComun_Class.UsoUbicacion.AlmacenGeneral, UbicaComun_Class.TipoRangoUbicacion.CriterioAlmacenaje)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Outer search loop. Unless UbicaManual_Class reports a default location for the entry
    ''' document, ConfiguracionUbicacion rows matching the pallet's warehouse, company, entry type,
    ''' container type, completeness and quality state are read, and _RecorreUsoUbicacion runs for
    ''' each row's use and range type in query order. Ending without a location and without an error
    ''' is itself reported as an error listing the likely setup gaps.
    ''' </summary>
    Private Sub _DatosConfiguracionUbicacion()
        Dim oConfiguracionUbicacion As ConfiguracionUbicacion_Class
        Dim oDsConfiguracionUbicacion As DataSet
        Dim oDtConfiguracionUbicacion As DataTable
        Dim lFila As Int32 = 0
        Dim oRwConfiguracionUbicacion As DataRow
        Dim bFound As Boolean
        Dim oUbicaManual As UbicaManual_Class

        oConfiguracionUbicacion = New ConfiguracionUbicacion_Class
        oUbicaManual = New UbicaManual_Class
        ' When a default location is reported, no configuration is read and no search runs;
        ' _IDUbicacion is left as that call leaves it.
        bFound = oUbicaManual.ValidaUbicacionDefault(_IDUbicacion, _IDDocumentoIngreso)

        If bFound = False Then
            oConfiguracionUbicacion.IDBodega = _Conjunto.IDBodega
            oConfiguracionUbicacion.IDCompania = _Conjunto.IDCompania
            oConfiguracionUbicacion.IDTipoIngreso = IDTipoIngreso
            oConfiguracionUbicacion.IDTipoContenedor = _Conjunto.IDTipoContenedor
            oConfiguracionUbicacion.IDEstadoArmado = _IDEstadoArmado
            oConfiguracionUbicacion.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
            oDsConfiguracionUbicacion = oConfiguracionUbicacion.Selecciona(0)
            If Not oConfiguracionUbicacion.Err Then
                oDtConfiguracionUbicacion = oDsConfiguracionUbicacion.Tables(0)
                If oDtConfiguracionUbicacion.Rows.Count > 0 Then
                    For Each oRwConfiguracionUbicacion In oDtConfiguracionUbicacion.Rows
                        oConfiguracionUbicacion.IDUsoUbicacion = oDtConfiguracionUbicacion.Rows(lFila).Item("IDUsoUbicacion")
                        oConfiguracionUbicacion.IDTipoRangoUbicacion = oDtConfiguracionUbicacion.Rows(lFila).Item("IDTipoRangoUbicacion")
                        _RecorreUsoUbicacion(oConfiguracionUbicacion.IDUsoUbicacion, oConfiguracionUbicacion.IDTipoRangoUbicacion)
                        If _Err Then Exit For
                        If _IDUbicacion > 0 Then GoTo Salir
                        lFila += 1
                    Next
' Both the jump on success and the normal end of the loop land here, so the no-location check
' always runs; it passes whenever _IDUbicacion is above 0.
Salir:
                    If _Err = False And _IDUbicacion = 0 Then
                        _Err = True
                        _ErrorStr = "No hay ubicaciones disponibles. Puede ser que el almacen este lleno o no hay ubicaciones en PasilloSurtido para este producto o los valores tanto en ConfiguracionUbicacion, RangoDefinicionAlmacenaje o RangoDestino no sean los correctos"
                    End If
                Else
                    _Err = True
                    _ErrorStr = "Falta información en la entidad ConfiguracionUbicacion para el " & _
                                "IDBodega " & oConfiguracionUbicacion.IDBodega.ToString & _
                                " IDCompania " & oConfiguracionUbicacion.IDCompania.ToString & _
                                " IDTipoIngreso " & oConfiguracionUbicacion.IDTipoIngreso.ToString & _
                                " IDTipoContenedor " & oConfiguracionUbicacion.IDTipoContenedor.ToString & _
                                " IDEstadoArmado " & oConfiguracionUbicacion.IDEstadoArmado.ToString & _
                                " IDEstadoCalidad " & oConfiguracionUbicacion.IDEstadoCalidad
                End If
            Else
                _Err = oConfiguracionUbicacion.Err
                _ErrorStr = oConfiguracionUbicacion.ErrorStr
            End If
        End If
        oConfiguracionUbicacion = Nothing
        If Not oDsConfiguracionUbicacion Is Nothing Then
            oDsConfiguracionUbicacion.Dispose()
            oDsConfiguracionUbicacion = Nothing
        End If
        If Not oDtConfiguracionUbicacion Is Nothing Then
            oDtConfiguracionUbicacion.Dispose()
            oDtConfiguracionUbicacion = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the entry-type settings for IDBodega, IDCompania and IDTipoIngreso into
    ''' _ConfiguracionIngreso; _AsignaUbicacionAutomatica later reads DistribucionIngreso from it to
    ''' decide on labels. It must follow the document read that sets IDCompania and IDTipoIngreso.
    ''' </summary>
    Protected Sub _DatosConfiguracionIngreso()
        Dim oConfiguracion As ConfiguracionIngreso_Class

        oConfiguracion = New ConfiguracionIngreso_Class
        oConfiguracion.IDBodega = IDBodega
        oConfiguracion.IDCompania = IDCompania
        oConfiguracion.IDTipoIngreso = IDTipoIngreso
        oConfiguracion.SeleccionaProceso()
        If oConfiguracion.Err = False Then
            _ConfiguracionIngreso.Reinicia()
            _ConfiguracionIngreso.Asigna(oConfiguracion)
        Else
            _Err = oConfiguracion.Err
            _ErrorStr = oConfiguracion.ErrorStr
        End If
        oConfiguracion = Nothing

    End Sub
    ''' <summary>
    ''' Reads the pallet's entry document by key and takes company, entry type and origin from it;
    ''' these feed the configuration lookup and the origin ranges.
    ''' </summary>
    Private Sub _DatosDocumentoIngreso()
        Dim oDocumentoIngreso As DocumentoIngreso_Class

        oDocumentoIngreso = New DocumentoIngreso_Class
        oDocumentoIngreso.Comando = _Conjunto.Comando
        oDocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        oDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If oDocumentoIngreso.Err = False Then
            IDCompania = oDocumentoIngreso.IDCompania
            IDTipoIngreso = oDocumentoIngreso.IDTipoIngreso
            _IDOrigen = oDocumentoIngreso.IDOrigen
        Else
            _Err = oDocumentoIngreso.Err
            _ErrorStr = oDocumentoIngreso.ErrorStr
        End If
        oDocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Same as the key-only read, but the document must be in the given task type; the automatic
    ''' flow asks for PorAsignarUbicacion.
    ''' </summary>
    Private Sub _DatosDocumentoIngreso(ByVal iIDTipoTarea As Int32)
        Dim oDocumentoIngreso As DocumentoIngreso_Class

        oDocumentoIngreso = New DocumentoIngreso_Class
        oDocumentoIngreso.Comando = _Conjunto.Comando
        oDocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        oDocumentoIngreso.IDTipoTarea = iIDTipoTarea
        oDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTipoTarea)
        If oDocumentoIngreso.Err = False Then
            IDCompania = oDocumentoIngreso.IDCompania
            IDTipoIngreso = oDocumentoIngreso.IDTipoIngreso
            _IDOrigen = oDocumentoIngreso.IDOrigen
        Else
            _Err = oDocumentoIngreso.Err
            _ErrorStr = oDocumentoIngreso.ErrorStr
        End If
        oDocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Classifies the pallet as complete when Cantidad equals CajaXConjunto times UnidadXCaja: 10
    ''' boxes of 12 give 120, so a pallet of 120 is Completo and one of 100 Incompleto. The result
    ''' filters ConfiguracionUbicacion rows and is stored on new tasks.
    ''' </summary>
    Private Sub _ArmadoConjunto()

        Dim dCantidadUnidad As Double

        dCantidadUnidad = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
        If _Conjunto.Cantidad = dCantidadUnidad Then
            _IDEstadoArmado = UbicaComun_Class.EstadoArmado.Completo
        Else
            _IDEstadoArmado = UbicaComun_Class.EstadoArmado.Incompleto
        End If

    End Sub

    ''' <summary>
    ''' Final check on a chosen location, repeating the multi-pallet sequence of _RevisaNoSimple
    ''' under the criterion for the location's use and type and this product. When _Ubicacion lacks
    ''' a use or type, the location is first read by id. Returns True only when both mix tests pass
    ''' and _ComparaConjunto leaves no error; the one-pallet Simple rule is not applied here.
    ''' </summary>
    Private Function _CapacidadValida() As Boolean
        Dim oUbicacion As Ubicacion_Class
        Dim oCriterio As CriterioAlmacenaje_Class
        Dim bMezcla As Boolean
        Dim bValido As Boolean = False
        Dim iConjutosUnicacion As Double
        Dim iConjuntoUbicaTarea As Double

        oUbicacion = New Ubicacion_Class
        oCriterio = New CriterioAlmacenaje_Class
        If _IDUbicacion <> 0 And (_Ubicacion.IDUsoUbicacion = 0 Or _Ubicacion.IDTipoUbicacion = 0) Then
            oUbicacion.IDUbicacion = _IDUbicacion
            oUbicacion.IDBodega = _Conjunto.IDBodega
            oUbicacion.SeleccionaProceso()
            _Ubicacion.Asigna(oUbicacion)
        End If

        bMezcla = False
        oCriterio.IDBodega = _Conjunto.IDBodega
        oCriterio.IDCompania = _Conjunto.IDCompania
        oCriterio.IDUsoUbicacion = _Ubicacion.IDUsoUbicacion
        oCriterio.IDTipoUbicacion = _Ubicacion.IDTipoUbicacion
        oCriterio.IDProducto = _Conjunto.IDProducto
        oCriterio.SeleccionaProceso()
        ' The criterion read here replaces the shared _CriterioAlmacenaProducto, which keeps this
        ' value after the check.
        _CriterioAlmacenaProducto.AsignaDeClase(oCriterio)
        iConjutosUnicacion = _CuentaConjuntoPorUbicacionEnDestino()
        If Not _Err Then
            bMezcla = _MezclaConjuntoEnDestino()
            If Not _Err Then
                If bMezcla Then
                    iConjuntoUbicaTarea = _CuentaConjuntoTareaPorUbicacionEnDestino()
                    If Not _Err Then
                        bMezcla = _MezclaConjuntoTareaEnDestino()
                        If Not _Err Then
                            If bMezcla Then
                                _ComparaConjunto(iConjutosUnicacion, iConjuntoUbicaTarea)
                                If Not _Err Then bValido = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        oCriterio = Nothing
        oUbicacion = Nothing
        Return bValido
    End Function

    ''' <summary>
    ''' Single-pallet assignment that always ends its transaction. After the pallet is loaded, a
    ''' default location from UbicaManual_Class is assigned directly; otherwise the document and
    ''' configuration drive the search, and a found location is written only if _CapacidadValida
    ''' passes once more. A container is handed to UbicaContenedor_Class instead.
    ''' </summary>
    Private Sub _AsignaUbicacion(ByVal bUnConjunto As Boolean)
        Dim oUbicaManual As UbicaManual_Class

        Contenedor = False
        IDTipoTransaccion = UbicaComun_Class.TipoTransaccion.AsignaUbicacion
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")
        _Conjunto.Comando = TransaccionDB.cmd

        ' Cleared before anything else so a location left from an earlier call is not taken as
        ' this pallet's result.
        _IDUbicacion = 0

        oUbicaManual = New UbicaManual_Class

        _DatosConjunto()
        If Not _Err Then
            If Contenedor = False Then
                If oUbicaManual.ValidaUbicacionDefault(_IDUbicacion, _Conjunto.IDDocumentoIngreso) = False Then
                    If _IDUbicacion = 0 Then
                        _DatosDocumentoIngreso()
                        If Not _Err Then
                            _DatosConfiguracionUbicacion()
                            If Not _Err Then
                                ' A failed recheck writes nothing; the transaction is still closed
                                ' below.
                                If _CapacidadValida() = True Then
                                    _AsignacionUbicacion()
                                End If
                            End If
                        End If
                    End If
                Else
                    _AsignacionUbicacion()
                End If
            Else
                AsignaUbicacionContenedor()
            End If
        End If
        ' Commit or rollback always happens here, also when the pallet data could not be read.
        _Procesa()
        _Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Transaction-aware variant used by the public overload that receives a TransaccionDB. With
    ''' FinTransaccion NO the search and assignment run inside the caller's transaction and only an
    ''' error triggers a rollback; with SI no search runs and the existing transaction is just
    ''' committed or rolled back. This variant consults no default location and does no capacity
    ''' recheck before writing.
    ''' </summary>
    Private Sub _AsignaUbicacion()

        IDTipoTransaccion = UbicaComun_Class.TipoTransaccion.AsignaUbicacion
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")

        If FinTransaccion = "NO" Then
            _Conjunto.Comando = TransaccionDB.cmd
            _IDUbicacion = 0
            _DatosConjunto()
            If Not _Err Then
                If Contenedor = False Then
                    If _IDUbicacion = 0 Then
                        _DatosDocumentoIngreso()
                        If Not _Err Then
                            _DatosConfiguracionUbicacion()
                            If Not _Err Then
                                _AsignacionUbicacion()
                            End If
                        End If
                    End If
                Else
                    AsignaUbicacionContenedor()
                End If
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then _Rollback()
        End If
        _Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Requests labels for the whole entry document with the AsignaUbicacion transaction type and
    ''' the caller's print level; it runs after the commit, so a label failure sets _Err without
    ''' undoing the placements.
    ''' </summary>
    Private Sub _EtiquetaDocto()

        Dim oGeneraEtiqueta As GeneraEtiqueta_Class

        oGeneraEtiqueta = New GeneraEtiqueta_Class
        oGeneraEtiqueta.DocumentoIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDUsuario, UbicaComun_Class.TipoTransaccion.AsignaUbicacion, IDNivelImpresionEtiqueta)
        If oGeneraEtiqueta.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oGeneraEtiqueta.Err
            _ErrorStr = oGeneraEtiqueta.ErrorStr
        End If
        oGeneraEtiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Per-detail version of _EtiquetaDocto, also run only after the commit.
    ''' </summary>
    Private Sub _EtiquetaDetalle()

        Dim oGeneraEtiqueta As GeneraEtiqueta_Class

        oGeneraEtiqueta = New GeneraEtiqueta_Class
        oGeneraEtiqueta.DetalleIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDDetalleIngreso, IDUsuario, UbicaComun_Class.TipoTransaccion.AsignaUbicacion, IDNivelImpresionEtiqueta, Nothing)
        If oGeneraEtiqueta.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oGeneraEtiqueta.Err
            _ErrorStr = oGeneraEtiqueta.ErrorStr
        End If
        oGeneraEtiqueta = Nothing
    End Sub

    ''' <summary>
    ''' Places every PorAsignarUbicacion pallet of the document or detail, one after another. The first error
    ''' stops the loop, leaving the pallets not yet processed unplaced.
    ''' </summary>
    Private Sub _Conjuntos(ByVal sDocumento As String)
        Dim oDsConjuntos As DataSet
        Dim oDtConjuntos As DataTable
        Dim oRwConjuntos As DataRow
        Dim lFila As Int32 = 0

        _Conjunto.IDBodega = IDBodega
        _Conjunto.IDTipoTarea = UbicaComun_Class.TipoTarea.PorAsignarUbicacion
        ' Any value other than Documento selects the per-detail query.
        If sDocumento = "Documento" Then
            oDsConjuntos = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDoctoIngreso)
        Else
            oDsConjuntos = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDetIngreso)
        End If
        If Not _Conjunto.Err Then
            oDtConjuntos = oDsConjuntos.Tables(0)
            If oDtConjuntos.Rows.Count > 0 Then
                For Each oRwConjuntos In oDtConjuntos.Rows
                    ' Error state and location are cleared per pallet, so each search starts from
                    ' 0 and is not stopped by the previous pallet's result.
                    _Err = False
                    _ErrorStr = Nothing
                    _IDUbicacion = 0
                    _Conjunto.IDConjunto = oDtConjuntos.Rows(lFila).Item("IDConjunto")
                    _Conjunto.IDBodega = oDtConjuntos.Rows(lFila).Item("IDBodega")
                    _Conjunto.IDCompania = oDtConjuntos.Rows(lFila).Item("IDCompania")
                    _Conjunto.IDTipoContenedor = oDtConjuntos.Rows(lFila).Item("IDTipoContenedor")
                    _Conjunto.IDContenedor = oDtConjuntos.Rows(lFila).Item("IDContenedor")
                    _Conjunto.IDDocumentoIngreso = oDtConjuntos.Rows(lFila).Item("IDDocumentoIngreso")
                    _Conjunto.IDDetalleIngreso = oDtConjuntos.Rows(lFila).Item("IDDetalleIngreso")
                    _Conjunto.IDEstadoCalidad = oDtConjuntos.Rows(lFila).Item("IDEstadoCalidad")
                    _Conjunto.IDProducto = oDtConjuntos.Rows(lFila).Item("IDProducto")
                    ' IIf evaluates both arguments; the IsNull test only chooses whether Nothing
                    ' or the column value is stored.
                    _Conjunto.IDUnidadMedida = IIf(oDtConjuntos.Rows(lFila).IsNull("IDUnidadMedida"), Nothing, oDtConjuntos.Rows(lFila).Item("IDUnidadMedida"))
                    _Conjunto.IDUbicacion = IIf(oDtConjuntos.Rows(lFila).IsNull("IDUbicacion"), Nothing, oDtConjuntos.Rows(lFila).Item("IDUbicacion"))
                    _Conjunto.IDDestino = IIf(oDtConjuntos.Rows(lFila).IsNull("IDDestino"), Nothing, oDtConjuntos.Rows(lFila).Item("IDDestino"))
                    _Conjunto.ConjuntoOrigen = IIf(oDtConjuntos.Rows(lFila).IsNull("ConjuntoOrigen"), Nothing, oDtConjuntos.Rows(lFila).Item("ConjuntoOrigen"))
                    _Conjunto.EtiquetaMaestra = IIf(oDtConjuntos.Rows(lFila).IsNull("EtiquetaMaestra"), Nothing, oDtConjuntos.Rows(lFila).Item("EtiquetaMaestra"))
                    _Conjunto.Posicion = oDtConjuntos.Rows(lFila).Item("Posicion")
                    _Conjunto.LoteInterno = oDtConjuntos.Rows(lFila).Item("LoteInterno")
                    _Conjunto.LoteFabricante = IIf(oDtConjuntos.Rows(lFila).IsNull("LoteFabricante"), Nothing, oDtConjuntos.Rows(lFila).Item("LoteFabricante"))
                    _Conjunto.LoteProveedor = IIf(oDtConjuntos.Rows(lFila).IsNull("LoteProveedor"), Nothing, oDtConjuntos.Rows(lFila).Item("LoteProveedor"))
                    _Conjunto.CajaXConjunto = oDtConjuntos.Rows(lFila).Item("CajaXConjunto")
                    _Conjunto.UnidadXCaja = oDtConjuntos.Rows(lFila).Item("UnidadXCaja")
                    _Conjunto.Cantidad = oDtConjuntos.Rows(lFila).Item("Cantidad")
                    _Conjunto.FechaReanalisis = IIf(oDtConjuntos.Rows(lFila).IsNull("FechaReanalisis"), Nothing, oDtConjuntos.Rows(lFila).Item("FechaReanalisis"))
                    _Conjunto.FechaCaducidad = oDtConjuntos.Rows(lFila).Item("FechaCaducidad")
                    _Conjunto.Observacion = IIf(oDtConjuntos.Rows(lFila).IsNull("Observacion"), Nothing, oDtConjuntos.Rows(lFila).Item("Observacion"))
                    _Conjunto.Nota1 = IIf(oDtConjuntos.Rows(lFila).IsNull("Nota1"), Nothing, oDtConjuntos.Rows(lFila).Item("Nota1"))
                    _Conjunto.Nota2 = IIf(oDtConjuntos.Rows(lFila).IsNull("Nota2"), Nothing, oDtConjuntos.Rows(lFila).Item("Nota2"))
                    _Conjunto.FechaFabricacion = IIf(oDtConjuntos.Rows(lFila).IsNull("FechaFabricacion"), Nothing, oDtConjuntos.Rows(lFila).Item("FechaFabricacion"))
                    ' A zero or negative Cantidad stops the batch with an error naming the pallet;
                    ' otherwise completeness is computed first because the configuration lookup
                    ' filters on it.
                    If _Conjunto.Cantidad > 0 Then
                        _ArmadoConjunto()
                        _DatosConfiguracionUbicacion()
                        If _Err Then Exit For
                        _AsignacionUbicacion()
                        If _Err Then Exit For
                    Else
                        _Err = True
                        _ErrorStr = "La cantidad no es válida en la entidad Conjunto para el IDConjunto " & _Conjunto.IDConjunto & _
                                    " IDDocumentoIngreso " & IDDocumentoIngreso & _
                                    " IDDetalleIngreso " & _Conjunto.IDDetalleIngreso.ToString
                        Exit For
                    End If
                    lFila += 1
                Next
            Else
                ' An empty result is an error, so a document with no pallets awaiting placement is
                ' not treated as done.
                _Err = True
                _ErrorStr = "Falta información en la entidad Conjunto para el IDConjunto " & _Conjunto.IDConjunto & _
                            " IDDocumentoIngreso " & IDDocumentoIngreso & _
                            " IDDetalleIngreso " & IDDetalleIngreso.ToString & _
                            " o no se encuentra el conjunto en un tipo de tarea " & UbicaComun_Class.TipoTarea.PorAsignarUbicacion
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

        If Not oDsConjuntos Is Nothing Then
            oDsConjuntos.Dispose()
            oDsConjuntos = Nothing
        End If
        If Not oDtConjuntos Is Nothing Then
            oDtConjuntos.Dispose()
            oDtConjuntos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Batch workflow for an entry document or one detail: opens or joins the transaction, loads
    ''' the document (it must be in PorAsignarUbicacion) and the entry settings, then places every
    ''' pallet. When FinTransaccion is SI it commits or rolls back, and labels follow only a
    ''' successful commit, a print level other than 1 and DistribucionIngreso NO; with NO an error
    ''' rolls back and success leaves the transaction open for the caller.
    ''' </summary>
    Private Sub _AsignaUbicacionAutomatica(ByVal sDocumento As String)

        IDTipoTransaccion = UbicaComun_Class.TipoTransaccion.AsignaUbicacion
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")

        _Conjunto.Comando = TransaccionDB.cmd
        _DatosDocumentoIngreso(UbicaComun_Class.TipoTarea.PorAsignarUbicacion)
        If Not _Err Then
            _DatosConfiguracionIngreso()
            If Not _Err Then
                _Conjuntos(sDocumento)
            End If
        End If

        If FinTransaccion = "SI" Then
            _Procesa()
            If _Err = False Then
                If IDNivelImpresionEtiqueta <> 1 Then
                    If _ConfiguracionIngreso.DistribucionIngreso = "NO" Then
                        If sDocumento = "Documento" Then
                            _EtiquetaDocto()
                        Else
                            _EtiquetaDetalle()
                        End If
                    End If
                End If
            End If
        Else
            If _Err = True Then _Rollback()
        End If
        _Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Container counterpart of _RechazaDatosConjuntoTarea, run by UbicaContenedor_Class on the
    ''' same TransaccionDB.
    ''' </summary>
    Private Sub _RechazaDatosConjuntoTareaContenedor()

        Dim oUbicaContenedor As UbicaContenedor_Class

        oUbicaContenedor = New UbicaContenedor_Class
        oUbicaContenedor.RechazaContenedorParaUbica(IDContenedor, IDUsuario, TransaccionDB)
        If oUbicaContenedor.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicaContenedor.Err
            _ErrorStr = oUbicaContenedor.ErrorStr
        End If
        oUbicaContenedor = Nothing

    End Sub

    ''' <summary>
    ''' The reverse of _ApartaDatosConjuntoTarea. Only the holding user can release a task, back to
    ''' PorAsignarUbicacion, pending, with no user. A task that is already pending or completed passes.
    ''' </summary>
    Private Sub _RechazaDatosConjuntoTarea()

        Dim oConjuntoTarea As ConjuntoTarea_Class
        Dim DBNull As String = Nothing

        oConjuntoTarea = New ConjuntoTarea_Class
        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        oConjuntoTarea.SeleccionaProceso()
        If oConjuntoTarea.Err = False Then
            If oConjuntoTarea.IDEstadoTarea = UbicaComun_Class.EstadoTarea.EnProcesoUsuario Then
                If oConjuntoTarea.IDUsuario = IDUsuario Then
                    ' The final location is kept; only type, state and user are reset.
                    _ModificaConjuntoTarea(oConjuntoTarea, UbicaComun_Class.TipoTarea.PorAsignarUbicacion, UbicaComun_Class.EstadoTarea.PorProcesarPorColaDePeticiones, DBNull, oConjuntoTarea.IDUbicacionFinal)
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & oConjuntoTarea.IDUsuario
                End If
            ElseIf oConjuntoTarea.IDEstadoTarea = UbicaComun_Class.EstadoTarea.PorProcesarPorColaDePeticiones Or _
                oConjuntoTarea.IDEstadoTarea = UbicaComun_Class.EstadoTarea.PorEjecutarPorUsuario Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & UbicaComun_Class.EstadoTarea.EnProcesoUsuario.ToString
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If
        oConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Release workflow mirroring _ApartaConjunto: open the transaction if asked, load the pallet
    ''' or detect a container, release the reservation, then commit or roll back on every path and
    ''' drop _Conjunto.
    ''' </summary>
    Private Sub _RechazaConjunto()

        Contenedor = False
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")
        _Conjunto.Comando = TransaccionDB.cmd

        _DatosConjunto()
        If _Err = False Then
            If Contenedor = False Then
                _RechazaDatosConjuntoTarea()
            Else
                _RechazaDatosConjuntoTareaContenedor()
            End If
        End If
        _Procesa()
        _Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Each failing check overwrites the message of the one before, so with both ids missing only
    ''' the missing IDUsuario is reported. Valid ids reserve the pallet for the user in a
    ''' transaction opened and closed inside this call.
    ''' </summary>
    Public Sub ApartaConjuntoParaUbica(ByVal sIDConjunto As String, ByVal sIDUsuario As String)

        _Err = False
        _ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If _Err = False Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _ApartaConjunto()
        End If

    End Sub

    ''' <summary>
    ''' Leaves the pallet's or container's current placement in the result fields; a pallet still
    ''' awaiting assignment gives location 0 without error.
    ''' </summary>
    Public Sub ConsultaConjuntoParaUbica(ByVal sIDConjunto As String)

        _Err = False
        _ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If _Err = False Then
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            IDConjunto = sIDConjunto
            _ConsultaConjunto()
        End If

    End Sub

    ''' <summary>
    ''' Standalone assignment of one pallet or container in its own transaction, closed before
    ''' returning. Comparing an Int32 with Nothing compares it with 0, so role 0 is rejected.
    ''' </summary>
    Public Sub AsignaUbicacion(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDRol As Int32)

        _Err = False
        _ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If _Err = False Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AsignaUbicacion(True)
        End If

    End Sub

    ''' <summary>
    ''' Runs the general-storage search by storage criteria for IDConjunto with the given company
    ''' and warehouse, using whatever _Conjunto already holds; it neither loads the pallet nor
    ''' writes the assignment records.
    ''' </summary>
    Public Sub AsignaUbicacionGeneral(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDRol As Int32, ByVal IDCompania As Int32, ByVal IDBodega As Int32)

        _Err = False
        _ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If _Err = False Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            Me.IDCompania = IDCompania
            Me.IDBodega = IDBodega
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _RecorreUsoUbicacion(UbicaComun_Class.UsoUbicacion.AlmacenGeneral, UbicaComun_Class.TipoRangoUbicacion.CriterioAlmacenaje)
        End If

    End Sub

    ''' <summary>
    ''' Assignment inside a caller-managed transaction. With sInicioTransaccion NO the caller must
    ''' supply an existing TransaccionDB; the object is stored, used, and written back through the
    ''' ByRef parameter, so a transaction opened here with SI reaches the caller. FinTransaccion
    ''' changes what _AsignaUbicacion() does.
    ''' </summary>
    Public Sub AsignaUbicacion(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDRol As Int32, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)

        _Err = False
        _ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If _Err = False Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _AsignaUbicacion()
            oTransaccionDB = TransaccionDB
        End If

    End Sub

    ''' <summary>
    ''' Validated like ApartaConjuntoParaUbica, with the last failing check's message kept; valid
    ''' ids release the pallet in a transaction opened and closed inside this call.
    ''' </summary>
    Public Sub RechazaConjuntoParaUbica(ByVal sIDConjunto As String, ByVal sIDUsuario As String)

        _Err = False
        _ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If _Err = False Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _RechazaConjunto()
        End If

    End Sub

#Region "Ubica Automatica"
    ''' <summary>
    ''' Automatic placement of all pending pallets of one entry detail. The detail id arrives as a
    ''' String checked with IsNumeric, and a transaction object is required even when
    ''' sInicioTransaccion is SI; because it is passed ByVal, a transaction opened here is not
    ''' handed back to the caller.
    ''' </summary>
    Public Sub AsignaUbicacionDetalleIngreso(ByVal sIDDocumentoIngreso As String, ByVal iIDDetalleIngreso As String, ByVal lIDBodega As Int64, ByVal sIDUsuario As String, ByVal iIDRol As Int32, ByVal iIDNivelImpresionEtiqueta As Int32, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByVal oTransaccionDB As Object)

        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If Not IsNumeric(iIDDetalleIngreso) Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            ' The per-detail pallet query in _Conjuntos runs on _Conjunto, so the document and
            ' detail keys are set on it here.
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
            _Conjunto.IDDetalleIngreso = IDDetalleIngreso

            _AsignaUbicacionAutomatica("Detalle")
        End If

    End Sub
    ''' <summary>
    ''' Whole-document version of AsignaUbicacionDetalleIngreso, with the same argument checks and
    ''' transaction handling.
    ''' </summary>
    Public Sub AsignaUbicacionDocumentoIngreso(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Int64, ByVal sIDUsuario As String, ByVal iIDRol As Int32, ByVal iIDNivelImpresionEtiqueta As Int32, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByVal oTransaccionDB As Object)

        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso

            _AsignaUbicacionAutomatica("Documento")
        End If

    End Sub

    ''' <summary>
    ''' Places and then confirms in one transaction: placement opens it (InicioTransaccion SI) and
    ''' leaves it open (FinTransaccion NO). On success the flags flip and ConfirmaUbica_Class
    ''' receives InicioTransaccion NO with the same TransaccionDB. If placement failed,
    ''' _AsignaUbicacionAutomatica has already rolled back and confirmation is skipped.
    ''' </summary>
    Public Sub AsignaUbicacionDetalleIngresoConConfirma(ByVal sIDDocumentoIngreso As String, ByVal iIDDetalleIngreso As String, ByVal lIDBodega As Int64, ByVal sIDUsuario As String, ByVal iIDRol As Int32, ByVal iIDNivelImpresionEtiqueta As Int32)
        Dim oConfirmaUbica As ConfirmaUbica_Class
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If Not IsNumeric(iIDDetalleIngreso) Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = "SI"
            FinTransaccion = "NO"
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
            _Conjunto.IDDetalleIngreso = IDDetalleIngreso

            _AsignaUbicacionAutomatica("Detalle")
            If Not _Err Then
                oConfirmaUbica = New ConfirmaUbica_Class
                InicioTransaccion = "NO"
                FinTransaccion = "SI"
                oConfirmaUbica.ConfirmaUbicacionDetalleIngreso(IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, TransaccionDB, 0, Nothing)
                If Not oConfirmaUbica.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = oConfirmaUbica.Err
                    _ErrorStr = oConfirmaUbica.ErrorStr
                End If
                oConfirmaUbica = Nothing
            End If
        End If

    End Sub
    ''' <summary>
    ''' Whole-document version of AsignaUbicacionDetalleIngresoConConfirma, sharing one transaction
    ''' between placement and confirmation in the same way.
    ''' </summary>
    Public Sub AsignaUbicacionDocumentoIngresoConConfirma(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Int64, ByVal sIDUsuario As String, ByVal iIDRol As Int32, ByVal iIDNivelImpresionEtiqueta As Int32)

        Dim oConfirmaUbica As ConfirmaUbica_Class

        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = "SI"
            FinTransaccion = "NO"
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso

            _AsignaUbicacionAutomatica("Documento")
            If Not _Err Then
                oConfirmaUbica = New ConfirmaUbica_Class
                InicioTransaccion = "NO"
                FinTransaccion = "SI"
                oConfirmaUbica.ConfirmaUbicacionDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, TransaccionDB, 0)
                If Not oConfirmaUbica.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = oConfirmaUbica.Err
                    _ErrorStr = oConfirmaUbica.ErrorStr
                End If
                oConfirmaUbica = Nothing
            End If
        End If

    End Sub
#End Region

#Region "Función"
    ''' <summary>
    ''' Creates the pallet object that the single-pallet workflows load and that the batch path
    ''' fills row by row.
    ''' </summary>
    Public Sub New()
        _Conjunto = New Conjunto_Class
    End Sub
#End Region


End Class
