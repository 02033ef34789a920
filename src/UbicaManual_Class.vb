' Picks and records a storage location for one pallet or container that is placed by hand in the
' chosen location, inside one database transaction. A public AsignaUbicacion call checks its
' inputs and then loads the pallet, its receipt document and the target location. It then walks
' the location-configuration rows, which lead either to general-storage ranges or to the
' fixed-picking (pasillo de surtido) path. Those paths decide whether the target location can take
' the pallet, and they set _IDUbicacion when it can. The pallet, its history row and its task are
' then written, and the work is committed or rolled back through TransaccionDB.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

''' <summary>
''' Every step reports failure through the inherited _Err and _ErrorStr, and each later step runs
''' only while _Err is False, so the first failure stops the chain. Option Strict Off lets DataRow
''' items and string IDs be assigned to typed properties without casts.
''' </summary>
Public Class UbicaManual_Class
   Inherits UbicaComunManual_Class

#Region "Metodos Privados"

#Region "Surtido Fijo En Seccion de Anden"

   ''' <summary>
   ''' For a location that takes a single pallet, it accepts only when the location holds no pallet
   ''' and no pending task points at it. It then moves the location to state 2 and stores its ID in
   ''' _IDUbicacion, which callers read as success.
   ''' </summary>
   Private Sub _RevisaSimple()
      Dim dConjuntoPorUbicacion As Double = _CuentaConjuntoPorUbicacionEnDestino()
      If _Err = False Then
         ' The stored-pallet count is checked first, and the task count is queried only when the
         ' location is empty of stored pallets.
         If dConjuntoPorUbicacion = 0 Then
            dConjuntoPorUbicacion = _CuentaConjuntoTareaPorUbicacionEnDestino()
            ' The same message is used whether the location is taken by a stored pallet or by a
            ' task pallet still waiting to be confirmed.
            If _Err = False AndAlso dConjuntoPorUbicacion = 0 Then
               _ModificaEstadoUbicacion(2)
               If _Err = False Then
                  _IDUbicacion = _Ubicacion.IDUbicacion
               End If
            ElseIf _Err = False Then
               _Err = True
               _ErrorStr = "Ya se tiene un pallet asignado a esta ubicacion con movimiento por confirmar"
            End If
         Else
            _Err = True
            _ErrorStr = "Ya se tiene un pallet asignado a esta ubicacion con movimiento por confirmar"
         End If

      End If

   End Sub

   ''' <summary>
   ''' Lets a shared location take the pallet only if mixing is allowed both with the stored pallets
   ''' and with the task pallets. If both checks pass, the outcome depends on the fixed-picking
   ''' count in _CuentaCajaUnidadSurtidoFijo. If mixing is refused, it returns with no error and no
   ''' _IDUbicacion.
   ''' </summary>
   Private Sub _RevisaNoSimpleSurtidoFijo()
      Dim bConjuntoEnDestino As Boolean = _MezclaConjuntoEnDestino()
      If _Err = False Then
         If bConjuntoEnDestino = True Then
            bConjuntoEnDestino = _MezclaConjuntoTareaEnDestino()
            If _Err = False Then
               If bConjuntoEnDestino = True Then
                  _CuentaCajaUnidadSurtidoFijo()
               End If
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Loads only the first criterion of the array into _CriterioAlmacenaProducto before the checks,
   ''' because the mixing helpers read the criterion from that field.
   ''' </summary>
   Private Sub _BuscaTipoUbicacionSurtidoFijo(ByVal ArregloCriterioAlmacenaje() As Criterio)
      _CriterioAlmacenaProducto.Reinicia()
      _CriterioAlmacenaProducto.AsignaDeArreglo(ArregloCriterioAlmacenaje(0))
      _RevisaNoSimpleSurtidoFijo()
   End Sub

   ''' <summary>
   ''' Location type 1 goes through the single-pallet fixed-picking check, and types 2 to 5 go
   ''' through the criterion and mixing check. Any other type leaves _IDUbicacion at 0 with no
   ''' error.
   ''' </summary>
   Private Sub _RevisaUbicacionSurtidoFijo(ByVal ArregloCriterioAlmacenaje() As Criterio)
      Select Case _Ubicacion.IDTipoUbicacion
         Case 1
            _RevisaSimpleSurtidoFijo()
         Case 2
            _BuscaTipoUbicacionSurtidoFijo(ArregloCriterioAlmacenaje)
         Case 3
            _BuscaTipoUbicacionSurtidoFijo(ArregloCriterioAlmacenaje)
         Case 4
            _BuscaTipoUbicacionSurtidoFijo(ArregloCriterioAlmacenaje)
         Case 5
            _BuscaTipoUbicacionSurtidoFijo(ArregloCriterioAlmacenaje)
      End Select
   End Sub

#End Region

#Region "Ubicacion no Surtido Fijo"

   ''' <summary>
   ''' For general storage it gathers the stored-pallet count and the task-pallet count. It then
   ''' checks mixing against both groups and passes the two counts to _ComparaConjunto, which
   ''' decides on capacity. A refused mix ends without an error and without a location.
   ''' </summary>
   Private Sub _RevisaNoSimple()
      Dim bConjuntoEnDestino As Boolean
      Dim dConjuntoPorUbicacion As Double = _CuentaConjuntoPorUbicacionEnDestino()
      If _Err = False Then
         bConjuntoEnDestino = _MezclaConjuntoEnDestino()
         If _Err = False Then
            If bConjuntoEnDestino = True Then
               Dim dConjuntoTareaPorUbicacion As Double = _CuentaConjuntoTareaPorUbicacionEnDestino()
               If _Err = False Then
                  bConjuntoEnDestino = _MezclaConjuntoTareaEnDestino()
                  If _Err = False Then
                     If bConjuntoEnDestino = True Then
                        ' _ComparaConjunto is reached only when mixing is allowed against both
                        ' stored and task pallets.
                        _ComparaConjunto(dConjuntoPorUbicacion, dConjuntoTareaPorUbicacion)
                     End If
                  End If
               End If
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Loads the first criterion into _CriterioAlmacenaProducto before _RevisaNoSimple, because the
   ''' mixing helpers it calls read that field.
   ''' </summary>
   Private Sub _BuscaTipoUbicacion(ByVal ArregloCriterioAlmacenaje() As Criterio)
      _CriterioAlmacenaProducto.Reinicia()
      _CriterioAlmacenaProducto.AsignaDeArreglo(ArregloCriterioAlmacenaje(0))
      _RevisaNoSimple()
   End Sub

   ''' <summary>
   ''' This is the same dispatch as _RevisaUbicacionSurtidoFijo but with the general-storage checks:
   ''' type 1 needs an empty location and types 2 to 5 go through the mixing and capacity checks.
   ''' </summary>
   Private Sub _RevisaUbicacion(ByVal ArregloCriterioAlmacenaje() As Criterio)
      Select Case _Ubicacion.IDTipoUbicacion
         Case 1
            _RevisaSimple()
         Case 2
            _BuscaTipoUbicacion(ArregloCriterioAlmacenaje)
         Case 3
            _BuscaTipoUbicacion(ArregloCriterioAlmacenaje)
         Case 4
            _BuscaTipoUbicacion(ArregloCriterioAlmacenaje)
         Case 5
            _BuscaTipoUbicacion(ArregloCriterioAlmacenaje)
      End Select
   End Sub

   ''' <summary>
   ''' Pallet-count replenishment needs two limits. The total pallet count must fit the location's
   ''' Capacidad, and the count for this product must fit the picking capacity. For example, with
   ''' Capacidad 4 and iConjuntos 4 the state becomes 2, while with iConjuntos 3 it becomes 1; with
   ''' dCapacidad 3, a product count of 3 passes and 4 fails.
   ''' </summary>
   Private Sub _AsignaUbicacionSurtidoFijoConjunto(ByVal iConjuntos As Integer, ByVal iConjuntosDelProducto As Integer, ByVal dCapacidad As Double)
      Dim iEstado As Integer
      If iConjuntos <= _Ubicacion.Capacidad Then
         If iConjuntos = _Ubicacion.Capacidad Then
            iEstado = 2
         Else
            iEstado = 1
         End If
         ' The state is worked out first but written only after the product limit passes, so a
         ' failure leaves the location unchanged.
         If iConjuntosDelProducto <= dCapacidad Then
            _ModificaEstadoUbicacion(iEstado)
            If _Err = False Then
               _IDUbicacion = _Ubicacion.IDUbicacion
            End If
         Else
            _Err = True
            _ErrorStr = "No tiene capacidad la ubicacion de pasillo de surtido"
         End If
      Else
         _Err = True
         _ErrorStr = "No tiene capacidad la ubicacion de pasillo de surtido"
      End If
   End Sub

   ''' <summary>
   ''' Box or unit replenishment compares one total with the picking capacity. For example, with
   ''' dCapacidad 15, a total of 15 gives state 2, a total of 12 gives state 1, and 16 fails with
   ''' the capacity message.
   ''' </summary>
   Private Sub _AsignaUbicacionSurtidoFijoCajaUnidad(ByVal iCantidadTotal As Integer, ByVal dCapacidad As Double)
      Dim iEstado As Integer
      If iCantidadTotal <= dCapacidad Then
         If iCantidadTotal = dCapacidad Then
            iEstado = 2
         Else
            iEstado = 1
         End If
         _ModificaEstadoUbicacion(iEstado)
         If _Err = False Then
            _IDUbicacion = _Ubicacion.IDUbicacion
         End If
      Else
         _Err = True
         _ErrorStr = "No tiene capacidad la ubicacion de pasillo de surtido"
      End If
   End Sub

   ''' <summary>
   ''' Counts pallets whose pending tasks end at the target location, and adds the boxes and units
   ''' of those that hold the same product as the pallet being placed. The ByRef counters are added
   ''' to, not reset, except when no rows come back, so callers must pass zeroed variables.
   ''' </summary>
   Private Sub _ConjuntoCajaUnidadTareaEnDestino(ByRef iConjuntos As Integer, ByRef iConjuntosDelProducto As Integer, ByRef iCajas As Integer, ByRef iUnidades As Integer)
      Dim ConjuntoTarea As New ConjuntoTarea_Class
      Dim Conjunto As New Conjunto_Class
      Dim dsConjunto As DataSet
      Dim drConjunto As DataTable
      Dim iRows As Integer = 0

      ConjuntoTarea.Comando = _Conjunto.Comando
      ConjuntoTarea.IDBodega = _Ubicacion.IDBodega
      ConjuntoTarea.IDUbicacionFinal = _Ubicacion.IDUbicacion
      ' Only tasks of types 3 and 6 are counted as pending arrivals at the location.
      ConjuntoTarea.ListaTipoTarea = CStr(3) & "," & CStr(6)
      dsConjunto = ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacion)
      If ConjuntoTarea.Err = False Then
         drConjunto = dsConjunto.Tables(0)
         If drConjunto.Rows.Count > 0 Then
            ' iConjuntos counts every task row whatever its product, while iConjuntosDelProducto
            ' counts only rows matching _Conjunto.IDProducto.
            iConjuntos = drConjunto.Rows.Count
            For Each rRow As DataRow In drConjunto.Rows
               ConjuntoTarea.IDConjunto = drConjunto.Rows(iRows).Item("IDConjunto")
               Conjunto.Reinicia()
               Conjunto.Comando = _Conjunto.Comando
               Conjunto.IDConjunto = ConjuntoTarea.IDConjunto
               Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
               If Conjunto.Err = False Then
                  ' Each task row needs a second lookup by key to read its product, quantity and
                  ' units per box; a failed lookup stops the loop and passes its error up.
                  If _Conjunto.IDProducto = Conjunto.IDProducto Then
                     iConjuntosDelProducto = iConjuntosDelProducto + 1
                     iCajas = iCajas + _CuentaCajas(Conjunto.Cantidad, Conjunto.UnidadXCaja)
                     iUnidades = iUnidades + Conjunto.Cantidad
                  End If
                  iRows = iRows + 1
               Else
                  _Err = Conjunto.Err
                  _ErrorStr = Conjunto.ErrorStr
                  Exit For
               End If
            Next
         Else
            iConjuntos = 0
            iConjuntosDelProducto = 0
            iCajas = 0
            iUnidades = 0
         End If
      Else
         _Err = ConjuntoTarea.Err
         _ErrorStr = ConjuntoTarea.ErrorStr
      End If
      ConjuntoTarea = Nothing
      Conjunto = Nothing
      If Not dsConjunto Is Nothing Then
         dsConjunto.Dispose()
         dsConjunto = Nothing
      End If
      If Not drConjunto Is Nothing Then
         drConjunto.Dispose()
         drConjunto = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Like _ConjuntoCajaUnidadTareaEnDestino, but for pallets already stored at the location.
   ''' Product, quantity and units per box come straight from the query rows, so no lookup is needed
   ''' per row.
   ''' </summary>
   Private Sub _ConjuntoCajaUnidadEnDestino(ByRef iConjuntos As Integer, ByRef iConjuntosDelProducto As Integer, ByRef iCajas As Integer, ByRef iUnidades As Integer)
      Dim Conjunto As New Conjunto_Class
      Dim dsConjunto As DataSet
      Dim drConjunto As DataTable
      Dim iRows As Integer = 0

      Conjunto.Comando = _Conjunto.Comando
      Conjunto.IDBodega = _Ubicacion.IDBodega
      Conjunto.IDUbicacion = _Ubicacion.IDUbicacion
      ' The search is filtered by warehouse and location, taken from _Ubicacion.
      dsConjunto = Conjunto.SeleccionaBuscaGeneral(False)
      If Conjunto.Err = False Then
         drConjunto = dsConjunto.Tables(0)
         If drConjunto.Rows.Count > 0 Then
            ' The total pallet count includes pallets of every product; only matching-product rows
            ' add to the box and unit totals.
            iConjuntos = drConjunto.Rows.Count
            For Each rRow As DataRow In drConjunto.Rows
               Conjunto.IDProducto = drConjunto.Rows(iRows).Item("IDProducto")
               Conjunto.UnidadXCaja = drConjunto.Rows(iRows).Item("UnidadXCaja")
               Conjunto.Cantidad = drConjunto.Rows(iRows).Item("Cantidad")
               If _Conjunto.IDProducto = Conjunto.IDProducto Then
                  iConjuntosDelProducto = iConjuntosDelProducto + 1
                  iCajas = iCajas + _CuentaCajas(Conjunto.Cantidad, Conjunto.UnidadXCaja)
                  iUnidades = iUnidades + Conjunto.Cantidad
               End If
               iRows = iRows + 1
            Next
         Else
            iConjuntos = 0
            iConjuntosDelProducto = 0
            iCajas = 0
            iUnidades = 0
         End If
      Else
         _Err = Conjunto.Err
         _ErrorStr = Conjunto.ErrorStr
      End If
      Conjunto = Nothing
      If Not dsConjunto Is Nothing Then
         dsConjunto.Dispose()
         dsConjunto = Nothing
      End If
      If Not drConjunto Is Nothing Then
         drConjunto.Dispose()
         drConjunto = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Adds up what the fixed-picking location will hold once this pallet arrives, from stored
   ''' pallets plus pending-task pallets. It then applies the limit chosen by the picking record's
   ''' replenishment type: 1 uses pallet counts, 2 uses boxes and 3 uses units. Any other type
   ''' assigns nothing and sets no error.
   ''' </summary>
   Private Sub _CuentaCajaUnidadSurtidoFijo()
      Dim iNumConjuntos As Integer
      Dim iNumConjuntosDelProducto As Integer
      Dim iCajas As Integer
      Dim iUnidades As Integer
      Dim iNumConjuntosT As Integer
      Dim iNumConjuntosDelProductoT As Integer
      Dim iCajasT As Integer
      Dim iUnidadesT As Integer
      Dim dPasilloSurtidoCapacidad As Double
      Dim iIDTipoReposicion As Integer
      _ConjuntoCajaUnidadEnDestino(iNumConjuntos, iNumConjuntosDelProducto, iCajas, iUnidades)
      If _Err = False Then
         _ConjuntoCajaUnidadTareaEnDestino(iNumConjuntosT, iNumConjuntosDelProductoT, iCajasT, iUnidadesT)
         If _Err = False Then
            ' The +1 counts the pallet being placed. For example, 2 stored pallets and 1 task
            ' pallet give iNumConjuntos 4, and 1 stored plus 0 task pallets of this product give
            ' iNumConjuntosDelProducto 2.
            iNumConjuntos = iNumConjuntos + (iNumConjuntosT + 1)
            iNumConjuntosDelProducto = iNumConjuntosDelProducto + (iNumConjuntosDelProductoT + 1)
            iCajas = iCajas + iCajasT
            iUnidades = iUnidades + iUnidadesT
            _DatosPasilloSurtido(dPasilloSurtidoCapacidad, iIDTipoReposicion)
            If _Err = False Then
               Select Case iIDTipoReposicion
                  Case 1
                     _AsignaUbicacionSurtidoFijoConjunto(iNumConjuntos, iNumConjuntosDelProducto, dPasilloSurtidoCapacidad)
                  Case 2
                     ' Boxes and units of the incoming pallet are added only in the case that uses
                     ' them, so pallet-count checks ignore quantities.
                     iCajas = iCajas + _CuentaCajas(_Conjunto.Cantidad, _Conjunto.UnidadXCaja)
                     _AsignaUbicacionSurtidoFijoCajaUnidad(iCajas, dPasilloSurtidoCapacidad)
                  Case 3
                     iUnidades = iUnidades + _Conjunto.Cantidad
                     _AsignaUbicacionSurtidoFijoCajaUnidad(iUnidades, dPasilloSurtidoCapacidad)
               End Select
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Reads the picking record for this warehouse, location, company and product. Its capacity is
   ''' Minimo plus Reordenar, so Minimo 10 and Reordenar 5 give 15. The replenishment type is
   ''' returned as well. On failure both ByRef outputs keep their previous values.
   ''' </summary>
   Private Sub _DatosPasilloSurtido(ByRef dCapacidad As Double, ByRef iIDTipoReposicion As Integer)
      Dim PasilloSurtido As New PasilloSurtido_Class
      PasilloSurtido.Comando = _Conjunto.Comando
      PasilloSurtido.IDBodega = _Ubicacion.IDBodega
      PasilloSurtido.IDUbicacion = _Ubicacion.IDUbicacion
      PasilloSurtido.IDCompania = _Conjunto.IDCompania
      PasilloSurtido.IDProducto = _Conjunto.IDProducto
      PasilloSurtido.SeleccionaProceso()
      If PasilloSurtido.Err = False Then
         dCapacidad = PasilloSurtido.Minimo + PasilloSurtido.Reordenar
         iIDTipoReposicion = PasilloSurtido.IDTipoReposicion
      Else
         _Err = PasilloSurtido.Err
         _ErrorStr = PasilloSurtido.ErrorStr
      End If
      PasilloSurtido = Nothing
   End Sub

   ''' <summary>
   ''' Returns the box total (type 2) or unit total (type 3) of pending-task pallets of this product
   ''' at the location. It returns 0 when there are none, when a helper fails, or for any other
   ''' type, because the function's default result is 0.
   ''' </summary>
   Private Function _CajasUnidadesConjuntoTareaEnDestino(ByVal iIDTipoReposicion As Integer) As Integer
      Dim dConjunto As Double
      Dim dCantidadXCaja As Double
      Dim dCantidad As Double = _CuentaConjuntoTareaPorUbicacionProductoEnDestino()
      If _Err = False Then
         If dCantidad > 0 Then
            _CantidadUnidadXCajaConjuntoTareaEnDestino(dCantidadXCaja, dConjunto)
            If _Err = False Then
               Select Case iIDTipoReposicion
                  Case 2
                     _CajasUnidadesConjuntoTareaEnDestino = _
                             _CuentaCajas(dCantidadXCaja, dConjunto)
                  Case 3
                     _CajasUnidadesConjuntoTareaEnDestino = CInt(dCantidadXCaja)
               End Select
            End If
         Else
            _CajasUnidadesConjuntoTareaEnDestino = 0
         End If
      End If
      Return _CajasUnidadesConjuntoTareaEnDestino
   End Function

   ''' <summary>
   ''' Same as _CajasUnidadesConjuntoTareaEnDestino, but for pallets of this product already stored
   ''' at the location.
   ''' </summary>
   Private Function _CajasUnidadesConjuntoEnDestino(ByVal iIDTipoReposicion As Integer) As Integer
      Dim dConjunto As Double
      Dim dCantidadXCaja As Double
      Dim dCantidad As Double = _CuentaConjuntoPorUbicacionProductoEnDestino()
      If _Err = False Then
         If dCantidad > 0 Then
            _CantidadUnidadXCajaConjuntoEnDestino(dCantidadXCaja, dConjunto)
            If _Err = False Then
               Select Case iIDTipoReposicion
                  Case 2
                     _CajasUnidadesConjuntoEnDestino = _
                             _CuentaCajas(dCantidadXCaja, dConjunto)
                  Case 3
                     _CajasUnidadesConjuntoEnDestino = CInt(dCantidadXCaja)
               End Select
            End If
         Else
            _CajasUnidadesConjuntoEnDestino = 0
         End If
      End If
      Return _CajasUnidadesConjuntoEnDestino
   End Function

   ''' <summary>
   ''' Single-pallet fixed-picking locations are checked by the replenishment type from
   ''' _DatosPasilloSurtido. Type 1 uses the empty-location rule, while types 2 and 3 let the
   ''' location take more as long as the combined boxes or units fit the picking capacity.
   ''' </summary>
   Private Sub _RevisaSimpleSurtidoFijo()
      Dim dCapacidad As Double
      Dim iIDTipoReposicion As Integer
      Dim iConjunto As Integer
      _DatosPasilloSurtido(dCapacidad, iIDTipoReposicion)
      If _Err = False Then
         Select Case iIDTipoReposicion
            Case 1
               _RevisaSimple()
            Case 2
               ' The box total adds the incoming pallet, then stored pallets, then task pallets,
               ' with an early exit after each step if it failed.
               iConjunto = _CuentaCajas(_Conjunto.Cantidad, _Conjunto.UnidadXCaja)
               If _Err Then
                  Exit Sub
               End If
               iConjunto = iConjunto + _CajasUnidadesConjuntoEnDestino(iIDTipoReposicion)
               If _Err Then
                  Exit Sub
               End If
               iConjunto = iConjunto + _CajasUnidadesConjuntoTareaEnDestino(iIDTipoReposicion)
               If _Err Then
                  Exit Sub
               End If
               _AsignaUbicacionSurtidoFijoCajaUnidad(iConjunto, dCapacidad)
            Case 3
               ' For units, the incoming pallet counts by its Cantidad converted to Integer, then
               ' stored and task units are added.
               iConjunto = CInt(_Conjunto.Cantidad)
               If _Err = False Then
                  iConjunto = iConjunto + _CajasUnidadesConjuntoEnDestino(iIDTipoReposicion)
                  If _Err = False Then
                     iConjunto = iConjunto + _CajasUnidadesConjuntoTareaEnDestino(iIDTipoReposicion)
                     If _Err = False Then
                        _AsignaUbicacionSurtidoFijoCajaUnidad(iConjunto, dCapacidad)
                     End If
                  End If
               End If
         End Select
      End If
   End Sub

   ''' <summary>
   ''' Checks that a picking record exists for the pallet's warehouse, company and product at the
   ''' requested location. It clears the error when at least one record is found, and fails with the
   ''' key values when the count is zero.
   ''' </summary>
   Private Sub _ValidaPasilloSurtido()
      Dim PasilloSurtido As New PasilloSurtido_Class
      Dim dRegistros As Double = 0
      PasilloSurtido.IDBodega = _Conjunto.IDBodega
      PasilloSurtido.IDUbicacion = IDUbicacion
      PasilloSurtido.IDCompania = _Conjunto.IDCompania
      PasilloSurtido.IDProducto = _Conjunto.IDProducto
      dRegistros = PasilloSurtido.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorLlave)
      If PasilloSurtido.Err = False Then
         If dRegistros > 0 Then
            _Err = False
            _ErrorStr = Nothing
         Else
            _Err = True
            _ErrorStr = "No existe pasillo de surtido definido para la bodega, ubicacion " & _Conjunto.IDBodega.ToString & "," & _Conjunto.IDUbicacion.ToString & "para la compañia, producto " & _Conjunto.IDCompania.ToString & "," & _Conjunto.IDProducto
         End If
      Else
         _Err = PasilloSurtido.Err
         _ErrorStr = PasilloSurtido.ErrorStr
      End If
      PasilloSurtido = Nothing
   End Sub

   ''' <summary>
   ''' Fixed-picking flow: a picking record must exist before the storage criterion is loaded, and
   ''' the criterion must be loaded before the location-type dispatch uses it.
   ''' </summary>
   Private Sub _SurtidoFijo()
      Dim ArregloCriterioAlmacenaje(0) As Criterio

      _ValidaPasilloSurtido()
      If _Err = False Then
         _DatosCriterioAlmacenaje(ArregloCriterioAlmacenaje)
         If _Err = False Then
            _CriterioAlmacenaProducto.Reinicia()
            _CriterioAlmacenaProducto.AsignaDeArreglo(ArregloCriterioAlmacenaje(0))
            _RevisaUbicacionSurtidoFijo(ArregloCriterioAlmacenaje)
         End If
      End If
   End Sub

#End Region

#Region "Almacen General"

   ''' <summary>
   ''' Queries the locations of the current range that match the target's use and type, are
   ''' unblocked and are in state 1. It scans them for the requested IDUbicacion. A range that does
   ''' not contain it leaves _IDUbicacion at 0, so the caller moves on to the next range.
   ''' </summary>
   Private Sub _UbicacionEnRango(ByVal ArregloCriterioAlmacenaje() As Criterio)
      Dim Ubicacion As New Ubicacion_Class
      Dim dsUbicacion As DataSet
      Dim drUbicacion As DataTable
      Dim iRows As Integer = 0
      Ubicacion.Comando = _Conjunto.Comando
      Ubicacion.IDBodega = _Conjunto.IDBodega
      Ubicacion.IDNave = _RangoUbicacion.IDNave
      Ubicacion.IDArea = _RangoUbicacion.IDArea
      Ubicacion.IDSector = _RangoUbicacion.IDSector
      Ubicacion.IDPasillo = _RangoUbicacion.IDPasillo
      Ubicacion.IDLado = _RangoUbicacion.IDLado
      ' These fixed filters match the block and state values that _DatosUbicacion demands of the
      ' target location.
      Ubicacion.IDBloqueo = 1
      Ubicacion.IDUsoUbicacion = _Ubicacion.IDUsoUbicacion
      Ubicacion.IDTipoUbicacion = _Ubicacion.IDTipoUbicacion
      Ubicacion.IDEstadoUbicacion = 1
      Ubicacion.PosXI = _RangoUbicacion.PosXI
      Ubicacion.PosXF = _RangoUbicacion.PosXF
      Ubicacion.PosYI = _RangoUbicacion.PosYI
      Ubicacion.PosYF = _RangoUbicacion.PosYF
      dsUbicacion = Ubicacion.Selecciona(Ubicacion_Class.OpcionConsulta.AlmacenGeneral)
      If Ubicacion.Err = False Then
         drUbicacion = dsUbicacion.Tables(0)
         If drUbicacion.Rows.Count > 0 Then
            For Each rRow As DataRow In drUbicacion.Rows
               Ubicacion.IDBodega = drUbicacion.Rows(iRows).Item("IDBodega")
               Ubicacion.IDUbicacion = drUbicacion.Rows(iRows).Item("IDUbicacion")
               Ubicacion.IDNave = drUbicacion.Rows(iRows).Item("IDNave")
               Ubicacion.IDArea = drUbicacion.Rows(iRows).Item("IDArea")
               Ubicacion.IDSector = drUbicacion.Rows(iRows).Item("IDSector")
               Ubicacion.IDPasillo = drUbicacion.Rows(iRows).Item("IDPasillo")
               Ubicacion.IDLado = drUbicacion.Rows(iRows).Item("IDLado")
               Ubicacion.IDBloqueo = drUbicacion.Rows(iRows).Item("IDBloqueo")
               Ubicacion.IDUsoUbicacion = drUbicacion.Rows(iRows).Item("IDUsoUbicacion")
               Ubicacion.IDTipoUbicacion = drUbicacion.Rows(iRows).Item("IDTipoUbicacion")
               Ubicacion.PosX = drUbicacion.Rows(iRows).Item("PosX")
               Ubicacion.PosY = drUbicacion.Rows(iRows).Item("PosY")
               Ubicacion.Capacidad = drUbicacion.Rows(iRows).Item("Capacidad")
               Ubicacion.Volumen = drUbicacion.Rows(iRows).Item("Volumen")
               ' The checks run while _Ubicacion still holds the record loaded by _DatosUbicacion;
               ' _Ubicacion is replaced with the row read from the range only afterwards.
               If IDUbicacion = Ubicacion.IDUbicacion Then
                  _RevisaUbicacion(ArregloCriterioAlmacenaje)
                  If _Err Then
                     Exit For
                  End If
                  _Ubicacion.Reinicia()
                  _Ubicacion.Asigna(Ubicacion)
                  Exit For
               End If
               iRows = iRows + 1
            Next
         Else
            _Err = Ubicacion.Err
            _ErrorStr = "La ubicación destino no esta definida en rangodefinicionalmacenaje"
         End If
      Else
         _Err = Ubicacion.Err
         _ErrorStr = Ubicacion.ErrorStr
      End If
      Ubicacion = Nothing
      If Not dsUbicacion Is Nothing Then
         dsUbicacion.Dispose()
         dsUbicacion = Nothing
      End If
      If Not drUbicacion Is Nothing Then
         drUbicacion.Dispose()
         drUbicacion = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Tries the ranges in array order, which follows the Prioridad sort of the range queries. It
   ''' stops at the first error or at the first range whose checks set _IDUbicacion.
   ''' </summary>
   Private Sub _UbicacionAlmacenGeneral(ByVal ArregloCriterioAlmacenaje() As Criterio, ByVal ArregloRangoUbicacion() As Rango)
      Dim iIndice As Integer

      For iIndice = 0 To ArregloRangoUbicacion.Length - 1
         _RangoUbicacion.Reinicia()
         _RangoUbicacion.AsignaDeArreglo(ArregloRangoUbicacion(iIndice))
         _UbicacionEnRango(ArregloCriterioAlmacenaje)
         If (_Err = True) OrElse _
            (_IDUbicacion > 0) Then
            Exit For
         End If
      Next
   End Sub

   ''' <summary>
   ''' Builds the origin ranges for the document's origin, company and quality state, ordered by
   ''' ascending Prioridad. The array is reset and grown one row at a time, and no rows is an error
   ''' naming the key values.
   ''' </summary>
   Private Sub _DatosRangoOrigen(ByVal sIDOrigen As String, ByRef ArregloRangoOrigen() As Rango)
      Dim RangoOrigen As New RangoOrigen_Class
      Dim dsRangoOrigen As DataSet
      Dim drRangoOrigen As DataTable

      Dim iRows As Integer = 0
      RangoOrigen.IDBodega = _Conjunto.IDBodega
      RangoOrigen.IDCompania = _Conjunto.IDCompania
      RangoOrigen.IDOrigen = sIDOrigen
      RangoOrigen.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
      RangoOrigen.CampoOrdena = "IDBodega, IDCompania, IDOrigen, IDEstadoCalidad, Prioridad"
      RangoOrigen.TipoOrdena = "ASC"

      dsRangoOrigen = RangoOrigen.SeleccionaBuscaGeneral

      If RangoOrigen.Err = False Then
         drRangoOrigen = dsRangoOrigen.Tables(0)
         If drRangoOrigen.Rows.Count > 0 Then
            ' ReDim to a single slot drops any ranges left from the caller's array before the rows
            ' are copied in.
            ReDim ArregloRangoOrigen(0)
            For Each rRow As DataRow In drRangoOrigen.Rows
               RangoOrigen.IDNave = drRangoOrigen.Rows(iRows).Item("IDNave")
               RangoOrigen.IDArea = drRangoOrigen.Rows(iRows).Item("IDArea")
               RangoOrigen.IDSector = drRangoOrigen.Rows(iRows).Item("IDSector")
               RangoOrigen.IDPasillo = drRangoOrigen.Rows(iRows).Item("IDPasillo")
               RangoOrigen.IDLado = drRangoOrigen.Rows(iRows).Item("IDLado")
               RangoOrigen.PosXI = drRangoOrigen.Rows(iRows).Item("PosXI")
               RangoOrigen.PosYI = drRangoOrigen.Rows(iRows).Item("PosYI")
               RangoOrigen.PosXF = drRangoOrigen.Rows(iRows).Item("PosXF")
               RangoOrigen.PosYF = drRangoOrigen.Rows(iRows).Item("PosYF")
               ReDim Preserve ArregloRangoOrigen(iRows)
               ArregloRangoOrigen(iRows).Reinicia()
               ArregloRangoOrigen(iRows).AsignaOrigen(RangoOrigen)
               iRows = iRows + 1
            Next
         Else
            _Err = True
            _ErrorStr = "Falta información en la entidad RangoOrigen para la  IDBodega " & RangoOrigen.IDBodega.ToString & " IDCompania " & RangoOrigen.IDCompania.ToString & " IDOrigen " & RangoOrigen.IDOrigen & " IDEstadoCalidad " & RangoOrigen.IDEstadoCalidad
         End If
      Else
         _Err = RangoOrigen.Err
         _ErrorStr = RangoOrigen.ErrorStr
      End If

      RangoOrigen = Nothing
      If Not dsRangoOrigen Is Nothing Then
         dsRangoOrigen.Dispose()
         dsRangoOrigen = Nothing
      End If
      If Not drRangoOrigen Is Nothing Then
         drRangoOrigen.Dispose()
         drRangoOrigen = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Same as _DatosRangoOrigen, but keyed by the pallet's IDDestino, and each row is copied with
   ''' AsignaDestino.
   ''' </summary>
   Private Sub _DatosRangoDestino(ByVal sIDDestino As String, ByRef ArregloRangoDestino() As Rango)
      Dim RangoDestino As New RangoDestino_Class
      Dim dsRangoDestino As DataSet
      Dim drRangoDestino As DataTable

      Dim iRows As Integer = 0
      RangoDestino.IDBodega = _Conjunto.IDBodega
      RangoDestino.IDCompania = _Conjunto.IDCompania
      RangoDestino.IDDestino = sIDDestino
      RangoDestino.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
      RangoDestino.CampoOrdena = "IDBodega, IDCompania, IDDestino, IDEstadoCalidad, Prioridad"
      RangoDestino.TipoOrdena = "ASC"

      dsRangoDestino = RangoDestino.SeleccionaBuscaGeneral

      If RangoDestino.Err = False Then
         drRangoDestino = dsRangoDestino.Tables(0)
         If drRangoDestino.Rows.Count > 0 Then
            ReDim ArregloRangoDestino(0)
            For Each rRow As DataRow In drRangoDestino.Rows
               RangoDestino.IDNave = drRangoDestino.Rows(iRows).Item("IDNave")
               RangoDestino.IDArea = drRangoDestino.Rows(iRows).Item("IDArea")
               RangoDestino.IDSector = drRangoDestino.Rows(iRows).Item("IDSector")
               RangoDestino.IDPasillo = drRangoDestino.Rows(iRows).Item("IDPasillo")
               RangoDestino.IDLado = drRangoDestino.Rows(iRows).Item("IDLado")
               RangoDestino.PosXI = drRangoDestino.Rows(iRows).Item("PosXI")
               RangoDestino.PosYI = drRangoDestino.Rows(iRows).Item("PosYI")
               RangoDestino.PosXF = drRangoDestino.Rows(iRows).Item("PosXF")
               RangoDestino.PosYF = drRangoDestino.Rows(iRows).Item("PosYF")
               ReDim Preserve ArregloRangoDestino(iRows)
               ArregloRangoDestino(iRows).Reinicia()
               ArregloRangoDestino(iRows).AsignaDestino(RangoDestino)
               iRows = iRows + 1
            Next
         Else
            _Err = True
            _ErrorStr = "Falta información en la entidad RangoDestino para la  IDBodega " & RangoDestino.IDBodega.ToString & " IDCompania " & RangoDestino.IDCompania.ToString & " IDDestino " & RangoDestino.IDDestino & " IDEstadoCalidad " & RangoDestino.IDEstadoCalidad
         End If
      Else

         _Err = RangoDestino.Err
         _ErrorStr = RangoDestino.ErrorStr
      End If

      RangoDestino = Nothing

      If Not dsRangoDestino Is Nothing Then
         dsRangoDestino.Dispose()
         dsRangoDestino = Nothing
      End If
      If Not drRangoDestino Is Nothing Then
         drRangoDestino.Dispose()
         drRangoDestino = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Builds the ranges of the product's storage definition, filtered by the target location's
   ''' nave, area, sector, pasillo and lado. Only ranges around that location come back, ordered by
   ''' ascending Prioridad. No rows is an error naming the key values.
   ''' </summary>
   Private Sub _DatosRangoDefinicionAlmacenaje(ByVal iIDDefinicionAlmacenaje As Integer, ByRef ArregloRangoDefinicionAlmacenaje() As Rango)
      Dim RangoDefinicionAlmacenaje As New RangoDefinicionAlmacenaje_Class
      Dim dsRangoDefinicionAlmacenaje As DataSet
      Dim drRangoDefinicionAlmacenaje As DataTable

      Dim iRows As Integer = 0
      RangoDefinicionAlmacenaje.IDBodega = _Conjunto.IDBodega
      RangoDefinicionAlmacenaje.IDCompania = _Conjunto.IDCompania
      RangoDefinicionAlmacenaje.IDDefinicionAlmacenaje = iIDDefinicionAlmacenaje
      RangoDefinicionAlmacenaje.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
      RangoDefinicionAlmacenaje.IDNave = _Ubicacion.IDNave
      RangoDefinicionAlmacenaje.IDArea = _Ubicacion.IDArea
      RangoDefinicionAlmacenaje.IDSector = _Ubicacion.IDSector
      RangoDefinicionAlmacenaje.IDPasillo = _Ubicacion.IDPasillo
      RangoDefinicionAlmacenaje.IDLado = _Ubicacion.IDLado
      RangoDefinicionAlmacenaje.CampoOrdena = "IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, Prioridad"
      RangoDefinicionAlmacenaje.TipoOrdena = "ASC"

      dsRangoDefinicionAlmacenaje = RangoDefinicionAlmacenaje.SeleccionaBuscaGeneral

      If RangoDefinicionAlmacenaje.Err = False Then
         drRangoDefinicionAlmacenaje = dsRangoDefinicionAlmacenaje.Tables(0)
         If drRangoDefinicionAlmacenaje.Rows.Count > 0 Then
            For Each rRow As DataRow In drRangoDefinicionAlmacenaje.Rows
               RangoDefinicionAlmacenaje.IDNave = drRangoDefinicionAlmacenaje.Rows(iRows).Item("IDNave")
               RangoDefinicionAlmacenaje.IDArea = drRangoDefinicionAlmacenaje.Rows(iRows).Item("IDArea")
               RangoDefinicionAlmacenaje.IDSector = drRangoDefinicionAlmacenaje.Rows(iRows).Item("IDSector")
               RangoDefinicionAlmacenaje.IDPasillo = drRangoDefinicionAlmacenaje.Rows(iRows).Item("IDPasillo")
               RangoDefinicionAlmacenaje.IDLado = drRangoDefinicionAlmacenaje.Rows(iRows).Item("IDLado")
               RangoDefinicionAlmacenaje.PosXI = drRangoDefinicionAlmacenaje.Rows(iRows).Item("PosXI")
               RangoDefinicionAlmacenaje.PosYI = drRangoDefinicionAlmacenaje.Rows(iRows).Item("PosYI")
               RangoDefinicionAlmacenaje.PosXF = drRangoDefinicionAlmacenaje.Rows(iRows).Item("PosXF")
               RangoDefinicionAlmacenaje.PosYF = drRangoDefinicionAlmacenaje.Rows(iRows).Item("PosYF")
               ' ReDim Preserve grows the array one slot per row, so row n lands at index n.
               ReDim Preserve ArregloRangoDefinicionAlmacenaje(iRows)
               ArregloRangoDefinicionAlmacenaje(iRows).Reinicia()
               ArregloRangoDefinicionAlmacenaje(iRows).AsignaDefinicionAlmacenaje(RangoDefinicionAlmacenaje)
               iRows = iRows + 1
            Next
         Else
            _Err = True
            _ErrorStr = "Falta información en la entidad RangoDefinicionAlmacenaje para la IDBodega " & RangoDefinicionAlmacenaje.IDBodega.ToString & " IDCompania " & RangoDefinicionAlmacenaje.IDCompania.ToString & " IDDefinicionAlmacenaje " & RangoDefinicionAlmacenaje.IDDefinicionAlmacenaje.ToString & " IDEstadoCalidad " & RangoDefinicionAlmacenaje.IDEstadoCalidad
         End If
      Else
         _Err = RangoDefinicionAlmacenaje.Err
         _ErrorStr = RangoDefinicionAlmacenaje.ErrorStr
      End If

      RangoDefinicionAlmacenaje = Nothing

      If Not dsRangoDefinicionAlmacenaje Is Nothing Then
         dsRangoDefinicionAlmacenaje.Dispose()
         dsRangoDefinicionAlmacenaje = Nothing
      End If
      If Not drRangoDefinicionAlmacenaje Is Nothing Then
         drRangoDefinicionAlmacenaje.Dispose()
         drRangoDefinicionAlmacenaje = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Reads the product's storage-definition ID, which the range-type 1 path needs to query its
   ''' ranges.
   ''' </summary>
   Private Sub _DatosProducto(ByRef iIDDefinicionAlmacenaje As Integer)
      Dim Producto As New Producto_Class
      Producto.IDCompania = _Conjunto.IDCompania
      Producto.IDProducto = _Conjunto.IDProducto
      Producto.SeleccionaProceso()
      If Producto.Err = False Then
         iIDDefinicionAlmacenaje = Producto.IDDefinicionAlmacenaje
      Else
         _Err = Producto.Err
         _ErrorStr = Producto.ErrorStr
      End If
      Producto = Nothing
   End Sub

   ''' <summary>
   ''' Range type 1 uses the product's storage definition, type 2 the pallet's destination and type
   ''' 3 the document's origin. Any other value does nothing, which leaves _IDUbicacion at 0 so the
   ''' next configuration row is tried.
   ''' </summary>
   Private Sub _TipoRangoUbicacion(ByVal iIDTipoRangoUbicacion As Integer, ByVal ArregloCriterioAlmacenaje() As Criterio)
      Dim iIDDefinicionAlmacenaje As Integer
      Dim ArregloRangoUbicacion(0) As Rango
      Dim ArregloRangoDestino(0) As Rango
      Dim ArregloRangoOrigen(0) As Rango
      Select Case iIDTipoRangoUbicacion
         Case 1
            _DatosProducto(iIDDefinicionAlmacenaje)
            If _Err = False Then
               _DatosRangoDefinicionAlmacenaje(iIDDefinicionAlmacenaje, ArregloRangoUbicacion)
               If _Err = False Then
                  _UbicacionAlmacenGeneral(ArregloCriterioAlmacenaje, ArregloRangoUbicacion)
               End If
            End If
         Case 2
            ' With no destination, a log entry is written and no error is set, so the
            ' configuration loop goes on to its next row.
            If _Conjunto.IDDestino <> Nothing Then
               _DatosRangoDestino(_Conjunto.IDDestino, ArregloRangoDestino)
               If _Err = False Then
                  _UbicacionAlmacenGeneral(ArregloCriterioAlmacenaje, ArregloRangoDestino)
               End If
            Else
               Call Bitacora_Class.EscribeBitacora(IDBodega, BITACORAASIGNAUBICACION, IDUsuario, -1, Nothing, "Ubica_Class._TipoRangoUbicacion._UbicaSurtidoEnAnden", "No hay valor en IDDestino para obtener la información de RangoDestino para el IDConjunto " & _Conjunto.IDConjunto, Me.ErrorStr)
            End If
         Case 3
            ' _IDOrigen comes from _DatosDocumentoIngreso, which must run before this path.
            If _IDOrigen <> Nothing Then
               _DatosRangoOrigen(_IDOrigen, ArregloRangoOrigen)
               If _Err = False Then
                  _UbicacionAlmacenGeneral(ArregloCriterioAlmacenaje, ArregloRangoOrigen)
               End If
            Else
               Call Bitacora_Class.EscribeBitacora(IDBodega, BITACORAASIGNAUBICACION, IDUsuario, -1, Nothing, "Ubica_Class._TipoRangoUbicacion._UbicaSurtidoEnAnden", "No hay valor en IDOrigen para obtener la información de RangoOrigen para el IDDocumentoIngreso " & _Conjunto.IDDocumentoIngreso, Me.ErrorStr)
            End If
      End Select
   End Sub

   ''' <summary>
   ''' Loads the storage criteria for the pallet, then searches the ranges of the given range type.
   ''' </summary>
   Private Sub _AlmacenGeneral(ByVal iIDTipoRangoUbicacion As Integer)
      Dim ArregloCriterioAlmacenaje(0) As Criterio
      _DatosCriterioAlmacenaje(ArregloCriterioAlmacenaje)
      If _Err = False Then
         _TipoRangoUbicacion(iIDTipoRangoUbicacion, ArregloCriterioAlmacenaje)
      End If
   End Sub

   ''' <summary>
   ''' Rolls back the shared transaction; only a failed rollback overwrites the current error.
   ''' </summary>
   Private Sub _Rollback()
      TransaccionDB.rollback()
      If TransaccionDB.Err = True Then
         _Err = TransaccionDB.Err
         _ErrorStr = TransaccionDB.ErrorStr
      End If
   End Sub

   ''' <summary>
   ''' Closes the shared transaction. With no error it commits. A failed commit records the commit
   ''' error and rolls back, and a failed rollback replaces that error. With an earlier error it
   ''' rolls back and keeps the original message unless the rollback itself fails.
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
            Exit Sub
         End If

      Else
         TransaccionDB.rollback()
         If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
         End If
      End If
   End Sub

#End Region

#Region "Conjunto Tarea"

   ''' <summary>
   ''' Updates the given task in place with its type, final location, state and user. Success clears
   ''' the error and failure copies the task's error.
   ''' </summary>
   Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class,
                                      ByVal iTipoTarea As Integer,
                                      ByVal iEstadoTarea As Integer,
                                      ByVal sIDUsuario As String,
                                      ByVal iUbicacion As Integer)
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

#End Region

#Region "Datos Conjunto"

   ''' <summary>
   ''' Treats the scanned ID as a container when a container with that key exists. In that case it
   ''' sets IDContenedor and the Contenedor flag. A failed count is handled like no match.
   ''' </summary>
   Private Sub _ExisteContenedor()
      Dim oContenedor As New Contenedor_Class With {.IDContenedor = IDConjunto}
      Dim lRegistros As Long = CLng(oContenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave))
      If oContenedor.Err = False Then
         If lRegistros > 0 Then
            IDContenedor = IDConjunto
            Me.Contenedor = True
         Else
            Me.Contenedor = False
         End If
      Else
         Me.Contenedor = False
      End If
   End Sub

   ''' <summary>
   ''' Loads the pallet through its type-2 task and works out its assembly state. If that lookup
   ''' fails, the ID is checked as a container. A container match clears the error so the caller
   ''' switches to the container path; otherwise the lookup error stands.
   ''' </summary>
   Private Sub _DatosConjunto()
      _Conjunto.IDConjunto = IDConjunto
      _Conjunto.IDTipoTarea = 2
      _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
      If _Conjunto.Err = False Then
         _ArmadoConjunto()
         _Err = False
         _ErrorStr = Nothing
      Else
         _Err = _Conjunto.Err
         _ErrorStr = _Conjunto.ErrorStr
         _ExisteContenedor()
         If Me.Contenedor = True Then
            _Err = False
            _ErrorStr = Nothing
         End If
      End If
   End Sub

   ''' <summary>
   ''' Loads the pallet by key alone, with no task filter and no assembly-state calculation.
   ''' </summary>
   Private Sub _DatosConjunto(ByVal bConjunto As Boolean)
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

#End Region

#Region "Contenedor"

   ''' <summary>
   ''' Container placement is passed to UbicaContenedor_Class on the same TransaccionDB, so its
   ''' writes share the commit or rollback. On success the chosen location and its coordinates are
   ''' copied into this object.
   ''' </summary>
   Private Sub AsignaUbicacionContenedor()
      Dim UbicaContenedor As New UbicaContenedor_Class
      UbicaContenedor.AsignaUbicacion(IDContenedor,
                                      IDUsuario,
                                      IDRol,
                                      TransaccionDB)
      If UbicaContenedor.Err = False Then
         _Err = False
         _ErrorStr = Nothing

         _IDUbicacion = UbicaContenedor.IDUbicacion
         _IDNave = UbicaContenedor.IDNave
         _IDArea = UbicaContenedor.IDArea
         _IDSector = UbicaContenedor.IDSector
         _IDPasillo = UbicaContenedor.IDPasillo
         _IDLado = UbicaContenedor.IDLado
         _PosX = UbicaContenedor.PosX
         _PosY = UbicaContenedor.PosY

      Else
         _Err = UbicaContenedor.Err
         _ErrorStr = UbicaContenedor.ErrorStr
      End If
      UbicaContenedor = Nothing
   End Sub

