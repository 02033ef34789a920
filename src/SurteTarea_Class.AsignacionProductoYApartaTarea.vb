' Works out which picking task a user and device take, and which stock position and quantity they
' should pick for it, filling the shared _DatosSurtido object. _AsignaProductoSurtido reads the
' task detail for the current Tarea, puts search filters on a Conjunto, and routes by movement
' type and location use. The general-storage route is _AsignaProductoAlmGral, which queries
' reserved stock and then general stock and hands the chosen row to _ActualizaAsignacionProducto.
' The picking-aisle route is _AsignaProductoRestosPasSurt, which works from the Conjunto's
' available quantity. Both routes cap the take at what remains of the requirement, may convert it
' to boxes, and split it into boxes and pieces. The two _ApartaTarea overloads claim a task in a
' transaction with state 5 plus user and device, and _VerificaSituacionEmbarque builds a message
' from the shipment state; failures surface through the inherited _Err and _ErrorStr.
Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class

#Region "Privadas"
    ''' <summary>
    ''' Fills _DatosSurtido from one stock row picked by _AsignaProductoAlmGral. The row must carry
    ''' NombreProducto, NombreEstadoCalidad, IDConjunto, Cantidad and UnidadXCaja, and Posicion for
    ''' movement type 1. It may also write lot data back into _DetalleTareaSurtido.
    ''' </summary>
    Private Sub _ActualizaAsignacionProducto(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, _
                                                    ByVal _Registro As DataRow, _
                                                    ByVal _CriterioSurtido As CriterioSurtido_Class)
        Dim Producto As New Producto_Class
        Dim UnidadMedidaProducto As New UnidadProducto_Class
        Dim Desglose As New DesgloseDetalleTareaSurtido_Class
        ' Any earlier _DatosSurtido is replaced, so each assignment starts from empty values.
        _DatosSurtido = New DatosSurtido_Class
        DatosSurtido.SurtidoConCajas = _CriterioSurtido.SurtidoConCajas
        Producto.IDCompania = _DetalleTareaSurtido.IDCompania
        Producto.IDProducto = _DetalleTareaSurtido.IDProducto
        Producto.SeleccionaProceso()
        UnidadMedidaProducto.IDUnidadProducto = Producto.IDUnidadProducto
        UnidadMedidaProducto.SeleccionaProceso()
        ' The conversion factor is the product unit's FactorSalidaAlmacen when it exceeds 1,
        ' otherwise the row's UnidadXCaja, and 1 when boxes are not used.
        If _CriterioSurtido.SurtidoConCajas = "SI" Then
            If UnidadMedidaProducto.FactorSalidaAlmacen > 1 Then
                DatosSurtido.FactorConversionCantidad = UnidadMedidaProducto.FactorSalidaAlmacen
                DatosSurtido.UnidadCantidad = " SB "
            Else
                DatosSurtido.FactorConversionCantidad = _Registro.Item("UnidadXCaja")
                DatosSurtido.UnidadCantidad = " CJ "
            End If

        Else
            DatosSurtido.FactorConversionCantidad = 1
            DatosSurtido.UnidadCantidad = " PZ "
        End If
        ' The unit label chosen in the branch above is overwritten here, so _DatosSurtido ends up
        ' carrying the product unit's IDUnidadMedidaSalida.
        DatosSurtido.UnidadCantidad = UnidadMedidaProducto.IDUnidadMedidaSalida

        _DatosSurtido.IDProducto = _DetalleTareaSurtido.IDProducto
        _DatosSurtido.NombreProducto = _Registro.Item("NombreProducto")
        _DatosSurtido.IDEstadoCalidad = _DetalleTareaSurtido.IDEstadoCalidad
        _DatosSurtido.NombreEstadoCalidad = _Registro.Item("NombreEstadoCalidad")
        If _DetalleTareaSurtido.IDTipoContenedor <> 0 Then
            _DatosSurtido.IDTipoContenedor = _DetalleTareaSurtido.IDTipoContenedor
            _DatosSurtido.NombreTipoContenedor = _Registro.Item("NombreTipoContenedor")
        End If
        ' Unless SeparaLoteSurtido is "NO", its value is used both as the lot type and as a column
        ' name in the row. A non-null value in that column becomes the detail's lot.
        If _CriterioSurtido.SeparaLoteSurtido <> "NO" Then
            If Not _Registro.IsNull(_CriterioSurtido.SeparaLoteSurtido) Then
                _DetalleTareaSurtido.IDTipoLote = _CriterioSurtido.SeparaLoteSurtido
                _DetalleTareaSurtido.Lote = _Registro.Item(_CriterioSurtido.SeparaLoteSurtido)
            End If

        End If
        ' Lot data is copied only when a lot type is set, whether it came from the detail or from
        ' the step above.
        If _DetalleTareaSurtido.IDTipoLote <> Nothing Then
            _DatosSurtido.IDTipoLote = _DetalleTareaSurtido.IDTipoLote
            _DatosSurtido.Lote = _DetalleTareaSurtido.Lote
        End If
        ' Box and pallet counts are copied only when both are non-zero.
        If _DetalleTareaSurtido.UnidadXCaja <> 0 And _DetalleTareaSurtido.CajaXConjunto <> 0 Then
            _DatosSurtido.UnidadXCaja = _DetalleTareaSurtido.UnidadXCaja
            _DatosSurtido.CajaXConjunto = _DetalleTareaSurtido.CajaXConjunto
        End If
        _DatosSurtido.Pesar = _Pesar
        ' For full-pallet moves the quantity is computed only when weighing applies; otherwise
        ' CantidadATomar keeps the default of the new DatosSurtido_Class.
        If _DetalleTareaSurtido.IDTipoMovimiento = 1 Then 'Solo para movimientos Surtir Tarima Completa
            _DatosSurtido.IDConjunto = _Registro.Item("IDConjunto")
            _DatosSurtido.Posicion = _Registro.Item("Posicion")

            ' The take is the smaller of the remaining requirement and the row's Cantidad. For
            ' example, required 50, already picked 10 and Cantidad 24 give 40 > 24, so 24 is
            ' taken.
            If _DatosSurtido.Pesar = "SI" Then
                If _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida > _Registro.Item("Cantidad") Then
                    _DatosSurtido.CantidadATomar = _Registro.Item("Cantidad")
                Else
                    _DatosSurtido.CantidadATomar = _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida 'CantidadequerdaxSurtir 
                End If
            End If
        Else
            _DatosSurtido.IDConjunto = _Registro.Item("IDConjunto")
            ' When picking is split by document, the remaining amount comes from the task's
            ' unpicked breakdown rather than from the detail totals, and that breakdown's
            ' IDDocumentoSalida is recorded.
            If _CriterioSurtido.SeparaDoctoSurtido = "SI" Then
                Desglose.IDTarea = _DetalleTareaSurtido.IDTarea
                Desglose.SeleccionaProceso(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeTareaNoSurtidos)
                If (Desglose.CantidadRequerida - Desglose.CantidadSurtida) > _Registro.Item("Cantidad") Then
                    _DatosSurtido.CantidadATomar = _Registro.Item("Cantidad")
                Else
                    _DatosSurtido.CantidadATomar = Desglose.CantidadRequerida - Desglose.CantidadSurtida 'CantidadequerdaxSurtir 
                End If
                _DatosSurtido.IDDocumentoSalida = Desglose.IDDocumentoSalida
            Else
                If _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida > _Registro.Item("Cantidad") Then
                    _DatosSurtido.CantidadATomar = _Registro.Item("Cantidad")
                Else
                    _DatosSurtido.CantidadATomar = _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida 'CantidadequerdaxSurtir 
                End If
            End If
            ' With box picking, the piece count is kept in CantidadATomarPzas and CantidadATomar
            ' becomes whole conversion units. For example, 24 pieces at a factor of 6 gives
            ' Fix(24/6) = 4; 23 pieces gives 3.
            If _CriterioSurtido.SurtidoConCajas = "SI" Then
                _DatosSurtido.CantidadATomarPzas = _DatosSurtido.CantidadATomar
                _DatosSurtido.CantidadATomar = Fix(_DatosSurtido.CantidadATomar / DatosSurtido.FactorConversionCantidad)
                ' A result of 0 means less than one unit is available. This is flagged as an error
                ' unless the task has an exit distribution or the quality state is "S". The method
                ' still continues after flagging.
                If _DatosSurtido.CantidadATomar = 0 Then
                    Desglose.IDTarea = _DetalleTareaSurtido.IDTarea
                    If Not Desglose.TieneDistibucionSalida() AndAlso _DetalleTareaSurtido.IDEstadoCalidad <> "S" Then
                        _Err = True
                        _ErrorStr = "La existencia del producto " & Producto.IDProducto & " " & Producto.Nombre
                        _ErrorStr &= " en la ubicación " & _DetalleTareaSurtido.IDUbicacionOrigen.ToString & " es menor a la unidad de surtido. Notificar al administrador para que realice el"
                        _ErrorStr &= " ajuste correspondiente"
                    End If
                End If
            End If
        End If
        ' Boxes and loose pieces are split from CantidadATomar as it stands at this point, using
        ' the row's UnidadXCaja. For example, 40 with 12 per box gives 3 boxes and 40 - 36 = 4
        ' pieces; when fewer than one box results, all three values are set to 0.
        _DatosSurtido.CantidadCajas = Fix(_DatosSurtido.CantidadATomar / _Registro.Item("UnidadXCaja"))
        If _DatosSurtido.CantidadCajas > 0 Then
            _DatosSurtido.CantidadPiezas = _DatosSurtido.CantidadATomar - (_DatosSurtido.CantidadCajas * _Registro.Item("UnidadXCaja"))
            DatosSurtido.UnidadesXCaja = _Registro.Item("UnidadXCaja")
        Else
            _DatosSurtido.CantidadCajas = 0
            _DatosSurtido.CantidadPiezas = 0
            _DatosSurtido.UnidadesXCaja = 0
        End If
        ' With weighing on, _ActualizaDatosDetalle receives the detail for further updates;
        ' otherwise only the weighing flag is set again.
        If _Pesar = "SI" Then
            _ActualizaDatosDetalle(_DetalleTareaSurtido)
        Else
            _DatosSurtido.Pesar = _Pesar
        End If
        Producto = Nothing
        UnidadMedidaProducto = Nothing
        Desglose = Nothing
    End Sub

    ''' <summary>
    ''' Assigns from the task's own picking-aisle location, using the Conjunto's available quantity
    ''' instead of a query row. Names come from separate lookups, and the box factor comes from the
    ''' current RF presentation.
    ''' </summary>
    Private Sub _AsignaProductoRestosPasSurt(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, _
                                            ByRef _Conjunto As Conjunto_Class, _
                                            ByVal _CriterioSurtido As CriterioSurtido_Class)
        Dim UnidadMedidaProducto As New UnidadProducto_Class
        Dim Desglose As New DesgloseDetalleTareaSurtido_Class
        Dim cantidadDisponible As Double
        ' Availability is read for the whole location, or per lot when the criterion separates
        ' lots; the per-lot call also gets the detail and the expiry setting.
        If _CriterioSurtido.SeparaLoteSurtido = "NO" Then
            cantidadDisponible = _Conjunto.DisponibleLocalidad
        Else
            cantidadDisponible = _Conjunto.DisponibleLocalidadXLote(_CriterioSurtido.SeparaLoteSurtido, _DetalleTareaSurtido, _CriterioSurtido.AplicaCaducidad)
        End If

        ' Zero or negative availability skips the assignment and produces the restock message at
        ' the end.
        If cantidadDisponible > 0 Then
            _DatosSurtido = New DatosSurtido_Class
            Dim FactorConversion As Double
            Dim UnidadPresentacion As Integer
            ' FactorConversion and UnidadPresentacion are filled by this call from the Conjunto's
            ' current presentation. FactorConversion is used both for box conversion and for the
            ' box/piece split below.
            GeneralRF_Module.ObtienePresentacionActualRF(FactorConversion, UnidadPresentacion, _Conjunto)
            DatosSurtido.SurtidoConCajas = _CriterioSurtido.SurtidoConCajas
            Dim Producto As New Producto_Class
            Producto.IDCompania = _DetalleTareaSurtido.IDCompania
            Producto.IDProducto = _DetalleTareaSurtido.IDProducto
            Producto.SeleccionaProceso()
            UnidadMedidaProducto.IDUnidadProducto = Producto.IDUnidadProducto
            UnidadMedidaProducto.SeleccionaProceso()
            ' Same factor rule as in _ActualizaAsignacionProducto, except the fallback is the
            ' presentation factor instead of a row column.
            If _CriterioSurtido.SurtidoConCajas = "SI" Then

                If UnidadMedidaProducto.FactorSalidaAlmacen > 1 Then
                    DatosSurtido.FactorConversionCantidad = UnidadMedidaProducto.FactorSalidaAlmacen
                    DatosSurtido.UnidadCantidad = " SB "
                Else
                    DatosSurtido.FactorConversionCantidad = FactorConversion
                    DatosSurtido.UnidadCantidad = " CJ "
                End If

            Else
                DatosSurtido.FactorConversionCantidad = 1
                DatosSurtido.UnidadCantidad = " PZ "
            End If
            DatosSurtido.UnidadCantidad = UnidadMedidaProducto.IDUnidadMedidaSalida

            ' The quality state name is set only when its lookup succeeds. A failed lookup leaves
            ' both fields unset without raising an error.
            Dim oEstadoCalidad As New EstadoCalidad_Class
            oEstadoCalidad.IDEstadoCalidad = _DetalleTareaSurtido.IDEstadoCalidad
            oEstadoCalidad.SeleccionaProceso()
            If Not oEstadoCalidad.Err Then
                _DatosSurtido.IDEstadoCalidad = _DetalleTareaSurtido.IDEstadoCalidad
                _DatosSurtido.NombreEstadoCalidad = oEstadoCalidad.Nombre
            End If
            _DatosSurtido.IDProducto = _DetalleTareaSurtido.IDProducto
            _DatosSurtido.NombreProducto = Producto.Nombre
            If _DetalleTareaSurtido.IDTipoContenedor <> 0 Then
                Dim TipoContenedor As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
                TipoContenedor.ID = _DetalleTareaSurtido.IDTipoContenedor
                TipoContenedor.SeleccionaProceso()
                _DatosSurtido.IDTipoContenedor = _DetalleTareaSurtido.IDTipoContenedor
                If Not TipoContenedor.Err Then
                    _DatosSurtido.NombreTipoContenedor = TipoContenedor.Nombre

                End If
            End If
            If _DetalleTareaSurtido.IDTipoLote <> Nothing Then
                _DatosSurtido.IDTipoLote = _DetalleTareaSurtido.IDTipoLote
                _DatosSurtido.Lote = _DetalleTareaSurtido.Lote
            End If
            If _DetalleTareaSurtido.UnidadXCaja <> 0 And _DetalleTareaSurtido.CajaXConjunto <> 0 Then
                _DatosSurtido.UnidadXCaja = _DetalleTareaSurtido.UnidadXCaja
                _DatosSurtido.CajaXConjunto = _DetalleTareaSurtido.CajaXConjunto
            End If
            ' The take is capped by cantidadDisponible. For example, 30 pending with 18 available
            ' takes 18; 10 pending takes 10.
            If _CriterioSurtido.SeparaDoctoSurtido = "SI" Then
                Desglose.IDTarea = _DetalleTareaSurtido.IDTarea
                Desglose.SeleccionaProceso(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeTareaNoSurtidos)
                If Desglose.CantidadRequerida - Desglose.CantidadSurtida > cantidadDisponible Then 'Disponible
                    _DatosSurtido.CantidadATomar = cantidadDisponible
                Else
                    _DatosSurtido.CantidadATomar = Desglose.CantidadRequerida - Desglose.CantidadSurtida 'CantidadequerdaxSurtir 
                End If
                _DatosSurtido.IDDocumentoSalida = Desglose.IDDocumentoSalida
            Else
                If _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida > cantidadDisponible Then 'Disponible
                    _DatosSurtido.CantidadATomar = cantidadDisponible

                Else
                    _DatosSurtido.CantidadATomar = _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida 'CantidadequerdaxSurtir 
                End If
            End If

            ' The conversion to whole units and the below-one-unit error follow the same rule as
            ' in _ActualizaAsignacionProducto.
            If _CriterioSurtido.SurtidoConCajas = "SI" Then
                _DatosSurtido.CantidadATomarPzas = _DatosSurtido.CantidadATomar
                _DatosSurtido.CantidadATomar = Fix(_DatosSurtido.CantidadATomar / DatosSurtido.FactorConversionCantidad)
                If _DatosSurtido.CantidadATomar = 0 Then
                    Desglose.IDTarea = _DetalleTareaSurtido.IDTarea
                    If Not Desglose.TieneDistibucionSalida() AndAlso _DetalleTareaSurtido.IDEstadoCalidad <> "S" Then
                        _Err = True
                        _ErrorStr = "La existencia del producto " & Producto.IDProducto & " " & Producto.Nombre
                        _ErrorStr &= " en la ubicación " & _DetalleTareaSurtido.IDUbicacionOrigen.ToString & " es menor a la unidad de surtido. Notificar al administrador para que realice el"
                        _ErrorStr &= " ajuste correspondiente"
                    End If
                End If

            End If

            ' The split divides by the presentation factor. For example, 25 at a factor of 10
            ' gives 2 boxes and 5 pieces; below one box, all three values are zeroed.
            _DatosSurtido.CantidadCajas = Fix(_DatosSurtido.CantidadATomar / FactorConversion)
            If _DatosSurtido.CantidadCajas > 0 Then
                _DatosSurtido.CantidadPiezas = _DatosSurtido.CantidadATomar - (_DatosSurtido.CantidadCajas * FactorConversion)
                _DatosSurtido.UnidadesXCaja = FactorConversion
            Else
                _DatosSurtido.CantidadCajas = 0
                _DatosSurtido.CantidadPiezas = 0
                _DatosSurtido.UnidadesXCaja = 0
            End If
            If _Pesar = "SI" Then
                _ActualizaDatosDetalle(_DetalleTareaSurtido)
            Else
                _DatosSurtido.Pesar = _Pesar
            End If
        Else
            _Err = True
            _ErrorStr = "Ya no hay producto disponible en la ubicación. "
            _ErrorStr &= " Solicite que resurtan la ubicación de pasillo se surtido para el producto "
            _ErrorStr &= _DetalleTareaSurtido.IDProducto & " para continuar"
        End If
        Desglose = Nothing
        UnidadMedidaProducto = Nothing
    End Sub



    ''' <summary>
    ''' Looks for general-storage stock, first among reserved positions and then among any position.
    ''' The first query that returns 1 supplies the row for _ActualizaAsignacionProducto.
    ''' </summary>
    Private Sub _AsignaProductoAlmGral(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, _
                                             ByRef _Conjunto As Conjunto_Class, _
                                             ByVal _CriterioSurtido As CriterioSurtido_Class)
        Dim HuboAsignacion As Boolean = False 'Condiciona cuando ya se encontro la ubicacion con material apartado
        ' With expiry on, the earliest expiry date is preferred and then the internal lot;
        ' otherwise ordering is by internal lot only.
        If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
            _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
        Else
            _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
        End If
        'Al localizar la cantidad completa de la tarima para un movimiento de tarima completa
        If _DetalleTareaSurtido.IDTipoMovimiento = 1 Then
            ' Full-pallet moves ask the query for a pallet that holds the whole required quantity.
            _Conjunto.CondicionesBusqueda.TarimaCompleta = "SI"
            _Conjunto.CondicionesBusqueda.CantidadCompleta = _DetalleTareaSurtido.CantidadRequerida
        End If
        Dim TablaSalida As DataTable
        Dim Registro As DataRow

        ' Only a return value of exactly 1 counts as a match; Registro is used only then.
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralApartadas, _
                    TablaSalida, Registro) = 1 Then
            HuboAsignacion = True
            _ActualizaAsignacionProducto(_DetalleTareaSurtido, _
                                         Registro, _
                                         _CriterioSurtido)
        End If
        ' The general query runs only when the reserved query gave no assignment, so reserved
        ' stock always wins.
        If Not HuboAsignacion Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _
                        TablaSalida, Registro) = 1 Then
                HuboAsignacion = True
                _ActualizaAsignacionProducto(_DetalleTareaSurtido, _
                                             Registro, _
                                             _CriterioSurtido)
            End If
        End If
        ' The error is raised only when neither query assigned stock.
        If Not HuboAsignacion Then
            _Err = True
            _ErrorStr = "Ya no hay producto disponible en la ubicacion"
        End If
    End Sub





    ''' <summary>
    ''' Returns True only when the first value read is "NO", which the caller takes as a signal to
    ''' turn expiry checks off. A query error is swallowed and yields False.
    ''' </summary>
    Private Function _AplicaCaducidad(ByVal IDTarea As String, ByVal IDBodega As Long, ByVal IDCompania As String) As Boolean
        Dim DBNew As New DBNew_Class
        Dim Sql As String
        Dim Resultado As Object = False
        Sql = ""
        ' Links the picking configuration to the task's exit documents through the breakdown
        ' table, matching exit type, company and warehouse. Only the first row is read.
        Sql &= "select CS.AplicaCaducidad from ConfiguracionSurtido CS" & vbNewLine
        Sql &= "inner join DesgloseDetalleTareaSurtido DDTS on  DDTS.IDTarea='" & IDTarea.ToString.Replace("'", "''") & "' " & vbNewLine
        Sql &= "inner join DocumentoSalida DS on DS.IDDocumentoSalida=DDTS.IDDocumentoSalida and DS.IDCompania=CS.IDCompania and DS.IDBodega=CS.IDBodega" & vbNewLine
        Sql &= "where CS.IDTipoSalida = DS.IDTipoSalida And CS.IDCompania =" + IDCompania.ToString + " And CS.IDBodega =" + IDBodega.ToString
        Try
            If DBNew.ObtienePrimerDato(Sql) = "NO" Then
                Resultado = True
            End If
        Catch ex As Exception

        End Try
        Return Resultado
    End Function

    ''' <summary>
    ''' Entry point for assignment, driven by the current Tarea; it must run after a task has been
    ''' set in _Tarea.
    ''' </summary>
    Private Sub _AsignaProductoSurtido()
        'Busca el producto primero en la ubicacion mandada como parametro, si no hay suficiente cantidad o le falta caducidad, entonces busca el resto en otra ubicacion
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim Conjunto As New Conjunto_Class
        Dim CriterioSurtido As New CriterioSurtido_Class
        Dim DiasCaducidad As TimeSpan
        Dim Ubicacion As New Ubicacion_Class
        ' A failed detail read stops everything and copies the detail's error.
        DetalleTareaSurtido.IDTarea = Tarea.IDTarea
        DetalleTareaSurtido.SeleccionaProceso()
        If Not DetalleTareaSurtido.Err Then
            Conjunto.IDBodega = DetalleTareaSurtido.IDBodega
            Conjunto.IDCompania = DetalleTareaSurtido.IDCompania
            Conjunto.IDProducto = DetalleTareaSurtido.IDProducto
            Conjunto.IDEstadoCalidad = DetalleTareaSurtido.IDEstadoCalidad
            Conjunto.CondicionesBusqueda.Lote = DetalleTareaSurtido.Lote
            Conjunto.CondicionesBusqueda.IDTipoLote = DetalleTareaSurtido.IDTipoLote
            Conjunto.IDTipoContenedor = DetalleTareaSurtido.IDTipoContenedor
            Conjunto.UnidadXCaja = DetalleTareaSurtido.UnidadXCaja
            Conjunto.IDUbicacion = DetalleTareaSurtido.IDUbicacionOrigen
            Conjunto.CajaXConjunto = DetalleTareaSurtido.CajaXConjunto
            ' sIDConjunto narrows the search to a specific pallet set when one is given.
            Conjunto.IDConjunto = sIDConjunto
            CriterioSurtido.IDCompania = DetalleTareaSurtido.IDCompania
            CriterioSurtido.IDProducto = DetalleTareaSurtido.IDProducto
            CriterioSurtido.SeleccionaProceso()
            If Not CriterioSurtido.Err Then
                Conjunto.CondicionesBusqueda.IndicaCaducidad = CriterioSurtido.AplicaCaducidad
                Conjunto.CondicionesBusqueda.DiasCaducidad = CriterioSurtido.DiasCaducidad
                ' The expiry cutoff is today plus DiasCaducidad days. For example, 30 days gives
                ' now + 30 days. If the criterion read fails, the expiry filters stay unset and
                ' _Pesar keeps its earlier value.
                DiasCaducidad = New TimeSpan(CriterioSurtido.DiasCaducidad, 0, 0, 0)
                Conjunto.CondicionesBusqueda.FechaCaducidad = Now.Add(DiasCaducidad)
                _Pesar = CriterioSurtido.Pesar
            End If
            ' The task's exit configuration can turn off the expiry filter set from the product
            ' criterion.
            If _AplicaCaducidad(DetalleTareaSurtido.IDTarea, DetalleTareaSurtido.IDBodega, DetalleTareaSurtido.IDCompania) Then
                Conjunto.CondicionesBusqueda.IndicaCaducidad = "NO"
            End If
            Ubicacion.IDUbicacion = DetalleTareaSurtido.IDUbicacionOrigen
            Ubicacion.IDBodega = DetalleTareaSurtido.IDBodega
            Ubicacion.SeleccionaProceso()
            If Not Ubicacion.Err Then
                ' Only external picking assigns stock; internal picking finishes without touching
                ' _DatosSurtido.
                If DetalleTareaSurtido.SurtidoInterno = "NO" Then 'Surtido externo
                    ' Type 1 always goes to general storage. Types 2 and 3 use the aisle routine
                    ' when the origin location's use is 2, and general storage otherwise. Any
                    ' other type assigns nothing.
                    Select Case DetalleTareaSurtido.IDTipoMovimiento
                        Case 1 'Surtir toda la tarima
                            _AsignaProductoAlmGral(DetalleTareaSurtido, Conjunto, CriterioSurtido)
                        Case 2
                            If Ubicacion.IDUsoUbicacion = 2 Then 'Ubicacion de pasillo de surtido
                                _AsignaProductoRestosPasSurt(DetalleTareaSurtido, Conjunto, CriterioSurtido)
                            Else
                                _AsignaProductoAlmGral(DetalleTareaSurtido, Conjunto, CriterioSurtido)
                            End If

                        Case 3 'Devuelve resto de las cajas
                            If Ubicacion.IDUsoUbicacion = 2 Then 'Ubicacion de pasillo de surtido
                                _AsignaProductoRestosPasSurt(DetalleTareaSurtido, Conjunto, CriterioSurtido)
                            Else
                                _AsignaProductoAlmGral(DetalleTareaSurtido, Conjunto, CriterioSurtido)
                            End If
                    End Select

                End If
            Else
                _Err = True
                _ErrorStr = Ubicacion.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = DetalleTareaSurtido.ErrorStr
        End If
        DetalleTareaSurtido = Nothing
        Conjunto = Nothing
        CriterioSurtido = Nothing
        Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Claims the first free task in _TablaDatos for this user and device, giving each row its own
    ''' transaction. The loop ends at the first claim or at the first error.
    ''' </summary>
    Private Sub _ApartaTarea(ByVal _TablaDatos As DataTable)
        ' This local Tarea hides the class member, so the claimed ID is published through _Tarea.
        Dim Tarea As New Tarea_Class
        Dim DBTRansX
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim Registro As DataRow
        Dim Ciclo As Integer
        Dim FinCiclo As Integer
        Ciclo = 0
        FinCiclo = _TablaDatos.Rows.Count
        Dim TareaApartada As Boolean = False
        ' Err is checked each time round, so an error raised on one row prevents later rows from
        ' being tried.
        Do While Ciclo < FinCiclo And Not TareaApartada And Not Err
            Registro = _TablaDatos.Rows(Ciclo)
            DBTRansX = General_Module.TipoTransaccionDB("strConnSQL")
            Tarea.IDTarea = Registro.Item("IDTarea")
            Tarea.Comando = DBTRansX.Cmd
            ' The ApartaTarea modification runs before the re-read, so the checks below see the
            ' task state inside this transaction.
            Tarea.Modifica(Tarea_Class.TipoModificacion.ApartaTarea)
            If Not Tarea.Err Then
                Tarea.SeleccionaProceso()
                If Not Tarea.Err Then
                    ' A task counts as free only when it has no user and its device is 0. A task
                    ' that is already held is passed to Procesa and the next row is tried.
                    If Tarea.IDUsuario = Nothing And Tarea.IDEquipo = 0 Then
                        DetalleTareaSurtido.IDTarea = _TablaDatos.Rows(Ciclo).Item("IDTarea")
                        DetalleTareaSurtido.Comando = DBTRansX.Cmd
                        DetalleTareaSurtido.SeleccionaProceso()
                        If Not DetalleTareaSurtido.Err Then

                            ' State 5, together with the user and device, is written first to the
                            ' task and then to its detail. A failure in either step goes to
                            ' Rollback.
                            Tarea.IDEstadoTarea = 5
                            Tarea.IDUsuario = IDUsuario
                            Tarea.IDEquipo = IDEquipo
                            Tarea.Modifica()
                            If Not Tarea.Err Then
                                DetalleTareaSurtido.Comando = DBTRansX.cmd
                                DetalleTareaSurtido.IDEstadoTarea = 5
                                DetalleTareaSurtido.IDUsuario = IDUsuario
                                DetalleTareaSurtido.IDEquipo = IDEquipo
                                DetalleTareaSurtido.Modifica()
                                If Not DetalleTareaSurtido.Err Then
                                    Procesa(DBTRansX)
                                    TareaApartada = True
                                    _Tarea.IDTarea = Tarea.IDTarea
                                Else
                                    _Err = True
                                    _ErrorStr = DetalleTareaSurtido.ErrorStr
                                    Rollback(DBTRansX)
                                End If

                            Else
                                _Err = True
                                _ErrorStr = Tarea.ErrorStr
                                Rollback(DBTRansX)
                            End If
                        Else
                            _Err = True
                            _ErrorStr = DetalleTareaSurtido.ErrorStr
                            ' When the detail cannot be read, the transaction goes to Procesa
                            ' rather than Rollback, and the error ends the loop.
                            Procesa(DBTRansX)
                        End If
                    Else
                        Procesa(DBTRansX)
                    End If
                Else
                    Procesa(DBTRansX)
                    _Err = True
                    _ErrorStr = Tarea.ErrorStr
                End If
            Else
                Procesa(DBTRansX)
                _Err = True
                _ErrorStr = Tarea.ErrorStr
            End If
            ' The index moves on for every row, including rows where an error ended the loop.
            Ciclo += 1
        Loop
        Registro = Nothing
        Tarea = Nothing
        DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Claims the task in one row directly, without the ApartaTarea step or the free-task check of
    ''' the table overload.
    ''' </summary>
    Private Sub _ApartaTarea(ByVal _Registro As DataRow)
        Dim Tarea As New Tarea_Class
        Dim DBTRansX
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Tarea.IDTarea = _Registro.Item("IDTarea")
        Tarea.SeleccionaProceso()
        If Not Tarea.Err Then
            DetalleTareaSurtido.IDTarea = _Registro.Item("IDTarea")
            DetalleTareaSurtido.SeleccionaProceso()
            If Not DetalleTareaSurtido.Err Then
                ' The transaction opens only after both reads succeed, so read errors never need a
                ' rollback.
                DBTRansX = General_Module.TipoTransaccionDB("strConnSQL")
                Tarea.Comando = DBTRansX.cmd
                Tarea.IDEstadoTarea = 5
                Tarea.IDUsuario = IDUsuario
                Tarea.IDEquipo = IDEquipo
                Tarea.Modifica()
                If Not Tarea.Err Then
                    DetalleTareaSurtido.Comando = DBTRansX.cmd
                    DetalleTareaSurtido.IDEstadoTarea = 5
                    DetalleTareaSurtido.IDUsuario = IDUsuario
                    DetalleTareaSurtido.IDEquipo = IDEquipo
                    DetalleTareaSurtido.Modifica()
                    If Not DetalleTareaSurtido.Err Then
                        _Tarea.IDTarea = Tarea.IDTarea
                        Procesa(DBTRansX)
                    Else
                        _Err = True
                        _ErrorStr = DetalleTareaSurtido.ErrorStr
                        Rollback(DBTRansX)
                    End If
                Else
                    _Err = True
                    _ErrorStr = Tarea.ErrorStr
                    Rollback(DBTRansX)
                End If
            Else
                _Err = True
                _ErrorStr = DetalleTareaSurtido.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = Tarea.ErrorStr
        End If
        Tarea = Nothing
        DetalleTareaSurtido = Nothing
    End Sub


    ''' <summary>
    ''' Explains why no task is available, using the state of the current shipment detail; it never
    ''' sets _Err. Most states append to the existing _ErrorStr.
    ''' </summary>
    Private Sub _VerificaSituacionEmbarque()
        Dim DetalleEmbarque As New DetalleEmbarque_Class
        DetalleEmbarque.IDEmbarque = IDEmbarque
        DetalleEmbarque.IDDetalleEmbarque = IDDetalleEmbarque
        DetalleEmbarque.SeleccionaProceso()
        If Not DetalleEmbarque.Err Then
            ' States 3 and 4 replace the message, because the shipment is released but its tasks
            ' belong to another device or sequence. States outside 1 to 7 add nothing.
            Select Case DetalleEmbarque.IDEstadoEmbarque
                Case 1, 2
                    _ErrorStr &= " No hay tareas por surtir en el anden, el embarque aun no ha sido liberado"
                Case 3, 4
                    _ErrorStr = "Por el momento no hay tareas de surtido para ejecutar para el usuario y el equipo firmados."
                    _ErrorStr &= " Hay tareas por surtir para otro equipo u otra secuencia de surtido"
                Case 5
                    _ErrorStr &= " El embarque actual en el anden se encuentra en proceso de empaque"
                Case 6
                    _ErrorStr &= " El embarque en el anden ya se termino de surtir. "
                    ' For a fully picked shipment, the load state adds one more phrase; load
                    ' states outside 1 to 3 add nothing.
                    Select Case DetalleEmbarque.IDEstadoCarga
                        Case 1
                            _ErrorStr &= ", esta listo para el proceso de carga"
                        Case 2
                            _ErrorStr &= ", esta en proceso de carga"
                        Case 3
                            _ErrorStr &= ", esta listo para cerrarse"
                    End Select
                Case 7
                    _ErrorStr &= " El embarque actual en el anden ya se termino de surtir, se encuentra cerrado"
            End Select
        Else
            _ErrorStr = DetalleEmbarque.ErrorStr
        End If
        DetalleEmbarque = Nothing
    End Sub

#End Region


End Class
