' Starts a warehouse's initial inventory and supplies the record-level steps behind it.
' IniciaInventarioInicial checks the warehouse id and calls _InicioInventarioInicial, which
' obtains TransaccionDB, resets that warehouse's location, location-inventory, conjunto,
' initial-inventory and count data in a fixed order, and then hands over to _Procesa. Most private
' helpers drive one entity class: they copy shared state such as IDBodega, IDCompania, IDProducto,
' _IDDocumentoIngreso, _IDDetalleIngreso and _CriterioSurtido onto it, call a lookup, insert,
' update or delete, and on failure copy its Err and ErrorStr into _Err and _ErrorStr. Inserts,
' updates and deletes run on TransaccionDB.cmd, so it must be set first. _AgregaDocumentoIngreso
' must succeed before the detail, received-row and conjunto helpers run, because they read the
' _IDDocumentoIngreso it stores.
Partial Public Class Inventario_Class
    Inherits ErrorGenerica_Class

#Region "Variables Específicas"
#End Region

#Region "Metodos Especificas"
    ''' <summary>
    ''' Writes a transaction record for an ingreso detail. CopiaDetalle takes the loaded
    ''' DetalleIngreso's fields, then the record gets the current time, user and transaction type,
    ''' and both received and customs quantities are set to dCantidad; for example, 12 gives 12 and
    ''' 12.
    ''' </summary>
    Private Sub _AgregaTransDetalleIngreso(ByVal dCantidad As Double, ByVal DetalleIngreso As DetalleIngreso_Class)
        Dim TransDetalleIngreso As New TransDetalleIngreso_Class

        TransDetalleIngreso.Comando = TransaccionDB.cmd
        TransDetalleIngreso.CopiaDetalle(DetalleIngreso)
        TransDetalleIngreso.FechaHora = Date.Now
        TransDetalleIngreso.IDUsuario = IDUsuario
        TransDetalleIngreso.IDTipoTransaccion = IDTipoTransaccion
        TransDetalleIngreso.CantidadRecibida = dCantidad
        TransDetalleIngreso.CantidadAduana = dCantidad
        TransDetalleIngreso.Agrega()
        ' A successful insert clears _Err and _ErrorStr, which also wipes an error left by an
        ' earlier step, so callers must check _Err right after each helper.
        If Not TransDetalleIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransDetalleIngreso.Err
            _ErrorStr = TransDetalleIngreso.ErrorStr
        End If

        TransDetalleIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Loads the existing detail by _IDDocumentoIngreso and _IDDetalleIngreso and logs it with
    ''' dCantidad. _IDDetalleIngreso goes through CInt, so it must fit in an Integer.
    ''' </summary>
    Private Sub _DatosDetalleIngreso(ByVal dCantidad As Double)
        Dim DetalleIngreso As New DetalleIngreso_Class

        DetalleIngreso.Comando = TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = CInt(_IDDetalleIngreso)
        DetalleIngreso.SeleccionaProceso()

        ' The transaction record is written only after SeleccionaProceso reports no error.
        ' Otherwise the lookup error is passed on and nothing is logged.
        If Not DetalleIngreso.Err Then
            _AgregaTransDetalleIngreso(dCantidad, DetalleIngreso)
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If

        DetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Replaces CantidadRecibida on the loaded row with dCantidad rather than adding to it, and
    ''' leaves CantidadAduana untouched. For example, a stored 7 with dCantidad 3 leaves 3 in the
    ''' object when Modifica runs with TipoModificacion.Recibida.
    ''' </summary>
    Private Sub _ModificaDetalleIngresoRecibido(ByVal dCantidad As Double, ByVal DetalleIngresoRecibido As DetalleIngresoRecibido_Class)
        DetalleIngresoRecibido.CantidadRecibida = dCantidad
        DetalleIngresoRecibido.Modifica(DetalleIngresoRecibido_Class.TipoModificacion.Recibida)
        If Not DetalleIngresoRecibido.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If

        DetalleIngresoRecibido = Nothing
    End Sub
    ''' <summary>
    ''' Insert path: received and customs quantities both start at dCantidad. The key fields were
    ''' already filled by _DatosDetalleIngresoRecibido.
    ''' </summary>
    Private Sub _AgregaDetalleIngresoRecibido(ByVal dCantidad As Double, ByVal DetalleIngresoRecibido As DetalleIngresoRecibido_Class)
        DetalleIngresoRecibido.CantidadRecibida = dCantidad
        DetalleIngresoRecibido.CantidadAduana = dCantidad

        DetalleIngresoRecibido.Agrega()
        If Not DetalleIngresoRecibido.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Upserts the received-quantity row keyed by document, detail, quality state and warehouse. A
    ''' CuentaPorLlave count above zero selects and modifies the row, and zero inserts it; for
    ''' example, count 1 goes to _ModificaDetalleIngresoRecibido and count 0 to
    ''' _AgregaDetalleIngresoRecibido.
    ''' </summary>
    Private Sub _DatosDetalleIngresoRecibido(ByVal dCantidad As Double)
        Dim DetalleIngresoRecibido As New DetalleIngresoRecibido_Class
        Dim dReg As Double

        DetalleIngresoRecibido.Comando = TransaccionDB.cmd
        DetalleIngresoRecibido.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoRecibido.IDDetalleIngreso = CInt(_IDDetalleIngreso)
        DetalleIngresoRecibido.IDEstadoCalidad = IDEstadoCalidad
        DetalleIngresoRecibido.IDBodega = IDBodega
        dReg = DetalleIngresoRecibido.CuentaPorCondicion(DetalleIngresoRecibido_Class.OpcionCuenta.CuentaPorLlave)
        ' The count must succeed before branching. On a count error neither path runs and that
        ' error is reported.
        If Not DetalleIngresoRecibido.Err Then
            If dReg > 0 Then
                ' SeleccionaProceso loads the stored row into the same object, so the modify path
                ' works on its current values and keeps the key already set.
                DetalleIngresoRecibido.SeleccionaProceso()
                If Not DetalleIngresoRecibido.Err Then
                    _ModificaDetalleIngresoRecibido(dCantidad, DetalleIngresoRecibido)
                Else
                    _Err = DetalleIngresoRecibido.Err
                    _ErrorStr = DetalleIngresoRecibido.ErrorStr
                End If
            Else

                _AgregaDetalleIngresoRecibido(dCantidad, DetalleIngresoRecibido)
            End If
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If

        DetalleIngresoRecibido = Nothing
    End Sub

    ''' <summary>
    ''' Insert path for a new warehouse stock row: Asignado starts at 0 and Inventario at dCantidad,
    ''' on the key already set by _DatosInventarioBodega.
    ''' </summary>
    Private Sub _AgregaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class, ByVal dCantidad As Double)
        InventarioBodega.Asignado = 0
        InventarioBodega.Inventario = dCantidad
        InventarioBodega.Agrega()
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Update path: Inventario is assigned dCantidad, not added to the loaded value. Two loads of 5
    ''' for the same key therefore leave 5 in the object passed to Modifica.
    ''' </summary>
    Private Sub _ModificaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class, ByVal dCantidad As Double)
        InventarioBodega.Inventario = dCantidad
        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Loads the picking criteria for the current company and product into _CriterioSurtido, which
    ''' _DatosInventarioBodega reads to decide which key fields apply.
    ''' </summary>
    Private Sub _DatosCriterioSurtido()
        Dim CriterioSurtido As New CriterioSurtido_Class

        CriterioSurtido.IDCompania = IDCompania
        CriterioSurtido.IDProducto = IDProducto
        CriterioSurtido.SeleccionaProceso()
        If Not CriterioSurtido.Err Then
            ' Reinicia runs only on success, so after a failed lookup _CriterioSurtido keeps
            ' whatever it held before.
            _CriterioSurtido.Reinicia()
            _CriterioSurtido.AsignaCriterioSurtido(CriterioSurtido)
        Else
            _Err = CriterioSurtido.Err
            _ErrorStr = CriterioSurtido.ErrorStr
        End If

        CriterioSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Logs a conjunto movement. CopiaConjunto takes the stored conjunto, the outbound and
    ''' internal-movement document references are cleared, and IDDetalleSalida, IDSubdetalleSalida
    ''' and IDEquipo are set to 0, while user, role, type and time come from the current run.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal Conjunto As Conjunto_Class)
        Dim TransConjunto As New TransConjunto_Class

        TransConjunto.Comando = TransaccionDB.cmd
        TransConjunto.CopiaConjunto(Conjunto)
        TransConjunto.FechaHora = Date.Now
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.IDTipoTransaccion = IDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = 0
        TransConjunto.IDSubdetalleSalida = 0
        TransConjunto.IDRol = IDRol
        TransConjunto.IDEquipo = 0
        TransConjunto.Agrega()
        If Not TransConjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If
        TransConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Takes the next lot id from the per-warehouse, per-company lot sequence and inserts the Lote
    ''' under it. Returns that id, or Nothing with _Err set when the sequence or the insert fails.
    ''' </summary>
    Private Function _AgregaLote() As String
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaLote)
        Dim Lote As New Lote_Class

        Secuencia.IDBodega = IDBodega
        Secuencia.IDCompania = IDCompania
        ' The id is generated before the Lote gets its command, and the Secuencia object is given
        ' no command here.
        Lote.IDLote = Secuencia.GeneraSecuencia
        If Not Secuencia.Err Then
            Lote.Comando = TransaccionDB.cmd
            Lote.IDBodega = IDBodega
            Lote.IDCompania = IDCompania
            Lote.IDProducto = IDProducto
            Lote.LoteFabricante = LoteFabricante
            Lote.LoteProveedor = LoteProveedor
            Lote.FechaReanalisis = _FechaReanalisis
            Lote.FechaCaducidad = _FechaCaducidad
            ' FechaIngreso uses Date.Today, so the lot carries a date without a time part, unlike
            ' the Date.Now stamps on the transaction records.
            Lote.FechaIngreso = Date.Today
            Lote.Agrega()
            If Not Lote.Err Then
                _AgregaLote = Lote.IDLote
            Else
                _Err = Lote.Err
                _ErrorStr = Lote.ErrorStr
            End If
        Else
            _Err = Secuencia.Err
            _ErrorStr = Secuencia.ErrorStr
        End If

        Secuencia = Nothing
        Lote = Nothing
    End Function

    ''' <summary>
    ''' Reads one Armado by IDArmado and copies its boxes per conjunto and units per box into
    ''' _CajaXConjunto and _UnidadXCaja.
    ''' </summary>
    Private Sub _DatosArmado()
        Dim Armado As New Armado_Class

        Armado.IDArmado = IDArmado
        Armado.SeleccionaProceso(Armado_Class.TipoConsulta.PorLlave)
        If Not Armado.Err Then
            _CajaXConjunto = Armado.CajaXConjunto
            _UnidadXCaja = Armado.UnidadXCaja
        Else
            _Err = Armado.Err
            _ErrorStr = Armado.ErrorStr
        End If

        Armado = Nothing
    End Sub
    ''' <summary>
    ''' Reports whether any ArmadoOrigen row exists for the given armado id. On a count error it
    ''' sets _Err and returns False, the function's default value.
    ''' </summary>
    Private Function _BuscaArmadoOrigen(ByVal lIDArmado As Long) As Boolean
        Dim ArmadoOrigen As New ArmadoOrigen_Class
        Dim lReg As Long

        ArmadoOrigen.IDArmado = lIDArmado
        lReg = ArmadoOrigen.CuentaPorCondicion(ArmadoOrigen_Class.OpcionCuenta.CuentaPorArmado)
        If Not ArmadoOrigen.Err Then
            If lReg > 0 Then
                _BuscaArmadoOrigen = True
            Else
                _BuscaArmadoOrigen = False
            End If
        Else
            _Err = ArmadoOrigen.Err
            _ErrorStr = ArmadoOrigen.ErrorStr
        End If

        ArmadoOrigen = Nothing
    End Function
    ''' <summary>
    ''' Chooses the packing for the current company and product by walking the MaxPresentacion rows
    ''' in the order returned and keeping the first one whose IDArmado has an ArmadoOrigen row. For
    ''' example, rows for armado 4 then 2, with an origin only for 2, set _CajaXConjunto and
    ''' _UnidadXCaja from armado 2.
    ''' </summary>
    Private Sub _BuscaArmado()
        Dim Armado As New Armado_Class
        Dim rRen As DataRow
        Dim tTabla As DataTable
        Dim dsDatos As DataSet
        Dim bExiste As Boolean
        Dim iReg As Integer = 0

        Armado.IDCompania = IDCompania
        Armado.IDProducto = IDProducto
        dsDatos = Armado.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
        If Not Armado.Err Then
            tTabla = dsDatos.Tables(0)
            If tTabla.Rows.Count > 0 Then
                ' iReg advances in step with the loop, so tTabla.Rows(iReg) is the same row as
                ' rRen.
                For Each rRen In tTabla.Rows
                    Armado.IDArmado = CInt(tTabla.Rows(iReg).Item("IDArmado"))
                    Armado.CajaXConjunto = CInt(tTabla.Rows(iReg).Item("CajaXConjunto"))
                    Armado.UnidadXCaja = CDbl(tTabla.Rows(iReg).Item("UnidadXCaja"))
                    bExiste = _BuscaArmadoOrigen(Armado.IDArmado)
                    ' A count error from _BuscaArmadoOrigen ends the walk, and bExiste is False at
                    ' that point.
                    If _Err Then Exit For
                    If bExiste Then
                        _CajaXConjunto = Armado.CajaXConjunto
                        _UnidadXCaja = Armado.UnidadXCaja
                        Exit For
                    End If
                    iReg += 1
                Next
                ' bExiste is False when no row had an origin or when the walk stopped on a count
                ' error. The message names the last armado tried.
                If Not bExiste Then
                    _Err = True
                    _ErrorStr = "Falta información en la entidad ArmadoOrigen para el IDArmado " & CStr(Armado.IDArmado) & " IDOrigen " & IDOrigen
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Armado para el IDCompania" & CStr(Armado.IDCompania) & " IDProducto " & Armado.IDProducto
            End If
        Else
            _Err = Armado.Err
            _ErrorStr = Armado.ErrorStr
        End If
        Armado = Nothing

        ' tTabla is assigned only when Selecciona succeeds, so both objects are checked before
        ' Dispose.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not tTabla Is Nothing Then
            tTabla.Dispose()
            tTabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the lot dates from a Caducidad record. FechaCaducidad is taken from it only while it
    ''' holds the default Date value, which is what a comparison with Nothing tests, so an expiry
    ''' already set is kept; _FechaReanalisis is replaced on every successful lookup.
    ''' </summary>
    Private Sub _DatosCaducidad(ByVal iIDCaducidad As Integer)
        Dim Caducidad As New Caducidad_Class

        Caducidad.IDCaducidad = iIDCaducidad
        Caducidad.FechasCaducidad()
        If Not Caducidad.Err Then
            If FechaCaducidad = Nothing Then
                FechaCaducidad = Caducidad.FechaCaducidad
            End If
            _FechaReanalisis = Caducidad.FechaReanalisis
        Else
            _Err = Caducidad.Err
            _ErrorStr = Caducidad.ErrorStr
        End If

        Caducidad = Nothing
    End Sub

    ''' <summary>
    ''' Looks up the unit and stores its id in _IDUnidadMedida, which _AgregaConjunto writes on the
    ''' new conjunto.
    ''' </summary>
    Private Sub _DatosUnidadMedida(ByVal sIDUnidadMedidaIngreso As String)
        Dim UnidadMedida As New UnidadMedida_Class

        UnidadMedida.IDUnidadMedida = sIDUnidadMedidaIngreso
        UnidadMedida.SeleccionaProceso()
        If Not UnidadMedida.Err Then
            _IDUnidadMedida = UnidadMedida.IDUnidadMedida
        Else
            _Err = UnidadMedida.Err
            _ErrorStr = UnidadMedida.ErrorStr
        End If

        UnidadMedida = Nothing
    End Sub
    ''' <summary>
    ''' Resolves a product unit to its ingreso unit: loads UnidadProducto, then passes
    ''' IDUnidadMedidaIngreso to _DatosUnidadMedida, whose error state then stands.
    ''' </summary>
    Private Sub _DatosUnidadProducto(ByVal iIDUnidadProducto As Integer)
        Dim UnidadProducto As New UnidadProducto_Class

        UnidadProducto.IDUnidadProducto = iIDUnidadProducto
        UnidadProducto.SeleccionaProceso()
        If Not UnidadProducto.Err Then
            _DatosUnidadMedida(UnidadProducto.IDUnidadMedidaIngreso)
        Else
            _Err = UnidadProducto.Err
            _ErrorStr = UnidadProducto.ErrorStr
        End If

        UnidadProducto = Nothing
    End Sub
   
    ''' <summary>
    ''' Inserts the ingreso detail under _IDDocumentoIngreso with state 1 and the ordered, received
    ''' and customs quantities and the cost at 0. _ModificaDetalleIngreso later adds quantities and
    ''' moves the state to 3.
    ''' </summary>
    Private Sub _AgregaDetalleIngreso()
        Dim DetalleIngreso As New DetalleIngreso_Class

        DetalleIngreso.Comando = TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = CInt(_IDDetalleIngreso)
        DetalleIngreso.IDCompania = IDCompania
        DetalleIngreso.IDProducto = IDProducto
        DetalleIngreso.IDEstadoIngreso = 1
        DetalleIngreso.LoteFabricante = LoteFabricante
        DetalleIngreso.LoteProveedor = LoteProveedor
        DetalleIngreso.FacturaOriginal = FacturaOriginal
        DetalleIngreso.NumeroPartidaOriginal = NumeroPartidaOriginal
        DetalleIngreso.FechaFactura = FechaFactura
        DetalleIngreso.FechaCaducidad = FechaCaducidad
        DetalleIngreso.CantidadPedida = 0
        DetalleIngreso.CantidadRecibida = 0
        DetalleIngreso.CantidadAduana = 0
        DetalleIngreso.Costo = 0
        DetalleIngreso.Observacion = Observacion
        DetalleIngreso.Nota1 = Nothing
        DetalleIngreso.Nota2 = Nothing
        DetalleIngreso.Agrega()
        If Not DetalleIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If

        DetalleIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Creates the header document. It takes the next id from the per-warehouse, per-company
    ''' document sequence, also uses that id as DocumentoReferencia, and keeps it in
    ''' _IDDocumentoIngreso on success for the detail, received-row and conjunto helpers.
    ''' </summary>
    Private Sub _AgregaDocumentoIngreso()
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)

        Secuencia.IDBodega = IDBodega
        Secuencia.IDCompania = IDCompania
        DocumentoIngreso.IDDocumentoIngreso = Secuencia.GeneraSecuencia
        ' On a sequence error nothing is inserted and _IDDocumentoIngreso keeps its previous
        ' value.
        If Not Secuencia.Err Then
            DocumentoIngreso.Comando = TransaccionDB.cmd
            DocumentoIngreso.IDBodega = IDBodega
            DocumentoIngreso.IDCompania = IDCompania
            DocumentoIngreso.IDTipoIngreso = IDTipoIngreso
            DocumentoIngreso.IDEstadoIngreso = 1
            DocumentoIngreso.IDProcedencia = 2 'Bodega
            DocumentoIngreso.IDOrigen = IDOrigen
            DocumentoIngreso.IDCondicionIngreso = 1
            DocumentoIngreso.IDDestino = Nothing
            DocumentoIngreso.DocumentoReferencia = DocumentoIngreso.IDDocumentoIngreso
            DocumentoIngreso.FechaDocumento = Date.Now
            DocumentoIngreso.FechaInicio = Date.Now
            DocumentoIngreso.FechaFin = Date.Now
            DocumentoIngreso.Observacion = Observacion
            DocumentoIngreso.Nota1 = Nothing
            DocumentoIngreso.Nota2 = Nothing
            DocumentoIngreso.Agrega()
            If Not DocumentoIngreso.Err Then
                _Err = False
                _ErrorStr = Nothing
                _IDDocumentoIngreso = DocumentoIngreso.IDDocumentoIngreso
            Else
                _Err = DocumentoIngreso.Err
                _ErrorStr = DocumentoIngreso.ErrorStr
            End If
        Else
            _Err = Secuencia.Err
            _ErrorStr = Secuencia.ErrorStr
        End If

        Secuencia = Nothing
        DocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the warehouse's CuentaInventario rows; this is the last step of the reset chain.
    ''' </summary>
    Private Sub _IniciaCuentaInventario()
        Dim CuentaInventario As New CuentaInventario_Class

        CuentaInventario.Comando = TransaccionDB.cmd
        CuentaInventario.IDBodega = IDBodega
        CuentaInventario.EliminaXBodega()
        If Not CuentaInventario.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = CuentaInventario.Err
            _ErrorStr = CuentaInventario.ErrorStr
        End If

        CuentaInventario = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the warehouse's InventarioInicial rows on the shared command; the chain runs it
    ''' after the ConjuntoInventario step.
    ''' </summary>
    Private Sub _IniciaInventarioInicial()
        Dim InventarioInicial As New InventarioInicial_Class

        InventarioInicial.Comando = TransaccionDB.cmd
        InventarioInicial.IDBodega = IDBodega
        InventarioInicial.EliminaXBodega()
        If Not InventarioInicial.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioInicial.Err
            _ErrorStr = InventarioInicial.ErrorStr
        End If

        InventarioInicial = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the warehouse's ConjuntoInventario rows on the shared command; the chain runs it
    ''' after the Ubicacion step succeeds.
    ''' </summary>
    Private Sub _IniciaConjuntoInventario()
        Dim ConjuntoInventario As New ConjuntoInventario_Class

        ConjuntoInventario.Comando = TransaccionDB.cmd
        ConjuntoInventario.IDBodega = IDBodega
        ConjuntoInventario.EliminaXBodega()
        If Not ConjuntoInventario.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoInventario.Err
            _ErrorStr = ConjuntoInventario.ErrorStr
        End If

        ConjuntoInventario = Nothing
    End Sub
    ''' <summary>
    ''' Runs IniciaUbicacion for the warehouse on the shared command. The reset chain calls it after
    ''' the UbicacionInventario step has succeeded.
    ''' </summary>
    Private Sub _IniciaUbicacion()
        Dim Ubicacion As New Ubicacion_Class

        Ubicacion.Comando = TransaccionDB.cmd
        Ubicacion.IDBodega = IDBodega
        Ubicacion.IniciaUbicacion()
        If Not Ubicacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If

        Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Works in two steps: it deletes the warehouse's UbicacionInventario rows, then runs
    ''' IniciaUbicacionInventario only if the delete succeeded, reporting the error of whichever
    ''' step failed.
    ''' </summary>
    Private Sub _IniciaUbicacionInventario()
        Dim UbicacionInventario As New UbicacionInventario_Class

        UbicacionInventario.Comando = TransaccionDB.cmd
        UbicacionInventario.IDBodega = IDBodega
        UbicacionInventario.EliminaXBodega()
        If Not UbicacionInventario.Err Then
            UbicacionInventario.IniciaUbicacionInventario()
            If Not UbicacionInventario.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = UbicacionInventario.Err
                _ErrorStr = UbicacionInventario.ErrorStr
            End If
        Else
            _Err = UbicacionInventario.Err
            _ErrorStr = UbicacionInventario.ErrorStr
        End If

        UbicacionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Resets, then processes. TransaccionDB comes from TipoTransaccionDB with strConnSQL before
    ''' any helper reads TransaccionDB.cmd, and each reset step runs only while _Err is False.
    ''' _Procesa is then called whatever _Err holds.
    ''' </summary>
    Private Sub _InicioInventarioInicial()
        TransaccionDB = TipoTransaccionDB("strConnSQL")

        'Eliminar la UbicacionInventario
        _IniciaUbicacionInventario()
        If Not _Err Then
            'Eliminar la Ubicacion
            _IniciaUbicacion()
            If Not _Err Then
                'Eliminar la ConjuntoInventario
                _IniciaConjuntoInventario()
                If Not _Err Then
                    'Eliminar la InventarioInicial
                    _IniciaInventarioInicial()
                    If Not _Err Then
                        'Eliminar la CuentaInventario
                        _IniciaCuentaInventario()
                    End If
                End If
            End If
        End If

        'Procesar Transacciones
        _Procesa()
    End Sub
    ''' <summary>
    ''' Public entry point: it clears the error state, rejects a zero warehouse id with its message,
    ''' and otherwise stores the id in IDBodega for the helpers before starting the reset and the
    ''' processing.
    ''' </summary>
    Public Sub IniciaInventarioInicial(ByVal lIDBodega As Long)
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If Not _Err Then
            IDBodega = lIDBodega
            _InicioInventarioInicial()
        End If
    End Sub

    ''' <summary>
    ''' Updates location state after the initial load. For each RevisaCapacidadInventarioInicial row
    ''' it calls _ModificaEstadoUbicacionInventario, and for rows with IDUsoUbicacion 1 it passes 2
    ''' to _ModificaUbicacion when Conjuntos reaches Capacidad, else 1; for example, capacity 4 with
    ''' 4 conjuntos gives 2, and with 3 gives 1.
    ''' </summary>
    Private Sub _DatosUbicaciones()
        Dim Ubicacion As New Ubicacion_Class
        Dim rRen As DataRow
        Dim tTabla As DataTable
        Dim dsDatos As DataSet
        Dim iConjuntos As Integer
        Dim iReg As Integer = 0

        Ubicacion.Comando = TransaccionDB.cmd
        Ubicacion.IDBodega = IDBodega
        dsDatos = Ubicacion.Selecciona(Ubicacion_Class.OpcionConsulta.RevisaCapacidadInventarioInicial)
        If Not Ubicacion.Err Then
            tTabla = dsDatos.Tables(0)
            ' An empty result is treated as an error, because no location data exists for the
            ' conjuntos of the initial load.
            If tTabla.Rows.Count > 0 Then
                For Each rRen In tTabla.Rows
                    Ubicacion.IDBodega = CInt(tTabla.Rows(iReg).Item("IDBodega"))
                    Ubicacion.IDUbicacion = CLng(tTabla.Rows(iReg).Item("IDUbicacion"))
                    iConjuntos = CInt(tTabla.Rows(iReg).Item("Conjuntos"))
                    Ubicacion.IDUsoUbicacion = CInt(tTabla.Rows(iReg).Item("IDUsoUbicacion"))
                    Ubicacion.Capacidad = CInt(tTabla.Rows(iReg).Item("Capacidad"))
                    _ModificaEstadoUbicacionInventario(Ubicacion.IDUbicacion)
                    If Not Err Then
                        If Ubicacion.IDUsoUbicacion = 1 Then
                            If iConjuntos >= Ubicacion.Capacidad Then
                                _ModificaUbicacion(Ubicacion, 2)
                            Else
                                _ModificaUbicacion(Ubicacion, 1)
                            End If
                        End If
                    End If
                    ' An error from either call ends the loop, leaving the later rows unchanged.
                    If Err Then
                        Exit For
                    End If
                    iReg += 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información de ubicacion para los conjuntos generados en el inventario inicial para el IDBodega " & CStr(Ubicacion.IDBodega)
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not tTabla Is Nothing Then
            tTabla.Dispose()
            tTabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the detail into the passed object and adds dCantidad to its ordered, received and
    ''' customs quantities, setting state 3. For example, a field holding 10 becomes 15 with
    ''' dCantidad 5.
    ''' </summary>
    Private Sub _ModificaDetalleIngreso(ByVal DetalleIngreso As DetalleIngreso_Class, ByVal dCantidad As Double)
        DetalleIngreso.Comando = TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = CInt(_IDDetalleIngreso)
        DetalleIngreso.SeleccionaProceso()
        If Not DetalleIngreso.Err Then
            DetalleIngreso.IDEstadoIngreso = 3
            DetalleIngreso.CantidadPedida += dCantidad
            DetalleIngreso.CantidadRecibida += dCantidad
            DetalleIngreso.CantidadAduana += dCantidad
            DetalleIngreso.Modifica()
            If Not DetalleIngreso.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DetalleIngreso.Err
                _ErrorStr = DetalleIngreso.ErrorStr
            End If
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Upserts warehouse stock for one initial-inventory row, keyed by warehouse, company, product,
    ''' quality state and criteria-dependent fields. Container type and packing are used only when
    ''' _CriterioSurtido says SI and are -1 otherwise, so rows without those criteria share one key.
    ''' </summary>
    Private Sub _DatosInventarioBodega(ByVal sIDLote As String, ByVal InventarioInicial As InventarioInicial_Class)
        Dim InventarioBodega As New InventarioBodega_Class
        Dim dReg As Double

        InventarioBodega.Comando = TransaccionDB.cmd
        InventarioBodega.IDBodega = IDBodega
        InventarioBodega.IDCompania = IDCompania
        InventarioBodega.IDProducto = IDProducto
        If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = InventarioInicial.IDTipoContenedor
        Else
            InventarioBodega.IDTipoContenedor = -1
        End If
        InventarioBodega.IDEstadoCalidad = InventarioInicial.IDEstadoCalidad
        ' Both conditions must hold for the generated lot to become part of the key. AplicaLote SI
        ' with any IDTipoLote other than LoteInterno still stores GENERICO.
        If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = sIDLote
        Else
            InventarioBodega.LoteInterno = "GENERICO"
        End If
        If _CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.CajaXConjunto = InventarioInicial.CajaXConjunto
            InventarioBodega.UnidadXCaja = InventarioInicial.UnidadXCaja
        Else
            InventarioBodega.CajaXConjunto = -1
            InventarioBodega.UnidadXCaja = -1
        End If
        ' A count above zero selects and updates the existing row, and zero inserts a new one,
        ' with the initial-inventory Cantidad as the quantity either way.
        dReg = InventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorLlave)
        If Not InventarioBodega.Err Then
            If dReg > 0 Then
                InventarioBodega.SeleccionaProceso()
                If Not InventarioBodega.Err Then
                    _ModificaInventarioBodega(InventarioBodega, InventarioInicial.Cantidad)
                Else
                    _Err = InventarioBodega.Err
                    _ErrorStr = InventarioBodega.ErrorStr
                End If
            Else
                _AgregaInventarioBodega(InventarioBodega, InventarioInicial.Cantidad)
            End If
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If

        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Creates a conjunto from an initial-inventory row, tied to the current document, detail, unit
    ''' and the given lot at position 0. It is logged through _AgregaTransConjunto only after the
    ''' insert succeeds.
    ''' </summary>
    Private Sub _AgregaConjunto(ByVal InventarioInicial As InventarioInicial_Class, ByVal sIDLote As String)
        Dim Conjunto As New Conjunto_Class

        Conjunto.Comando = TransaccionDB.cmd
        Conjunto.CopiaInventarioInicial(InventarioInicial)
        ' CopiaInventarioInicial can fail on its own, so its error is checked before the remaining
        ' fields are set.
        If Not Conjunto.Err Then
            Conjunto.IDDocumentoIngreso = _IDDocumentoIngreso
            Conjunto.IDDetalleIngreso = CInt(_IDDetalleIngreso)
            Conjunto.IDUnidadMedida = _IDUnidadMedida
            Conjunto.Posicion = 0
            Conjunto.LoteInterno = sIDLote
            Conjunto.Observacion = Observacion
            Conjunto.Nota1 = Nothing
            Conjunto.Nota2 = Nothing
            Conjunto.Agrega()
            If Not Conjunto.Err Then
                _AgregaTransConjunto(Conjunto)
            Else
                _Err = Conjunto.Err
                _ErrorStr = Conjunto.ErrorStr
            End If
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing
    End Sub
#End Region
End Class