#End Region

#Region "Agrega Detalle Tarea Ingreso"

   ''' <summary>
   ''' Adds the receiving detail row for a new task, in state 1 with no user, equipment, locations
   ''' or dock.
   ''' </summary>
   Private Sub _AgregaDetalleTareaIngreso(ByVal sIDTarea As String)
      Dim DetalleTareaIngreso As New DetalleTareaIngreso_Class
      DetalleTareaIngreso.Comando = _Conjunto.Comando
      DetalleTareaIngreso.IDTarea = sIDTarea
      DetalleTareaIngreso.IDBodega = _Conjunto.IDBodega
      DetalleTareaIngreso.IDCompania = _Conjunto.IDCompania
      DetalleTareaIngreso.IDTipoIngreso = IDTipoIngreso
      DetalleTareaIngreso.IDEstadoTarea = 1
      DetalleTareaIngreso.IDUsuario = Nothing
      DetalleTareaIngreso.IDEquipo = 0
      DetalleTareaIngreso.IDUbicacionOrigen = 0
      DetalleTareaIngreso.IDUbicacionDestino = 0
      DetalleTareaIngreso.IDAnden = 0
      DetalleTareaIngreso.Agrega()
      If DetalleTareaIngreso.Err = False Then
         _Err = False
         _ErrorStr = Nothing
      Else
         _Err = DetalleTareaIngreso.Err
         _ErrorStr = DetalleTareaIngreso.ErrorStr
      End If
      DetalleTareaIngreso = Nothing
   End Sub

