' Provides shared helpers for interface import and export classes. The helpers check that keys
' referenced by incoming data exist in catalog tables, convert quantities between warehouse units,
' and commit or roll back a late-bound transaction. Each helper reports failure through the
' inherited _Err and _ErrorStr flags instead of throwing, and most also write a log entry through
' _RegistraBitacora tagged with the TipoIntercambio passed in. A typical flow first runs
' _ValidaOrigen or _ValidaDestino to turn a textual id into a number when configuration asks for
' it, then passes both forms to _ExisteOrigen or _ExisteDestino. Every call overwrites the shared
' flags, so callers must read _Err right after each call.
Option Strict Off
Imports System.Data

Public Class InterfazComun_Class
    Inherits ErrorGenerica_Class
    Protected _IDEstadoInterfaz As String
    ''' <summary>
    ''' Now() is evaluated once when the instance is created, so a long-lived instance keeps its
    ''' creation time rather than the time of use.
    ''' </summary>
    Protected _FechaHora As Date = Now()
    Protected _DiasRegistroAntiguo As Integer
    ''' <summary>
    ''' Declared without a type, so under Option Strict Off these fields are Object and member calls
    ''' on them bind at run time, the same way _Rollback and _Procesa call commit, rollback, Err and
    ''' ErrorStr on their untyped parameter.
    ''' </summary>
    Protected _TransaccionDB
    Protected _TransaccionDB1
    ''' <summary>
    ''' Lives as long as the instance: _ExisteProducto appends to it on every miss, while
    ''' _ExisteDestino and _ExisteOrigen replace it.
    ''' </summary>
    Private _ErrorStrConcatena As String
    ''' <summary>
    ''' Values are explicit, and the numeric value is what _RegistraBitacora and _InicializaBitacora
    ''' assign to IDTipoInterfaz, so renumbering a member changes the key written to and deleted
    ''' from the log.
    ''' </summary>
    Public Enum TipoIntercambio
        DocumentoIngresoExportacion = 0
        DocumentoIngresoImportacion = 1
        DocumentoSalidaExportacion = 2
        DocumentoSalidaImportacion = 3
        MovimientoInternoExportacion = 4
        CatalogoProductoImportacion = 5
        CatalogoOrigenImportacion = 6
        CatalogoDestinoImportacion = 7
        InventarioBodegaExportacion = 8
        PasilloSurtidoImportacion = 9
        InventarioCiclicoImportacion = 10
        DetallePresentaciones = 11
        DocumentoIngresoInventarioCiclico = 12
        DocumentoIngresoExportacionCancelacion = 13
    End Enum
    Public Enum EstadoInterfaz
        Migrado = 1
        ImportadoExportado = 2
        Analizado = 3
        ErrorImportacionExportacion = 4
        Cuarentena = 9
    End Enum
    Public Enum Prioridad
        MuyBaja = 1
        Baja = 2
        Regular = 3
        Alta = 4
        MuyAlta = 5
    End Enum
    ''' <summary>
    ''' An exception from rollback sets the flags, but the Finally then replaces them with the
    ''' transaction's own ErrorStr whenever the transaction reports Err, so the transaction's
    ''' message wins over the exception text.
    ''' </summary>
    Public Sub _Rollback(ByVal TransaccionDB)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        Finally
            If TransaccionDB.Err = True Then
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End Try
    End Sub
    ''' <summary>
    ''' When the transaction reports Err after commit, it is rolled back and the transaction's
    ''' ErrorStr is stored last, overwriting anything _Rollback stored; an exception from commit
    ''' with no Err flag on the transaction only sets the flags and does not roll back.
    ''' </summary>
    Public Sub _Procesa(ByVal TransaccionDB)
        Try
            TransaccionDB.commit()
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        Finally
            If TransaccionDB.Err = True Then
                _Rollback(TransaccionDB)
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Rescales _Cantidad in place using the product's unit factors; the product row is read first
    ''' to get its unit id, then the unit row supplies FactorIngresoAlmacen and FactorSalidaAlmacen,
    ''' and bIngreso picks the direction of the ratio.
    ''' </summary>
    Public Sub _ConversionUnidadMedida(ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal bIngreso As Boolean, ByVal _TipoIntercambio As TipoIntercambio, ByRef _Cantidad As Double)
        Dim _Producto_Class As New Producto_Class
        Dim _UnidadProducto_Class As New UnidadProducto_Class
        Dim FactorIngresoAlmacenAux As Double
        Dim FactorSalidaAlmacenAux As Double
        _Producto_Class.IDCompania = _IDCompania
        _Producto_Class.IDProducto = _IDProducto
        ' SeleccionaProceso loads the product so that IDUnidadProducto is available for the unit
        ' lookup below.
        _Producto_Class.SeleccionaProceso()
        If _Producto_Class.Err = False Then
            _UnidadProducto_Class.IDUnidadProducto = _Producto_Class.IDUnidadProducto
            _UnidadProducto_Class.SeleccionaProceso()
            If _UnidadProducto_Class.Err = False Then
                ' A unit id of zero or less after selection is treated as the unit not being
                ' found.
                If _UnidadProducto_Class.IDUnidadProducto > 0 Then
                    _Err = False
                    _ErrorStr = Nothing
                    FactorIngresoAlmacenAux = _UnidadProducto_Class.FactorIngresoAlmacen
                    FactorSalidaAlmacenAux = _UnidadProducto_Class.FactorSalidaAlmacen
                    ' Requiring both factors to be positive also keeps either division below from
                    ' dividing by zero.
                    If FactorIngresoAlmacenAux > 0 And FactorSalidaAlmacenAux > 0 Then
                        ' Example with FactorIngresoAlmacen 2 and FactorSalidaAlmacen 6: an
                        ' ingreso of 10 becomes 10 * 6 / 2 = 30, and a non-ingreso of 10 becomes
                        ' 10 * 2 / 6, about 3.33.
                        If bIngreso = True Then
                            _Cantidad = _Cantidad * FactorSalidaAlmacenAux / FactorIngresoAlmacenAux
                        Else
                            _Cantidad = _Cantidad * FactorIngresoAlmacenAux / FactorSalidaAlmacenAux
                        End If
                    Else
                        ' On this and every other error path _Cantidad is left as passed in, so
                        ' callers must check _Err before using it.
                        _Err = True
                        _ErrorStr = "...... Error, el factor ingreso almacen o factor salida almacen de la Compañia, Producto " + _IDCompania.ToString + "," + _IDProducto + " deben ser mayores a cero en el LORSANIX"
                        _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                    End If
                Else
                    _Err = True
                    _ErrorStr = "...... Error, la unidad de producto de la Compañia, Producto " + _IDCompania.ToString + "," + _IDProducto + " no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _UnidadProducto_Class.Err
                _ErrorStr = _UnidadProducto_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Err = _Producto_Class.Err
            _ErrorStr = _Producto_Class.ErrorStr
            _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
        End If
        _UnidadProducto_Class = Nothing
        _Producto_Class = Nothing
    End Sub
    ''' <summary>
    ''' Makes sure a zone with key -1 exists and creates it when the count for that key is zero,
    ''' leaving the flags clear on success.
    ''' </summary>
    Public Sub _ValidaZona()
        Dim _Zona_Class As New Zona_Class
        Dim Cuenta As Double
        ' -1 is the key checked here and is also the value that _ExisteZona treats as not
        ' supplied.
        _Zona_Class.IDZona = -1
        Cuenta = _Zona_Class.CuentaPorCondicion(Zona_Class.OpcionCuenta.CuentaPorLlave)
        If _Zona_Class.Err = False Then
            If Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                ' Agrega runs with IDZona still set to -1 from the count above, together with
                ' these generic names.
                _Zona_Class.Nombre = "Genérico"
                _Zona_Class.Nmonico = "Gen"
                _Zona_Class.Agrega()
                If _Zona_Class.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _Zona_Class.Err
                    _ErrorStr = _Zona_Class.ErrorStr
                End If
            End If
        Else
            _Err = _Zona_Class.Err
            _ErrorStr = _Zona_Class.ErrorStr
        End If
        _Zona_Class = Nothing
    End Sub
    ''' <summary>
    ''' When configuration value ValorNumericoDestino is "SI", converts the textual destination id
    ''' into _IDDestinoAux, which _ExisteDestino then prefers as the lookup key.
    ''' </summary>
    Public Sub _ValidaDestino(ByVal _IDDestino As String, ByRef _IDDestinoAux As Long, ByVal _TipoIntercambio As TipoIntercambio)
        Dim ValorConfiguracionInterfazAux As String
        ValorConfiguracionInterfazAux = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        ' In Visual Basic a string compared with Nothing also equals "", so both a missing and an
        ' empty id skip all work and leave _IDDestinoAux and the flags untouched.
        If _IDDestino <> Nothing Then
            ValorConfiguracionInterfazAux = _ValorConfiguracionInterfaz("ValorNumericoDestino", _TipoIntercambio)
            If _Err = False Then
                ' Only the exact text "SI" enables conversion; example: "00125" becomes 125, while
                ' "A12" makes CLng throw, which is logged and leaves _IDDestinoAux unchanged.
                If ValorConfiguracionInterfazAux = "SI" Then
                    Try
                        _IDDestinoAux = CLng(_IDDestino)
                    Catch ex As Exception
                        _Err = True
                        _ErrorStr = " No se puede realizar el cast del valor IDDestino a un numerico segun Configuracion: ValorNumericoDestino"
                        _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
                    End Try
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as _ValidaDestino, driven by configuration value ValorNumericoOrigen and filling
    ''' _IDOrigenAux for _ExisteOrigen.
    ''' </summary>
    Public Sub _ValidaOrigen(ByVal _IDOrigen As String, ByRef _IDOrigenAux As Long, ByVal _TipoIntercambio As TipoIntercambio)
        Dim ValorConfiguracionInterfazAux As String
        ValorConfiguracionInterfazAux = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        If _IDOrigen <> Nothing Then
            ValorConfiguracionInterfazAux = _ValorConfiguracionInterfaz("ValorNumericoOrigen", _TipoIntercambio)
            If _Err = False Then
                If ValorConfiguracionInterfazAux = "SI" Then
                    Try
                        _IDOrigenAux = CLng(_IDOrigen)
                    Catch ex As Exception
                        _Err = True
                        _ErrorStr = " No se puede realizar el cast del valor IDOrigen a un numerico segun Configuracion: ValorNumericoOrigen"
                        _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
                    End Try
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counts rows with key _ID in the catalog chosen by the name _Entidad and returns whether one
    ''' exists; the phrase picked alongside the catalog is used only in the not-found message.
    ''' </summary>
    Public Function _ExisteEntidadABC(ByVal _ID As Integer, ByVal _Entidad As String, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _EntidadABC_Class
        Dim Cuenta As Double
        Dim _EntidadAux As String
        Dim _Existe As Boolean = False
        ' -1 means the value was not supplied: the function returns True without touching _Err, so
        ' _Err still holds the result of the previous call.
        If _ID <> -1 Then
            Select Case _Entidad
                Case "DivisionProducto"
                    _EntidadABC_Class = New EntidadABC_Class(EntidadABC_Class.Entidad.DivisionProducto)
                    _EntidadAux = "la division producto "
                Case "GrupoProducto"
                    _EntidadABC_Class = New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoProducto)
                    _EntidadAux = "el grupo producto "
                Case "FamiliaProducto"
                    _EntidadABC_Class = New EntidadABC_Class(EntidadABC_Class.Entidad.FamiliaProducto)
                    _EntidadAux = "la familia producto "
                Case "LineaVenta"
                    _EntidadABC_Class = New EntidadABC_Class(EntidadABC_Class.Entidad.LineaVenta)
                    _EntidadAux = "la linea venta "
            End Select
            _EntidadABC_Class.ID = _ID
            Cuenta = _EntidadABC_Class.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
            ' A successful query clears the flags before the count is judged, so an earlier
            ' failure on this instance is wiped by a later successful lookup.
            If _EntidadABC_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    ' Example with FamiliaProducto and id 7: the message reads "el producto tiene
                    ' la familia producto 7 que no se encuentra".
                    _ErrorStr = "...... Error, el producto tiene " & _EntidadAux & _ID & " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _EntidadABC_Class.Err
                _ErrorStr = _EntidadABC_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _EntidadABC_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Checks a location within a warehouse by the pair of keys; a missing or empty location id
    ''' counts as not supplied and returns True without changing the flags.
    ''' </summary>
    Public Function _ExisteUbicacion(ByVal _IDBodega As Long, ByVal _IDUbicacion As String, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _Ubicacion_Class As New Ubicacion_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        If _IDUbicacion <> Nothing Then
            _Ubicacion_Class.IDBodega = _IDBodega
            _Ubicacion_Class.IDUbicacion = _IDUbicacion
            Cuenta = _Ubicacion_Class.CuentaPorCondicion(Ubicacion_Class.OpcionCuenta.CuentaPorLlave)
            If _Ubicacion_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    ' CStr is needed because the message is built with +, which under Option
                    ' Strict Off could otherwise try numeric addition with the Long warehouse id.
                    _ErrorStr = "...... Error, el pasillo de surtido tiene la bodega, ubicacion " + CStr(_IDBodega) + "," + _IDUbicacion + " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _Ubicacion_Class.Err
                _ErrorStr = _Ubicacion_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _Ubicacion_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Same pattern as _ExisteZona: -1 returns True without a query, and any other id is counted by
    ''' key in the product type catalog.
    ''' </summary>
    Public Function _ExisteTipoProducto(ByVal _IDTipoProducto As Integer, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _TipoProducto_Class As New TipoProducto_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        ' Skipping on -1 leaves _Err from the previous call in place, which callers see if they
        ' check _Err instead of the return value.
        If _IDTipoProducto <> -1 Then
            _TipoProducto_Class.IDTipoProducto = _IDTipoProducto
            Cuenta = _TipoProducto_Class.CuentaPorCondicion(TipoProducto_Class.OpcionCuenta.CuentaPorLlave)
            If _TipoProducto_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    _ErrorStr = "...... Error, el producto tiene el tipo producto " & _IDTipoProducto & " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _TipoProducto_Class.Err
                _ErrorStr = _TipoProducto_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _TipoProducto_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Counts the zone by key; -1 skips the query and returns True, and the key created by
    ''' _ValidaZona is that same -1.
    ''' </summary>
    Public Function _ExisteZona(ByVal _IDZona As Integer, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _Zona_Class As New Zona_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        If _IDZona <> -1 Then
            _Zona_Class.IDZona = _IDZona
            Cuenta = _Zona_Class.CuentaPorCondicion(Zona_Class.OpcionCuenta.CuentaPorLlave)
            If _Zona_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    _ErrorStr = "...... Error, el origen o destino tiene la zona " & _IDZona & " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _Zona_Class.Err
                _ErrorStr = _Zona_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _Zona_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Counts the priority by key with the same -1 skip; the ids checked are not limited to the
    ''' Prioridad enum values declared above.
    ''' </summary>
    Public Function _ExistePrioridad(ByVal _IDPrioridad As Integer, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _Prioridad_Class As New Prioridad_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        If _IDPrioridad <> -1 Then
            _Prioridad_Class.IDPrioridad = _IDPrioridad
            Cuenta = _Prioridad_Class.CuentaPorCondicion(Prioridad_Class.OpcionCuenta.CuentaPorLlave)
            If _Prioridad_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    _ErrorStr = "...... Error, el origen o destino tiene la prioridad " & _IDPrioridad & " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _Prioridad_Class.Err
                _ErrorStr = _Prioridad_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _Prioridad_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Uses the generic EntidadABC catalog with entity TipoDestino; -1 returns True without a
    ''' query.
    ''' </summary>
    Public Function _ExisteTipoDestino(ByVal _IDTipoDestino As Integer, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _TipoDestino_Class As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoDestino)
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        If _IDTipoDestino <> -1 Then
            _TipoDestino_Class.ID = _IDTipoDestino
            Cuenta = _TipoDestino_Class.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
            If _TipoDestino_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    _ErrorStr = "...... Error, el destino tiene el tipo destino " & _IDTipoDestino & " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _TipoDestino_Class.Err
                _ErrorStr = _TipoDestino_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _TipoDestino_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Uses the generic EntidadABC catalog with entity TipoOrigen; -1 returns True without a query.
    ''' </summary>
    Public Function _ExisteTipoOrigen(ByVal _IDTipoOrigen As Integer, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _TipoOrigen_Class As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoOrigen)
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        If _IDTipoOrigen <> -1 Then
            _TipoOrigen_Class.ID = _IDTipoOrigen
            Cuenta = _TipoOrigen_Class.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
            If _TipoOrigen_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    _ErrorStr = "...... Error, el origen tiene el tipo origen " & _IDTipoOrigen & " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _TipoOrigen_Class.Err
                _ErrorStr = _TipoOrigen_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _TipoOrigen_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Counts the product by company and product key; a missing or empty product id returns True
    ''' without a query.
    ''' </summary>
    Public Function _ExisteProducto(ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _Producto_Class As New Producto_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        If _IDProducto <> Nothing Then
            _Producto_Class.IDCompania = _IDCompania
            _Producto_Class.IDProducto = _IDProducto
            Cuenta = _Producto_Class.CuentaPorCondicion(Producto_Class.OpcionCuenta.CuentaPorLlave)
            If _Producto_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    ' Misses accumulate on the instance: a first missing "P1" gives "P1 , ", a
                    ' second missing "P2" gives "P1 , P2 , ", and each message lists every product
                    ' missed so far, including ones from earlier documents, until _ExisteDestino
                    ' or _ExisteOrigen replaces the text.
                    _ErrorStrConcatena += _IDProducto + " , "
                    _ErrorStr = "...... Error, el detalle tiene la compañia, producto " + CStr(_IDCompania) + "," + _ErrorStrConcatena + " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _Producto_Class.Err
                _ErrorStr = _Producto_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _Producto_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' _IDDestinoAux is the number produced by _ValidaDestino, passed here as a String and compared
    ''' numerically under Option Strict Off.
    ''' </summary>
    Public Function _ExisteDestino(ByVal _IDDestino As String, ByVal _IDDestinoAux As String, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _Destino_Class As New Destino_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        If _IDDestino <> Nothing Then
            ' Example: with _IDDestino "00125" and _IDDestinoAux 125 the key is 125; when
            ' _IDDestinoAux is 0 (conversion not configured) the raw text "00125" is used as the
            ' key.
            If _IDDestinoAux > 0 Then
                _Destino_Class.IDDestino = _IDDestinoAux
            Else
                _Destino_Class.IDDestino = _IDDestino
            End If
            Cuenta = _Destino_Class.CuentaPorCondicion(Destino_Class.OpcionCuenta.CuentaPorLlave)
            If _Destino_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    ' Assignment rather than append, so any product list built by _ExisteProducto
                    ' is discarded and the message names only this destination.
                    _ErrorStrConcatena = _IDDestino + " ' "
                    _ErrorStr = "...... Error, el documento tiene el destino " + _ErrorStrConcatena + " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _Destino_Class.Err
                _ErrorStr = _Destino_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _Destino_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Mirrors _ExisteDestino: the converted numeric origin id is preferred as the key when it is
    ''' positive, otherwise the raw text id is used.
    ''' </summary>
    Public Function _ExisteOrigen(ByVal _IDOrigen As String, ByVal _IDOrigenAux As String, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _Origen_Class As New Origen_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        If _IDOrigen <> Nothing Then
            If _IDOrigenAux > 0 Then
                _Origen_Class.IDOrigen = _IDOrigenAux
            Else
                _Origen_Class.IDOrigen = _IDOrigen
            End If
            Cuenta = _Origen_Class.CuentaPorCondicion(Origen_Class.OpcionCuenta.CuentaPorLlave)
            If _Origen_Class.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                If Cuenta > 0 Then
                    _Existe = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Existe = False
                    _Err = True
                    ' Replaces the list like _ExisteDestino, so the message names only this
                    ' origin.
                    _ErrorStrConcatena = _IDOrigen + " , "
                    _ErrorStr = "...... Error, el documento tiene el origen " + _ErrorStrConcatena + " que no se encuentra en el LORSANIX"
                    _RegistraBitacora(_TipoIntercambio, _ErrorStr)
                End If
            Else
                _Err = _Origen_Class.Err
                _ErrorStr = _Origen_Class.ErrorStr
                _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
            End If
        Else
            _Existe = True
        End If
        _Origen_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Unlike the checks above there is no not-supplied value here: every id, -1 included, is
    ''' queried and must exist.
    ''' </summary>
    Public Function _ExisteTipoSalida(ByVal _IDTipoSalida As Integer, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _TipoSalida_Class As New TipoSalida_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        _TipoSalida_Class.IDTipoSalida = _IDTipoSalida
        Cuenta = _TipoSalida_Class.CuentaPorCondicion(TipoSalida_Class.OpcionCuenta.CuentaPorLlave)
        If _TipoSalida_Class.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If Cuenta > 0 Then
                _Existe = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _Existe = False
                _Err = True
                _ErrorStr = "...... Error, el documento tiene el tipo de salida " & _IDTipoSalida & " que no se encuentra en el LORSANIX"
                _RegistraBitacora(_TipoIntercambio, _ErrorStr)
            End If
        Else
            _Err = _TipoSalida_Class.Err
            _ErrorStr = _TipoSalida_Class.ErrorStr
            _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
        End If
        _TipoSalida_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Always queried, like _ExisteTipoSalida, using the generic EntidadABC catalog with entity
    ''' TipoIngreso.
    ''' </summary>
    Public Function _ExisteTipoIngreso(ByVal _IDTipoIngreso As Integer, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _TipoIngreso_Class As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoIngreso)
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        _TipoIngreso_Class.ID = _IDTipoIngreso
        Cuenta = _TipoIngreso_Class.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
        If _TipoIngreso_Class.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If Cuenta > 0 Then
                _Existe = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _Existe = False
                _Err = True
                _ErrorStr = "...... Error, el documento tiene el tipo de ingreso " & _IDTipoIngreso & " que no se encuentra en el LORSANIX"
                _RegistraBitacora(_TipoIntercambio, _ErrorStr)
            End If
        Else
            _Err = _TipoIngreso_Class.Err
            _ErrorStr = _TipoIngreso_Class.ErrorStr
            _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
        End If
        _TipoIngreso_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Always queried; a zero count sets the error and logs it.
    ''' </summary>
    Public Function _ExisteCompania(ByVal _IDCompania As Long, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _Compania_Class As New Compania_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        _Compania_Class.IDCompania = _IDCompania
        Cuenta = _Compania_Class.CuentaPorCondicion(Compania_Class.OpcionCuenta.CuentaPorLlave)
        If _Compania_Class.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If Cuenta > 0 Then
                _Existe = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _Existe = False
                _Err = True
                _ErrorStr = "...... Error, el documento o producto tiene la compania " & _IDCompania & " que no se encuentra en el LORSANIX"
                _RegistraBitacora(_TipoIntercambio, _ErrorStr)
            End If
        Else
            _Err = _Compania_Class.Err
            _ErrorStr = _Compania_Class.ErrorStr
            _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
        End If
        _Compania_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Always queried, like _ExisteCompania.
    ''' </summary>
    Public Function _ExisteBodega(ByVal _IDBodega As Long, ByVal _TipoIntercambio As TipoIntercambio) As Boolean
        Dim _Bodega_Class As New Bodega_Class
        Dim Cuenta As Double
        Dim _Existe As Boolean = False
        _Bodega_Class.IDBodega = _IDBodega
        Cuenta = _Bodega_Class.CuentaPorCondicion(Bodega_Class.OpcionCuenta.CuentaPorLlave)
        If _Bodega_Class.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If Cuenta > 0 Then
                _Existe = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _Existe = False
                _Err = True
                _ErrorStr = "...... Error, el documento o producto tiene la bodega " & _IDBodega & " que no se encuentra en el LORSANIX"
                _RegistraBitacora(_TipoIntercambio, _ErrorStr)
            End If
        Else
            _Err = _Bodega_Class.Err
            _ErrorStr = _Bodega_Class.ErrorStr
            ' The underlying error is logged here without the "...... " prefix that the other
            ' checks add.
            _RegistraBitacora(_TipoIntercambio, _ErrorStr)
        End If
        _Bodega_Class = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Reads the named value from the configuration file whose location is held in the
    ''' InterfazConfig app setting, and returns whatever _LeerConfiguracion produced even when it
    ''' reports an error.
    ''' </summary>
    Public Function _ValorConfiguracionInterfaz(ByVal _NombreValor As String, ByVal _TipoIntercambio As TipoIntercambio) As String
        Dim _ValorConfiguracionInterfazAux As String
        _ValorConfiguracionInterfazAux = Persistencia_Class._LeerConfiguracion(System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0), _NombreValor)
        ' Err and ErrStr are read through the Persistencia_Class type name rather than an
        ' instance, so the status checked is class-level state set by _LeerConfiguracion.
        If Persistencia_Class.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Persistencia_Class.Err
            _ErrorStr = Persistencia_Class.ErrStr + " Configuracion: " + _NombreValor
            _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
        End If
        Return _ValorConfiguracionInterfazAux
    End Function
    ''' <summary>
    ''' Each call creates and adds one log record for the interchange type; Agrega's outcome is not
    ''' checked, so a failed log write leaves _Err and _ErrorStr as they were.
    ''' </summary>
    Public Function _RegistraBitacora(ByVal _IDTipoInterfaz As TipoIntercambio, ByVal _Mensaje As String)
        Dim _BitacoraInterfaz_Class As New BitacoraInterfaz_Class
        _BitacoraInterfaz_Class.IDTipoInterfaz = _IDTipoInterfaz
        ' The message goes through BuscaEliminaCadena with a single quote as its first argument
        ' before it is stored.
        _BitacoraInterfaz_Class.Mensaje = BuscaEliminaCadena("'", _Mensaje)
        _BitacoraInterfaz_Class.Agrega()
    End Function
    ''' <summary>
    ''' Calls Elimina with only IDTipoInterfaz set on a fresh log object; entries written afterwards
    ''' by _RegistraBitacora carry the same type key.
    ''' </summary>
    Public Function _InicializaBitacora(ByVal _IDTipoInterfaz As TipoIntercambio)
        Dim _BitacoraInterfaz_Class As New BitacoraInterfaz_Class
        _BitacoraInterfaz_Class.IDTipoInterfaz = _IDTipoInterfaz
        _BitacoraInterfaz_Class.Elimina()
    End Function
End Class
