' Maps one row of the Lote table, keyed by warehouse, company and lot identifiers, to properties,
' and builds SQL text to insert, delete, update and query that table. Each data method gets a
' helper object from TipoDB("strConnSQL"), runs its SQL through the late-bound EjecutaDB or
' SeleccionaDB, then copies the helper's Err and ErrorStr into the entity's error state, which
' callers check after each call. Once Comando is assigned, every later call also hands it to the
' helper. SeleccionaProceso reads a row by key back into the properties, and Reinicia clears them.
Option Explicit On
Imports System.Data
Imports System.Data.SqlClient

Public Class Lote_Class
    Inherits EntidadGenerica_Class

#Region "Atributos"
    ''' <summary>
    ''' Becomes True the first time Comando is set, and nothing here sets it back, so every later
    ''' data call passes Comando to the helper, even after Reinicia.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Late-bound object passed unchanged to EjecutaDB and SeleccionaDB; its type is not checked
    ''' here.
    ''' </summary>
    Private _Comando As Object
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    Private _IDLote As String
    Private _IDProducto As String
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    ''' <summary>
    ''' FechaReanalisis is optional: the default Date (1/1/0001) is written as SQL NULL, and a NULL
    ''' read back becomes that default. FechaCaducidad and FechaIngreso are always formatted, so
    ''' their default is sent as a real date.
    ''' </summary>
    Private _FechaReanalisis As Date
    Private _FechaCaducidad As Date
    Private _FechaIngreso As Date
#End Region

#Region "Campos"
    ''' <summary>
    ''' Picks a canned query in _CreaCadenaConsulta; its one member lists distinct supplier lot
    ''' codes.
    ''' </summary>
    Enum TipoConsulta
        LoteProveedor
    End Enum
    Private Enum TipoBusqueda
        IDBodega
        IDCompania
        IDLote
    End Enum
#End Region

#Region "Metodos Propiedades"
    Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property

    Property IDLote() As String
        Get
            Return _IDLote
        End Get
        Set(ByVal Value As String)
            _IDLote = Value
        End Set
    End Property

    Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property

    Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    Property FechaReanalisis() As Date
        Get
            Return _FechaReanalisis
        End Get
        Set(ByVal Value As Date)
            _FechaReanalisis = Value
        End Set
    End Property

    Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property

    Property FechaIngreso() As Date
        Get
            Return _FechaIngreso
        End Get
        Set(ByVal Value As Date)
            _FechaIngreso = Value
        End Set
    End Property
#End Region