#End Region

#Region "Agrega Tarea Arrastre"

   ''' <summary>
   ''' Creates a drag task for the pallet. The task ID comes from the task sequence of the warehouse
   ''' and company, and the insert is followed by its receiving detail. A failed sequence or insert
   ''' stops the chain with that object's error.
   ''' </summary>
   Private Sub _AgregaTarea()
      Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)
      Dim Tarea As New Tarea_Class
      ' The assembly state is worked out again here because Tarea.IDEstadoArmado is taken from
      ' _IDEstadoArmado.
      _ArmadoConjunto()
      Secuencia.IDBodega = _Conjunto.IDBodega
      Secuencia.IDCompania = _Conjunto.IDCompania
      Tarea.IDTarea = Secuencia.GeneraSecuencia()
      If Secuencia.Err = False Then
         Tarea.Comando = _Conjunto.Comando
         Tarea.IDBodega = _Conjunto.IDBodega
         Tarea.IDCompania = _Conjunto.IDCompania
         Tarea.IDTipoTarea = 2
         Tarea.IDEstadoArmado = Me._IDEstadoArmado
         Tarea.IDEquipo = 0
         Tarea.FechaHora = System.DateTime.Now
         Tarea.Prioridad = 1
         Tarea.IDEstadoTarea = 1
         Tarea.IDUsuario = Nothing
         Tarea.Agrega()
         If Tarea.Err = False Then
            'Tarea Ingreso
            _AgregaDetalleTareaIngreso(Tarea.IDTarea)
         Else
            _Err = Tarea.Err
            _ErrorStr = Tarea.ErrorStr
         End If
      Else
         _Err = Secuencia.Err
         _ErrorStr = Secuencia.ErrorStr
      End If
      Secuencia = Nothing
      Tarea = Nothing
   End Sub

#End Region

#Region "Configuracion Bodega"

   ''' <summary>
   ''' Only when the warehouse has ProcesadorEnArrastre "SI" and ProcesadorAsignaUbicacion "NO" is
   ''' the pallet's task moved back to state 1 and a drag task added. Any other setting leaves
   ''' things as they are.
   ''' </summary>
   Private Sub _ConfiguracionBodega()
      Dim ConfiguracionBodega As New ConfiguracionBodega_Class
      ConfiguracionBodega.IDBodega = _Conjunto.IDBodega
      ConfiguracionBodega.SeleccionaProceso()
      If ConfiguracionBodega.Err = False Then
         If ConfiguracionBodega.ProcesadorEnArrastre = "SI" AndAlso ConfiguracionBodega.ProcesadorAsignaUbicacion = "NO" Then
            _DatosConjuntoTarea(1)
            If _Err = False Then
               _AgregaTarea()
            End If
         End If
      Else
         _Err = ConfiguracionBodega.Err
         _ErrorStr = ConfiguracionBodega.ErrorStr
      End If
      ConfiguracionBodega = Nothing
   End Sub

