' Applies the closing adjustments of a cyclic inventory count to the conjuntos of one product at
' one location. Each bulk method fills a Conjunto_Class filter from this object's warehouse,
' location, company and product, along with lots, expiry date or packing as the overload supplies.
' It then selects the matching conjuntos that have no pending movement and walks the rows,
' spending the requested amount one row at a time. Each single adjustment goes through
' Ajuste_Class using the shared TransaccionDB, and the ID of each internal movement document it
' returns is pushed onto _PilaIDMovimientosInterno. Errors are carried in _Err and _ErrorStr, and
' each step runs only while no earlier step has failed.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Math

Imports System.Data.SqlClient

Partial Public Class Inventario_Class
    Inherits LORSANIX.ErrorGenerica_Class

#Region " Metodos Privados "

    ''' <summary>
    ''' Builds a new conjunto from a counted quantity and a caller-given packing. It runs a fixed
    ''' chain: ingreso detail, product data, split into boxes and loose units, container build,
    ''' optional ingreso configuration, creation control, then location data. Each call runs only
    ''' when every earlier one left _Err False, so the first failure stops the chain with its
    ''' message kept in _ErrorStr.
    ''' </summary>
    Private Sub _CreaConjuntoConDatosArmado(ByVal dCantidad As Double, ByVal dtFechaCaducidad As Date, _
                                    ByVal cajasConjunto As Integer, ByVal unidadesCaja As Double)

        Dim iCantidadCajas As Double
        Dim iCantidadUnidadesSuelto As Double
        Dim dContenedores() As Double

        IDTipoTransaccion = TipoTransaccion.CreaConjuntoInventarioCiclico


        Call _AgregaDetalleIngreso()


        If Not _Err Then

            Call _DatosProducto(True)

            If Not _Err Then

                ' These are assigned after _DatosProducto so that _CalculaConjuntos works with the
                ' packing passed by the caller, whatever _DatosProducto left in these fields.
                _CajaXConjunto = cajasConjunto
                _UnidadXCaja = unidadesCaja

                ' iCantidadCajas and iCantidadUnidadesSuelto are not touched in this method
                ' between this call and _ArmaConjuntos, and dContenedores likewise goes straight
                ' from _ArmaConjuntos to _ControlaCreaConjunto.
                Call _CalculaConjuntos(dCantidad, iCantidadCajas, iCantidadUnidadesSuelto)

                If Not _Err Then

                    Call _ArmaConjuntos(iCantidadCajas, iCantidadUnidadesSuelto, dContenedores)

                    If Not _Err Then

                        ' The ingreso configuration is loaded only when the container type is
                        ' still 0 and no quality state is set. Values already present on the
                        ' object are kept as they are and are not overwritten.
                        If IDTipoContenedor = 0 _
                        And IDEstadoCalidad = Nothing Then

                            Call _DatosConfiguracionIngreso()

                        End If

                        If Not _Err Then

                            Call _ControlaCreaConjunto(dContenedores, dtFechaCaducidad)

                            If Not _Err Then

                                Call _DatosUbicacion()

                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empties one conjunto through Ajuste_Class with the zero-adjustment type and the
    ''' cyclic-inventory motive. On success it records the movement document ID and clears the error
    ''' state, and on failure it copies the adjuster's error into this object.
    ''' </summary>
    Private Sub _AjusteACero(ByVal sIDConjunto As String, ByVal dCantidad As Double)
        Dim oAjuste As New Ajuste_Class
        Dim sObservacion As String

        sObservacion = "Ajuste a cero por inventario ciclico"

        ' Both flags on this object are set to "NO" before the adjustment runs, and the call also
        ' receives "NO", "NO" together with the shared TransaccionDB.
        InicioTransaccion = "NO"
        FinTransaccion = "NO"

        oAjuste.AjustaConjunto(sIDConjunto, IDUsuario, _
        MotivoAjuste.AjustePorInventarioCiclico, 1, Ajuste_Class.TipoDeAjuste.AjusteACero, _
        dCantidad, IDRol, sObservacion, "NO", "NO", TransaccionDB)

        ' Each successful adjustment pushes its internal movement document ID onto the stack, so
        ' the stack gathers one entry per adjustment made during the close.
        If Not oAjuste.Err Then
            _PilaIDMovimientosInterno.Push(oAjuste.IDDocumentoMovimientoInterno)
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oAjuste.Err
            _ErrorStr = oAjuste.ErrorStr
        End If
        oAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Zeroes every conjunto that matches this object's warehouse, location, company, product, both
    ''' lots and expiry date and that has no pending movement. Each row's full Cantidad is passed to
    ''' _AjusteACero, and the loop stops at the first failed adjustment.
    ''' </summary>
    Private Sub _AjustaConjuntoCeroCierreInventarioCiclico()

        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0

        ' The conjunto query runs on the same command object as the enclosing transaction, so it
        ' reads data through that transaction.
        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        oConjunto.LoteFabricante = Me.LoteFabricante
        oConjunto.LoteProveedor = Me.LoteProveedor
        oConjunto.FechaCaducidad = Me.FechaCaducidad

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                ' The loop reads each row by iIndice, which moves forward in step with the For
                ' Each. Any change to one of the two must be matched in the other.
                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")

                    Call _AjusteACero(oConjunto.IDConjunto, oConjunto.Cantidad)

                    ' Stops at the first failed adjustment, so _Err and _ErrorStr describe that
                    ' failure. Any adjustments already made stay on the movement stack.
                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next

            Else
                ' When no conjunto matches, the method ends without error and makes no adjustment.
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        ' The DataSet and the table taken from it are both released whatever the outcome,
        ' including a failed query.
        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If

        oConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Same zeroing as the overload without parameters, but CajaXConjunto and UnidadXCaja are added
    ''' to the filter so that only conjuntos with that packing are selected.
    ''' </summary>
    Private Sub _AjustaConjuntoCeroCierreInventarioCiclico(ByVal cajaConjunto As Integer, ByVal unidadesCaja As Double)

        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0

        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        oConjunto.CajaXConjunto = cajaConjunto
        oConjunto.UnidadXCaja = unidadesCaja

        oConjunto.LoteFabricante = Me.LoteFabricante
        oConjunto.LoteProveedor = Me.LoteProveedor
        oConjunto.FechaCaducidad = Me.FechaCaducidad

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")

                    Call _AjusteACero(oConjunto.IDConjunto, oConjunto.Cantidad)

                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next

            Else
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If

        oConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Creates a new conjunto for the quantity that could not be added to existing ones. It first
    ''' adds an ingreso document, then builds the conjunto under that document only if the document
    ''' step left no error.
    ''' </summary>
    Private Sub _CreaConjuntoPorAjusteAMas(ByVal dCantidad As Double, ByVal dtFechaCaducidad As Date)

        Call _AgregaDocumentoIngreso()

        If Not _Err Then

            ' The detail number is fixed at 1 for the document that was just added, before the
            ' conjunto is created under it.
            _IDDetalleIngreso = 1

            Call _CreaConjuntoCierreInventarioCiclico(dCantidad, dtFechaCaducidad)

        End If

    End Sub

    ''' <summary>
    ''' Raises one conjunto by dCantidad through Ajuste_Class using the add-adjustment type. Success
    ''' and failure are handled the same way as in _AjusteACero, including the push onto the
    ''' movement stack.
    ''' </summary>
    Private Sub _AjusteAMas(ByVal sIDConjunto As String, ByVal dCantidad As Double)
        Dim oAjuste As New Ajuste_Class
        Dim sObservacion As String


        sObservacion = "Ajuste a mas por inventario ciclico"

        oAjuste.AjustaConjunto(sIDConjunto, IDUsuario, _
        MotivoAjuste.AjustePorInventarioCiclico, 1, Ajuste_Class.TipoDeAjuste.AjusteAMas, _
        dCantidad, IDRol, sObservacion, "NO", "NO", TransaccionDB)

        If Not oAjuste.Err Then
            _PilaIDMovimientosInterno.Push(oAjuste.IDDocumentoMovimientoInterno)
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oAjuste.Err
            _ErrorStr = oAjuste.ErrorStr
        End If
        oAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Spreads a surplus over existing conjuntos with the given expiry date, filling each one up to
    ''' its capacity before a new conjunto is created. Example: for a surplus of 30, a row with 4
    ''' boxes of 10 and Cantidad 35 has 5 free and gets 5, leaving 25. A row at 40 of 40 is skipped.
    ''' A row of 40 holding 20 gets 20, leaving 5, and after the loop a new conjunto of 5 is
    ''' created.
    ''' </summary>
    Private Sub _AjustaConjuntoAMasCierreInventarioCiclico(ByVal dCantidadAjuste As Double, ByVal dtFechaCaducidad As Date)
        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0
        Dim dCantidadCRD As Double = 0
        Dim dCantidadBapro As Double = 0
        Dim dCantidadAjustaraMas As Double = 0

        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        ' Quality state and both lots are cleared so the query matches on expiry date only,
        ' together with the location and product keys.
        oConjunto.IDEstadoCalidad = Nothing

        oConjunto.LoteFabricante = Nothing
        oConjunto.LoteProveedor = Nothing
        oConjunto.FechaCaducidad = dtFechaCaducidad

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.IDEstadoCalidad = oTablaConjunto.Rows(iIndice).Item("IDEstadoCalidad")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")
                    oConjunto.CajaXConjunto = oTablaConjunto.Rows(iIndice).Item("CajaXConjunto")
                    oConjunto.UnidadXCaja = oTablaConjunto.Rows(iIndice).Item("UnidadXCaja")

                    ' The capacity of a conjunto is its boxes per conjunto times units per box,
                    ' taken from the row itself.
                    dCantidadCRD = oConjunto.CajaXConjunto * oConjunto.UnidadXCaja

                    ' Once the surplus has been spent, the remaining rows are not touched.
                    If dCantidadAjuste <= 0 Then
                        Exit For
                    End If

                    ' The free space is capacity minus current quantity. Only a positive free
                    ' space is filled, and the amount added is the smaller of the free space and
                    ' the surplus still left.
                    dCantidadBapro = dCantidadCRD - oConjunto.Cantidad

                    If dCantidadBapro > 0 Then
                        If dCantidadBapro >= dCantidadAjuste Then
                            dCantidadAjustaraMas = dCantidadAjuste
                        Else
                            dCantidadAjustaraMas = dCantidadBapro
                        End If

                        Call _AjusteAMas(oConjunto.IDConjunto, dCantidadAjustaraMas)

                        dCantidadAjuste = dCantidadAjuste - dCantidadAjustaraMas

                    End If

                    ' The error check runs on every row, but it can only have changed on rows
                    ' where an adjustment was actually made.
                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next


                ' Whatever the existing conjuntos could not absorb becomes a new conjunto, and
                ' only when no adjustment failed.
                If dCantidadAjuste > 0 And Not _Err Then
                    Call _CreaConjuntoPorAjusteAMas(dCantidadAjuste, dtFechaCaducidad)
                End If


            Else
                ' With no matching rows, the method ends here without error, and the surplus is
                ' not turned into a new conjunto.
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same fill-then-create logic as the two-parameter overload, but the query also filters on the
    ''' given packing.
    ''' </summary>
    Private Sub _AjustaConjuntoAMasCierreInventarioCiclico(ByVal dCantidadAjuste As Double, ByVal dtFechaCaducidad As Date, ByVal cajaConjunto As Integer, ByVal unidadCaja As Double)

        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0
        Dim dCantidadCRD As Double = 0
        Dim dCantidadBapro As Double = 0
        Dim dCantidadAjustaraMas As Double = 0


        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        oConjunto.IDEstadoCalidad = Nothing

        oConjunto.LoteFabricante = Nothing
        oConjunto.LoteProveedor = Nothing
        oConjunto.FechaCaducidad = dtFechaCaducidad
        ' These filter values are only used by the query. Inside the loop they are overwritten
        ' with each row's own packing before the capacity is worked out.
        oConjunto.CajaXConjunto = cajaConjunto
        oConjunto.UnidadXCaja = unidadCaja

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.IDEstadoCalidad = oTablaConjunto.Rows(iIndice).Item("IDEstadoCalidad")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")
                    oConjunto.CajaXConjunto = oTablaConjunto.Rows(iIndice).Item("CajaXConjunto")
                    oConjunto.UnidadXCaja = oTablaConjunto.Rows(iIndice).Item("UnidadXCaja")

                    dCantidadCRD = oConjunto.CajaXConjunto * oConjunto.UnidadXCaja

                    If dCantidadAjuste <= 0 Then
                        Exit For
                    End If

                    dCantidadBapro = dCantidadCRD - oConjunto.Cantidad

                    If dCantidadBapro > 0 Then
                        If dCantidadBapro >= dCantidadAjuste Then
                            dCantidadAjustaraMas = dCantidadAjuste
                        Else
                            dCantidadAjustaraMas = dCantidadBapro
                        End If

                        Call _AjusteAMas(oConjunto.IDConjunto, dCantidadAjustaraMas)

                        dCantidadAjuste = dCantidadAjuste - dCantidadAjustaraMas

                    End If

                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next


                If dCantidadAjuste > 0 And Not _Err Then
                    Call _CreaConjuntoPorAjusteAMas(dCantidadAjuste, dtFechaCaducidad)
                End If


            Else
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Same fill-then-create logic, but the query matches the given manufacturer and supplier lots
    ''' together with the expiry date. Any remainder is still created through
    ''' _CreaConjuntoPorAjusteAMas, which receives only the quantity and the date.
    ''' </summary>
    Private Sub _AjustaConjuntoAMasCierreInventarioCiclico(ByVal dCantidadAjuste As Double, ByVal dtFechaCaducidad As Date, _
    ByVal loteFabricante As String, ByVal loteProveedor As String)
        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0
        Dim dCantidadCRD As Double = 0
        Dim dCantidadBapro As Double = 0
        Dim dCantidadAjustaraMas As Double = 0

        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        oConjunto.IDEstadoCalidad = Nothing

        ' The lots come from the parameters, not from this object's LoteFabricante and
        ' LoteProveedor.
        oConjunto.LoteFabricante = loteFabricante
        oConjunto.LoteProveedor = loteProveedor
        oConjunto.FechaCaducidad = dtFechaCaducidad

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.IDEstadoCalidad = oTablaConjunto.Rows(iIndice).Item("IDEstadoCalidad")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")
                    oConjunto.CajaXConjunto = oTablaConjunto.Rows(iIndice).Item("CajaXConjunto")
                    oConjunto.UnidadXCaja = oTablaConjunto.Rows(iIndice).Item("UnidadXCaja")

                    dCantidadCRD = oConjunto.CajaXConjunto * oConjunto.UnidadXCaja

                    If dCantidadAjuste <= 0 Then
                        Exit For
                    End If

                    dCantidadBapro = dCantidadCRD - oConjunto.Cantidad

                    If dCantidadBapro > 0 Then
                        If dCantidadBapro >= dCantidadAjuste Then
                            dCantidadAjustaraMas = dCantidadAjuste
                        Else
                            dCantidadAjustaraMas = dCantidadBapro
                        End If

                        Call _AjusteAMas(oConjunto.IDConjunto, dCantidadAjustaraMas)

                        dCantidadAjuste = dCantidadAjuste - dCantidadAjustaraMas

                    End If

                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next


                If dCantidadAjuste > 0 And Not _Err Then
                    Call _CreaConjuntoPorAjusteAMas(dCantidadAjuste, dtFechaCaducidad)
                End If


            Else
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Combines the packing and lot filters. Selection follows location, product, both lots, expiry
    ''' date and packing, and the filling and remainder handling match the other overloads.
    ''' </summary>
    Private Sub _AjustaConjuntoAMasCierreInventarioCiclico(ByVal dCantidadAjuste As Double, ByVal dtFechaCaducidad As Date, _
    ByVal cajaConjunto As Integer, ByVal unidadCaja As Double, ByVal loteFabricante As String, ByVal loteProveedor As String)
        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0
        Dim dCantidadCRD As Double = 0
        Dim dCantidadBapro As Double = 0
        Dim dCantidadAjustaraMas As Double = 0

        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        oConjunto.IDEstadoCalidad = Nothing

        oConjunto.LoteFabricante = loteFabricante
        oConjunto.LoteProveedor = loteProveedor
        oConjunto.FechaCaducidad = dtFechaCaducidad
        oConjunto.CajaXConjunto = cajaConjunto
        oConjunto.UnidadXCaja = unidadCaja

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.IDEstadoCalidad = oTablaConjunto.Rows(iIndice).Item("IDEstadoCalidad")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")
                    oConjunto.CajaXConjunto = oTablaConjunto.Rows(iIndice).Item("CajaXConjunto")
                    oConjunto.UnidadXCaja = oTablaConjunto.Rows(iIndice).Item("UnidadXCaja")

                    dCantidadCRD = oConjunto.CajaXConjunto * oConjunto.UnidadXCaja

                    If dCantidadAjuste <= 0 Then
                        Exit For
                    End If

                    dCantidadBapro = dCantidadCRD - oConjunto.Cantidad

                    If dCantidadBapro > 0 Then
                        If dCantidadBapro >= dCantidadAjuste Then
                            dCantidadAjustaraMas = dCantidadAjuste
                        Else
                            dCantidadAjustaraMas = dCantidadBapro
                        End If

                        Call _AjusteAMas(oConjunto.IDConjunto, dCantidadAjustaraMas)

                        dCantidadAjuste = dCantidadAjuste - dCantidadAjustaraMas

                    End If

                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next


                If dCantidadAjuste > 0 And Not _Err Then
                    Call _CreaConjuntoPorAjusteAMas(dCantidadAjuste, dtFechaCaducidad)
                End If


            Else
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Lowers one conjunto by dCantidad through Ajuste_Class using the subtract-adjustment type.
    ''' The movement ID and error handling follow the same pattern as _AjusteACero.
    ''' </summary>
    Private Sub _AjusteAMenos(ByVal sIDConjunto As String, ByVal dCantidad As Double)
        Dim oAjuste As New Ajuste_Class
        Dim sObservacion As String

        sObservacion = "Ajuste a menos por inventario ciclico"

        oAjuste.AjustaConjunto(sIDConjunto, IDUsuario, _
        MotivoAjuste.AjustePorInventarioCiclico, 1, Ajuste_Class.TipoDeAjuste.AjusteAMenos, _
        dCantidad, IDRol, sObservacion, "NO", "NO", TransaccionDB)

        If Not oAjuste.Err Then
            _PilaIDMovimientosInterno.Push(oAjuste.IDDocumentoMovimientoInterno)
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oAjuste.Err
            _ErrorStr = oAjuste.ErrorStr
        End If
        oAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Takes a shortage out of existing conjuntos in row order. A row that holds no more than what
    ''' is still owed is zeroed, and otherwise the row is reduced by the rest. Example: with 25 owed
    ''' and rows of 10 and 30, the first row is zeroed, leaving 15, the second is reduced by 15,
    ''' leaving 0, and the next row ends the loop.
    ''' </summary>
    Private Sub _AjustaConjuntoAMenosCierreInventarioCiclico(ByVal dCantidadAjuste As Double)
        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0

        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        ' Quality state, lots and expiry date are all left unset here, so the selection is limited
        ' only by warehouse, location, company and product.
        oConjunto.IDEstadoCalidad = Nothing

        oConjunto.LoteFabricante = Nothing
        oConjunto.LoteProveedor = Nothing
        oConjunto.FechaCaducidad = Nothing

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")

                    If dCantidadAjuste <= 0 Then Exit For

                    ' When the row's quantity is less than or equal to the amount owed, the row is
                    ' zeroed with its whole quantity rather than reduced, and that quantity is
                    ' subtracted from what is still owed.
                    If oConjunto.Cantidad <= dCantidadAjuste Then
                        Call _AjusteACero(oConjunto.IDConjunto, oConjunto.Cantidad)
                        dCantidadAjuste = dCantidadAjuste - oConjunto.Cantidad
                    Else
                        Call _AjusteAMenos(oConjunto.IDConjunto, dCantidadAjuste)
                        ' After a partial subtract the owed amount becomes exactly 0, so the check
                        ' at the top of the loop ends it on the next row.
                        dCantidadAjuste = dCantidadAjuste - dCantidadAjuste
                    End If

                    ' If the rows hold less than the shortage, the loop ends with a positive
                    ' amount still owed, and nothing further is done with it.
                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next

            Else
                ' With no matching rows, no reduction is made and the method ends without error.
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same take-from-rows logic, but the query matches the given lots and this object's
    ''' FechaCaducidad.
    ''' </summary>
    Private Sub _AjustaConjuntoAMenosCierreInventarioCiclico(ByVal dCantidadAjuste As Double, _
    ByVal loteFabricante As String, ByVal loteProveedor As String)
        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0

        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        oConjunto.IDEstadoCalidad = Nothing

        oConjunto.LoteFabricante = loteFabricante
        oConjunto.LoteProveedor = loteProveedor
        ' The expiry date comes from this object, while the lots come from the parameters.
        oConjunto.FechaCaducidad = Me.FechaCaducidad

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")

                    If dCantidadAjuste <= 0 Then Exit For

                    If oConjunto.Cantidad <= dCantidadAjuste Then
                        Call _AjusteACero(oConjunto.IDConjunto, oConjunto.Cantidad)
                        dCantidadAjuste = dCantidadAjuste - oConjunto.Cantidad
                    Else
                        Call _AjusteAMenos(oConjunto.IDConjunto, dCantidadAjuste)
                        dCantidadAjuste = dCantidadAjuste - dCantidadAjuste
                    End If

                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next

            Else
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same take-from-rows logic, but the query leaves the lots unset and matches this object's
    ''' FechaCaducidad and the given packing.
    ''' </summary>
    Private Sub _AjustaConjuntoAMenosCierreInventarioCiclico(ByVal dCantidadAjuste As Double, _
  ByVal cajasConjunto As Integer, ByVal unidadesCaja As Double)
        Dim oTablaConjunto As DataTable
        Dim oConjunto As New Conjunto_Class
        Dim oResultado As DataSet

        Dim iIndice As Integer = 0

        oConjunto.Comando = Me.TransaccionDB.cmd

        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto

        oConjunto.IDEstadoCalidad = Nothing

        oConjunto.LoteFabricante = Nothing
        oConjunto.LoteProveedor = Nothing
        oConjunto.FechaCaducidad = Me.FechaCaducidad
        ' Only the conjuntos with this packing are considered. Unlike the add overloads, the rows
        ' here are read only for their ID and quantity.
        oConjunto.CajaXConjunto = cajasConjunto
        oConjunto.UnidadXCaja = unidadesCaja

        oResultado = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)

        If Not oConjunto.Err Then

            oTablaConjunto = oResultado.Tables(0)

            If oTablaConjunto.Rows.Count > 0 Then

                For Each oRegistro As DataRow In oTablaConjunto.Rows

                    oConjunto.IDConjunto = oTablaConjunto.Rows(iIndice).Item("IDConjunto")
                    oConjunto.Cantidad = oTablaConjunto.Rows(iIndice).Item("Cantidad")

                    If dCantidadAjuste <= 0 Then Exit For

                    If oConjunto.Cantidad <= dCantidadAjuste Then
                        Call _AjusteACero(oConjunto.IDConjunto, oConjunto.Cantidad)
                        dCantidadAjuste = dCantidadAjuste - oConjunto.Cantidad
                    Else
                        Call _AjusteAMenos(oConjunto.IDConjunto, dCantidadAjuste)
                        dCantidadAjuste = dCantidadAjuste - dCantidadAjuste
                    End If

                    If Me.Err Then Exit For

                    iIndice = iIndice + 1

                Next

            Else
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If Not oResultado Is Nothing Then
            oResultado.Dispose()
            oResultado = Nothing
        End If

        If Not oTablaConjunto Is Nothing Then
            oTablaConjunto.Dispose()
            oTablaConjunto = Nothing
        End If
    End Sub

#End Region

End Class
