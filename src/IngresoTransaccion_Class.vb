''' <summary>
''' Maps rows of the IngresoTransaccion table, which pairs an income type ID with a transaction type
''' ID, onto an object whose two ID properties act as the composite key for inserts, deletes and
''' lookups. Each data method gets a connection for "strConnSQL" through TipoDB, builds SQL text,
''' runs it, then copies DB.Err and DB.ErrorStr into _Err and _ErrorStr, so callers check those
''' after every call. The read queries join TipoIngreso and TipoTransaccion to return names beside
''' the IDs, and SeleccionaProceso loads one matching row into the object. Public members are thin
''' wrappers over the private ones.
''' </summary>
Public Class IngresoTransaccion_Class
    Inherits EntidadGenerica_Class

    Public Sub New()
    End Sub
#Region "Properties"
    Dim _IDTipoIngreso As Integer
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDTipoIngreso = value
        End Set
    End Property
    Dim _IDTipoTransaccion As Integer
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property
    Dim _NombreTipoIngreso As String
    ''' <summary>
    ''' Stays Nothing until SeleccionaProceso finds the row for the current key pair.
    ''' </summary>
    Public ReadOnly Property NombreTipoIngreso() As String
        Get
            Return _NombreTipoIngreso
        End Get
    End Property
    Dim _NombreTipoTransaccion As String
    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property