#End Region

#Region "Datos Conjunto Tarea"

   ''' <summary>
   ''' Finds the pallet's task and sets it to type 3 with the given state, no user and the chosen
   ''' _IDUbicacion as its final location. _IDUbicacion must be set before this runs.
   ''' </summary>
   Private Sub _DatosConjuntoTarea(ByVal iEstadoTarea As Integer)
      Dim ConjuntoTarea As New ConjuntoTarea_Class
      Dim sIDUsuario As String = Nothing
      ConjuntoTarea.Comando = _Conjunto.Comando
      ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
      ConjuntoTarea.SeleccionaProceso()
      If ConjuntoTarea.Err = False Then
         _ModificaConjuntoTarea(ConjuntoTarea, 3, iEstadoTarea, sIDUsuario, _IDUbicacion)
      Else
         _Err = ConjuntoTarea.Err
         _ErrorStr = ConjuntoTarea.ErrorStr
      End If
      ConjuntoTarea = Nothing
   End Sub

#End Region

#Region "Agrega Trans Conjunto"

   ''' <summary>
   ''' Writes a history row that copies the pallet and adds the time, user, role, transaction type
   ''' and chosen location; the outgoing-document fields are left empty.
   ''' </summary>
   Private Sub _AgregaTransConjunto()
      Dim TransConjunto As New TransConjunto_Class
      TransConjunto.Comando = _Conjunto.Comando
      TransConjunto.CopiaConjunto(_Conjunto)
      TransConjunto.FechaHora = System.DateTime.Now
      TransConjunto.IDUsuario = Me.IDUsuario
      TransConjunto.IDTipoTransaccion = Me.IDTipoTransaccion
      TransConjunto.IDDocumentoMovimientoInterno = Nothing
      TransConjunto.IDDocumentoSalida = Nothing
      TransConjunto.IDDetalleSalida = Nothing
      TransConjunto.IDSubdetalleSalida = Nothing
      TransConjunto.IDUbicacion = Me._IDUbicacion
      TransConjunto.IDRol = Me.IDRol
      TransConjunto.IDEquipo = Nothing
      TransConjunto.Agrega()
      If TransConjunto.Err = False Then
         _Err = False
         _ErrorStr = Nothing
      Else
         _Err = TransConjunto.Err
         _ErrorStr = TransConjunto.ErrorStr
      End If
      TransConjunto = Nothing
   End Sub