#Region "Metodos Procesamiento de Datos"
    Private Sub _Agrega()
        Dim oDB As Object
        Dim strSQL As String

        oDB = TipoDB("strConnSQL")

        ' The two integer keys go in unquoted and the text columns are quoted after _Escapa. In VB
        ' an empty string equals Nothing, so "" in LoteFabricante or LoteProveedor is stored as
        ' NULL, not as an empty string.
        strSQL = "INSERT INTO Lote(IDBodega, IDCompania, IDLote, IDProducto, "
        strSQL &= " LoteFabricante, LoteProveedor, FechaReanalisis, FechaCaducidad, FechaIngreso)"

        strSQL &= " VALUES(" & IDBodega.ToString & "," & IDCompania.ToString & ",'"
        strSQL &= _Escapa(IDLote) & "','" & _Escapa(IDProducto) & "',"
        ' IIf evaluates both branches, so _Escapa also runs when the value is Nothing; it returns
        ' Nothing, which concatenates as empty, so no exception is raised.
        strSQL &= IIf(LoteFabricante = Nothing, "NULL", "'" & _Escapa(LoteFabricante) & "'") & ","
        strSQL &= IIf(LoteProveedor = Nothing, "NULL", "'" & _Escapa(LoteProveedor) & "'") & ","
        strSQL &= IIf(FechaReanalisis = Nothing, "NULL", FormateaFecha(FechaReanalisis)) & ","
        strSQL &= FormateaFecha(FechaCaducidad) & ","
        strSQL &= FormateaFecha(FechaIngreso) & ")"

        If _EsTransaccion Then
            oDB.EjecutaDB(strSQL, Comando)
        Else
            oDB.EjecutaDB(strSQL)
        End If

        ' The helper's error flag and message replace whatever error state the entity held before
        ' this call.
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    Private Sub _Elimina()
        Dim oDB As Object
        Dim strSQL As String

        oDB = TipoDB("strConnSQL")

        ' Matches on the full three-part key only; the other properties play no part.
        strSQL = "DELETE FROM Lote"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDLote = '" & _Escapa(IDLote) & "'"

        If _EsTransaccion Then
            oDB.EjecutaDB(strSQL, Comando)
        Else
            oDB.EjecutaDB(strSQL)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    Private Sub _Modifica()
        Dim oDB As Object
        Dim strSQL As String

        oDB = TipoDB("strConnSQL")

        ' Key columns appear only in the WHERE clause, so this cannot change the key of an
        ' existing row. NULL rules for the optional columns are the same as in _Agrega.
        strSQL = "UPDATE Lote"
        strSQL &= " SET IDProducto  = '" & _Escapa(IDProducto) & "',"
        strSQL &= " LoteFabricante  = " & IIf(LoteFabricante = Nothing, "NULL", "'" & _Escapa(LoteFabricante) & "'") & ","
        strSQL &= " LoteProveedor   = " & IIf(LoteProveedor = Nothing, "NULL", "'" & _Escapa(LoteProveedor) & "'") & ","
        strSQL &= " FechaReanalisis = " & IIf(FechaReanalisis = Nothing, "NULL", FormateaFecha(FechaReanalisis)) & ","
        strSQL &= " FechaCaducidad  = " & FormateaFecha(FechaCaducidad) & ","
        strSQL &= " FechaIngreso    = " & FormateaFecha(FechaIngreso)
        strSQL &= " WHERE IDBodega  = " & IDBodega.ToString
        strSQL &= " AND IDCompania  = " & IDCompania.ToString
        strSQL &= " AND IDLote = '" & _Escapa(IDLote) & "'"

        If _EsTransaccion Then
            oDB.EjecutaDB(strSQL, Comando)
        Else
            oDB.EjecutaDB(strSQL)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet
        Dim oDB As Object
        Dim strSQL As String

        oDB = TipoDB("strConnSQL")

        ' Returns every lot of the current warehouse and company; IDLote is ignored here.
        strSQL = "SELECT IDBodega, IDCompania, IDLote, IDProducto,"
        strSQL &= " LoteFabricante, LoteProveedor, FechaReanalisis, FechaCaducidad, FechaIngreso"
        strSQL &= " FROM Lote"

        strSQL &= " WHERE IDBodega  = " & IDBodega.ToString
        strSQL &= " AND IDCompania  = " & IDCompania.ToString

        ' _CadenaOrden returns an empty string when the ordering settings are invalid, and the
        ' rows then come back unordered.
        strSQL &= _CadenaOrden()

        If _EsTransaccion Then
            _Selecciona = oDB.SeleccionaDB(strSQL, "Lote", Comando)
        Else
            _Selecciona = oDB.SeleccionaDB(strSQL, "Lote")
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    ''' <summary>
    ''' Builds SQL for the canned queries. An option with no case returns Nothing.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As Lote_Class.TipoConsulta) As String

        Select Case OpcionConsulta
            Case Lote_Class.TipoConsulta.LoteProveedor
                _CreaCadenaConsulta = "SELECT Distinct LoteProveedor"
                _CreaCadenaConsulta &= " FROM Lote"
                ' ValorBusca is the whole LIKE pattern, so the caller supplies any wildcards: "A%"
                ' matches codes starting with A, while "A" matches only A. An empty ValorBusca
                ' equals Nothing in VB, so there is no WHERE clause and all codes are returned.
                If ValorBusca <> Nothing Then
                    _CreaCadenaConsulta &= " WHERE LoteProveedor LIKE '" & _Escapa(ValorBusca) & "'"
                End If
                _CreaCadenaConsulta &= " ORDER BY LoteProveedor"
        End Select

    End Function


    Private Function _Selecciona(ByVal OpcionConsulta As Lote_Class.TipoConsulta) As DataSet
        Dim oDB As Object
        Dim strSQL As String

        oDB = TipoDB("strConnSQL")

        ' Uses the same helper and error pattern as the other queries, but the SQL comes from
        ' _CreaCadenaConsulta.
        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            _Selecciona = oDB.SeleccionaDB(strSQL, "Lote", Comando)
        Else
            _Selecciona = oDB.SeleccionaDB(strSQL, "Lote")
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim oDB As Object
        Dim strSQL As String

        oDB = TipoDB("strConnSQL")

        ' Filters by the full three-part key; _SeleccionaProceso reads only the first row of this
        ' result.
        strSQL = "SELECT IDBodega, IDCompania, IDLote, IDProducto,"
        strSQL &= " LoteFabricante, LoteProveedor, FechaReanalisis, FechaCaducidad, FechaIngreso"
        strSQL &= " FROM Lote"
        strSQL &= " WHERE IDBodega  = " & IDBodega.ToString
        strSQL &= " AND IDCompania  = " & IDCompania.ToString
        strSQL &= " AND IDLote = '" & _Escapa(IDLote) & "'"

        If _EsTransaccion Then
            _SeleccionaLlave = oDB.SeleccionaDB(strSQL, "Lote", Comando)
        Else
            _SeleccionaLlave = oDB.SeleccionaDB(strSQL, "Lote")
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim oDB As Object
        Dim strSQL As String

        oDB = TipoDB("strConnSQL")

        strSQL = "SELECT IDBodega, IDCompania, IDLote, IDProducto,"
        strSQL &= " LoteFabricante, LoteProveedor, FechaReanalisis, FechaCaducidad, FechaIngreso"
        strSQL &= " FROM Lote"
        ' WHERE 1=1 lets each case append " AND ..." unconditionally. A CampoBusca other than the
        ' two cases leaves only 1=1, so every lot of every warehouse and company is returned.
        strSQL &= " WHERE 1=1"

        Select Case CampoBusca
            Case "IDLote"
                ' ValorBusca is used as a prefix: "L01" matches IDLote "L01" and "L015".
                strSQL &= " AND IDLote LIKE '" & _Escapa(ValorBusca) & "%'"

            Case "Lote"
                ' The "Lote" case filters on IDProducto, not on IDLote.
                strSQL &= " AND IDProducto LIKE '" & _Escapa(ValorBusca) & "%'"

        End Select

        strSQL &= _CadenaOrden()

        If _EsTransaccion Then
            _SeleccionaBusca = oDB.SeleccionaDB(strSQL, "Lote", Comando)
        Else
            _SeleccionaBusca = oDB.SeleccionaDB(strSQL, "Lote")
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    ''' <summary>
    ''' Loads the row for the current key into the properties. On a query error the properties are
    ''' left untouched. When no row matches, _Err is set with a message that names IDLote.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsTabla As DataSet
        Dim dtTabla As DataTable

        dsTabla = _SeleccionaLlave()

        If Not _Err Then
            dtTabla = dsTabla.Tables(0)

            If dtTabla.Rows.Count > 0 Then
                ' Nullable columns go through IsNull first, while FechaCaducidad and FechaIngreso
                ' are assigned directly, so they are expected to hold values.
                IDBodega = dtTabla.Rows(0)("IDBodega")
                IDCompania = dtTabla.Rows(0)("IDCompania")
                IDLote = dtTabla.Rows(0)("IDLote")
                IDProducto = IIf(dtTabla.Rows(0).IsNull("IDProducto"), Nothing, dtTabla.Rows(0)("IDProducto"))
                LoteFabricante = IIf(dtTabla.Rows(0).IsNull("LoteFabricante"), Nothing, dtTabla.Rows(0)("LoteFabricante"))
                LoteProveedor = IIf(dtTabla.Rows(0).IsNull("LoteProveedor"), Nothing, dtTabla.Rows(0)("LoteProveedor"))
                ' A NULL here becomes the default Date, which _Agrega and _Modifica write back as
                ' NULL, so a load-then-save round trip keeps it NULL.
                FechaReanalisis = IIf(dtTabla.Rows(0).IsNull("FechaReanalisis"), Nothing, dtTabla.Rows(0)("FechaReanalisis"))
                FechaCaducidad = dtTabla.Rows(0)("FechaCaducidad")
                FechaIngreso = dtTabla.Rows(0)("FechaIngreso")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Lote para el IDLote " & IDLote
            End If
        End If

        If Not dsTabla Is Nothing Then
            dsTabla.Dispose()
            dsTabla = Nothing
        End If

        ' dtTabla stays Nothing when the query failed, so this check skips it.
        If Not dtTabla Is Nothing Then
            dtTabla.Dispose()
            dtTabla = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Doubles single quotes so the value fits inside a quoted SQL literal: L'A becomes L''A.
    ''' Nothing comes back as Nothing.
    ''' </summary>
    Private Function _Escapa(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Valor
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' The comparison ignores case, so "asc" and "Desc" qualify, but surrounding spaces do not;
    ''' callers trim first.
    ''' </summary>
    Private Function _EsDireccion(ByVal Valor As String) As Boolean
        Return String.Equals(Valor, "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
               String.Equals(Valor, "DESC", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from CampoOrdena, a comma-separated list of column names each
    ''' optionally followed by ASC or DESC, plus TipoOrdena. An unknown column, a bad direction, an
    ''' empty entry or an entry of more than two words makes the whole result empty.
    ''' </summary>
    Private Function _CadenaOrden() As String
        Dim Columnas() As String = {"IDBodega", "IDCompania", "IDLote", "IDProducto", "LoteFabricante", "LoteProveedor", "FechaReanalisis", "FechaCaducidad", "FechaIngreso"}
        ' TipoOrdena is appended after the last column unless that column has its own
        ' direction, so in SQL it applies only to that column.
        Dim Direccion As String = Convert.ToString(TipoOrdena).Trim
        Dim Lista As String = String.Empty

        ' An invalid TipoOrdena drops the whole ORDER BY clause, not just the direction.
        If Direccion <> String.Empty AndAlso Not _EsDireccion(Direccion) Then Return String.Empty

        ' An empty CampoOrdena splits into one empty entry with no parts, so no ordering is
        ' produced; a trailing comma has the same effect.
        For Each Campo As String In Convert.ToString(CampoOrdena).Split(","c)
            Dim Partes() As String = Campo.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If Partes.Length = 0 OrElse Partes.Length > 2 Then Return String.Empty
            Dim Nombre As String = Partes(0)
            ' Names are checked against the column list ignoring case, but the caller's spelling
            ' is kept in the output.
            If Array.FindIndex(Columnas, Function(c) String.Equals(c, Nombre, StringComparison.OrdinalIgnoreCase)) < 0 Then Return String.Empty
            If Partes.Length = 2 AndAlso Not _EsDireccion(Partes(1)) Then Return String.Empty
            If Lista <> String.Empty Then Lista &= ", "
            ' Rejoining with single spaces turns "IDLote   desc" into "IDLote desc".
            Lista &= String.Join(" ", Partes)
        Next

        ' CampoOrdena "IDLote, FechaCaducidad desc" with TipoOrdena "ASC" gives Ultima
        ' "FechaCaducidad desc", so Direccion is dropped and the result is " ORDER BY IDLote,
        ' FechaCaducidad desc ". CampoOrdena "IDLote" with "desc" gives " ORDER BY IDLote desc".
        Dim Ultima As String = Lista.Substring(Lista.LastIndexOf(","c) + 1).Trim
        If Ultima.Contains(" ") Then Direccion = String.Empty
        Return " ORDER BY " & Lista & " " & Direccion
    End Function

    ''' <summary>
    ''' Maps a combo index to its label: 0 gives Bodega, 1 Compania and 2 Lote. Any other index
    ''' returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case 0 : _ComboSeleccion = "Bodega"
            Case 1 : _ComboSeleccion = "Compania"
            Case 2 : _ComboSeleccion = "Lote"
        End Select

    End Function


    ''' <summary>
    ''' Resets the properties to their type defaults (0 for the integer keys, Nothing for strings,
    ''' the default Date) and clears the error state. Comando and _EsTransaccion keep their values.
    ''' </summary>
    Private Sub _Reinicia()

        IDBodega = Nothing
        IDCompania = Nothing
        IDLote = Nothing
        IDProducto = Nothing
        LoteFabricante = Nothing
        LoteProveedor = Nothing
        FechaReanalisis = Nothing
        FechaCaducidad = Nothing
        FechaIngreso = Nothing
        _Err = False
        _ErrorStr = Nothing

    End Sub
#End Region

#Region "Llamadas Metodos"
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

    Public Function Selecciona(ByVal OpcionConsulta As Lote_Class.TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes the entity name "Lote" and the caller's list control on to _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("Lote", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub
#End Region

End Class
