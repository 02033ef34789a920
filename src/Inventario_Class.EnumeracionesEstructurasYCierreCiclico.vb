' Defines the private enumerations and value structures used by Inventario_Class, plus three
' public entry points that close a cyclic inventory, either for a whole location or for one
' product within a location. Each entry point clears the _Err/_ErrorStr state inherited from
' ErrorGenerica_Class and checks its arguments one by one. Only when every check passes does it
' copy the arguments into class members and call a private worker that reads them. The caller must
' inspect _Err and _ErrorStr afterwards, since nothing is thrown on bad input. Only the location
' overload passes a database transaction in by reference and hands it back after the worker runs.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class Inventario_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Both members share the value -1, so either name can stand for the generic setting in
    ''' comparisons or assignments.
    ''' </summary>
    Private Enum Armado
        UnidadXCajaGenerico = -1
        CajaXConjuntoGenerico = -1
    End Enum

    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum

    Private Enum ClaseMotivoAjuste
        Ajuste = 1
    End Enum

    Private Enum CondicionIngreso
        IngresoTotal = 1
    End Enum

    Private Enum EstadoIngreso
        PorRecibir = 1
        Recibido = 3
    End Enum

    ''' <summary>
    ''' Values are not contiguous: the two counting states are 1 and 2, and the adjustment states
    ''' jump to 10 through 12.
    ''' </summary>
    Private Enum EstadoInventario
        ListaParaPrimerConteo = 1
        ListaParaSegundoConteo = 2
        InventariadaListaParaAjuste = 10
        EnProcesoDeAjuste = 11
        AjusteInventarioTerminado = 12
    End Enum

    Private Enum EstadoUbicacion
        Libre = 1
        Ocupado = 2
    End Enum

    ''' <summary>
    ''' Negative value, like the -1 generic codes in Armado and TipoContenedor, so it lives in a
    ''' different numeric range from the positive codes in the other enumerations.
    ''' </summary>
    Private Enum MotivoAjuste
        AjustePorInventarioCiclico = -2
    End Enum

    Private Enum Procedencia
        CapturadoPorUsuario = 2
    End Enum

    Private Enum TipoContenedor
        Generico = -1
    End Enum

    Private Enum TipoInventario
        Inicial = 1
        Ciclico = 2
    End Enum
    Private Enum TipoTransaccion
        CreaConjuntoInventarioInicial = 16
        CreaConjuntoInventarioCiclico = 17
    End Enum
    Private Enum UsoUbicacion
        AlmacenGeneral = 1
        SurtidoFijo = 2
        Anden = 3
        Presurtido = 4
        AlmacenPatio = 5
        Staging = 6
        Foranea = 7
    End Enum

    ''' <summary>
    ''' Holds the numeric codes for TipoAccion. 0 is NingunaAccion, and the two product-closing
    ''' overloads differ on whether 0 gets past validation.
    ''' </summary>
    Private Enum ETipoAccion
        NingunaAccion = 0
        AjusteMenos = 1
        AjusteCero = 2
        AjusteMas = 3
        CreacionPallet = 4
    End Enum
    ''' <summary>
    ''' Flat value copy of a CriterioSurtido_Class instance. AsignaCriterioSurtido copies all four
    ''' fields, and Reinicia sets all four back to Nothing.
    ''' </summary>
    Private Structure CriterioSurtido
        Dim AplicaTipoContenedor As String
        Dim AplicaLote As String
        Dim IDTipoLote As String
        Dim AplicaArmado As String

        Public Sub Reinicia()
            AplicaTipoContenedor = Nothing
            AplicaLote = Nothing
            IDTipoLote = Nothing
            AplicaArmado = Nothing
        End Sub

        Public Sub AsignaCriterioSurtido(CriterioSurtido As CriterioSurtido_Class)
            AplicaTipoContenedor = CriterioSurtido.AplicaTipoContenedor
            AplicaLote = CriterioSurtido.AplicaLote
            IDTipoLote = CriterioSurtido.IDTipoLote
            AplicaArmado = CriterioSurtido.AplicaArmado
        End Sub
    End Structure

    ''' <summary>
    ''' Value copy of a UbicacionProductoInventario_Class row. Reinicia clears only IDProducto,
    ''' Cantidad and FechaCaducidad, so the lot and box/unit fields keep their previous values when
    ''' an instance is reused.
    ''' </summary>
    Private Structure UbicacionProductoInventario
        Dim IDProducto As String
        Dim Cantidad As Double
        Dim FechaCaducidad As Date
        Dim cajasConjunto As Integer
        Dim unidadesCaja As Double
        Dim loteFabricante As String
        Dim loteProveedor As String

        Public Sub Reinicia()
            IDProducto = Nothing
            Cantidad = 0
            FechaCaducidad = Nothing
        End Sub

        Public Sub AsignaDeClase(UbicacionProductoInventario As UbicacionProductoInventario_Class)
            IDProducto = UbicacionProductoInventario.IDProducto
            Cantidad = UbicacionProductoInventario.Cantidad
            FechaCaducidad = UbicacionProductoInventario.FechaCaducidad
            cajasConjunto = UbicacionProductoInventario._CajasXConjunto
            unidadesCaja = UbicacionProductoInventario._UnidadesXCaja
            loteFabricante = UbicacionProductoInventario.LoteFabricante
            loteProveedor = UbicacionProductoInventario.LoteProveedor
        End Sub
    End Structure

    ''' <summary>
    ''' Same shape as UbicacionProductoInventario but filled from
    ''' UbicacionProductoInventarioSis_Class. Its box and unit values arrive under different member
    ''' names and need conversion.
    ''' </summary>
    Private Structure UbicacionProductoInventarioSis
        Dim IDProducto As String
        Dim Cantidad As Double
        Dim FechaCaducidad As Date
        Dim loteFabricante As String
        Dim loteProveedor As String
        Dim cajasConjunto As Integer
        Dim unidadesCaja As Double

        Public Sub Reinicia()
            IDProducto = Nothing
            Cantidad = 0
            FechaCaducidad = Nothing
        End Sub

        Public Sub AsignaDeClase(UbicacionProductoInventarioSis As UbicacionProductoInventarioSis_Class)
            IDProducto = UbicacionProductoInventarioSis.IDProducto
            Cantidad = UbicacionProductoInventarioSis.Cantidad
            FechaCaducidad = UbicacionProductoInventarioSis.FechaCaducidad
            ' IIf evaluates both branches before choosing, so the CInt/CDbl conversion runs even
            ' when the source equals Nothing. A Nothing result stored in an Integer or Double
            ' becomes 0.
            cajasConjunto = IIf(UbicacionProductoInventarioSis.cajaConjunto = Nothing, Nothing, CInt(UbicacionProductoInventarioSis.cajaConjunto))
            unidadesCaja = IIf(UbicacionProductoInventarioSis.unidadCaja = Nothing, Nothing, CDbl(UbicacionProductoInventarioSis.unidadCaja))
            loteFabricante = UbicacionProductoInventarioSis.LoteFabricante
            loteProveedor = UbicacionProductoInventarioSis.LoteProveedor
        End Sub
    End Structure

    ''' <summary>
    ''' Closes the cyclic inventory for a whole location. When sInicioTransaccion is "NO", the
    ''' caller must supply an open transaction in oTransaccionDB. The same reference is written back
    ''' after the worker runs, so the caller ends up with whatever transaction the worker left in
    ''' TransaccionDB.
    ''' </summary>
    Public Sub CierraInventarioCiclicoPorUbicacion(
                ByVal lIDBodega As Long,
                ByVal lIDCompania As Long,
                ByVal sIDUsuario As String,
                ByVal iIDRol As Integer,
                ByVal iIDTipoIngreso As Integer,
                ByVal sIDOrigen As String,
                ByVal lIDUbicacion As Long,
                ByVal sInicioTransaccion As String,
                ByVal sFinTransaccion As String,
                ByRef oTransaccionDB As Object)

        ' Resets the error state so a failure from an earlier call on the same instance does not
        ' block this one.
        _Err = False
        _ErrorStr = Nothing

        ' Numeric Nothing is 0 and an empty string equals Nothing, so an ID of 0 or "" counts as
        ' missing. Each failing check overwrites _ErrorStr, so only the last failure is reported.
        ' For example, lIDBodega = 0 together with sIDOrigen = "" leaves "Falta el IDOrigen".
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDRol"
        End If

        If iIDTipoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If

        If sIDOrigen = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDOrigen"
        End If

        If lIDUbicacion = Nothing Then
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

        ' Only applies when the caller asks not to start a transaction. The object is late-bound,
        ' because Option Strict is Off, and an object whose ToString is empty is treated as
        ' missing.
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        ' The worker takes no parameters and reads everything from these members, so all of them
        ' must be assigned before the call.
        If _Err = False Then
            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDTipoIngreso = iIDTipoIngreso
            IDOrigen = sIDOrigen
            IDUbicacion = lIDUbicacion
            Observacion = "Creacion de conjunto por inventario ciclico"
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB

            ' The transaction is copied back only after the worker finishes, so any change the
            ' worker makes to TransaccionDB reaches the caller through the ByRef argument.
            _CierreInventarioCiclicoPorUbicacion()
            oTransaccionDB = TransaccionDB
        End If
    End Sub

    ''' <summary>
    ''' Short overload for closing one product in a location. It does not assign InicioTransaccion,
    ''' FinTransaccion or TransaccionDB, so the worker sees whatever values those members already
    ''' hold on this instance.
    ''' </summary>
    Public Sub CierraInventarioCiclicoPorUbicacionProducto(
                      ByVal lIDBodega As Long,
                      ByVal lIDCompania As Long,
                      ByVal sIDUsuario As String,
                      ByVal iIDRol As Integer,
                      ByVal iIDTipoIngreso As Integer,
                      ByVal sIDOrigen As String,
                      ByVal lIDUbicacion As Long,
                      ByVal sIDProducto As String,
                      ByVal iTipoAccion As Integer,
            Optional ByVal sLoteFabricante As String = Nothing,
            Optional ByVal sLoteProveedor As String = Nothing,
            Optional ByVal sFechaCaducidad As Date = Nothing,
            Optional ByVal sLoteFabricanteAux As String = Nothing,
            Optional ByVal sLoteProveedorAux As String = Nothing,
            Optional ByVal sFechaCaducidadAux As Date = Nothing)

        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDRol"
        End If

        If iIDTipoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If

        If sIDOrigen = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDOrigen"
        End If

        If lIDUbicacion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If

        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If

        ' The two conditions cannot both be true: Nothing for an Integer is 0, so the test asks
        ' for a value equal to 0 and not equal to 0 at once. Any TipoAccion, including 0
        ' (NingunaAccion), passes.
        If iTipoAccion = Nothing And iTipoAccion <> 0 Then
            _Err = True
            _ErrorStr = "Falta el TipoAccion"
        End If

        If _Err = False Then
            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDTipoIngreso = iIDTipoIngreso
            IDOrigen = sIDOrigen
            IDUbicacion = lIDUbicacion
            IDProducto = sIDProducto
            ' Members this overload does not take are set to Nothing, so container, quality,
            ' assembly, invoice and quantity values from a previous call do not leak into this
            ' close. For the numeric ones that means 0.
            IDTipoContenedor = Nothing
            IDEstadoCalidad = Nothing
            IDArmado = Nothing
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            LoteFabricanteAux = sLoteFabricanteAux
            LoteProveedorAux = sLoteProveedorAux
            FacturaOriginal = Nothing
            NumeroPartidaOriginal = Nothing
            FechaFactura = Nothing
            FechaCaducidad = sFechaCaducidad
            FechaCaducidadAux = sFechaCaducidadAux
            ' Cantidad becomes 0 here. The quantity is not supplied by this overload.
            Cantidad = Nothing
            Observacion = "Creacion de conjunto por inventario ciclico"
            IDNivelImpresionEtiqueta = Nothing
            TipoAccion = iTipoAccion

            _CierraInventarioCiclicoPorUbicacionProducto()
        End If
    End Sub

    ''' <summary>
    ''' Full overload where the caller supplies container, quality, assembly, invoice, quantity and
    ''' label level explicitly. Like the short overload, it leaves the transaction members
    ''' untouched.
    ''' </summary>
    Public Sub CierraInventarioCiclicoPorUbicacionProducto(
        ByVal lIDBodega As Long,
        ByVal lIDCompania As Long,
        ByVal sIDUsuario As String,
        ByVal iIDRol As Integer,
        ByVal iIDTipoIngreso As Integer,
        ByVal sIDOrigen As String,
        ByVal lIDUbicacion As Long,
        ByVal sIDProducto As String,
        ByVal iIDTipoContenedor As Integer,
        ByVal sIDEstadoCalidad As String,
        ByVal iIDArmado As Integer,
        ByVal sLoteFabricante As String,
        ByVal sLoteProveedor As String,
        ByVal sFacturaOriginal As String,
        ByVal iNumeroPartidaOriginal As Integer,
        ByVal dFechaFactura As Date,
        ByVal dFechaCaducidad As Date,
        ByVal dCantidad As Double,
        ByVal sObservacion As String,
        ByVal iIDNivelImpresionEtiqueta As Integer,
        ByVal iTipoAccion As Integer,
        ByVal sLoteFabricanteAux As String,
        ByVal sLoteProveedorAux As String,
        ByVal dFechaCaducidadAux As Date)
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDRol"
        End If

        If iIDTipoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If

        If sIDOrigen = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDOrigen"
        End If

        If lIDUbicacion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If

        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If

        If iIDTipoContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If

        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If

        ' Same always-false pattern as the TipoAccion check in the short overload, so an IDArmado
        ' of 0 is accepted. A negative value such as the generic -1 is not Nothing either, so it
        ' is accepted too.
        If iIDArmado = Nothing And iIDArmado <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDArmado"
        End If

        ' A Double equal to Nothing is 0.0, so zero quantity is rejected. Negative quantities are
        ' not checked here and pass.
        If dCantidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If

        ' A missing observation is not an error. It falls back to the same fixed text the other
        ' overloads always use.
        If sObservacion = Nothing Then sObservacion = "Creacion de conjunto por inventario ciclico"

        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        ' Unlike the short overload, this check does reject 0. So NingunaAccion cannot be
        ' requested through this overload.
        If iTipoAccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el TipoAccion"
        End If

        ' Every member, including the optional lot and expiry fields, is taken from the arguments.
        ' The worker therefore sees exactly what the caller passed, and nothing carries over from
        ' a prior call.
        If _Err = False Then
            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDTipoIngreso = iIDTipoIngreso
            IDOrigen = sIDOrigen
            IDUbicacion = lIDUbicacion
            IDProducto = sIDProducto
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = iIDArmado
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            LoteFabricanteAux = sLoteFabricanteAux
            LoteProveedorAux = sLoteProveedorAux
            FacturaOriginal = sFacturaOriginal
            NumeroPartidaOriginal = iNumeroPartidaOriginal
            FechaFactura = dFechaFactura
            FechaCaducidad = dFechaCaducidad
            FechaCaducidadAux = dFechaCaducidadAux
            Cantidad = dCantidad
            Observacion = sObservacion
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            TipoAccion = iTipoAccion

            _CierraInventarioCiclicoPorUbicacionProducto()
        End If
    End Sub


End Class