#End Region

   ''' <summary>
   ''' Order of writes: the pallet gets its location, then the history row, then the task state 4.
   ''' The warehouse settings run last because _ConfiguracionBodega may set the same task back to
   ''' state 1 and add a drag task.
   ''' </summary>
   Private Sub _AsignacionUbicacion()
      _Conjunto.IDUbicacion = _IDUbicacion
      ' The pallet's own ID is stored as its container ID.
      _Conjunto.IDContenedor = _Conjunto.IDConjunto
      _Conjunto.Modifica()
      If _Conjunto.Err = False Then
         _AgregaTransConjunto()
         If _Err = False Then
            _DatosConjuntoTarea(4)

            If _Err = False Then
               _ConfiguracionBodega()
            End If
         End If
      Else
         _Err = _Conjunto.Err
         _ErrorStr = _Conjunto.ErrorStr
      End If
   End Sub

   ''' <summary>
   ''' Does the same writes as _AsignacionUbicacion, but for a configured default location, and with
   ''' no state, block, range or capacity checks. The string ID is converted implicitly into
   ''' _IDUbicacion and the pallet's IDUbicacion.
   ''' </summary>
   Public Sub _AsignacionUbicacionDefault(IDUbicacionDefault As String)
      _IDUbicacion = IDUbicacionDefault
      _Conjunto.IDUbicacion = IDUbicacionDefault
      _Conjunto.IDContenedor = _Conjunto.IDConjunto
      _Conjunto.Modifica()
      If _Conjunto.Err = False Then
         _AgregaTransConjunto()
         If _Err = False Then
            _DatosConjuntoTarea(4)

            If _Err = False Then
               _ConfiguracionBodega()
            End If
         End If
      Else
         _Err = _Conjunto.Err
         _ErrorStr = _Conjunto.ErrorStr
      End If
   End Sub

