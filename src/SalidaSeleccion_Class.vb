Public Class SalidaSeleccion_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Local copy of the product's picking criterion. The stock-row helpers compare its fields with
    ''' "SI" and "LoteInterno" to decide which key parts are real values and which are generic.
    ''' Because it is a structure held in a field, calling Reinicia or AsignaCriterioSurtido on
    ''' Me._CriterioSurtido changes the field in place.
    ''' </summary>
    Private Structure CriterioSurtido
        Public AplicaTipoContenedor As String
        Public AplicaLote As String
        Public IDTipoLote As String
        Public AplicaArmado As String

        ''' <summary>
        ''' Clears all four flags to Nothing, so a criterion loaded for an earlier product does not
        ''' carry over before the next assignment.
        ''' </summary>
        Public Sub Reinicia()
            Me.AplicaTipoContenedor = Nothing
            Me.AplicaLote = Nothing
            Me.IDTipoLote = Nothing
            Me.AplicaArmado = Nothing
        End Sub

        ''' <summary>
        ''' Copies the four flags from a loaded CriterioSurtido_Class. The caller must have run
        ''' SeleccionaProceso on that object first, or the values copied are whatever it held.
        ''' </summary>
        Public Sub AsignaCriterioSurtido(ByVal CriterioSurtido As CriterioSurtido_Class)
            Me.AplicaTipoContenedor = CriterioSurtido.AplicaTipoContenedor
            Me.AplicaLote = CriterioSurtido.AplicaLote
            Me.IDTipoLote = CriterioSurtido.IDTipoLote
            Me.AplicaArmado = CriterioSurtido.AplicaArmado
        End Sub
    End Structure

    ''' <summary>
    ''' -1 is written as the container type of a stock-row key whenever the criterion does not apply
    ''' container type, so every container of the product maps to the same row.
    ''' </summary>
    Private Enum TipoContenedor As Integer
        Generico = -1
    End Enum

    ''' <summary>
    ''' Both members are -1 and are used together as the generic units-per-box and
    ''' boxes-per-container values of a stock-row key when the criterion does not apply armado.
    ''' </summary>
    Private Enum Armado As Integer
        UnidadXCajaGenerico = -1
        CajaXConjuntoGenerico = -1
    End Enum

    ''' <summary>
    ''' Transaction type codes written to TransConjunto. 53 is logged on the source container before
    ''' a split, and 56 is logged for each container that ends up selected, whether it was moved
    ''' whole or created by the split.
    ''' </summary>
    Private Enum TipoTransaccion As Integer
        DivisionDeConjunto = 53
        SeleccionConjuntoParaSurtido = 56
    End Enum

    ''' <summary>
    ''' Created once in New and reloaded by _DatosConjunto for each container row. Helpers read it
    ''' as the source container until _ModificaConjunto overwrites its location, state and lot.
    ''' </summary>
    Private _Conjunto As Conjunto_Class 'Contiene los datos del conjunto que se esta modificando
    ''' <summary>
    ''' Filled by _DatosCriterioSurtido just before a _SumaInventarioBodega call, which reads it to
    ''' build the destination key.
    ''' </summary>
    Private _CriterioSurtido As CriterioSurtido 'Contiene los datos del Criterio de Surtido para el producto
    ''' <summary>
    ''' Optional container id. When not empty, _ConsultaConjunto limits its query to that single
    ''' container.
    ''' </summary>
    Private _IDConjunto As String
    ''' <summary>
    ''' "SI" makes _SeleccionProducto open its own transaction. "NO" means the caller supplies one
    ''' in TransaccionDB.
    ''' </summary>
    Private _InicioTransaccion As String
    ''' <summary>
    ''' "SI" makes _SeleccionProducto commit or roll back at the end. Any other value leaves the
    ''' transaction open unless an error forces a rollback.
    ''' </summary>
    Private _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction object. The code calls its commit, rollback, Err, ErrorStr and cmd
    ''' members at run time, and cmd is handed to every entity through Comando so all reads and
    ''' writes share one transaction.
    ''' </summary>
    Private _TransaccionDB As Object
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    ''' <summary>
    ''' Quantity still to select. _ConsultaConjunto lowers it by each container's share, and the
    ''' loop stops once it reaches zero.
    ''' </summary>
    Private _Cantidad As Double
    ''' <summary>
    ''' Quantity taken from the container being handled, the smaller of its quantity and the
    ''' remaining _Cantidad. Every transaction, stock change and new container for that container
    ''' uses this value.
    ''' </summary>
    Private _CantidadDescuento As Double
    Private _IDUsuario As String
    Private _IDEquipo As Integer
    Private _IDRol As Integer
    Private _IDTipoSalida As Integer
    Private _IDLote As String
    Private _IDTipoLote As String
    ''' <summary>
    ''' Lot given to the selected stock. It is generated by _AgregaLote only while it is empty, so
    ''' every container handled afterwards by this instance gets the same lot.
    ''' </summary>
    Private _Lote As String
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Integer
    Private _IDTipoContenedor As Integer
    ''' <summary>
    ''' Destination location, read from the first equipment-location row in _DatosEquipoUbicacion.
    ''' </summary>
    Private _IDUbicacionDestino As Long
    ''' <summary>
    ''' Quality state that source stock must have, taken from the picking configuration. It filters
    ''' both the availability check and the container query.
    ''' </summary>
    Private _IDEstadoCalidad As String

    Private Property InicioTransaccion() As String
        Get
            Return Me._InicioTransaccion
        End Get
        Set(ByVal value As String)
            Me._InicioTransaccion = value
        End Set
    End Property

    Private Property FinTransaccion() As String
        Get
            Return Me._FinTransaccion
        End Get
        Set(ByVal value As String)
            Me._FinTransaccion = value
        End Set
    End Property

    Private Property TransaccionDB() As Object
        Get
            Return Me._TransaccionDB
        End Get
        Set(ByVal value As Object)
            Me._TransaccionDB = value
        End Set
    End Property

    ''' <summary>
    ''' Rolls back and replaces _Err and _ErrorStr only when the rollback itself fails. Otherwise
    ''' the error that caused the rollback is still what the caller sees.
    ''' </summary>
    Private Sub _Rollback()
        Me.TransaccionDB.rollback()
        If Me.TransaccionDB.Err = True Then
            Me._Err = Me.TransaccionDB.Err
            Me._ErrorStr = Me.TransaccionDB.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Ends the transaction. With no error it commits; if the commit fails, the commit error is
    ''' recorded and a rollback is attempted, and a failing rollback overwrites that message. With
    ''' an error already set, it only rolls back.
    ''' </summary>
    Private Sub _Procesa()
        If Not Me._Err Then
            Me.TransaccionDB.commit()
            If Me.TransaccionDB.Err = False Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = Me.TransaccionDB.Err
                Me._ErrorStr = Me.TransaccionDB.ErrorStr
                Me.TransaccionDB.rollback()
                If Me.TransaccionDB.Err = True Then
                    Me._Err = Me.TransaccionDB.Err
                    Me._ErrorStr = Me.TransaccionDB.ErrorStr
                End If
            End If
        Else
            Me.TransaccionDB.rollback()
            If Me.TransaccionDB.Err = True Then
                Me._Err = Me.TransaccionDB.Err
                Me._ErrorStr = Me.TransaccionDB.ErrorStr
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the whole container's quantity to the destination stock row. The row is keyed from
    ''' _Conjunto plus the given quality state and the lot in _Lote, because _Conjunto still
    ''' carries the source state and lot at this point. A row is created with Asignado 0 when
    ''' none matches the key.
    ''' </summary>
    Private Sub _SumaInventarioBodega(ByVal sIDEstadoCalidad As String)
        Dim InventarioBodega As InventarioBodega_Class
        Dim lCuentaRegistros As Double

        InventarioBodega = New InventarioBodega_Class()
        InventarioBodega.Comando = Me._Conjunto.Comando
        InventarioBodega.IDBodega = Me._Conjunto.IDBodega
        InventarioBodega.IDCompania = Me._Conjunto.IDCompania
        InventarioBodega.IDProducto = Me._Conjunto.IDProducto

        ' These key parts must be built the same way as in _RestaInventarioBodega, so that a
        ' product's stock leaves and arrives on matching kinds of row.
        If Me._CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = Me._Conjunto.IDTipoContenedor
        Else
            InventarioBodega.IDTipoContenedor = TipoContenedor.Generico
        End If

        InventarioBodega.IDEstadoCalidad = sIDEstadoCalidad

        ' The lot is part of the key only when the criterion applies lots of type LoteInterno.
        ' Otherwise every lot shares the "GENERICO" row.
        If Me._CriterioSurtido.AplicaLote = "SI" And Me._CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = Me._Lote
        Else
            InventarioBodega.LoteInterno = "GENERICO"
        End If

        If Me._CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.CajaXConjunto = Me._Conjunto.CajaXConjunto
            InventarioBodega.UnidadXCaja = Me._Conjunto.UnidadXCaja
        Else
            InventarioBodega.CajaXConjunto = Armado.CajaXConjuntoGenerico
            InventarioBodega.UnidadXCaja = Armado.UnidadXCajaGenerico
        End If

        ' Counts rows with exactly this key. A positive count means the row exists and is updated;
        ' zero means a new row is inserted.
        lCuentaRegistros = InventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorLlave)
        If Not InventarioBodega.Err Then
            If lCuentaRegistros > 0 Then
                ' Loads the existing row before adding to it. _ModificaInventarioBodega passes the
                ' quantity to add, and _RestaInventarioBodega uses the same call with a negative
                ' amount.
                InventarioBodega.SeleccionaProceso()
                If Not InventarioBodega.Err Then
                    Me._ModificaInventarioBodega(InventarioBodega, Me._Conjunto.Cantidad)
                Else
                    Me._Err = InventarioBodega.Err
                    Me._ErrorStr = InventarioBodega.ErrorStr
                End If
            Else
                Me._AgregaInventarioBodega(InventarioBodega, Me._Conjunto.Cantidad)
            End If
        Else
            Me._Err = InventarioBodega.Err
            Me._ErrorStr = InventarioBodega.ErrorStr
        End If

        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Moves the source container whole: destination location, state "S" and the selected lot. It
    ''' must run after _RestaInventarioBodega and _SumaInventarioBodega, because both still read the
    ''' source state and lot from _Conjunto.
    ''' </summary>
    Private Sub _ModificaConjunto()
        Me._Conjunto.IDUbicacion = Me._IDUbicacionDestino
        Me._Conjunto.IDEstadoCalidad = "S"
        Me._Conjunto.LoteInterno = Me._Lote
        Me._Conjunto.Modifica()
        If Not Me._Conjunto.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = Me._Conjunto.Err
            Me._ErrorStr = Me._Conjunto.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Logs a container transaction copied from _Conjunto with an explicit quantity. Document and
    ''' detail references are left empty or zero because the selection is not tied to an exit
    ''' document. The command comes from _Conjunto, so the row is written inside the same
    ''' transaction.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double)
        Dim TransConjunto As TransConjunto_Class

        TransConjunto = New TransConjunto_Class()
        TransConjunto.Comando = Me._Conjunto.Comando
        TransConjunto.CopiaConjunto(Me._Conjunto)
        TransConjunto.FechaHora = DateTime.Now
        TransConjunto.IDUsuario = Me._IDUsuario
        TransConjunto.IDTipoTransaccion = iIDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = 0
        TransConjunto.IDSubdetalleSalida = 0
        TransConjunto.IDRol = Me._IDRol
        TransConjunto.IDEquipo = Me._IDEquipo
        TransConjunto.Cantidad = dCantidad
        TransConjunto.Agrega()
        If Not TransConjunto.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = TransConjunto.Err
            Me._ErrorStr = TransConjunto.ErrorStr
        End If

        TransConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Creates a lot for the product, with the next id from the lot sequence of the container's
    ''' warehouse and company. The lot copies its manufacturer and supplier lots and its reanalysis
    ''' and expiry dates from _Conjunto, and its entry date is today. It returns the new id, or
    ''' Nothing with _Err set when the sequence or the insert fails.
    ''' </summary>
    Private Function _AgregaLote() As String
        Dim Lote As Lote_Class
        Dim Secuencia As Secuencia_Class

        Secuencia = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaLote)
        Lote = New Lote_Class()

        Secuencia.IDBodega = Me._Conjunto.IDBodega
        Secuencia.IDCompania = Me._Conjunto.IDCompania
        Lote.IDLote = Secuencia.GeneraSecuencia()
        If Not Secuencia.Err Then
            Lote.Comando = Me._Conjunto.Comando
            Lote.IDBodega = Me._Conjunto.IDBodega
            Lote.IDCompania = Me._Conjunto.IDCompania
            Lote.IDProducto = Me._Conjunto.IDProducto
            Lote.LoteFabricante = Me._Conjunto.LoteFabricante
            Lote.LoteProveedor = Me._Conjunto.LoteProveedor
            Lote.FechaReanalisis = Me._Conjunto.FechaReanalisis
            Lote.FechaCaducidad = Me._Conjunto.FechaCaducidad
            Lote.FechaIngreso = Date.Today
            Lote.Agrega()
            If Not Lote.Err Then
                _AgregaLote = Lote.IDLote
            Else
                Me._Err = Lote.Err
                Me._ErrorStr = Lote.ErrorStr
            End If
        Else
            Me._Err = Secuencia.Err
            Me._ErrorStr = Secuencia.ErrorStr
        End If

        Secuencia = Nothing
        Lote = Nothing

        Return _AgregaLote
    End Function

    ''' <summary>
    ''' Path for a container taken whole, where _CantidadDescuento equals the container quantity. In
    ''' order: make sure a lot exists, log type 56, load the criterion, subtract from the source
    ''' stock rows, add the container quantity to the destination row keyed with state "S", then
    ''' move the container.
    ''' </summary>
    Private Sub _ControlaModificaConjunto()
        Dim sIDEstadoCalidad As String

        sIDEstadoCalidad = "S"

        ' Comparing a string with Nothing is also true for an empty string, so a blank lot
        ' triggers generation too.
        If Me._Lote = Nothing Then
            Me._Lote = Me._AgregaLote()
        Else
            Me._Lote = Me._Lote
        End If

        ' A failure in _AgregaLote leaves _Err set, which skips every later step for this
        ' container.
        If Not Me._Err Then
            Me._AgregaTransConjunto(TipoTransaccion.SeleccionConjuntoParaSurtido, Me._CantidadDescuento)
            If Not Me.Err Then
                Me._DatosCriterioSurtido(Me._Conjunto.IDCompania, Me._Conjunto.IDProducto)
                If Not Me.Err Then
                    Me._RestaInventarioBodega()
                    If Not Me._Err Then
                        Me._SumaInventarioBodega(sIDEstadoCalidad)
                        If Not Me._Err Then
                            Me._ModificaConjunto()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts a destination stock row with its inventory set to the added quantity and nothing
    ''' assigned. The key fields must already be set by the caller.
    ''' </summary>
    Private Sub _AgregaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class, ByVal dCantidad As Double)
        InventarioBodega.Asignado = 0
        InventarioBodega.Inventario = dCantidad
        InventarioBodega.Agrega()
        If Not InventarioBodega.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = InventarioBodega.Err
            Me._ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Writes dCantidad as the inventory change for a row whose key and data the caller has already
    ''' loaded.
    ''' </summary>
    Private Sub _ModificaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class, ByVal dCantidad As Double)
        InventarioBodega.Inventario = dCantidad
        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
        If Not InventarioBodega.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = InventarioBodega.Err
            Me._ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Destination overload for the split path. The key comes from the new container itself, which
    ''' already holds state "S" and the selected lot, and its Cantidad, equal to _CantidadDescuento,
    ''' is what gets added.
    ''' </summary>
    Private Sub _SumaInventarioBodega(ByVal Conjunto As Conjunto_Class)
        Dim InventarioBodega As InventarioBodega_Class
        Dim lCuentaRegistros As Double

        InventarioBodega = New InventarioBodega_Class()
        InventarioBodega.Comando = Conjunto.Comando
        InventarioBodega.IDBodega = Conjunto.IDBodega
        InventarioBodega.IDCompania = Conjunto.IDCompania
        InventarioBodega.IDProducto = Conjunto.IDProducto

        If Me._CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = Conjunto.IDTipoContenedor
        Else
            InventarioBodega.IDTipoContenedor = TipoContenedor.Generico
        End If

        InventarioBodega.IDEstadoCalidad = Conjunto.IDEstadoCalidad

        If Me._CriterioSurtido.AplicaLote = "SI" And Me._CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = Conjunto.LoteInterno
        Else
            InventarioBodega.LoteInterno = "GENERICO"
        End If

        If Me._CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.CajaXConjunto = Conjunto.CajaXConjunto
            InventarioBodega.UnidadXCaja = Conjunto.UnidadXCaja
        Else
            InventarioBodega.CajaXConjunto = Armado.CajaXConjuntoGenerico
            InventarioBodega.UnidadXCaja = Armado.UnidadXCajaGenerico
        End If

        lCuentaRegistros = InventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorLlave)
        If Not InventarioBodega.Err Then
            If lCuentaRegistros > 0 Then
                InventarioBodega.SeleccionaProceso()
                If Not InventarioBodega.Err Then
                    Me._ModificaInventarioBodega(InventarioBodega, Conjunto.Cantidad)
                Else
                    Me._Err = InventarioBodega.Err
                    Me._ErrorStr = InventarioBodega.ErrorStr
                End If
            Else
                Me._AgregaInventarioBodega(InventarioBodega, Conjunto.Cantidad)
            End If
        Else
            Me._Err = InventarioBodega.Err
            Me._ErrorStr = InventarioBodega.ErrorStr
        End If

        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Subtracts _CantidadDescuento from the source stock rows. It reloads the criterion on its own
    ''' and builds the key from _Conjunto's current, still unchanged, values. It then consumes the
    ''' available amount (Inventario minus Asignado) of each returned row in order. Example: needing
    ''' 10 with rows showing 4 and 8 available takes 4, leaving 6, then 6 from the second row,
    ''' leaving 0.
    ''' </summary>
    Private Sub _RestaInventarioBodega()
        Dim InventarioBodega As InventarioBodega_Class
        Dim CriterioSurtido As CriterioSurtido_Class
        Dim InventarioBodegaDS As DataSet
        Dim InventarioBodegaDT As DataTable
        Dim InventarioBodegaDR As DataRow
        Dim iCont As Integer
        Dim iTot As Integer
        Dim dCantidadBodega As Double
        Dim dCantidad As Double

        dCantidad = Me._CantidadDescuento

        InventarioBodega = New InventarioBodega_Class()
        CriterioSurtido = New CriterioSurtido_Class()
        CriterioSurtido.IDCompania = Me._Conjunto.IDCompania
        CriterioSurtido.IDProducto = Me._Conjunto.IDProducto
        CriterioSurtido.SeleccionaProceso()
        If Not CriterioSurtido.Err Then
            InventarioBodega.Comando = Me._Conjunto.Comando
            InventarioBodega.IDBodega = Me._Conjunto.IDBodega
            InventarioBodega.IDCompania = Me._Conjunto.IDCompania
            InventarioBodega.IDProducto = Me._Conjunto.IDProducto
            InventarioBodega.IDEstadoCalidad = Me._Conjunto.IDEstadoCalidad
            If CriterioSurtido.AplicaTipoContenedor = "SI" Then
                InventarioBodega.IDTipoContenedor = Me._Conjunto.IDTipoContenedor
            Else
                InventarioBodega.IDTipoContenedor = TipoContenedor.Generico
            End If
            If CriterioSurtido.AplicaLote = "SI" And CriterioSurtido.IDTipoLote = "LoteInterno" Then
                InventarioBodega.LoteInterno = Me._Conjunto.LoteInterno
            Else
                InventarioBodega.LoteInterno = "GENERICO"
            End If
            If CriterioSurtido.AplicaArmado = "SI" Then
                InventarioBodega.UnidadXCaja = Me._Conjunto.UnidadXCaja
                InventarioBodega.CajaXConjunto = Me._Conjunto.CajaXConjunto
            Else
                InventarioBodega.UnidadXCaja = Armado.UnidadXCajaGenerico
                InventarioBodega.CajaXConjunto = Armado.CajaXConjuntoGenerico
            End If
            ' The query returns rows with available inventory for the key, so one key with generic
            ' parts can match several concrete rows.
            InventarioBodegaDS = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.InventarioDisponible)

            If Not InventarioBodega.Err Then
                InventarioBodegaDT = InventarioBodegaDS.Tables(0)
                ' If the rows run out before dCantidad reaches zero, an error is set after the
                ' loop.
                If InventarioBodegaDT.Rows.Count > 0 Then
                    iTot = InventarioBodegaDT.Rows.Count
                    iCont = 0
                    Do While dCantidad > 0 And iCont < iTot And Not Me.Err
                        InventarioBodegaDR = InventarioBodegaDT.Rows(iCont)
                        ' Takes the smaller of what is still needed and what this row has free.
                        If dCantidad > (InventarioBodegaDR("Inventario") - InventarioBodegaDR("Asignado")) Then
                            dCantidadBodega = CDbl(InventarioBodegaDR("Inventario") - InventarioBodegaDR("Asignado"))
                        Else
                            dCantidadBodega = dCantidad
                        End If
                        ' The key is copied from the returned row before each update, so the
                        ' modification hits that exact row and not the generic key built above.
                        InventarioBodega.IDBodega = CInt(InventarioBodegaDR("IDBodega"))
                        InventarioBodega.IDCompania = CInt(InventarioBodegaDR("IDCompania"))
                        InventarioBodega.IDProducto = CStr(InventarioBodegaDR("IDProducto"))
                        InventarioBodega.IDEstadoCalidad = CStr(InventarioBodegaDR("IDEstadoCalidad"))
                        InventarioBodega.IDTipoContenedor = CInt(InventarioBodegaDR("IDTipoContenedor"))
                        InventarioBodega.LoteInterno = CStr(InventarioBodegaDR("LoteInterno"))
                        InventarioBodega.UnidadXCaja = CDbl(InventarioBodegaDR("UnidadXCaja"))
                        InventarioBodega.CajaXConjunto = CInt(InventarioBodegaDR("CajaXConjunto"))
                        ' Negated so that the same inventory modification used for additions
                        ' subtracts here.
                        InventarioBodega.Inventario = CDbl(-1.0# * dCantidadBodega)
                        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
                        If InventarioBodega.Err Then
                            Me._Err = InventarioBodega.Err
                            Me._ErrorStr = InventarioBodega.ErrorStr
                        End If
                        dCantidad -= dCantidadBodega
                        iCont += 1
                    Loop
                    ' The shortage message is set only when no earlier error happened, so an
                    ' update failure keeps its own message.
                    If dCantidad > 0 And Not Me._Err Then
                        Me._Err = True
                        Me._ErrorStr = " No hay inventario disponible suficiente en inventario bodega para registrar la salida"
                    End If
                Else
                    Me._Err = True
                    Me._ErrorStr = " No hay registros en inventario bodega para el producto para registrar la salida"
                End If
            Else
                Me._Err = InventarioBodega.Err
                Me._ErrorStr = InventarioBodega.ErrorStr
            End If
        Else
            Me._Err = CriterioSurtido.Err
            Me._ErrorStr = CriterioSurtido.ErrorStr
        End If

        InventarioBodega = Nothing
        CriterioSurtido = Nothing
        If Not InventarioBodegaDS Is Nothing Then
            InventarioBodegaDS.Dispose()
            InventarioBodegaDS = Nothing
        End If
        If Not InventarioBodegaDT Is Nothing Then
            InventarioBodegaDT.Dispose()
            InventarioBodegaDT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the criterion for the given company and product into the _CriterioSurtido structure.
    ''' On failure the structure keeps its previous contents and _Err is set.
    ''' </summary>
    Private Sub _DatosCriterioSurtido(ByVal _IDCompania As Long, ByVal _IDProducto As String)
        Dim CriterioSurtido As CriterioSurtido_Class

        CriterioSurtido = New CriterioSurtido_Class()
        CriterioSurtido.IDCompania = _IDCompania
        CriterioSurtido.IDProducto = _IDProducto
        CriterioSurtido.SeleccionaProceso()
        If Not CriterioSurtido.Err Then
            Me._CriterioSurtido.Reinicia()
            Me._CriterioSurtido.AsignaCriterioSurtido(CriterioSurtido)
        Else
            Me._Err = CriterioSurtido.Err
            Me._ErrorStr = CriterioSurtido.ErrorStr
        End If

        CriterioSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Adjusts the source container's quantity with the Ajusta modification. _CreaNuevoConjunto
    ''' passes the taken quantity negated.
    ''' </summary>
    Private Sub _ModificaConjunto(ByVal dCantidad As Double)
        Me._Conjunto.Cantidad = dCantidad
        Me._Conjunto.Modifica(Conjunto_Class.TipoModificacion.Ajusta)
        If Not Me._Conjunto.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = Me._Conjunto.Err
            Me._ErrorStr = Me._Conjunto.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Logs a container transaction copied from the given container, such as a newly created one.
    ''' Unlike the other overload it sets no quantity here, so the quantity is whatever
    ''' CopiaConjunto brought over. The command still comes from _Conjunto to stay in the shared
    ''' transaction.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal iIDTipoTransaccion As Integer, ByVal Conjunto As Conjunto_Class)
        Dim TransConjunto As TransConjunto_Class

        TransConjunto = New TransConjunto_Class()
        TransConjunto.Comando = Me._Conjunto.Comando
        TransConjunto.CopiaConjunto(Conjunto)
        TransConjunto.FechaHora = DateTime.Now
        TransConjunto.IDUsuario = Me._IDUsuario
        TransConjunto.IDTipoTransaccion = iIDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = 0
        TransConjunto.IDSubdetalleSalida = 0
        TransConjunto.IDRol = Me._IDRol
        TransConjunto.IDEquipo = Me._IDEquipo
        TransConjunto.Agrega()
        If Not TransConjunto.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = TransConjunto.Err
            Me._ErrorStr = TransConjunto.ErrorStr
        End If

        TransConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Builds the split-off container into the caller's object. It gets a new id from the container
    ''' sequence, used as both container id and contained id. It copies the source, then sets state
    ''' "S", the destination location, the selected lot, quantity _CantidadDescuento and
    ''' ConjuntoOrigen pointing back at the source. After inserting it, it logs type 56.
    ''' </summary>
    Private Sub _AgregaConjunto(ByRef Conjunto As Conjunto_Class)
        Dim Secuencia As Secuencia_Class
        Dim sIDConjunto As String

        Secuencia = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        Secuencia.IDBodega = Me._Conjunto.IDBodega
        Secuencia.IDCompania = Me._Conjunto.IDCompania
        sIDConjunto = Secuencia.GeneraSecuencia()
        If Not Secuencia.Err Then
            ' Same lot rule as the whole-container path: a lot is created only while _Lote is
            ' empty.
            If Me._Lote = Nothing Then
                Me._Lote = Me._AgregaLote()
            Else
                Me._Lote = Me._Lote
            End If

            If Not Me._Err Then
                Conjunto.Comando = Me._Conjunto.Comando
                Conjunto.Copia(Me._Conjunto)
                Conjunto.IDConjunto = sIDConjunto
                Conjunto.IDContenedor = sIDConjunto
                Conjunto.IDEstadoCalidad = "S"
                Conjunto.IDUbicacion = Me._IDUbicacionDestino
                Conjunto.LoteInterno = Me._Lote
                Conjunto.Cantidad = Me._CantidadDescuento
                Conjunto.ConjuntoOrigen = Me._Conjunto.IDConjunto
                Conjunto.Observacion = "Conjunto creado por seleccion de producto"
                Conjunto.Agrega()
                If Not Conjunto.Err Then
                    If Not Me._Err Then
                        Me._AgregaTransConjunto(TipoTransaccion.SeleccionConjuntoParaSurtido, Conjunto)
                    End If
                Else
                    Me._Err = Conjunto.Err
                    Me._ErrorStr = Conjunto.ErrorStr
                End If
            End If
        Else
            Me._Err = Secuencia.Err
            Me._ErrorStr = Secuencia.ErrorStr
        End If

        Secuencia = Nothing
    End Sub

    ''' <summary>
    ''' Path for a container taken only in part. In order: log type 53 on the untouched source,
    ''' create the new container, load the criterion for it, subtract from the source stock rows
    ''' (still keyed by the source), add to the row keyed by the new container, and finally reduce
    ''' the source container.
    ''' </summary>
    Private Sub _CreaNuevoConjunto()
        Dim Conjunto As Conjunto_Class
        Dim dCantidad As Double

        Conjunto = New Conjunto_Class()

        Me._AgregaTransConjunto(TipoTransaccion.DivisionDeConjunto, Me._CantidadDescuento)
        If Not Me.Err Then
            Me._AgregaConjunto(Conjunto)
            If Not Me.Err Then
                Me._DatosCriterioSurtido(Conjunto.IDCompania, Conjunto.IDProducto)
                If Not Me.Err Then
                    Me._RestaInventarioBodega()
                    If Not Me._Err Then
                        Me._SumaInventarioBodega(Conjunto)
                        If Not Me._Err Then
                            ' Example: a container holding 30 when 12 are still needed gives
                            ' _CantidadDescuento 12 and an adjustment of -12.
                            dCantidad = -1.0# * Me._CantidadDescuento
                            Me._ModificaConjunto(dCantidad)
                        End If
                    End If
                End If
            End If
        End If

        Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Loads the container by key into _Conjunto using the transaction's command. Every later
    ''' helper copies that command, so the whole selection runs on one connection and transaction.
    ''' </summary>
    Private Sub _DatosConjunto(ByVal sIDConjunto As String)
        Me._Conjunto.Comando = Me.TransaccionDB.cmd
        Me._Conjunto.IDConjunto = sIDConjunto
        Me._Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not Me._Conjunto.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = Me._Conjunto.Err
            Me._ErrorStr = Me._Conjunto.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Queries the containers available for picking that match the warehouse, location, company,
    ''' product and configured quality state, and takes stock from each row in turn until _Cantidad
    ''' is used up. Example: needing 50 with containers of 20 and 40, the first gives 20 and is
    ''' moved whole, leaving 30; the second gives 30 and is split, leaving 0.
    ''' </summary>
    Private Sub _ConsultaConjunto()
        Dim Conjunto As Conjunto_Class
        Dim ConjuntoDS As DataSet
        Dim ConjuntoDT As DataTable
        Dim iTotRegistros As Integer
        Dim iCont As Integer
        Dim sIDConjunto As String
        Dim dCantidadConjunto As Double

        iCont = 0
        Conjunto = New Conjunto_Class()
        Conjunto.Comando = Me.TransaccionDB.cmd
        Conjunto.IDBodega = CInt(Me._IDBodega)
        Conjunto.IDUbicacion = Me._IDUbicacion
        Conjunto.IDCompania = CInt(Me._IDCompania)
        Conjunto.IDProducto = Me._IDProducto
        Conjunto.IDEstadoCalidad = Me._IDEstadoCalidad
        ' An empty string also counts as no container filter here.
        If Me._IDConjunto <> Nothing Then
            Conjunto.IDConjunto = Me._IDConjunto
        End If

        ConjuntoDS = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaDisponiblesParaSurtir)
        If Not Conjunto.Err Then
            ConjuntoDT = ConjuntoDS.Tables(0)
            If ConjuntoDT.Rows.Count > 0 Then
                iTotRegistros = ConjuntoDT.Rows.Count
                Do While Me._Cantidad > 0 And iCont < iTotRegistros And Not Me.Err
                    sIDConjunto = CStr(ConjuntoDT.Rows(iCont)("IDConjunto"))
                    dCantidadConjunto = CDbl(ConjuntoDT.Rows(iCont)("Cantidad"))
                    Me._DatosConjunto(sIDConjunto)
                    If Not Me.Err Then
                        ' The share taken is the smaller of the container quantity and what
                        ' remains. Equality then selects the whole-container path; anything less
                        ' means a split.
                        If dCantidadConjunto < Me._Cantidad Then
                            Me._CantidadDescuento = dCantidadConjunto
                        Else
                            Me._CantidadDescuento = Me._Cantidad
                        End If
                        ' The decision uses the quantity from the query row, not the one loaded
                        ' into _Conjunto by _DatosConjunto.
                        If dCantidadConjunto = Me._CantidadDescuento Then
                            Call Me._ControlaModificaConjunto()
                        Else
                            Call Me._CreaNuevoConjunto()
                        End If
                    End If
                    Me._Cantidad -= Me._CantidadDescuento
                    iCont += 1
                Loop
            Else
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad Conjunto para el IDBodega, IDUbicacion, IDCompania, IDProducto " + Conjunto.IDBodega.ToString() + "," + Conjunto.IDUbicacion.ToString() + "," + Conjunto.IDCompania.ToString() + "," + Conjunto.IDProducto
            End If
        Else
            Me._Err = Conjunto.Err
            Me._ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing
        If Not ConjuntoDS Is Nothing Then
            ConjuntoDS.Dispose()
            ConjuntoDS = Nothing
        End If
        If Not ConjuntoDT Is Nothing Then
            ConjuntoDT.Dispose()
            ConjuntoDT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Finds the location assigned to the requesting equipment in the warehouse. The first row's
    ''' IDUbicacion becomes the destination; no row is an error.
    ''' </summary>
    Private Sub _DatosEquipoUbicacion()
        Dim EquipoUbicacion As EquipoUbicacion_Class
        Dim EquipoUbicacionDS As DataSet

        EquipoUbicacion = New EquipoUbicacion_Class()
        EquipoUbicacion.IDBodega = CInt(Me._IDBodega)
        EquipoUbicacion.IDEquipo = Me._IDEquipo
        EquipoUbicacionDS = EquipoUbicacion.SeleccionaBuscaGeneral()
        If Not EquipoUbicacion.Err Then
            If EquipoUbicacionDS.Tables(0).Rows.Count > 0 Then
                Me._Err = False
                Me._ErrorStr = Nothing
                Me._IDUbicacionDestino = CLng(EquipoUbicacionDS.Tables("EquipoUbicacion").Rows(0)("IDUbicacion"))
            Else
                Me._Err = True
                Me._ErrorStr = "Falta ubicacion en la bodega " + Me._IDBodega.ToString + ", equipo " + Me._IDEquipo.ToString
            End If
        Else
            Me._Err = EquipoUbicacion.Err
            Me._ErrorStr = EquipoUbicacion.ErrorStr
        End If

        If Not EquipoUbicacionDS Is Nothing Then
            EquipoUbicacionDS.Dispose()
            EquipoUbicacionDS = Nothing
        End If
        EquipoUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Pre-check that some stock in the configured quality state is free for the product. It tests
    ''' only for a positive amount, not whether the amount covers the requested quantity; shortfalls
    ''' show up later in _RestaInventarioBodega.
    ''' </summary>
    Private Sub _ConsultaInventarioBodega()
        Dim InventarioBodega As InventarioBodega_Class
        Dim dCantidadDisponible As Double

        InventarioBodega = New InventarioBodega_Class()
        InventarioBodega.IDBodega = CInt(Me._IDBodega)
        InventarioBodega.IDCompania = CInt(Me._IDCompania)
        InventarioBodega.IDProducto = Me._IDProducto
        InventarioBodega.IDEstadoCalidad = Me._IDEstadoCalidad
        dCantidadDisponible = InventarioBodega.DisponibleGeneral()
        If Not InventarioBodega.Err Then
            If dCantidadDisponible > 0 Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = True
                Me._ErrorStr = "No existe inventario disponible o el producto ya se encuentra asignado"
            End If
        Else
            Me._Err = InventarioBodega.Err
            Me._ErrorStr = InventarioBodega.ErrorStr
        End If

        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Loads the picking configuration for the warehouse, company and exit type. Its quality state
    ''' becomes _IDEstadoCalidad, which the availability check and container query depend on, so
    ''' this must run first.
    ''' </summary>
    Private Sub _ConfiguracionSurtido()
        Dim ConfiguracionSurtido As ConfiguracionSurtido_Class

        ConfiguracionSurtido = New ConfiguracionSurtido_Class()
        ConfiguracionSurtido.IDBodega = Me._IDBodega
        ConfiguracionSurtido.IDCompania = Me._IDCompania
        ConfiguracionSurtido.IDTipoSalida = Me._IDTipoSalida
        ConfiguracionSurtido.SeleccionaProceso()
        If Not ConfiguracionSurtido.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
            Me._IDEstadoCalidad = ConfiguracionSurtido.IDEstadoCalidad
        Else
            Me._Err = ConfiguracionSurtido.Err
            Me._ErrorStr = ConfiguracionSurtido.ErrorStr
        End If

        ConfiguracionSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Full run for the single-call entry point. With InicioTransaccion "SI" it obtains a new
    ''' transaction from TipoTransaccionDB. It then runs configuration, availability, destination
    ''' and container steps, stopping at the first error. Finally it commits or rolls back through
    ''' _Procesa when FinTransaccion is "SI"; otherwise it rolls back only on error.
    ''' </summary>
    Private Sub _SeleccionProducto()
        If Me.InicioTransaccion = "SI" Then
            Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        Me._ConfiguracionSurtido()
        If Not Me.Err Then
            Me._ConsultaInventarioBodega()
            If Not Me.Err Then
                Me._DatosEquipoUbicacion()
                If Not Me.Err Then
                    Me._ConsultaConjunto()
                End If
            End If
        End If

        If Me.FinTransaccion = "SI" Then
            Me._Procesa()
        Else
            If Me._Err Then
                Me._Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Run for the caller-managed entry point. The selection steps run only when FinTransaccion is
    ''' "NO". A call with "SI" only closes the transaction passed in. A value other than "SI" or
    ''' "NO" runs no steps and does not commit.
    ''' </summary>
    Private Sub _SeleccionProducto(ByVal bTransaccionIntermedia As Boolean)
        If Me.InicioTransaccion = "SI" Then
            Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        If Me.FinTransaccion = "NO" Then
            Me._ConfiguracionSurtido()
            If Not Me.Err Then
                Me._ConsultaInventarioBodega()
                If Not Me.Err Then
                    Me._DatosEquipoUbicacion()
                    If Not Me.Err Then
                        Me._ConsultaConjunto()
                    End If
                End If
            End If
        End If

        If Me.FinTransaccion = "SI" Then
            Me._Procesa()
        Else
            If Me._Err Then
                Me._Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the quantity in one self-contained transaction and returns the lot through sIDLote.
    ''' Each failed check overwrites _ErrorStr, so only the last missing argument is reported. With
    ''' any failure nothing runs and sIDLote is left unchanged.
    ''' </summary>
    Public Sub SeleccionProducto(ByVal lIDBodega As Long, _
                                 ByVal lIDUbicacion As Long, _
                                 ByVal lIDCompania As Long, _
                                 ByVal sIDProducto As String, _
                                 ByVal dCantidad As Double, _
                                 ByVal sIDUsuario As String, _
                                 ByVal iIDEquipo As Integer, _
                                 ByVal iIDRol As Integer, _
                                 ByVal iIDTipoSalida As Integer, _
                                 ByRef sIDLote As String, _
                                 Optional ByVal sIDTipoLote As String = Nothing, _
                                 Optional ByVal dUnidadXCaja As Double = 0, _
                                 Optional ByVal iCajaXConjunto As Integer = 0, _
                                 Optional ByVal iIDTipoContenedor As Integer = 0)
        Me._Err = False
        Me._ErrorStr = Nothing

        ' For numeric arguments, comparing with Nothing means comparing with zero, so an id or
        ' quantity of 0 is treated as missing. A negative value passes.
        If lIDBodega = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el lIDBodega"
        End If

        If lIDUbicacion = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el lIDUbicacion"
        End If

        If lIDCompania = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDCompania"
        End If

        If sIDProducto = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDProducto"
        End If

        If dCantidad = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta la Cantidad"
        End If

        If sIDUsuario = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDUsuario"
        End If

        If iIDEquipo = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDEquipo"
        End If

        If iIDRol = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDRol"
        End If

        If iIDTipoSalida = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDTipoSalida"
        End If

        If Not Me._Err Then
            Me._IDBodega = lIDBodega
            Me._IDUbicacion = lIDUbicacion
            Me._IDCompania = lIDCompania
            Me._IDProducto = sIDProducto
            Me._Cantidad = dCantidad
            Me._IDUsuario = sIDUsuario
            Me._IDEquipo = iIDEquipo
            Me._IDRol = iIDRol
            Me._IDTipoSalida = iIDTipoSalida
            Me._IDTipoLote = sIDTipoLote
            Me._UnidadXCaja = dUnidadXCaja
            Me._CajaXConjunto = iCajaXConjunto
            Me._IDTipoContenedor = iIDTipoContenedor
            ' Both flags "SI" make this call open, work in and close its own transaction.
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Me._SeleccionProducto()
            ' Returns the lot generated or reused during the run.
            sIDLote = Me._Lote
        End If
    End Sub

    ''' <summary>
    ''' Lets the caller control the transaction across several calls. For example, a call with start
    ''' "SI" and finish "NO" opens a transaction, does the selection and hands it back in
    ''' oTransaccionDB. A later call with start "NO" and finish "SI" passes it back in to be
    ''' committed or rolled back.
    ''' </summary>
    Public Sub SeleccionProducto(ByVal lIDBodega As Long, _
                                 ByVal lIDUbicacion As Long, _
                                 ByVal lIDCompania As Long, _
                                 ByVal sIDProducto As String, _
                                 ByVal dCantidad As Double, _
                                 ByVal sIDUsuario As String, _
                                 ByVal iIDEquipo As Integer, _
                                 ByVal iIDRol As Integer, _
                                 ByVal iIDTipoSalida As Integer, _
                                 ByVal sInicioTransaccion As String, _
                                 ByVal sFinTransaccion As String, _
                                 ByRef sIDLote As String, _
                                 ByRef oTransaccionDB As Object, _
                                 Optional ByVal sIDTipoLote As String = Nothing, _
                                 Optional ByVal dUnidadXCaja As Double = 0, _
                                 Optional ByVal iCajaXConjunto As Integer = 0, _
                                 Optional ByVal iIDTipoContenedor As Integer = 0, _
                                 Optional ByVal iIDConjunto As String = Nothing)
        Me._Err = False
        Me._ErrorStr = Nothing

        If lIDBodega = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el lIDBodega"
        End If

        If lIDUbicacion = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el lIDUbicacion"
        End If

        If lIDCompania = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDCompania"
        End If

        If sIDProducto = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDProducto"
        End If

        If dCantidad = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta la Cantidad"
        End If

        If sIDUsuario = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDUsuario"
        End If

        If iIDEquipo = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDEquipo"
        End If

        If iIDRol = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDRol"
        End If

        If iIDTipoSalida = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDTipoSalida"
        End If

        If sInicioTransaccion = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If sFinTransaccion = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el valor de FinTransaccion"
        End If

        ' When the caller says it is not starting a transaction, one must be supplied. The check
        ' is late-bound because the parameter is typed Object.
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString() = Nothing Then
                Me._Err = True
                Me._ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If

        If Not Me._Err Then
            Me._IDBodega = lIDBodega
            Me._IDUbicacion = lIDUbicacion
            Me._IDCompania = lIDCompania
            Me._IDProducto = sIDProducto
            Me._Cantidad = dCantidad
            Me._IDUsuario = sIDUsuario
            Me._IDEquipo = iIDEquipo
            Me._IDRol = iIDRol
            Me._IDTipoSalida = iIDTipoSalida
            Me._IDTipoLote = sIDTipoLote
            Me._UnidadXCaja = dUnidadXCaja
            Me._CajaXConjunto = iCajaXConjunto
            Me._IDTipoContenedor = iIDTipoContenedor
            ' When given, limits the container query to this one container.
            Me._IDConjunto = iIDConjunto
            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            Me._SeleccionProducto(True)
            ' Hands the transaction back so a later call can continue or finish it.
            oTransaccionDB = Me.TransaccionDB
            sIDLote = Me._Lote
        End If
    End Sub

    ''' <summary>
    ''' Creates the container object that is reused and reloaded for each container processed by
    ''' this instance.
    ''' </summary>
    Public Sub New()
        Me._Conjunto = New Conjunto_Class()
    End Sub
End Class