#End Region
#Region "Methods"

    ''' <summary>
    ''' Both IDs are Integers, so their ToString output can only be numeric literals in the
    ''' statement.
    ''' </summary>
    Private Sub _Agrega()
        Dim StrSQL As String
        Dim DB = TipoDB("strConnSQL")
        StrSQL = "INSERT INTO IngresoTransaccion(IDTipoIngreso,IDTipoTransaccion)"
        StrSQL += " VALUES (" & IDTipoIngreso.ToString & "," & IDTipoTransaccion.ToString & ")"
        DB.EjecutaDB(StrSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Removes only the row matching both IDs; a pair with no row deletes nothing.
    ''' </summary>
    Private Sub _Elimina()
        Dim StrSQL As String
        Dim DB = TipoDB("strConnSQL")
        StrSQL = "DELETE FROM IngresoTransaccion"
        StrSQL += " WHERE IDTipoIngreso = " & IDTipoIngreso.ToString
        StrSQL += " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        DB.EjecutaDB(StrSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' The inner joins leave out link rows whose IDs have no match in either name table, and the
    ''' row order comes from _ClausulaOrdena.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim dtsTemp As DataSet
        Dim StrSQL As String
        Dim DB = TipoDB("strConnSQL")
        StrSQL = "SELECT IT.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, IT.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion"
        StrSQL += " FROM IngresoTransaccion AS IT INNER JOIN"
        StrSQL += " TipoIngreso AS TI ON IT.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        StrSQL += " TipoTransaccion AS TT ON IT.IDTipoTransaccion = TT.IDTipoTransaccion"
        StrSQL += _ClausulaOrdena()
        dtsTemp = DB.SeleccionaDB(StrSQL, "IngresoTransaccion")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return dtsTemp
    End Function

    ''' <summary>
    ''' Builds the ORDER BY from CampoOrdena and TipoOrdena, accepting only listed column names and
    ''' ASC or DESC. For example, " nombretipoingreso " with "desc" is trimmed, matched
    ''' case-insensitively and returned as " ORDER BY NombreTipoIngreso DESC"; any other name or
    ''' direction gives the default order.
    ''' </summary>
    Private Function _ClausulaOrdena() As String
        Const OrdenDefault As String = " ORDER BY IT.IDTipoIngreso, IT.IDTipoTransaccion"
        ' When either setting is unset, the default order by both IDs is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return OrdenDefault
        End If
        Dim Campos() As String = {"IDTipoIngreso", "NombreTipoIngreso", "IDTipoTransaccion", "NombreTipoTransaccion", _
                                  "IT.IDTipoIngreso", "TI.Nombre", "IT.IDTipoTransaccion", "TT.Nombre"}
        Dim CampoPedido As String = CStr(CampoOrdena).Trim()
        ' Array.Find returns Nothing on no match; on a match the list's own spelling is used, so
        ' only text from this list reaches the SQL.
        Dim Campo As String = Array.Find(Campos, Function(c) String.Equals(c, CampoPedido, StringComparison.OrdinalIgnoreCase))
        Dim Tipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        If Campo Is Nothing OrElse (Tipo <> "ASC" AndAlso Tipo <> "DESC") Then
            Return OrdenDefault
        End If
        Return " ORDER BY " & Campo & " " & Tipo
    End Function

    ''' <summary>
    ''' Fetches the single joined row for the current IDTipoIngreso and IDTipoTransaccion pair.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim dtsTemp As DataSet
        Dim StrSQL As String
        Dim DB = TipoDB("strConnSQL")
        StrSQL = "SELECT IT.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, IT.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion"
        StrSQL += " FROM IngresoTransaccion AS IT INNER JOIN"
        StrSQL += " TipoIngreso AS TI ON IT.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        StrSQL += " TipoTransaccion AS TT ON IT.IDTipoTransaccion = TT.IDTipoTransaccion"
        StrSQL += " WHERE IT.IDTipoIngreso = " & IDTipoIngreso.ToString
        StrSQL += " AND IT.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        dtsTemp = DB.SeleccionaDB(StrSQL, "IngresoTransaccion")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return dtsTemp
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim dtsTemp As DataSet
        Dim StrSQL As String
        Dim DB = TipoDB("strConnSQL")
        StrSQL = "SELECT  IT.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, IT.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion"
        StrSQL += " FROM IngresoTransaccion AS IT INNER JOIN"
        StrSQL += " TipoIngreso AS TI ON IT.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        StrSQL += " TipoTransaccion AS TT ON IT.IDTipoTransaccion = TT.IDTipoTransaccion"
        ' The always-true condition lets each optional filter start with AND; a CampoBusca outside
        ' the four cases adds no filter and returns every row.
        StrSQL += " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDTipoIngreso"
                ' Val reads the leading number and gives 0 for non-numeric text, e.g. "12abc"
                ' becomes 12; invariant culture keeps a dot as decimal separator.
                StrSQL += " AND IT.IDTipoIngreso = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "TipoIngreso"
                ' Doubling single quotes keeps the value inside the literal; the trailing % makes
                ' a prefix match, so "Ven" matches names starting with Ven.
                StrSQL += " AND TI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoTransaccion"
                StrSQL += " AND IT.IDTipoTransaccion = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "TipoTransaccion"
                StrSQL += " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        StrSQL += _ClausulaOrdena()
        dtsTemp = DB.SeleccionaDB(StrSQL, "IngresoTransaccion")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return dtsTemp
    End Function

    ''' <summary>
    ''' When the key query fails, _Err is already set from DB and the properties are left unchanged;
    ''' when it succeeds but returns no rows, an error naming both IDs is set instead.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsTemp As DataSet
        dtsTemp = _SeleccionaLlave()
        If Not _Err Then
            Dim tblTemp As DataTable
            tblTemp = dtsTemp.Tables(0)
            If tblTemp.Rows.Count > 0 Then
                ' Row values are Object and are converted implicitly into the typed properties and
                ' fields.
                IDTipoIngreso = tblTemp.Rows(0).Item("IDTipoIngreso")
                _NombreTipoIngreso = tblTemp.Rows(0).Item("NombreTipoIngreso")
                IDTipoTransaccion = tblTemp.Rows(0).Item("IDTipoTransaccion")
                _NombreTipoTransaccion = tblTemp.Rows(0).Item("NombreTipoTransaccion")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad IngresoTransaccion" _
                    & " para el" _
                    & " IDTipoIngreso " & IDTipoIngreso.ToString _
                    & " IDTipoTransaccion " & IDTipoTransaccion.ToString
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Members take the values 0 to 3 in declaration order, and ComboSeleccion turns each into the
    ''' CampoBusca text that _SeleccionaBusca recognises.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoIngreso
        TipoIngreso
        IDTipoTransaccion
        TipoTransaccion
    End Enum

    ''' <summary>
    ''' Any number outside 0 to 3 leaves the result Nothing, which _SeleccionaBusca treats as no
    ''' filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDTipoIngreso
                _ComboSeleccion = "IDTipoIngreso"
            Case TipoBusqueda.TipoIngreso
                _ComboSeleccion = "TipoIngreso"
            Case TipoBusqueda.IDTipoTransaccion
                _ComboSeleccion = "IDTipoTransaccion"
            Case TipoBusqueda.TipoTransaccion
                _ComboSeleccion = "TipoTransaccion"
        End Select
    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' Supplies the same four columns that the select queries return.
        _ComboBusqueda("IDTipoIngreso, NombreTipoIngreso, IDTipoTransaccion, NombreTipoTransaccion", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
#End Region

End Class
