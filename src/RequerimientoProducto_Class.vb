' Stores one row of the RequerimientoProducto table (quantity figures per company and product) in
' properties, and builds SQL text for insert, update, delete and several selects. Each statement
' runs through the late-bound object returned by TipoDB("strConnSQL"). Public methods are thin
' wrappers over private underscore versions that read the current property values, so callers set
' the key and data properties first and then call Agrega, Modifica, Elimina or a Selecciona
' variant. Once Comando is assigned, every later call passes that command along so the work joins
' the caller's transaction. After each database call the object's Err and ErrorStr are copied into
' _Err and _ErrorStr, and SeleccionaProceso loads one row back into the properties.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient

Public Class RequerimientoProducto_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Declared without a type, so it is an Object that holds whatever command the caller supplies;
    ''' it is only set through the Comando property and is handed unchanged to EjecutaDB and
    ''' SeleccionaDB.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Becomes True the first time Comando is assigned, and nothing in this class sets it back to
    ''' False, so an object stays in transaction mode even after _Reinicia.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _IDCompania As Long
    Private _IDProducto As String
    Private _CantidadPromedio As Double
    Private _CantidadInventarioMinimo As Double
    Private _CantidadMinima As Double
    Private _CantidadMaxima As Double
    Private _CantidadDisponible As Double
    Private _CantidadPorRecibir As Double
    Private _CantidadPorOrdenar As Double
    ''' <summary>
    ''' Written between single quotes in the insert and update, and compared as text in
    ''' _SeleccionaBuscaGeneral.
    ''' </summary>
    Private _EsProductoSustituto As String
    ''' <summary>
    ''' Nothing or an empty string is stored as SQL NULL. The selects join this column back to
    ''' Producto with a LEFT OUTER JOIN, so a row without a base product still appears with a null
    ''' NombreProductoBase.
    ''' </summary>
    Private _IDProductoBase As String
    ''' <summary>
    ''' IDBodega and Dia are read only by the CalendarioCompra query; inserts, updates, deletes and
    ''' the other selects ignore them.
    ''' </summary>
    Private _IDBodega As Long
    Private _Dia As String
    ''' <summary>
    ''' The three name fields are filled only by _SeleccionaProceso from the joined Compania and
    ''' Producto tables, which is why their properties have no setter.
    ''' </summary>
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreProductoBase As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Assigning any value, even Nothing, switches the object to passing Comando on every
            ' later database call.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounded to nDECIMALES places on both set and get, using Math.Round's default
    ''' round-half-to-even; with 2 places, 2.125 is stored as 2.12 and 2.375 as 2.38. The other
    ''' quantity properties follow the same rule, so values written to SQL already carry the
    ''' rounding.
    ''' </summary>
    Public Property CantidadPromedio() As Double
        Get
            Return Math.Round(_CantidadPromedio, LORSANIX.General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadPromedio = Math.Round(Value, LORSANIX.General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadInventarioMinimo() As Double
        Get
            Return Math.Round(_CantidadInventarioMinimo, LORSANIX.General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadInventarioMinimo = Math.Round(Value, LORSANIX.General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadMinima() As Double
        Get
            Return Math.Round(_CantidadMinima, LORSANIX.General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadMinima = Math.Round(Value, LORSANIX.General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadMaxima() As Double
        Get
            Return Math.Round(_CantidadMaxima, LORSANIX.General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadMaxima = Math.Round(Value, LORSANIX.General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadDisponible() As Double
        Get
            Return Math.Round(_CantidadDisponible, LORSANIX.General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadDisponible = Math.Round(Value, LORSANIX.General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadPorRecibir() As Double
        Get
            Return Math.Round(_CantidadPorRecibir, LORSANIX.General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadPorRecibir = Math.Round(Value, LORSANIX.General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadPorOrdenar() As Double
        Get
            Return Math.Round(_CantidadPorOrdenar, LORSANIX.General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadPorOrdenar = Math.Round(Value, LORSANIX.General_Module.nDECIMALES)
        End Set
    End Property

    Public Property EsProductoSustituto() As String
        Get
            Return _EsProductoSustituto
        End Get
        Set(ByVal Value As String)
            _EsProductoSustituto = Value
        End Set
    End Property

    Public Property IDProductoBase() As String
        Get
            Return _IDProductoBase
        End Get
        Set(ByVal Value As String)
            _IDProductoBase = Value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property Dia() As String
        Get
            Return _Dia
        End Get
        Set(ByVal Value As String)
            _Dia = Value
        End Set
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    Public ReadOnly Property NombreProductoBase() As String
        Get
            Return _NombreProductoBase
        End Get
    End Property

    ''' <summary>
    ''' The Integer passed to _ComboSeleccion is matched against these members, which start at 0.
    ''' Their order mirrors the column list sent to _ComboBusqueda in ComboBusqueda, so position 0
    ''' is IDProducto and position 8 is CantidadPorOrdenar; keep the two in step when adding a
    ''' column.
    ''' </summary>
    Private Enum TipoBusqueda
        IDProducto
        Nombre
        CantidadPromedio
        CantidadInventarioMinimo
        CantidadMinima
        CantidadMaxima
        CantidadDisponible
        CantidadPorRecibir
        CantidadPorOrdenar
    End Enum

    ''' <summary>
    ''' Selects the scope of the bulk delete built in _CreaCadenaEliminacion; Compania removes every
    ''' row of one company.
    ''' </summary>
    Public Enum TipoEliminacion
        Compania
    End Enum


    ''' <summary>
    ''' Inserts one row from the current properties. IDProducto and IDProductoBase have their single
    ''' quotes doubled so each stays inside one SQL string literal; for example, O'Neil is written
    ''' as 'O''Neil'.
    ''' </summary>
    Private Sub _Agrega()

        Dim Base As Object
        Dim Cadena As String

        ' Base is an Object, so EjecutaDB, Err and ErrorStr are resolved at run time; Option
        ' Strict Off is what allows these late-bound calls.
        Base = TipoDB("strConnSQL")

        Cadena = "INSERT INTO RequerimientoProducto(IDCompania, IDProducto, CantidadPromedio,"
        Cadena = Cadena & " CantidadInventarioMinimo, CantidadMinima, CantidadMaxima, CantidadDisponible,"
        Cadena = Cadena & " CantidadPorRecibir, CantidadPorOrdenar, EsProductoSustituto, IDProductoBase)"
        Cadena = Cadena & " VALUES(" & IDCompania.ToString & ",'" & Replace(IDProducto, "'", "''") & "',"
        ' InvariantCulture keeps a dot as the decimal separator. 12.5 is written as 12.5 and never
        ' as 12,5, which would split into two values in the VALUES list under a comma-decimal
        ' culture.
        Cadena = Cadena & CantidadPromedio.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & CantidadInventarioMinimo.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & CantidadMinima.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & CantidadMaxima.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & CantidadDisponible.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & CantidadPorRecibir.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & CantidadPorOrdenar.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & EsProductoSustituto & "',"
        ' In Visual Basic, a String compared = Nothing is also True for an empty string, so both
        ' produce NULL. IIf evaluates both branches before choosing one.
        Cadena = Cadena & IIf(IDProductoBase = Nothing, "NULL", "'" & Replace(IDProductoBase, "'", "''") & "'") & ")"

        ' With a command set, the statement runs on it inside the caller's transaction; otherwise
        ' EjecutaDB is called without one.
        If _EsTransaccion = True Then
            Base.EjecutaDB(Cadena, Comando)
        Else
            Base.EjecutaDB(Cadena)
        End If

        ' Failures are not raised as exceptions here; the state is copied so that callers can
        ' check _Err and _ErrorStr after each call.
        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes the single row keyed by IDCompania and IDProducto. An IDCompania of 0 is still
    ''' written into the WHERE clause, so it matches company 0 and does not widen the delete.
    ''' </summary>
    Private Sub _Elimina()

        Dim Base As Object
        Dim Cadena As String

        Base = TipoDB("strConnSQL")

        Cadena = "DELETE FROM RequerimientoProducto"
        Cadena = Cadena & " WHERE IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If _EsTransaccion = True Then
            Base.EjecutaDB(Cadena, Comando)
        Else
            Base.EjecutaDB(Cadena)
        End If

        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Sub


    ''' <summary>
    ''' Cadena starts as a bare DELETE, and each Case appends its WHERE clause. For Compania only
    ''' the company filter is added, so all product rows of IDCompania are removed.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String

        Dim Cadena As String
        Cadena = "DELETE FROM RequerimientoProducto"
        Select Case TipoEliminacion

            Case TipoEliminacion.Compania
                Cadena = Cadena & " WHERE IDCompania = " & IDCompania.ToString
        End Select

        Return Cadena
    End Function


    ''' <summary>
    ''' Bulk delete by scope. It shares the transaction switch and error copying of the keyed
    ''' delete.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)

        Dim Base As Object
        Dim Cadena As String
        Base = TipoDB("strConnSQL")
        Cadena = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion = True Then
            Base.EjecutaDB(Cadena, Comando)
        Else
            Base.EjecutaDB(Cadena)
        End If

        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Sub

    ''' <summary>
    ''' Updates every non-key column of the row keyed by IDCompania and IDProducto. The key columns
    ''' appear only in the WHERE clause, so this method cannot change them.
    ''' </summary>
    Private Sub _Modifica()

        Dim Base As Object
        Dim Cadena As String

        Base = TipoDB("strConnSQL")

        Cadena = "UPDATE RequerimientoProducto"
        ' The padding inside the strings only aligns the source; SQL ignores the extra spaces.
        Cadena = Cadena & " SET CantidadPromedio         = " & CantidadPromedio.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & " CantidadInventarioMinimo = " & CantidadInventarioMinimo.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & " CantidadMinima           = " & CantidadMinima.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & " CantidadMaxima           = " & CantidadMaxima.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & " CantidadDisponible       = " & CantidadDisponible.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & " CantidadPorRecibir       = " & CantidadPorRecibir.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & " CantidadPorOrdenar       = " & CantidadPorOrdenar.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Cadena = Cadena & " EsProductoSustituto      = '" & EsProductoSustituto & "',"
        Cadena = Cadena & " IDProductoBase           = " & IIf(IDProductoBase = Nothing, "NULL", "'" & Replace(IDProductoBase, "'", "''") & "'")
        Cadena = Cadena & " WHERE IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If _EsTransaccion = True Then
            Base.EjecutaDB(Cadena, Comando)
        Else
            Base.EjecutaDB(Cadena)
        End If

        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Sub


    ''' <summary>
    ''' Lists rows with company, product and base product names. CampoOrdena and TipoOrdena must be
    ''' set before the call, because the ORDER BY clause is appended with no default sort.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim Base
        Dim Cadena As String

        Base = TipoDB("strConnSQL")

        Cadena = "SELECT RP.IDCompania, Cia.Nombre AS NombreCompania, RP.IDProducto, P.Nombre AS NombreProducto, RP.CantidadPromedio, RP.CantidadInventarioMinimo, "
        Cadena = Cadena & " RP.CantidadMinima, RP.CantidadMaxima, RP.CantidadDisponible, RP.CantidadPorRecibir, RP.CantidadPorOrdenar, RP.EsProductoSustituto, RP.IDProductoBase, "
        Cadena = Cadena & " PB.Nombre AS NombreProductoBase"
        Cadena = Cadena & " FROM RequerimientoProducto AS RP INNER JOIN"
        Cadena = Cadena & " Compania AS Cia ON RP.IDCompania = Cia.IDCompania INNER JOIN"
        Cadena = Cadena & " Producto AS P ON RP.IDCompania = P.IDCompania AND RP.IDProducto = P.IDProducto LEFT OUTER JOIN"
        Cadena = Cadena & " Producto AS PB ON RP.IDCompania = PB.IDCompania AND RP.IDProductoBase = PB.IDProducto"
        ' WHERE 1 = 1 lets each optional filter start with AND, whichever filters are present.
        Cadena = Cadena & " WHERE 1 = 1"

        ' A Long compared with Nothing is compared with 0, so an IDCompania of 0 lists every
        ' company.
        If IDCompania <> Nothing Then
            Cadena = Cadena & " AND RP.IDCompania = " & IDCompania.ToString
        End If


        Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion = True Then
            _Selecciona = Base.SeleccionaDB(Cadena, "RequerimientoProducto", Comando)
        Else
            _Selecciona = Base.SeleccionaDB(Cadena, "RequerimientoProducto")
        End If

        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Function

    Public Enum TipoConsulta
        CalendarioCompra
    End Enum

    ''' <summary>
    ''' Joins each requirement row to the purchase calendar of its product's division and to the
    ''' product's configuration. Only rows for IDCompania, for warehouse IDBodega on both joined
    ''' tables, and for day Dia are kept. The inner joins drop products that lack a calendar entry
    ''' or a configuration for that warehouse. Here the company filter is always applied, even when
    ''' IDCompania is 0.
    ''' </summary>
    Public Function _CreaCadenaConsultaCalendarioCompra(ByVal cadOuter As String) As String

        Dim Cadena As String

        Cadena = "SELECT RP.IDCompania, Cia.Nombre AS NombreCompania, RP.IDProducto, P.Nombre AS NombreProducto, CC.TipoPromedio, CC.TipoCalculo, CC.FechaInicio, CC.FechaFin, "
        Cadena = Cadena & " RP.CantidadPromedio, RP.CantidadInventarioMinimo, RP.CantidadMinima, RP.CantidadMaxima, RP.CantidadDisponible, RP.CantidadPorRecibir, "
        Cadena = Cadena & " RP.CantidadPorOrdenar, RP.EsProductoSustituto, RP.IDProductoBase, PB.Nombre AS NombreProductoBase, CP.DiasInventarioSeguro, "
        Cadena = Cadena & " CP.DiasEntregaProveedor"
        Cadena = Cadena & " FROM RequerimientoProducto AS RP INNER JOIN"
        Cadena = Cadena & " Compania AS Cia ON RP.IDCompania = Cia.IDCompania INNER JOIN"
        Cadena = Cadena & " Producto AS P ON RP.IDCompania = P.IDCompania AND RP.IDProducto = P.IDProducto INNER JOIN"
        Cadena = Cadena & " CalendarioCompra AS CC ON P.IDCompania = CC.IDCompania AND P.IDDivisionProducto = CC.IDDivisionProducto INNER JOIN"
        Cadena = Cadena & " ConfiguracionProducto AS CP ON RP.IDCompania = CP.IDCompania AND RP.IDProducto = CP.IDProducto LEFT OUTER JOIN"
        Cadena = Cadena & " Producto AS PB ON RP.IDCompania = PB.IDCompania AND RP.IDProductoBase = PB.IDProducto"

        Cadena = Cadena & " WHERE RP.IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND CC.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND CC.Dia = '" & Dia & "'"
        Cadena = Cadena & " AND CP.IDBodega = " & IDBodega.ToString

        ' Uses the caller's sort when both parts are set, and otherwise sorts by company and then
        ' product. Empty strings count as Nothing in this test.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            Cadena = Cadena & " ORDER BY RP.IDCompania, RP.IDProducto"
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Dispatches on TipoConsulta to the matching query builder and returns Nothing when no Case
    ''' matches.
    ''' </summary>
    Public Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta, ByVal cadOuter As String) As String

        Select Case OpcionConsulta

            Case TipoConsulta.CalendarioCompra
                Return _CreaCadenaConsultaCalendarioCompra(cadOuter)

        End Select

        Return Nothing
    End Function


    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta, passing the result of CadenaOuter to the builder,
    ''' with the same transaction switch and error copying as the other selects.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        Dim Base
        Dim Cadena As String
        Base = TipoDB("strConnSQL")
        Dim cadOuter As String
        cadOuter = CadenaOuter()

        Cadena = _CreaCadenaConsulta(OpcionConsulta, cadOuter)

        If _EsTransaccion = True Then
            _Selecciona = Base.SeleccionaDB(Cadena, "RequerimientoProducto", Comando)
        Else
            _Selecciona = Base.SeleccionaDB(Cadena, "RequerimientoProducto")
        End If

        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Function

    ''' <summary>
    ''' Reads the row with the full key. Unlike _Selecciona, it always filters on company and
    ''' product, so a result holds at most the rows for that key.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim Base
        Dim Cadena As String

        Base = TipoDB("strConnSQL")

        Cadena = "SELECT  RP.IDCompania, Cia.Nombre AS NombreCompania, RP.IDProducto, P.Nombre AS NombreProducto, RP.CantidadPromedio, RP.CantidadInventarioMinimo, "
        Cadena = Cadena & " RP.CantidadMinima, RP.CantidadMaxima, RP.CantidadDisponible, RP.CantidadPorRecibir, RP.CantidadPorOrdenar, RP.EsProductoSustituto, RP.IDProductoBase, "
        Cadena = Cadena & " PB.Nombre AS NombreProductoBase"
        Cadena = Cadena & " FROM RequerimientoProducto AS RP INNER JOIN"
        Cadena = Cadena & " Compania AS Cia ON RP.IDCompania = Cia.IDCompania INNER JOIN"
        Cadena = Cadena & " Producto AS P ON RP.IDCompania = P.IDCompania AND RP.IDProducto = P.IDProducto LEFT OUTER JOIN"
        Cadena = Cadena & " Producto AS PB ON RP.IDCompania = PB.IDCompania AND RP.IDProductoBase = PB.IDProducto"
        Cadena = Cadena & " WHERE RP.IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND RP.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If _EsTransaccion = True Then
            _SeleccionaLlave = Base.SeleccionaDB(Cadena, "RequerimientoProducto", Comando)
        Else
            _SeleccionaLlave = Base.SeleccionaDB(Cadena, "RequerimientoProducto")
        End If

        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Function


    ''' <summary>
    ''' Works like _Selecciona, plus one filter chosen by CampoBusca with value ValorBusca. Text
    ''' columns use a prefix LIKE, so ValorBusca "AB" matches "AB" and "ABC". Quantity columns are
    ''' compared for equality with the quoted text, and SQL Server converts it to a number. A
    ''' CampoBusca with no matching Case adds no filter.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim Base
        Dim Cadena As String

        Base = TipoDB("strConnSQL")

        Cadena = "SELECT RP.IDCompania, Cia.Nombre AS NombreCompania, RP.IDProducto, P.Nombre AS NombreProducto, RP.CantidadPromedio, RP.CantidadInventarioMinimo, "
        Cadena = Cadena & " RP.CantidadMinima, RP.CantidadMaxima, RP.CantidadDisponible, RP.CantidadPorRecibir, RP.CantidadPorOrdenar, RP.EsProductoSustituto, RP.IDProductoBase, "
        Cadena = Cadena & " PB.Nombre AS NombreProductoBase"
        Cadena = Cadena & " FROM RequerimientoProducto AS RP INNER JOIN"
        Cadena = Cadena & " Compania AS Cia ON RP.IDCompania = Cia.IDCompania INNER JOIN"
        Cadena = Cadena & " Producto AS P ON RP.IDCompania = P.IDCompania AND RP.IDProducto = P.IDProducto LEFT OUTER JOIN"
        Cadena = Cadena & " Producto AS PB ON RP.IDCompania = PB.IDCompania AND RP.IDProductoBase = PB.IDProducto"
        Cadena = Cadena & " WHERE 1 = 1"

        If IDCompania <> Nothing Then
            Cadena = Cadena & " AND RP.IDCompania = " & IDCompania.ToString
        End If

        Select Case CampoBusca

            ' When IDCompania is also nonzero, both company conditions apply together.
            Case "IDCompania"
                Cadena = Cadena & " AND RP.IDCompania = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Compania"
                Cadena = Cadena & " AND Cia.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDProducto"
                Cadena = Cadena & " AND RP.IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Nombre"
                Cadena = Cadena & " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "CantidadPromedio"
                Cadena = Cadena & " AND RP.CantidadPromedio = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "CantidadInventarioMinimo"
                Cadena = Cadena & " AND RP.CantidadInventarioMinimo = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "CantidadMinima"
                Cadena = Cadena & " AND RP.CantidadMinima = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "CantidadMaxima"
                Cadena = Cadena & " AND RP.CantidadMaxima = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "CantidadDisponible"
                Cadena = Cadena & " AND RP.CantidadDisponible = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "CantidadPorRecibir"
                Cadena = Cadena & " AND RP.CantidadPorRecibir = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "CantidadPorOrdenar"
                Cadena = Cadena & " AND RP.CantidadPorOrdenar = '" & Replace(ValorBusca, "'", "''") & "'"

        End Select

        ' As in _Selecciona, there is no default sort here, so CampoOrdena and TipoOrdena must be
        ' set by the caller.
        Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion = True Then
            _SeleccionaBusca = Base.SeleccionaDB(Cadena, "RequerimientoProducto", Comando)
        Else
            _SeleccionaBusca = Base.SeleccionaDB(Cadena, "RequerimientoProducto")
        End If

        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Function


    ''' <summary>
    ''' Loads the row for IDCompania and IDProducto into this object. Quantities go through their
    ''' setters and are rounded; the names go straight into the read-only fields.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim oDataSet As DataSet
        Dim oDataTable As DataTable = Nothing


        oDataSet = _SeleccionaLlave()

        ' When the query failed, loading is skipped and _Err and _ErrorStr keep what the database
        ' object reported.
        If Not _Err Then

            oDataTable = oDataSet.Tables(0)


            If oDataTable.Rows.Count > 0 Then
                ' Option Strict Off lets each DataRow Item convert implicitly to the type of the
                ' property it is assigned to.
                IDCompania = oDataTable.Rows(0).Item("IDCompania")
                _NombreCompania = oDataTable.Rows(0).Item("NombreCompania")
                IDProducto = oDataTable.Rows(0).Item("IDProducto")
                _NombreProducto = oDataTable.Rows(0).Item("NombreProducto")
                CantidadPromedio = oDataTable.Rows(0).Item("CantidadPromedio")
                CantidadInventarioMinimo = oDataTable.Rows(0).Item("CantidadInventarioMinimo")
                CantidadMinima = oDataTable.Rows(0).Item("CantidadMinima")
                CantidadMaxima = oDataTable.Rows(0).Item("CantidadMaxima")
                CantidadDisponible = oDataTable.Rows(0).Item("CantidadDisponible")
                CantidadPorRecibir = oDataTable.Rows(0).Item("CantidadPorRecibir")
                CantidadPorOrdenar = oDataTable.Rows(0).Item("CantidadPorOrdenar")
                EsProductoSustituto = oDataTable.Rows(0).Item("EsProductoSustituto")
                ' Only these two columns are checked for DBNull, because the base product is
                ' optional and comes from the LEFT OUTER JOIN; IIf evaluates both branches before
                ' choosing.
                IDProductoBase = IIf(oDataTable.Rows(0).IsNull("IDProductoBase"), Nothing, oDataTable.Rows(0).Item("IDProductoBase"))
                _NombreProductoBase = IIf(oDataTable.Rows(0).IsNull("NombreProductoBase"), Nothing, oDataTable.Rows(0).Item("NombreProductoBase"))
            Else
                ' An empty result is reported as an error, so callers detect a missing row in the
                ' same way as a database failure.
                _Err = True
                _ErrorStr = "Falta información en la entidad RequerimientoProducto para la IDCompania " & IDCompania.ToString & " IDProducto " & IDProducto
            End If
        End If

        ' Both objects are disposed whether or not the load succeeded.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        If Not oDataTable Is Nothing Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns a dropdown index into a search column name: 0 gives IDProducto and 2 gives
    ''' CantidadPromedio. Indexes outside 0 to 8 return Nothing. The names match the CampoBusca
    ''' cases in _SeleccionaBusca.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        _ComboSeleccion = Nothing

        Select Case Seleccion

            Case TipoBusqueda.IDProducto
                _ComboSeleccion = "IDProducto"
            Case TipoBusqueda.Nombre
                _ComboSeleccion = "Nombre"
            Case TipoBusqueda.CantidadPromedio
                _ComboSeleccion = "CantidadPromedio"
            Case TipoBusqueda.CantidadInventarioMinimo
                _ComboSeleccion = "CantidadInventarioMinimo"
            Case TipoBusqueda.CantidadMinima
                _ComboSeleccion = "CantidadMinima"
            Case TipoBusqueda.CantidadMaxima
                _ComboSeleccion = "CantidadMaxima"
            Case TipoBusqueda.CantidadDisponible
                _ComboSeleccion = "CantidadDisponible"
            Case TipoBusqueda.CantidadPorRecibir
                _ComboSeleccion = "CantidadPorRecibir"
            Case TipoBusqueda.CantidadPorOrdenar
                _ComboSeleccion = "CantidadPorOrdenar"

        End Select

    End Function


    ''' <summary>
    ''' Clears the key and data properties and the error state. Quantities go through their setters
    ''' and become 0. The name fields, IDBodega, Dia, and Comando with its transaction flag keep
    ''' their values.
    ''' </summary>
    Private Sub _Reinicia()

        IDCompania = Nothing
        IDProducto = Nothing
        CantidadPromedio = Nothing
        CantidadInventarioMinimo = Nothing
        CantidadMinima = Nothing
        CantidadMaxima = Nothing
        CantidadDisponible = Nothing
        CantidadPorRecibir = Nothing
        CantidadPorOrdenar = Nothing
        EsProductoSustituto = Nothing
        IDProductoBase = Nothing

        _Err = False
        _ErrorStr = Nothing

    End Sub

    ''' <summary>
    ''' Query by example: each property that is not Nothing adds a condition, so a freshly reset
    ''' object lists every row. For Long and Double, Nothing equals 0, so a company or quantity of 0
    ''' adds no filter. IDProducto and IDProductoBase match as prefixes; the other values must match
    ''' exactly.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim Base
        Dim Cadena As String

        Base = TipoDB("strConnSQL")

        Cadena = "SELECT RP.IDCompania, Cia.Nombre AS NombreCompania, RP.IDProducto, P.Nombre AS NombreProducto, RP.CantidadPromedio, RP.CantidadInventarioMinimo, "
        Cadena = Cadena & " RP.CantidadMinima, RP.CantidadMaxima, RP.CantidadDisponible, RP.CantidadPorRecibir, RP.CantidadPorOrdenar, RP.EsProductoSustituto, RP.IDProductoBase, "
        Cadena = Cadena & " PB.Nombre AS NombreProductoBase"
        Cadena = Cadena & " FROM RequerimientoProducto AS RP INNER JOIN"
        Cadena = Cadena & " Compania AS Cia ON RP.IDCompania = Cia.IDCompania INNER JOIN"
        Cadena = Cadena & " Producto AS P ON RP.IDCompania = P.IDCompania AND RP.IDProducto = P.IDProducto LEFT OUTER JOIN"
        Cadena = Cadena & " Producto AS PB ON RP.IDCompania = PB.IDCompania AND RP.IDProductoBase = PB.IDProducto"
        Cadena = Cadena & " WHERE 1 = 1"

        If IDCompania <> Nothing Then
            Cadena = Cadena & " AND RP.IDCompania = " & IDCompania.ToString
        End If

        If IDProducto <> Nothing Then
            Cadena = Cadena & " AND RP.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "%'"
        End If

        If CantidadPromedio <> Nothing Then
            Cadena = Cadena & " AND RP.CantidadPromedio = " & CantidadPromedio.ToString
        End If

        If CantidadInventarioMinimo <> Nothing Then
            Cadena = Cadena & " AND RP.CantidadInventarioMinimo = " & CantidadInventarioMinimo.ToString
        End If

        If CantidadMinima <> Nothing Then
            Cadena = Cadena & " AND RP.CantidadMinima = " & CantidadMinima.ToString
        End If

        If CantidadMaxima <> Nothing Then
            Cadena = Cadena & " AND RP.CantidadMaxima = " & CantidadMaxima.ToString
        End If

        If CantidadDisponible <> Nothing Then
            Cadena = Cadena & " AND RP.CantidadDisponible = " & CantidadDisponible.ToString
        End If

        If CantidadPorRecibir <> Nothing Then
            Cadena = Cadena & " AND RP.CantidadPorRecibir = " & CantidadPorRecibir.ToString
        End If

        If CantidadPorOrdenar <> Nothing Then
            Cadena = Cadena & " AND RP.CantidadPorOrdenar = " & CantidadPorOrdenar.ToString
        End If

        If EsProductoSustituto <> Nothing Then
            Cadena = Cadena & " AND RP.EsProductoSustituto = '" & Replace(EsProductoSustituto, "'", "''") & "'"
        End If

        If IDProductoBase <> Nothing Then
            Cadena = Cadena & " AND RP.IDProductoBase LIKE '" & Replace(IDProductoBase, "'", "''") & "%'"
        End If

        ' Falls back to sorting by company and then product when either sort part is empty.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            Cadena = Cadena & " ORDER BY RP.IDCompania,RP.IDProducto"
        End If

        If _EsTransaccion = True Then
            _SeleccionaBuscaGeneral = Base.SeleccionaDB(Cadena, "RequerimientoProducto", Comando)
        Else
            _SeleccionaBuscaGeneral = Base.SeleccionaDB(Cadena, "RequerimientoProducto")
        End If

        _Err = Base.Err
        _ErrorStr = Base.ErrorStr

    End Function


    ''' <summary>
    ''' Each public method below delegates directly to its private counterpart, which reads the
    ''' properties as they stand at call time.
    ''' </summary>
    Public Sub Agrega()

        _Agrega()

    End Sub

    ''' <summary>
    ''' Set IDCompania and IDProducto first, because they form the WHERE clause.
    ''' </summary>
    Public Sub Elimina()

        _Elimina()

    End Sub

    ''' <summary>
    ''' Removes all rows in the chosen scope; for Compania, only IDCompania needs to be set.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)

        _Elimina(TipoEliminacion)

    End Sub

    ''' <summary>
    ''' Set both key properties and every data property first, because each data column is
    ''' overwritten.
    ''' </summary>
    Public Sub Modifica()

        _Modifica()

    End Sub

    Public Function Selecciona() As DataSet

        Return _Selecciona()

    End Function

    ''' <summary>
    ''' Set IDCompania, IDBodega and Dia first for the CalendarioCompra query.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        Return _Selecciona(OpcionConsulta)

    End Function

    Public Function SeleccionaLlave() As DataSet

        Return _SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca() As DataSet

        Return _SeleccionaBusca()

    End Function

    ''' <summary>
    ''' After the call, check _Err; the properties are filled only when a matching row was found.
    ''' </summary>
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet

        Return _SeleccionaBuscaGeneral()

    End Function

    ''' <summary>
    ''' Passes the searchable columns as a comma-separated list to _ComboBusqueda to fill
    ''' ddlBusqueda. The list order must match TipoBusqueda so that ComboSeleccion maps a chosen
    ''' index back to the same column.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        _ComboBusqueda("IDProducto, Nombre, CantidadPromedio, CantidadInventarioMinimo, CantidadMinima, CantidadMaxima, CantidadDisponible, CantidadPorRecibir, CantidadPorOrdenar", ddlBusqueda)

    End Sub

    ''' <summary>
    ''' bAlias is passed through to _ComboSeleccion unchanged.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        Return _ComboSeleccion(Seleccion, bAlias)

    End Function

    ''' <summary>
    ''' Resetting does not leave transaction mode; see _EsTransaccion.
    ''' </summary>
    Public Sub Reinicia()

        _Reinicia()

    End Sub

End Class