#Region "Reglas"

   ''' <summary>
   ''' Use 1 with location type 1 or 2 goes to general storage, and use 2 goes to the fixed-picking
   ''' path. Other combinations do nothing and leave _IDUbicacion at 0.
   ''' </summary>
   Private Sub _RecorreTipoRangoUbicacion(ByVal iIDTipoRangoUbicacion As Integer)
      Select Case _Ubicacion.IDUsoUbicacion
         Case 1
            Select Case _Ubicacion.IDTipoUbicacion

               Case 1
                  _AlmacenGeneral(iIDTipoRangoUbicacion)
               Case 2
                  _AlmacenGeneral(iIDTipoRangoUbicacion)

            End Select
         Case 2
            _SurtidoFijo()
      End Select
   End Sub
   ''' <summary>
   ''' Reads the location-configuration rows that match the warehouse, company, receipt type,
   ''' container type, assembly and quality state, and the target's use. It tries each row's range
   ''' type in turn. The first error or the first chosen location stops the loop. A loop that ends
   ''' with no location is itself an error.
   ''' </summary>
   Private Sub _DatosConfiguracionUbicacion()
      Dim ConfiguracionUbicacion As New ConfiguracionUbicacion_Class
      Dim dsConfiguracionUbicacion As DataSet
      Dim drConfiguracionUbicacion As DataTable
      Dim iRows As Integer = 0
      ConfiguracionUbicacion.IDBodega = _Conjunto.IDBodega
      ConfiguracionUbicacion.IDCompania = _Conjunto.IDCompania
      ConfiguracionUbicacion.IDTipoIngreso = IDTipoIngreso
      ConfiguracionUbicacion.IDTipoContenedor = _Conjunto.IDTipoContenedor
      ConfiguracionUbicacion.IDEstadoArmado = Me._IDEstadoArmado
      ConfiguracionUbicacion.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
      ConfiguracionUbicacion.IDUsoUbicacion = _Ubicacion.IDUsoUbicacion
      ' Selecciona is called with option 1.
      dsConfiguracionUbicacion = ConfiguracionUbicacion.Selecciona(1)
      If ConfiguracionUbicacion.Err = False Then
         drConfiguracionUbicacion = dsConfiguracionUbicacion.Tables(0)
         If drConfiguracionUbicacion.Rows.Count > 0 Then
            For Each rRow As DataRow In drConfiguracionUbicacion.Rows
               ConfiguracionUbicacion.IDTipoRangoUbicacion = drConfiguracionUbicacion.Rows(iRows).Item("IDTipoRangoUbicacion")
               _RecorreTipoRangoUbicacion(ConfiguracionUbicacion.IDTipoRangoUbicacion)
               If _Err = True Then
                  Exit For
               End If
               If _IDUbicacion > 0 Then
                  Exit For
               End If
               iRows = iRows + 1
            Next
            ' Reaching this point with no error and no location means no configuration row
            ' accepted the target.
            If _Err = False AndAlso _IDUbicacion = 0 Then
               _Err = True
               _ErrorStr = "No se asigno la ubicacion con la configuracion de ubicacion"
            End If
         Else
            _Err = True
            _ErrorStr = "Falta información en la entidad ConfiguracionUbicacion para el IDBodega " & ConfiguracionUbicacion.IDBodega.ToString & " IDCompania " & ConfiguracionUbicacion.IDCompania.ToString & " IDTipoIngreso " & ConfiguracionUbicacion.IDTipoIngreso.ToString & " IDTipoContenedor " & ConfiguracionUbicacion.IDTipoContenedor.ToString & " IDEstadoArmado " & ConfiguracionUbicacion.IDEstadoArmado.ToString & " IDEstadoCalidad " & ConfiguracionUbicacion.IDEstadoCalidad & " IDUsoUbicacion " & ConfiguracionUbicacion.IDUsoUbicacion.ToString
         End If
      Else
         _Err = ConfiguracionUbicacion.Err
         _ErrorStr = ConfiguracionUbicacion.ErrorStr
      End If
      If Not dsConfiguracionUbicacion Is Nothing Then
         dsConfiguracionUbicacion.Dispose()
         dsConfiguracionUbicacion = Nothing
      End If
      If Not drConfiguracionUbicacion Is Nothing Then
         drConfiguracionUbicacion.Dispose()
         drConfiguracionUbicacion = Nothing
      End If
      ConfiguracionUbicacion = Nothing
   End Sub

   ''' <summary>
   ''' The requested location must exist, be unblocked (IDBloqueo 1) and be in state 1. Only then is
   ''' it copied into _Ubicacion, which the configuration and checking steps read.
   ''' </summary>
   Private Sub _DatosUbicacion()
      Dim Ubicacion As New Ubicacion_Class
      Ubicacion.Comando = _Conjunto.Comando
      Ubicacion.IDBodega = IDBodega
      Ubicacion.IDUbicacion = IDUbicacion
      Ubicacion.SeleccionaProceso()
      If Ubicacion.Err = False Then
         If Ubicacion.IDBloqueo = 1 Then
            If Ubicacion.IDEstadoUbicacion = 1 Then
               _Ubicacion.Reinicia()
               _Ubicacion.Asigna(Ubicacion)
            Else
               _Err = True
               _ErrorStr = "La ubicacion no se encuentra libre"
            End If
         Else
            _Err = True
            _ErrorStr = "La ubicacion se encuentra bloqueada"
         End If
      Else
         _Err = Ubicacion.Err
         _ErrorStr = Ubicacion.ErrorStr
      End If
      Ubicacion = Nothing
   End Sub

   ''' <summary>
   ''' Copies the company, receipt type and origin from the pallet's receipt document. The
   ''' configuration query and the origin-range path need these values.
   ''' </summary>
   Private Sub _DatosDocumentoIngreso()
      Dim DocumentoIngreso As New DocumentoIngreso_Class
      DocumentoIngreso.Comando = _Conjunto.Comando
      DocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
      DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
      If DocumentoIngreso.Err = False Then
         IDCompania = DocumentoIngreso.IDCompania
         IDTipoIngreso = DocumentoIngreso.IDTipoIngreso
         _IDOrigen = DocumentoIngreso.IDOrigen
      Else
         _Err = DocumentoIngreso.Err
         _ErrorStr = DocumentoIngreso.ErrorStr
      End If
      DocumentoIngreso = Nothing
   End Sub

