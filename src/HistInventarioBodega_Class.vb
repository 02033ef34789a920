' Maps one row of the HistInventarioBodega table onto properties and builds SQL text from them to
' insert, delete, update and select rows. A row is keyed by warehouse, company, product, container
' type, quality state, internal lot, boxes per set and units per box. Each data method gets a
' helper from TipoDB("strConnSQL") and runs its statement either alone or through the Comando
' object once one is assigned. It then copies the helper's Err and ErrorStr into _Err and
' _ErrorStr, which callers read after every call. Elimina, Modifica, SeleccionaLlave and
' SeleccionaProceso filter on all eight key columns, so every key property must be set first.
' Listing queries use CampoOrdena and TipoOrdena only when _OrdenValido accepts both.
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl

''' <summary>
''' Each public method only forwards to the private method of the same name with a leading
''' underscore, so behaviour is changed in the private methods.
''' </summary>
Public Class HistInventarioBodega_Class

    Inherits EntidadGenerica_Class

    Private Enum TipoBusqueda
        IDBodega
    End Enum

    Public Enum TipoConsulta
        ProductoEdoCalidadConUbicAnden
        ProductoMasProductoEdoCalidadConUbicAnden
        ProductoEdoCalidadSinUbicAnden
        ProductoMasProductoEdoCalidadSinUbicAnden
        ProductoEdoCalidadEnUbicAnden
        ProductoMasProductoEdoCalidadEnUbicAnden
        Asignados
        InventarioDisponible
        DiferenciaInventarioBodega
        DiferenciaAsignadoEnInventarioBodega
        InventarioBodegaDisponible
        ReporteRequeridoConUbicAnden
        ReporteRequeridoSinUbicAnden
        ReporteRequeridoEnUbicAnden
        ReporteSurtidoConUbicAnden
        ReporteSurtidoSinUbicAnden
        ReporteSurtidoEnUbicAnden
        ReporteConsumidoConUbicAnden
        ReporteConsumidoSinUbicAnden
        ReporteConsumidoEnUbicAnden
        ReporteAjusteConUbicAnden
        ReporteAjusteSinUbicAnden
        ReporteAjusteEnUbicAnden
        ReporteProductoMasRequeridoConUbicAnden
        ReporteProductoMasRequeridoSinUbicAnden
        ReporteProductoMasRequeridoEnUbicAnden
        ReporteProductoMasSurtidoConUbicAnden
        ReporteProductoMasSurtidoSinUbicAnden
        ReporteProductoMasSurtidoEnUbicAnden
        ReporteProductoMasConsumidoConUbicAnden
        ReporteProductoMasConsumidoSinUbicAnden
        ReporteProductoMasConsumidoEnUbicAnden
        ReporteProductoMasAjusteConUbicAnden
        ReporteProductoMasAjusteSinUbicAnden
        ReporteProductoMasAjusteEnUbicAnden
    End Enum

    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorProducto
        CuentaPorBodega
    End Enum

    ''' <summary>
    ''' Chooses the SET clause in _Modifica. General overwrites Asignado and Inventario with the
    ''' property values. The other three add the property values to what is stored, so a negative
    ''' property value subtracts.
    ''' </summary>
    Public Enum TipoModificacion
        General
        Inventario
        Asignado
        InventarioAsignado
    End Enum

    ''' <summary>
    ''' Handed unchanged to EjecutaDB and SeleccionaDB as their extra last argument whenever
    ''' _EsTransaccion is True; it is typed Object, so calls on it are late-bound.
    ''' </summary>
    Private _Comando As Object

    ''' <summary>
    ''' Becomes True the first time Comando is assigned, and nothing in this class sets it back to
    ''' False, so from then on every statement is sent together with Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False


    Private _IDBodega As Int32
    Private _IDCompania As Int32
    Private _IDProducto As String
    Private _IDTipoContenedor As Int32
    Private _IDEstadoCalidad As String
    Private _LoteInterno As String
    Private _CajaXConjunto As Int32
    ''' <summary>
    ''' Part of the row key and matched with = in WHERE clauses, so it is kept rounded to nDECIMALES
    ''' places to match what was written.
    ''' </summary>
    Private _UnidadXCaja As Double
    Private _Asignado As Double
    Private _Inventario As Double
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date
    Private _IDTipoProducto As Int32
    Private _IDDivisionProducto As Int32
    Private _IDGrupoProducto As Int32
    Private _IDFamiliaProducto As Int32
    Private _IDLineaVenta As Int32
    Private _IDOrigen As String
    Private _IDDestino As String
    Private _IDUsuario As String
    Private _ConInventario As Boolean
    Private _SinInventario As Boolean
    Private _ConDisponible As Boolean
    Private _SinDisponible As Boolean
    Private _ConAsignado As Boolean
    Private _SinAsignado As Boolean


    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)

            _Comando = value
            ' Assigning Comando is the only way this class switches to running statements through
            ' a caller-supplied command.
            _EsTransaccion = True

        End Set
    End Property

    Public Property IDBodega() As Int32
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Int32)
            _IDBodega = value
        End Set
    End Property

    Public Property IDCompania() As Int32
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Int32)
            _IDCompania = value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property

    Public Property IDTipoContenedor() As Int32
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal value As Int32)
            _IDTipoContenedor = value
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
    End Property

    Public Property LoteInterno() As String
        Get
            Return _LoteInterno
        End Get
        Set(ByVal value As String)
            _LoteInterno = value
        End Set
    End Property

    Public Property CajaXConjunto() As Int32
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal value As Int32)
            _CajaXConjunto = value
        End Set
    End Property

    Public Property UnidadXCaja() As Double
        Get
            ' Rounding on both get and set keeps the value at nDECIMALES places, so the text put
            ' into SQL is the same value that was stored; with nDECIMALES 2, setting 12.3456
            ' stores and returns 12.35.
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _UnidadXCaja = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property Asignado() As Double
        Get
            ' In Modifica with any mode other than General this value is an amount added to the
            ' stored column, not a new total.
            Return Math.Round(_Asignado, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Asignado = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property Inventario() As Double
        Get
            ' Rounded like Asignado; in the Inventario and InventarioAsignado modes of Modifica it
            ' is added to the stored Inventario.
            Return Math.Round(_Inventario, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Inventario = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property FechaHoraInicial() As Date
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal value As Date)
            _FechaHoraInicial = value
        End Set
    End Property

    Public Property FechaHoraFinal() As Date
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal value As Date)
            _FechaHoraFinal = value
        End Set
    End Property

    Public Property IDTipoProducto() As Int32
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal value As Int32)
            _IDTipoProducto = value
        End Set
    End Property

    Public Property IDDivisionProducto() As Int32
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal value As Int32)
            _IDDivisionProducto = value
        End Set
    End Property

    Public Property IDGrupoProducto() As Int32
        Get
            Return _IDGrupoProducto
        End Get
        Set(ByVal value As Int32)
            _IDGrupoProducto = value
        End Set
    End Property

    Public Property IDFamiliaProducto() As Int32
        Get
            Return _IDFamiliaProducto
        End Get
        Set(ByVal value As Int32)
            _IDFamiliaProducto = value
        End Set
    End Property

    Public Property IDLineaVenta() As Int32
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal value As Int32)
            _IDLineaVenta = value
        End Set
    End Property

    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal value As String)
            _IDOrigen = value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal value As String)
            _IDDestino = value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    Public Property ConInventario() As Boolean
        Get
            Return _ConInventario
        End Get
        Set(ByVal value As Boolean)
            _ConInventario = value
        End Set
    End Property

    Public Property SinInventario() As Boolean
        Get
            Return _SinInventario
        End Get
        Set(ByVal value As Boolean)
            _SinInventario = value
        End Set
    End Property

    Public Property ConAsignado() As Boolean
        Get
            Return _ConAsignado
        End Get
        Set(ByVal value As Boolean)
            _ConAsignado = value
        End Set
    End Property

    Public Property SinAsignado() As Boolean
        Get
            Return _SinAsignado
        End Get
        Set(ByVal value As Boolean)
            _SinAsignado = value
        End Set
    End Property

    Public Property ConDisponible() As Boolean
        Get
            Return _ConDisponible
        End Get
        Set(ByVal value As Boolean)
            _ConDisponible = value
        End Set
    End Property

    Public Property SinDisponible() As Boolean
        Get
            Return _SinDisponible
        End Get
        Set(ByVal value As Boolean)
            _SinDisponible = value
        End Set
    End Property

    Private Sub _Agrega()

        ' TipoDB returns Object, so EjecutaDB, Err and ErrorStr are resolved at run time, and a
        ' misspelt member name fails only when the line runs.
        Dim tdb As Object = TipoDB("strConnSQL")

        Dim Sql As String

        Sql = "INSERT INTO HistInventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor,"
        Sql &= " IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)"
        ' Text values have each single quote doubled, so a lot A'1 is sent as 'A''1'. Decimals use
        ' InvariantCulture, so 2.5 is always written with a point, never as 2,5. Integers use
        ' plain ToString.
        Sql = Sql & " VALUES(" & IDBodega.ToString & "," & IDCompania.ToString & ",'" & Replace(IDProducto, "'", "''") & "'," & IDTipoContenedor.ToString & ",'" & Replace(IDEstadoCalidad, "'", "''") & "','" & Replace(LoteInterno, "'", "''") & "'," & CajaXConjunto.ToString & "," & UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Asignado.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Inventario.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

        ' With a command assigned, the statement runs through Comando alongside the caller's other
        ' statements; otherwise the helper runs it on its own.
        If _EsTransaccion Then

            tdb.EjecutaDB(Sql, Comando)

        Else

            tdb.EjecutaDB(Sql)

        End If

        ' Failures are not thrown; they come back in _Err and _ErrorStr, which the next call on
        ' this object overwrites, so they must be read right after each call.
        _Err = tdb.Err
        _ErrorStr = tdb.ErrorStr

    End Sub

    Private Sub _Elimina()

        Dim tdb As Object = TipoDB("strConnSQL")

        Dim Sql As String

        Sql = "DELETE FROM HistInventarioBodega"

        ' The WHERE clause covers all eight key columns, so only rows matching the full key are
        ' removed; Asignado and Inventario play no part in the match.
        Sql = Sql & " WHERE IDBodega = " & IDBodega.ToString & " AND IDCompania = " & IDCompania.ToString & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        Sql = Sql & " AND IDTipoContenedor = " & IDTipoContenedor.ToString & " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        ' Calling ToString on LoteInterno needs it to be non-Nothing, or a NullReferenceException
        ' is raised before any SQL runs.
        Sql = Sql & " AND LoteInterno = '" & Replace(LoteInterno.ToString, "'", "''") & "'"
        Sql = Sql & " AND CajaXConjunto = " & CajaXConjunto.ToString
        ' Compared with equality on the rounded value, so UnidadXCaja must hold the same rounded
        ' number that the row was stored with.
        Sql = Sql & " AND UnidadXCaja = " & UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)

        If _EsTransaccion Then

            tdb.EjecutaDB(Sql, Comando)

        Else

            tdb.EjecutaDB(Sql)

        End If

        _Err = tdb.Err
        _ErrorStr = tdb.ErrorStr

    End Sub

    Private Sub _Modifica(ByVal TipoModificacion As Int32)

        Dim tdb As Object = TipoDB("strConnSQL")

        Dim Sql As String

        Sql = "UPDATE HistInventarioBodega SET "
        ' TipoModificacion arrives as Int32 and is compared against the enum values. Any other
        ' number adds nothing after SET, and the statement sent is UPDATE ... SET followed
        ' directly by WHERE.
        Select Case TipoModificacion
            Case HistInventarioBodega_Class.TipoModificacion.General
                Sql = Sql & " Asignado = " & Asignado.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                Sql = Sql & " Inventario = " & Inventario.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case HistInventarioBodega_Class.TipoModificacion.Inventario
                ' Adds instead of overwriting: stored Inventario 10 with property Inventario -3
                ' gives Inventario 7 after the update.
                Sql = Sql & " Inventario = Inventario + " & Inventario.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case HistInventarioBodega_Class.TipoModificacion.Asignado
                Sql = Sql & " Asignado = Asignado + " & Asignado.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case HistInventarioBodega_Class.TipoModificacion.InventarioAsignado
                ' Adjusts both columns in one statement, so they change together on the same
                ' matching rows.
                Sql = Sql & " Asignado = Asignado + " & Asignado.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                Sql = Sql & " Inventario = Inventario + " & Inventario.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Select
        ' Same full-key match as _Elimina, so each key property must be set before an update.
        Sql = Sql & " WHERE IDBodega = " & IDBodega.ToString & " AND IDCompania = " & IDCompania.ToString & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        Sql = Sql & " AND IDTipoContenedor = " & IDTipoContenedor.ToString & " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        Sql = Sql & " AND LoteInterno = '" & Replace(LoteInterno.ToString, "'", "''") & "'"
        Sql = Sql & " AND CajaXConjunto = " & CajaXConjunto.ToString
        Sql = Sql & " AND UnidadXCaja = " & UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)

        If _EsTransaccion Then

            tdb.EjecutaDB(Sql, Comando)

        Else

            tdb.EjecutaDB(Sql)

        End If

        _Err = tdb.Err
        _ErrorStr = tdb.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet

        Dim tdb As Object = TipoDB("strConnSQL")

        Dim Sql As String


        Sql = "SELECT HIB.IDBodega, HIB.IDCompania, HIB.IDProducto, P.Nombre AS NombreP,"
        Sql = Sql & " HIB.IDTipoContenedor, TC.Nombre AS NombreTC, HIB.IDEstadoCalidad,"
        Sql = Sql & " EC.Nombre AS NombreEC, HIB.LoteInterno, HIB.CajaXConjunto, HIB.UnidadXCaja, HIB.Asignado, HIB.Inventario"
        ' The inner joins drop any history row whose product, container type or quality state has
        ' no match in Producto, TipoContenedor or EstadoCalidad. Producto is matched on both
        ' company and product.
        Sql = Sql & " FROM HistInventarioBodega AS HIB INNER JOIN"
        Sql = Sql & " Producto AS P ON HIB.IDCompania = P.IDCompania AND HIB.IDProducto = P.IDProducto INNER JOIN"
        Sql = Sql & " TipoContenedor AS TC ON HIB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        Sql = Sql & " EstadoCalidad AS EC ON HIB.IDEstadoCalidad = EC.IDEstadoCalidad"
        ' WHERE 1 = 1 lets every optional filter that follows begin with AND, whether or not an
        ' earlier one was added.
        Sql = Sql & " WHERE 1 = 1"

        ' An IDCompania of 0 adds no filter, so rows of every company are returned.
        If IDCompania <> 0 Then Sql = Sql & " AND HIB.IDCompania = " & IDCompania.ToString

        ' When the requested order fails the check, rows come back sorted by the full key;
        ' otherwise CampoOrdena and TipoOrdena are pasted into the SQL as they stand.
        If Not _OrdenValido() Then
            Sql = Sql & " ORDER BY HIB.IDBodega, HIB.IDCompania, HIB.IDProducto, HIB.IDTipoContenedor, HIB.IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja"
        Else
            Sql = Sql & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim ds As DataSet

        If _EsTransaccion Then

            ds = tdb.SeleccionaDB(Sql, "HistInventarioBodega", Comando)

        Else

            ds = tdb.SeleccionaDB(Sql, "HistInventarioBodega")

        End If


        ' The status is copied whether or not ds came back; callers should test _Err before using
        ' the DataSet.
        _Err = tdb.Err
        _ErrorStr = tdb.ErrorStr

        Return ds

    End Function

    Private Function _SeleccionaLlave() As DataSet

        Dim tdb As Object = TipoDB("strConnSQL")

        Dim Sql As String


        Sql = "SELECT HIB.IDBodega, HIB.IDCompania, HIB.IDProducto, P.Nombre AS NombreP,"
        Sql = Sql & " HIB.IDTipoContenedor, TC.Nombre AS NombreTC, HIB.IDEstadoCalidad, "
        Sql = Sql & " EC.Nombre AS NombreEC, HIB.LoteInterno, HIB.CajaXConjunto, HIB.UnidadXCaja, HIB.Asignado, HIB.Inventario"
        Sql = Sql & " FROM HistInventarioBodega AS HIB INNER JOIN"
        Sql = Sql & " Producto AS P ON HIB.IDCompania = P.IDCompania AND HIB.IDProducto = P.IDProducto INNER JOIN"
        Sql = Sql & " TipoContenedor AS TC ON HIB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        Sql = Sql & " EstadoCalidad AS EC ON HIB.IDEstadoCalidad = EC.IDEstadoCalidad"
        ' Unlike the listing queries, IDBodega and IDCompania are filtered even when they are 0,
        ' and no ORDER BY is added.
        Sql = Sql & " WHERE HIB.IDBodega = " & IDBodega.ToString & " AND HIB.IDCompania = " & IDCompania.ToString & " AND HIB.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        Sql = Sql & " AND HIB.IDTipoContenedor = " & IDTipoContenedor.ToString & " AND HIB.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        ' As in _Elimina, LoteInterno.ToString needs a non-Nothing lot.
        Sql = Sql & " AND LoteInterno = '" & Replace(LoteInterno.ToString, "'", "''") & "'"
        Sql = Sql & " AND CajaXConjunto = " & CajaXConjunto.ToString
        Sql = Sql & " AND UnidadXCaja = " & UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)

        Dim ds As DataSet

        If _EsTransaccion Then

            ds = tdb.SeleccionaDB(Sql, "HistInventarioBodega", Comando)

        Else

            ds = tdb.SeleccionaDB(Sql, "HistInventarioBodega")

        End If

        _Err = tdb.Err
        _ErrorStr = tdb.ErrorStr

        Return ds

    End Function

    Private Function _SeleccionaBusca() As DataSet

        Dim tdb As Object = TipoDB("strConnSQL")

        Dim Sql As String


        Sql = "SELECT  HIB.IDBodega, HIB.IDCompania, HIB.IDProducto, P.Nombre AS NombreP,"
        Sql = Sql & " HIB.IDTipoContenedor, TC.Nombre AS NombreTC, HIB.IDEstadoCalidad, "
        Sql = Sql & " EC.Nombre AS NombreEC, HIB.LoteInterno, HIB.CajaXConjunto, HIB.UnidadXCaja, HIB.Asignado, HIB.Inventario"
        Sql = Sql & " FROM HistInventarioBodega AS HIB INNER JOIN"
        Sql = Sql & " Producto AS P ON HIB.IDCompania = P.IDCompania AND HIB.IDProducto = P.IDProducto INNER JOIN"
        Sql = Sql & " TipoContenedor AS TC ON HIB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        Sql = Sql & " EstadoCalidad AS EC ON HIB.IDEstadoCalidad = EC.IDEstadoCalidad"
        Sql = Sql & " WHERE 1 = 1"
        ' Gives the same SQL as _Selecciona; only the test on _OrdenValido is written the other
        ' way round.
        If IDCompania <> 0 Then Sql = Sql & " AND HIB.IDCompania = " & IDCompania.ToString
        If _OrdenValido() Then
            Sql = Sql & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            Sql = Sql & " ORDER BY HIB.IDBodega, HIB.IDCompania, HIB.IDProducto, HIB.IDTipoContenedor, HIB.IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja"
        End If

        Dim ds As DataSet

        If _EsTransaccion Then

            ds = tdb.SeleccionaDB(Sql, "HistInventarioBodega", Comando)

        Else

            ds = tdb.SeleccionaDB(Sql, "HistInventarioBodega")

        End If

        _Err = tdb.Err
        _ErrorStr = tdb.ErrorStr

        Return ds

    End Function

    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim tdb As Object = TipoDB("strConnSQL")

        Dim Sql As String


        Sql = "SELECT HIB.IDBodega, HIB.IDCompania, HIB.IDProducto, P.Nombre AS NombreP, HIB.IDTipoContenedor,"
        Sql = Sql & " TC.Nombre AS NombreTC, HIB.IDEstadoCalidad,EC.Nombre AS NombreEC, HIB.LoteInterno, HIB.CajaXConjunto,"
        Sql = Sql & " HIB.UnidadXCaja, HIB.Asignado, HIB.Inventario"
        Sql = Sql & " FROM HistInventarioBodega AS HIB INNER JOIN"
        Sql = Sql & " Producto AS P ON HIB.IDCompania = P.IDCompania AND HIB.IDProducto = P.IDProducto INNER JOIN"
        Sql = Sql & " TipoContenedor AS TC ON HIB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        Sql = Sql & " EstadoCalidad AS EC ON HIB.IDEstadoCalidad = EC.IDEstadoCalidad"
        Sql = Sql & " WHERE 1 = 1"
        ' Each filter is added only when its property holds a value: 0 for the numeric keys,
        ' Nothing for the strings. A key whose real value is 0 therefore cannot be searched for.
        ' With IDBodega 3 and everything else unset, the only filter is AND HIB.IDBodega = 3.
        If IDBodega <> 0 Then Sql = Sql & " AND HIB.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then Sql = Sql & " AND HIB.IDCompania = " & IDCompania.ToString
        ' Visual Basic treats Nothing and an empty string as equal in this comparison, so an empty
        ' IDProducto also skips the filter.
        If IDProducto <> Nothing Then Sql = Sql & " AND HIB.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        If IDTipoContenedor <> 0 Then Sql = Sql & " AND HIB.IDTipoContenedor = " & IDTipoContenedor.ToString
        If IDEstadoCalidad <> Nothing Then Sql = Sql & " AND HIB.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        If LoteInterno <> Nothing Then Sql = Sql & " AND LoteInterno = '" & Replace(LoteInterno, "'", "''") & "'"
        If CajaXConjunto <> 0 Then Sql = Sql & " AND CajaXConjunto = " & CajaXConjunto.ToString
        ' UnidadXCaja is compared after rounding, so a value that rounds to 0 at nDECIMALES places
        ' adds no filter.
        If UnidadXCaja <> 0 Then Sql = Sql & " AND UnidadXCaja = " & UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)
        If Not _OrdenValido() Then
            Sql = Sql & " ORDER BY HIB.IDBodega, HIB.IDCompania, HIB.IDProducto, HIB.IDTipoContenedor, HIB.IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja"
        Else
            Sql = Sql & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim ds As DataSet

        If _EsTransaccion Then

            ds = tdb.SeleccionaDB(Sql, "HistInventarioBodega", Comando)

        Else

            ds = tdb.SeleccionaDB(Sql, "HistInventarioBodega")

        End If

        _Err = tdb.Err
        _ErrorStr = tdb.ErrorStr

        Return ds

    End Function

    ''' <summary>
    ''' Reads the row matching the current key and copies its columns back into the properties.
    ''' Decimal values are rounded again because they pass through the property setters. If the
    ''' select itself fails, the properties are left untouched and _Err stays as the helper set it.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim ds As DataSet = _SeleccionaLlave()
        Dim dt As DataTable = Nothing

        If Not _Err Then

            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then

                ' Item returns Object, and each value is converted implicitly to the property
                ' type; a DBNull in any column would raise InvalidCastException here.
                IDBodega = dt.Rows(0).Item("IDBodega")
                IDCompania = dt.Rows(0).Item("IDCompania")
                IDProducto = dt.Rows(0).Item("IDProducto")
                IDTipoContenedor = dt.Rows(0).Item("IDTipoContenedor")
                IDEstadoCalidad = dt.Rows(0).Item("IDEstadoCalidad")
                LoteInterno = dt.Rows(0).Item("LoteInterno")
                CajaXConjunto = dt.Rows(0).Item("CajaXConjunto")
                UnidadXCaja = dt.Rows(0).Item("UnidadXCaja")
                Asignado = dt.Rows(0).Item("Asignado")
                Inventario = dt.Rows(0).Item("Inventario")

            Else

                ' An empty result is reported as an error with a message that lists every key
                ' value searched for, so callers need check only _Err.
                _Err = True
                _ErrorStr = "Falta información en la entidad HistInventarioBodega para el IDBodega " & IDBodega.ToString & " IDCompania " & IDCompania.ToString & " IDProducto " & IDProducto & " IDTipoContenedor " & IDTipoContenedor.ToString & " IDEstadoCalidad " & IDEstadoCalidad & " LoteInterno " & LoteInterno & " CajaXConjunto " & CajaXConjunto.ToString & " UnidadXCaja " & UnidadXCaja.ToString

            End If

        End If

        ' Both the DataSet and the table are disposed whether or not a row was found, since the
        ' values have already been copied into the properties.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    Private Function _OrdenValido() As Boolean

        ' With either sort part empty, no custom order is used and the caller falls back to
        ' ordering by the full key.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return False

        ' One sort item is an optionally bracketed identifier, optionally prefixed by dotted
        ' qualifiers, and optionally followed by ASC or DESC. CampoOrdena may list several items
        ' separated by commas. The last item takes its direction from TipoOrdena only.
        ' For example, CampoOrdena "HIB.Inventario" with TipoOrdena "desc"
        ' passes and gives ORDER BY HIB.Inventario desc.
        Dim Nombre As String = "(\[?\w+\]?\.)*\[?\w+\]?"
        Dim Campo As String = Nombre & "(\s+(ASC|DESC))?"

        ' Both patterns are anchored to the whole string, so any character outside identifiers,
        ' brackets, dots, commas, whitespace and ASC or DESC rejects the order. "HIB.IDProducto
        ' ASC, P.Nombre" with "DESC" passes; "P.Nombre; x" fails on the semicolon.
        Return Regex.IsMatch(CStr(CampoOrdena), "^\s*(" & Campo & "\s*,\s*)*" & Nombre & "\s*$", RegexOptions.IgnoreCase) AndAlso _
            Regex.IsMatch(CStr(TipoOrdena), "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)

    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Int32) As String

        Dim Sql As String

        _ComboSeleccion = Sql

    End Function

    Public Sub Agrega()

        _Agrega()

    End Sub

    Public Sub Elimina()

        _Elimina()

    End Sub

    ''' <summary>
    ''' The enum value widens to Int32 when passed on, so only its four defined values produce a SET
    ''' clause.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)

        _Modifica(TipoModificacion)

    End Sub

    Public Function Selecciona() As DataSet

        Selecciona = _Selecciona()

    End Function

    Public Function SeleccionaLlave() As DataSet

        SeleccionaLlave = _SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca() As DataSet

        SeleccionaBusca = _SeleccionaBusca()

    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet

        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()

    End Function

    ''' <summary>
    ''' Loads the properties from the stored row; callers must check _Err, because a missing row is
    ''' reported there and not thrown.
    ''' </summary>
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        ' Always offers the single search field IDBodega; the list object is passed ByRef so
        ' _ComboBusqueda can fill it.
        _ComboBusqueda("IDBodega", ddlBusqueda)

    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Int32) As String

        ComboSeleccion = _ComboSeleccion(Seleccion)

    End Function


End Class
