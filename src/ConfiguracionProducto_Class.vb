' Maps one product's settings for a warehouse and company (label, origin, safety-stock days,
' supplier lead days) to rows of the ConfiguracionProducto table and back. Each public method
' forwards to a private worker that builds a SQL statement from the current property values, runs
' it through the object returned by TipoDB("strConnSQL"), and copies that object's Err and
' ErrorStr into the entity's error state. Callers must therefore check that state after every
' call. The key is the triple IDBodega, IDCompania, IDProducto, which must be set before Elimina,
' Modifica, SeleccionaLlave or SeleccionaProceso. Assigning Comando switches every later statement
' onto that command so it runs inside the caller's transaction.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports LORSANIX.General_Module

Public Class ConfiguracionProducto_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Command object passed to EjecutaDB and SeleccionaDB when the entity takes part in a caller's
    ''' transaction; it is typed as Object and passed through untouched.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Chooses which EjecutaDB/SeleccionaDB overload is used; only the Comando setter changes it
    ''' and nothing resets it, so once set the entity keeps using Comando for the rest of its life.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment, including Nothing, marks the entity as transactional.
            _EsTransaccion = True
        End Set
    End Property
    Private _IDBodega As Long
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property
    Private _IDCompania As Long
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property
    ''' <summary>
    ''' Key part stored as text; every statement that uses it passes it through _Texto and wraps it
    ''' in quotes.
    ''' </summary>
    Private _IDProducto As String
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property
    Private _IDEtiqueta As Integer
    Public Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(ByVal value As Integer)
            _IDEtiqueta = value
        End Set
    End Property
    Private _IDOrigen As String
    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal value As String)
            _IDOrigen = value
        End Set
    End Property
    Private _DiasInventarioSeguro As Integer
    Public Property DiasInventarioSeguro() As Integer
        Get
            Return _DiasInventarioSeguro
        End Get
        Set(ByVal value As Integer)
            _DiasInventarioSeguro = value
        End Set
    End Property
    Private _DiasEntregaProveedor As Integer
    Public Property DiasEntregaProveedor() As Integer
        Get
            Return _DiasEntregaProveedor
        End Get
        Set(ByVal value As Integer)
            _DiasEntregaProveedor = value
        End Set
    End Property
    ''' <summary>
    ''' The Nombre fields are filled only by SeleccionaProceso from the joined tables; they have no
    ''' setters and stay Nothing until a successful load.
    ''' </summary>
    Private _NombreBodega As String
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Private _NombreCompania As String
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Private _NombreProducto As String
    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property
    Private _NombreEtiqueta As String
    Public ReadOnly Property NombreEtiqueta() As String
        Get
            Return _NombreEtiqueta
        End Get
    End Property
    Private _NombreOrigen As String
    Public ReadOnly Property NombreOrigen() As String
        Get
            Return _NombreOrigen
        End Get
    End Property
    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal: O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Private Function _Texto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function
    ''' <summary>
    ''' Turns search text into a numeric SQL literal; "12" yields "12", while "abc" or "" yields
    ''' "NULL", and a comparison with NULL matches no row, so a non-numeric search returns an empty
    ''' result.
    ''' </summary>
    Private Function _Numero(ByVal Valor As String) As String
        Dim lngValor As Long
        If Long.TryParse(Valor, lngValor) Then
            Return lngValor.ToString
        End If
        Return "NULL"
    End Function
    ''' <summary>
    ''' Decides whether CampoOrdena and TipoOrdena may be placed verbatim in ORDER BY.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim strCampo As String = CStr(CampoOrdena)
        Dim strTipo As String = CStr(TipoOrdena)
        If String.IsNullOrEmpty(strCampo) OrElse String.IsNullOrEmpty(strTipo) Then
            Return False
        End If
        ' Case and surrounding spaces are ignored only for this check; the untrimmed TipoOrdena is
        ' what gets appended to the statement.
        strTipo = strTipo.Trim().ToUpperInvariant()
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
            Return False
        End If
        ' Accepts one or more comma-separated identifiers, each optionally prefixed by one alias
        ' and a dot: "B.Nombre, CP.IDProducto" passes, while "B.Nombre DESC" fails because the
        ' direction belongs in TipoOrdena.
        Return Regex.IsMatch(strCampo, "^\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?(\s*,\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?)*\s*$")
    End Function
    ''' <summary>
    ''' Inserts the current property values as a new row, with the nullable columns handled as
    ''' below.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSql As String = "INSERT INTO ConfiguracionProducto(IDBodega,IDCompania,IDProducto,IDEtiqueta,IDOrigen,"
        strSql = strSql & " DiasInventarioSeguro,DiasEntregaProveedor)"
        strSql = strSql & " VALUES ("
        strSql = strSql & IDBodega.ToString & ","
        strSql = strSql & IDCompania.ToString & ",'"
        strSql = strSql & _Texto(IDProducto) & "',"
        strSql = strSql & IDEtiqueta.ToString & ","
        ' With String comparison an empty IDOrigen also equals Nothing, so both "" and Nothing are
        ' stored as NULL.
        strSql = strSql & IIf(IDOrigen = Nothing, "NULL", "'" & _Texto(IDOrigen) & "'") & ","
        ' Zero days is written as NULL; SeleccionaProceso reads NULL back as 0, so 0 and NULL
        ' round-trip as the same value.
        strSql = strSql & IIf(DiasInventarioSeguro = 0, "NULL", DiasInventarioSeguro.ToString) & ","
        strSql = strSql & IIf(DiasEntregaProveedor = 0, "NULL", DiasEntregaProveedor.ToString) & ")"
        ' Without Comando the statement runs on its own; with it, through the caller's command.
        If _EsTransaccion = False Then
            objDB.EjecutaDB(strSql)
        Else
            objDB.EjecutaDB(strSql, Comando)
        End If
        ' Error state is overwritten after every statement, so callers see only the outcome of the
        ' most recent operation.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by the full key only; the non-key properties play no part.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSql As String = "DELETE FROM ConfiguracionProducto"
        strSql = strSql & " WHERE IDBodega = " & IDBodega.ToString
        strSql = strSql & " AND IDCompania = " & IDCompania.ToString
        strSql = strSql & " AND IDProducto = '" & _Texto(IDProducto) & "'"
        If _EsTransaccion = False Then
            objDB.EjecutaDB(strSql)
        Else
            objDB.EjecutaDB(strSql, Comando)
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Rewrites the four non-key columns of the row matching the key; the key itself cannot be
    ''' changed here, and when no row matches the UPDATE changes nothing.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSql As String = "UPDATE ConfiguracionProducto SET "
        strSql = strSql & " IDEtiqueta = " & IDEtiqueta.ToString & ","
        strSql = strSql & " IDOrigen = " & IIf(IDOrigen = Nothing, "NULL", "'" & _Texto(IDOrigen) & "'") & ","
        strSql = strSql & " DiasInventarioSeguro = " & IIf(DiasInventarioSeguro = 0, "NULL", DiasInventarioSeguro.ToString) & ","
        strSql = strSql & " DiasEntregaProveedor = " & IIf(DiasEntregaProveedor = 0, "NULL", DiasEntregaProveedor.ToString)
        strSql = strSql & " WHERE IDBodega = " & IDBodega.ToString
        strSql = strSql & " AND IDCompania = " & IDCompania.ToString
        strSql = strSql & " AND IDProducto = '" & _Texto(IDProducto) & "'"
        If _EsTransaccion = False Then
            objDB.EjecutaDB(strSql)
        Else
            objDB.EjecutaDB(strSql, Comando)
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists configurations, restricted to one company when IDCompania is nonzero.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objDS As DataSet
        Dim strSql As String = CadenaOuter()
        strSql = "SELECT CP.IDBodega, B.Nombre AS NombreBodega, CP.IDCompania, C.Nombre AS NombreCompania, CP.IDProducto, P.Nombre AS NombreProducto, CP.IDEtiqueta, "
        strSql = strSql & " E.Nombre AS NombreEtiqueta, CP.IDOrigen, O.Nombre AS NombreOrigen, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        ' The inner joins return a row only when its warehouse-company pair, product and label all
        ' exist; the left join keeps rows whose IDOrigen is NULL or unmatched, leaving
        ' NombreOrigen NULL.
        strSql = strSql & " FROM ConfiguracionProducto AS CP INNER JOIN"
        strSql = strSql & " BodegaCompania AS BC ON CP.IDBodega = BC.IDBodega AND CP.IDCompania = BC.IDCompania INNER JOIN"
        strSql = strSql & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSql = strSql & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSql = strSql & " Producto AS P ON CP.IDCompania = P.IDCompania AND CP.IDProducto = P.IDProducto INNER JOIN"
        strSql = strSql & " Etiqueta AS E ON CP.IDEtiqueta = E.IDEtiqueta LEFT OUTER JOIN"
        strSql = strSql & " Origen AS O ON CP.IDOrigen = O.IDOrigen"
        strSql = strSql & " WHERE 1 = 1"
        ' IDCompania is a Long, so comparing it with Nothing tests for 0, and 0 means no company
        ' filter.
        If Not IDCompania = Nothing Then
            strSql = strSql & " AND CP.IDCompania = " & IDCompania.ToString
        End If
        ' Any missing or rejected sort falls back to key order, so a CampoOrdena that fails
        ' _OrdenValido never reaches the statement.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSql = strSql & " ORDER BY CP.IDBodega,CP.IDCompania,CP.IDProducto"
        Else
            strSql = strSql & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion = False Then
            objDS = objDB.SeleccionaDB(strSql, "ConfiguracionProducto")
        Else
            objDS = objDB.SeleccionaDB(strSql, "ConfiguracionProducto", Comando)
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDS
    End Function
    ''' <summary>
    ''' Returns the row for the exact key; SeleccionaProceso relies on this zero-or-one-row result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objDS As DataSet
        Dim strSql As String = CadenaOuter()
        strSql = "SELECT  CP.IDBodega, B.Nombre AS NombreBodega, CP.IDCompania, C.Nombre AS NombreCompania, CP.IDProducto, P.Nombre AS NombreProducto, CP.IDEtiqueta, "
        strSql = strSql & " E.Nombre AS NombreEtiqueta, CP.IDOrigen, O.Nombre AS NombreOrigen, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSql = strSql & " FROM ConfiguracionProducto AS CP INNER JOIN"
        strSql = strSql & " BodegaCompania AS BC ON CP.IDBodega = BC.IDBodega AND CP.IDCompania = BC.IDCompania INNER JOIN"
        strSql = strSql & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSql = strSql & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSql = strSql & " Producto AS P ON CP.IDCompania = P.IDCompania AND CP.IDProducto = P.IDProducto INNER JOIN"
        strSql = strSql & " Etiqueta AS E ON CP.IDEtiqueta = E.IDEtiqueta LEFT OUTER JOIN"
        strSql = strSql & " Origen AS O ON CP.IDOrigen = O.IDOrigen"
        strSql = strSql & " WHERE CP.IDBodega = " & IDBodega.ToString
        strSql = strSql & " AND CP.IDCompania = " & IDCompania.ToString
        strSql = strSql & " AND CP.IDProducto = '" & _Texto(IDProducto) & "'"
        If _EsTransaccion = False Then
            objDS = objDB.SeleccionaDB(strSql, "ConfiguracionProducto")
        Else
            objDS = objDB.SeleccionaDB(strSql, "ConfiguracionProducto", Comando)
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDS
    End Function
    ''' <summary>
    ''' Filters by the field named in CampoBusca using the text in ValorBusca, on top of the
    ''' optional company filter.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objDS As DataSet
        Dim strSql As String = CadenaOuter()
        strSql = "SELECT CP.IDBodega, B.Nombre AS NombreBodega, CP.IDCompania, C.Nombre AS NombreCompania, CP.IDProducto, P.Nombre AS NombreProducto, CP.IDEtiqueta, "
        strSql = strSql & " E.Nombre AS NombreEtiqueta, CP.IDOrigen, O.Nombre AS NombreOrigen, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSql = strSql & " FROM ConfiguracionProducto AS CP INNER JOIN"
        strSql = strSql & " BodegaCompania AS BC ON CP.IDBodega = BC.IDBodega AND CP.IDCompania = BC.IDCompania INNER JOIN"
        strSql = strSql & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSql = strSql & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSql = strSql & " Producto AS P ON CP.IDCompania = P.IDCompania AND CP.IDProducto = P.IDProducto INNER JOIN"
        strSql = strSql & " Etiqueta AS E ON CP.IDEtiqueta = E.IDEtiqueta LEFT OUTER JOIN"
        strSql = strSql & " Origen AS O ON CP.IDOrigen = O.IDOrigen"
        strSql = strSql & " WHERE 1 = 1"
        If Not IDCompania = Nothing Then
            strSql = strSql & " AND CP.IDCompania = " & IDCompania.ToString
        End If
        ' Twelve names are recognized; any other CampoBusca, including empty or Nothing, adds no
        ' condition and returns every row the company filter allows.
        Select Case CampoBusca
            Case "IDBodega"
                strSql = strSql & " AND CP.IDBodega = " & _Numero(ValorBusca)
            Case "Bodega"
                ' Text fields use prefix matching: ValorBusca "Cen" matches "Central" and "Centro"
                ' but not "El Centro".
                strSql = strSql & " AND B.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDCompania"
                strSql = strSql & " AND CP.IDCompania = " & _Numero(ValorBusca)
            Case "Compania"
                strSql = strSql & " AND C.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDProducto"
                strSql = strSql & " AND CP.IDProducto LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Producto"
                strSql = strSql & " AND P.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDEtiqueta"
                strSql = strSql & " AND CP.IDEtiqueta LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Etiqueta"
                strSql = strSql & " AND E.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDOrigen"
                strSql = strSql & " AND CP.IDOrigen LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Origen"
                strSql = strSql & " AND O.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "DiasInventarioSeguro"
                strSql = strSql & " AND CP.DiasInventarioSeguro = " & _Numero(ValorBusca)
            Case "DiasEntregaProveedor"
                strSql = strSql & " AND CP.DiasEntregaProveedor= " & _Numero(ValorBusca)
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSql = strSql & " ORDER BY CP.IDBodega,CP.IDCompania,CP.IDProducto"
        Else
            strSql = strSql & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion = False Then
            objDS = objDB.SeleccionaDB(strSql, "ConfiguracionProducto")
        Else
            objDS = objDB.SeleccionaDB(strSql, "ConfiguracionProducto", Comando)
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDS
    End Function
    ''' <summary>
    ''' Loads the row for the current key into the properties, including the read-only names.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim objDS As DataSet = _SeleccionaLlave()
        Dim objDT As DataTable
        ' On a query error nothing is loaded and objDT stays Nothing, so the error from
        ' SeleccionaLlave is what the caller sees.
        If _Err = False Then
            objDT = objDS.Tables(0)
            If objDT.Rows.Count > 0 Then
                IDBodega = CLng(objDT.Rows(0)("IDBodega"))
                _NombreBodega = CStr(objDT.Rows(0)("NombreBodega"))
                IDCompania = CLng(objDT.Rows(0)("IDCompania"))
                _NombreCompania = CStr(objDT.Rows(0)("NombreCompania"))
                IDProducto = CStr(objDT.Rows(0)("IDProducto"))
                _NombreProducto = CStr(objDT.Rows(0)("NombreProducto"))
                IDEtiqueta = CInt(objDT.Rows(0)("IDEtiqueta"))
                _NombreEtiqueta = CStr(objDT.Rows(0)("NombreEtiqueta"))
                ' NULL columns become Nothing for the strings and, through CInt(Nothing), 0 for
                ' the day counts, matching the 0-as-NULL rule used on write.
                IDOrigen = CStr(IIf(objDT.Rows(0).IsNull("IDOrigen"), Nothing, objDT.Rows(0)("IDOrigen")))
                _NombreOrigen = CStr(IIf(objDT.Rows(0).IsNull("NombreOrigen"), Nothing, objDT.Rows(0)("NombreOrigen")))
                DiasInventarioSeguro = CInt(IIf(objDT.Rows(0).IsNull("DiasInventarioSeguro"), Nothing, objDT.Rows(0)("DiasInventarioSeguro")))
                DiasEntregaProveedor = CInt(IIf(objDT.Rows(0).IsNull("DiasEntregaProveedor"), Nothing, objDT.Rows(0)("DiasEntregaProveedor")))
            Else
                ' An empty result is turned into an error naming the key, e.g.
                ' "...IDBodega,IDCompania,IDProducto 3,1,A-10", so callers can treat a missing row
                ' like a failed query.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionProducto para el IDBodega,IDCompania,IDProducto "
                _ErrorStr = _ErrorStr & IDBodega.ToString & "," & IDCompania.ToString & "," & IDProducto.ToString
            End If
        End If
        ' The DataSet and table are used only to copy values, so both are disposed before
        ' returning.
        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If
        If Not objDT Is Nothing Then
            objDT.Dispose()
            objDT = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Like Selecciona, but each key part acts as an optional filter: a nonzero IDBodega, a nonzero
    ''' IDCompania and a non-empty IDProducto each narrow the result, and with all three unset every
    ''' row is returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objDS As DataSet
        Dim strSql As String = CadenaOuter()
        strSql = "SELECT  CP.IDBodega, B.Nombre AS NombreBodega, CP.IDCompania, C.Nombre AS NombreCompania, CP.IDProducto, P.Nombre AS NombreProducto, CP.IDEtiqueta, "
        strSql = strSql & " E.Nombre AS NombreEtiqueta, CP.IDOrigen, O.Nombre AS NombreOrigen, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSql = strSql & " FROM ConfiguracionProducto AS CP INNER JOIN"
        strSql = strSql & " BodegaCompania AS BC ON CP.IDBodega = BC.IDBodega AND CP.IDCompania = BC.IDCompania INNER JOIN"
        strSql = strSql & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSql = strSql & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSql = strSql & " Producto AS P ON CP.IDCompania = P.IDCompania AND CP.IDProducto = P.IDProducto INNER JOIN"
        strSql = strSql & " Etiqueta AS E ON CP.IDEtiqueta = E.IDEtiqueta LEFT OUTER JOIN"
        strSql = strSql & " Origen AS O ON CP.IDOrigen = O.IDOrigen"
        strSql = strSql & " WHERE 1 = 1"
        If Not IDBodega = Nothing Then
            strSql = strSql & " AND CP.IDBodega = " & IDBodega.ToString
        End If
        If Not IDCompania = Nothing Then
            strSql = strSql & " AND CP.IDCompania = " & IDCompania.ToString
        End If
        If Not IDProducto = Nothing Then
            strSql = strSql & " AND CP.IDProducto = '" & _Texto(IDProducto) & "'"
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSql = strSql & " ORDER BY CP.IDBodega,CP.IDCompania,CP.IDProducto"
        Else
            strSql = strSql & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion = False Then
            objDS = objDB.SeleccionaDB(strSql, "ConfiguracionProducto")
        Else
            objDS = objDB.SeleccionaDB(strSql, "ConfiguracionProducto", Comando)
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDS
    End Function

    ''' <summary>
    ''' Positions 0 through 9 follow the same order as the name list that ComboBusqueda passes to
    ''' _ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDProducto
        Producto
        IDEtiqueta
        Etiqueta
        IDOrigen
        Origen
        DiasInventarioSeguro
        DiasEntregaProveedor
    End Enum
    ''' <summary>
    ''' Turns a selected position back into a CampoBusca name: 0 gives "IDBodega" and 3 gives
    ''' "Producto". A value outside 0 to 9 matches no case and returns Nothing, which makes
    ''' SeleccionaBusca apply no field filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                _ComboSeleccion = "IDBodega"
            Case TipoBusqueda.Bodega
                _ComboSeleccion = "Bodega"
            Case TipoBusqueda.IDProducto
                _ComboSeleccion = "IDProducto"
            Case TipoBusqueda.Producto
                _ComboSeleccion = "Producto"
            Case TipoBusqueda.IDEtiqueta
                _ComboSeleccion = "IDEtiqueta"
            Case TipoBusqueda.Etiqueta
                _ComboSeleccion = "Etiqueta"
            Case TipoBusqueda.IDOrigen
                _ComboSeleccion = "IDOrigen"
            Case TipoBusqueda.Origen
                _ComboSeleccion = "Origen"
            Case TipoBusqueda.DiasInventarioSeguro
                _ComboSeleccion = "DiasInventarioSeguro"
            Case TipoBusqueda.DiasEntregaProveedor
                _ComboSeleccion = "DiasEntregaProveedor"
        End Select
    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub Modifica()
        _Modifica()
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
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' The names are listed in TipoBusqueda order, so position n in this list and ComboSeleccion(n)
    ''' refer to the same search field.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDProducto,Producto,IDEtiqueta,Etiqueta,IDOrigen,Origen,DiasInventarioSeguro,DiasEntregaProveedor", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Properties start at 0 or Nothing; callers fill in the key and values before calling the
    ''' operations.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