#End Region

   ''' <summary>
   ''' A pallet counts as complete (state 1) when boxes per pallet times units per box equals its
   ''' quantity, and as partial (state 2) otherwise. For example, 10 boxes of 12 units is 120: a
   ''' Cantidad of 120 gives 1 and a Cantidad of 100 gives 2.
   ''' </summary>
   Private Sub _ArmadoConjunto()
      Dim dCantidadTotal As Double
      dCantidadTotal = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
      If dCantidadTotal = _Conjunto.Cantidad Then
         _IDEstadoArmado = 1
      Else
         _IDEstadoArmado = 2
      End If
   End Sub
   ''' <summary>
   ''' Repeats the general-storage mixing and capacity checks with a criterion read directly for
   ''' this product and the target's use and type. It returns True only when every check passes with
   ''' no error. A refused mix returns False without setting an error.
   ''' </summary>
   Private Function _CapacidadValida() As Boolean
      Dim dCantidadConjuntoXUbicacion As Double
      Dim bMezclaConjuntoEnDestino As Boolean
      Dim dCantidadConjuntoTareaXUbicacion As Double
      Dim Ubicacion As New Ubicacion_Class
      Dim CriterioAlmacenaje As New CriterioAlmacenaje_Class
      _CapacidadValida = False
      CriterioAlmacenaje.IDBodega = _Conjunto.IDBodega
      CriterioAlmacenaje.IDCompania = _Conjunto.IDCompania
      CriterioAlmacenaje.IDUsoUbicacion = _Ubicacion.IDUsoUbicacion
      CriterioAlmacenaje.IDTipoUbicacion = _Ubicacion.IDTipoUbicacion
      CriterioAlmacenaje.IDProducto = _Conjunto.IDProducto
      CriterioAlmacenaje.SeleccionaProceso()
      ' The loaded criterion is copied into _CriterioAlmacenaProducto because the mixing helpers
      ' read it from there.
      _CriterioAlmacenaProducto.AsignaDeClase(CriterioAlmacenaje)
      dCantidadConjuntoXUbicacion = _CuentaConjuntoPorUbicacionEnDestino()
      If _Err = False Then
         bMezclaConjuntoEnDestino = _MezclaConjuntoEnDestino()
         If _Err = False Then
            If bMezclaConjuntoEnDestino = True Then
               dCantidadConjuntoTareaXUbicacion = _CuentaConjuntoTareaPorUbicacionEnDestino()
               If _Err = False Then
                  bMezclaConjuntoEnDestino = _MezclaConjuntoTareaEnDestino()
                  If _Err = False Then
                     If bMezclaConjuntoEnDestino = True Then
                        _ComparaConjunto(dCantidadConjuntoXUbicacion, dCantidadConjuntoTareaXUbicacion)
                        If _Err = False Then
                           _CapacidadValida = True
                        End If
                     End If
                  End If
               End If
            End If
         End If
      End If
      CriterioAlmacenaje = Nothing
   End Function

   ''' <summary>
   ''' Looks up the default location set for the document's warehouse, company and receipt type. The
   ''' first column of the first row is returned through IDUbicacionDefault. A result of 0, or any
   ''' exception, gives False.
   ''' </summary>
   Public Function ValidaUbicacionDefault(ByRef IDUbicacionDefault As Integer, IDDocumentoIngreso As String) As Boolean
      Dim blEncontroUbicacion As Boolean = False
      Dim soSQL As String = Nothing
      Dim obDB As New DBNew_Class

      Try
         soSQL = soSQL & "Select CI.IDUbicacionDefault From DocumentoIngreso DI(NOLOCK)" & vbNewLine
         soSQL = soSQL & "INNER JOIN ConfiguracionIngreso CI(NOLOCK) on DI.IDBodega = CI.IDBodega" & vbNewLine
         soSQL = soSQL & vbTab & vbTab & "   and CI.IDCompania = DI.IDCompania and CI.IDTipoIngreso = DI.IDTipoIngreso" & vbNewLine
         ' Single quotes in the document ID are doubled so the value stays inside the SQL string
         ' literal.
         soSQL = soSQL & "Where DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'" & vbNewLine

         IDUbicacionDefault = obDB.ObtienePrimerDato(soSQL)

         If IDUbicacionDefault = 0 Then
            blEncontroUbicacion = False
         Else
            blEncontroUbicacion = True
         End If
      Catch ex As Exception
         blEncontroUbicacion = False
      End Try

      Return blEncontroUbicacion
   End Function

   Private Sub _AsignaUbicacion(ByVal bUnConjunto As Boolean)
      Me.Contenedor = False
      Me.IDTipoTransaccion = 3
      ' A transaction is opened only when this call starts it; otherwise the one already placed in
      ' TransaccionDB is used.
      If Me.InicioTransaccion = "SI" Then
         Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
      End If
      ' All data objects that copy _Conjunto.Comando run their commands on this transaction's
      ' command.
      _Conjunto.Comando = Me.TransaccionDB.cmd
      _DatosConjunto()
      ' Because OrElse stops early, ValidaUbicacionDefault runs only when the pallet loaded
      ' without error and is not a container. It also fills IDUbicacionDefault.
      Dim IDUbicacionDefault As Integer
      ' When a default location is configured for a pallet, it goes there directly and the state,
      ' block and capacity checks below are skipped. Without one, the chosen location is validated.
      ' Either way the transaction is closed by _Procesa.
      If _Err = True OrElse Me.Contenedor = True OrElse ValidaUbicacionDefault(IDUbicacionDefault, _IDDocumentoIngreso) = False Then
         If _Err = False Then
            If Me.Contenedor = False Then
               _DatosDocumentoIngreso()
               If _Err = False Then
                  _DatosUbicacion()
                  If _Err = False Then
                     _DatosConfiguracionUbicacion()
                     If _Err = False Then
                        ' The mixing and capacity checks are repeated with the criterion loaded
                        ' for this product, and the placement is written only if they pass. A
                        ' False result with no error is reported as an error, so _Procesa rolls back.
                        If _CapacidadValida() = True Then
                           _AsignacionUbicacion()
                        ElseIf _Err = False Then
                           _Err = True
                           _ErrorStr = "La ubicacion destino no permite mezclar el pallet o no tiene capacidad"
                        End If
                     End If
                  End If
               End If
            Else
               AsignaUbicacionContenedor()
            End If
         End If
         ' _Procesa commits or rolls back even after an early error, so the transaction opened
         ' above is always closed on this path.
         _Procesa()
         _Conjunto = Nothing
         Exit Sub
      Else
         ' The default location is written without the checks of the other branch, then committed
         ' or rolled back.
         _AsignacionUbicacionDefault(IDUbicacionDefault)
         _Procesa()
      End If
   End Sub

   ''' <summary>
   ''' Transaction-aware flow. The placement work runs only when FinTransaccion is "NO". When
   ''' FinTransaccion is "SI", this call only commits or rolls back the transaction it was given.
   ''' This path has no default-location or _CapacidadValida step.
   ''' </summary>
   Private Sub _AsignaUbicacion()
      Me.IDTipoTransaccion = 3
      If Me.InicioTransaccion = "SI" Then
         Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
      End If
      ' When the transaction is left open, an error is still rolled back at once; on success
      ' nothing is committed and the caller must end the transaction later.
      If Me.FinTransaccion = "NO" Then
         _Conjunto.Comando = Me.TransaccionDB.cmd
         _DatosConjunto()
         If _Err = False Then
            If Me.Contenedor = False Then
               _DatosDocumentoIngreso()
               If _Err = False Then
                  _DatosUbicacion()
                  If _Err = False Then
                     _DatosConfiguracionUbicacion()
                     If _Err = False Then
                        _AsignacionUbicacion()
                     End If
                  End If
               End If
            Else
               AsignaUbicacionContenedor()
            End If
         End If
      End If
      ' Ending the transaction goes through _Procesa, which commits with no error and rolls back
      ' otherwise.
      If Me.FinTransaccion = "SI" Then
         _Procesa()
      Else
         If _Err = True Then
            _Rollback()
         End If
      End If
      _Conjunto = Nothing
   End Sub

#End Region

#Region "Metodos Publicos"

   ''' <summary>
   ''' Runs a full placement in its own transaction, started and ended here. Each check that fails
   ''' overwrites _ErrorStr, so only the last missing value is reported: missing both IDUsuario and
   ''' IDBodega gives "Falta el IDBodega".
   ''' </summary>
   Public Sub AsignaUbicacion(ByVal sIDConjunto As String,
                              ByVal sIDUsuario As String,
                              ByVal iIDRol As Integer,
                              ByVal lIDBodega As Long,
                              ByVal lIDUbicacion As Long)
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
      ' Comparing an Integer with Nothing compares it with 0, so a role of 0 counts as missing.
      If iIDRol = Nothing Then
         _Err = True
         _ErrorStr = "Falta el IDRol"
      End If
      If lIDBodega = 0 Then
         _Err = True
         _ErrorStr = "Falta el IDBodega"
      End If
      If lIDUbicacion = 0 Then
         _Err = True
         _ErrorStr = "Falta el IDUbicacion"
      End If
      If _Err = False Then
         Me.IDConjunto = sIDConjunto
         Me.IDUsuario = sIDUsuario
         Me.IDRol = iIDRol
         Me.IDBodega = lIDBodega
         Me.IDUbicacion = lIDUbicacion
         Me.InicioTransaccion = "SI"
         Me.FinTransaccion = "SI"
         _AsignaUbicacion(True)
      End If
   End Sub

   ''' <summary>
   ''' Lets the caller start, continue or end a shared transaction with "SI"/"NO" flags. When
   ''' InicioTransaccion is "NO" a transaction object must be given. The same last-error-wins rule
   ''' applies to the checks.
   ''' </summary>
   Public Sub AsignaUbicacion(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDRol As Integer, ByVal lIDBodega As Long, ByVal lIDUbicacion As Long, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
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
         _ErrorStr = "Falta el IDRol"
      End If
      If lIDBodega = 0 Then
         _Err = True
         _ErrorStr = "Falta el IDBodega"
      End If
      If lIDUbicacion = 0 Then
         _Err = True
         _ErrorStr = "Falta el IDUbicacion"
      End If
      If sInicioTransaccion = Nothing Then
         _Err = True
         _ErrorStr = "Falta el valor de InicioTransaccion"
      End If
      If sFinTransaccion = Nothing Then
         _Err = True
         _ErrorStr = "Falta el valor de FinTransaccion"
      End If
      If sInicioTransaccion = "NO" Then
         If oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
         End If
      End If
      If _Err = False Then

         Me.IDConjunto = sIDConjunto
         Me.IDUsuario = sIDUsuario
         Me.IDRol = iIDRol
         Me.IDBodega = lIDBodega
         Me.IDUbicacion = lIDUbicacion
         Me.InicioTransaccion = sInicioTransaccion
         Me.FinTransaccion = sFinTransaccion
         Me.TransaccionDB = oTransaccionDB
         _AsignaUbicacion()
         ' The transaction in use, whether newly opened or passed in, is handed back through the
         ' ByRef argument so the next call can continue it.
         oTransaccionDB = Me.TransaccionDB

      End If
   End Sub

#End Region

   ''' <summary>
   ''' _Conjunto is created here because the loading steps write straight into its properties.
   ''' </summary>
   Public Sub New()
      MyBase.New()
      _Conjunto = New Conjunto_Class
   End Sub

End Class
