''' <summary>
''' Keeps rows of the CreaKardexIngreso table, each identified by a warehouse, company, entry type
''' and transaction type, and carrying one Tipo text value. Callers set the key properties, and Tipo
''' where needed, then call the public add, modify, delete or select methods. Each of these builds
''' SQL text, runs it through the object returned by TipoDB("strConnSQL"), and copies that object's
''' Err and ErrorStr into _Err and _ErrorStr. The queries join four lookup tables to return readable
''' names, and SeleccionaProceso loads one keyed row back into the properties. Assigning Comando
''' makes every later call run on that command instead of a connection of its own.
''' </summary>
Public Class CreaKardexIngreso_Class
    Inherits EntidadGenerica_Class

#Region "Atributos - Propiedades"
    Private _Comando As Object
    ''' <summary>
    ''' Turned on only by the Comando setter and never turned off again, so one instance stays bound
    ''' to the caller's command for the rest of its life.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoIngreso As Integer
    Private _IDTipoTransaccion As Integer
    Private _Tipo As String
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoIngreso As String
    Private _NombreTipoTransaccion As String
    ''' <summary>
    ''' Assigning any value, even Nothing, sets _EsTransaccion, so every later statement is passed
    ''' this object as its second argument.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDTipoIngreso = value
        End Set
    End Property
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property
    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get
        Set(ByVal value As String)
            _Tipo = value
        End Set
    End Property
    ''' <summary>
    ''' The four Nombre values have no setter and are filled only by SeleccionaProceso. They stay
    ''' Nothing until it finds a row.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreTipoIngreso() As String
        Get
            Return _NombreTipoIngreso
        End Get
    End Property
    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property
#End Region

#Region "Metodos Generador"
    ''' <summary>
    ''' Each value's name, as text, is what CampoBusca must hold to pick a filter in
    ''' _SeleccionaBusca, and _ComboSeleccion turns these integers back into those names.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDTipoIngreso = 2
        TipoIngreso = 3
        IDTipoTransaccion = 4
        TipoTransaccion = 5
        Tipo = 6
    End Enum

    ''' <summary>
    ''' The four IDs are written as plain numbers. Only Tipo is quoted, and its single quotes are
    ''' doubled, so O'Neil is stored as the literal 'O''Neil'.
    ''' </summary>
    Private Sub _Agrega()
        Dim cDB As Object = TipoDB("strConnSQL")
        Dim Sql As String
        Sql = "INSERT INTO CreaKardexIngreso (IDBodega,IDCompania,IDTipoIngreso,IDTipoTransaccion,Tipo)"
        Sql += " VALUES (" & IDBodega.ToString & ","
        Sql += IDCompania.ToString & ","
        Sql += IDTipoIngreso.ToString & ","
        Sql += IDTipoTransaccion.ToString & ",'"
        Sql += Replace(Tipo, "'", "''") & "')"
        ' The same branch appears in every data method: with a command it runs inside the caller's
        ' scope, otherwise the connection object runs the statement on its own.
        If _EsTransaccion Then
            cDB.EjecutaDB(Sql, Comando)
        Else
            cDB.EjecutaDB(Sql)
        End If
        ' The error state is replaced after every call, so a caller must check _Err before the
        ' next operation overwrites it.
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by the full four-part key. Tipo plays no part in matching, so at most the rows with
    ''' exactly these IDs are removed.
    ''' </summary>
    Private Sub _Elimina()
        Dim cDB As Object = TipoDB("strConnSQL")
        Dim Sql As String
        Sql = "DELETE FROM CreaKardexIngreso"
        Sql += " WHERE IDBodega = " & IDBodega.ToString
        Sql += " AND IDCompania = " & IDCompania.ToString
        Sql += " AND IDTipoIngreso = " & IDTipoIngreso.ToString
        Sql += " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        If _EsTransaccion Then
            cDB.EjecutaDB(Sql, Comando)
        Else
            cDB.EjecutaDB(Sql)
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Tipo is the only column changed. The four IDs select the row and cannot be altered here;
    ''' changing a key takes a delete followed by an add.
    ''' </summary>
    Private Sub _Modifica()
        Dim cDB As Object = TipoDB("strConnSQL")
        Dim Sql As String
        Sql = "UPDATE CreaKardexIngreso"
        Sql += " SET Tipo = '" & Replace(Tipo, "'", "''") & "'"
        Sql += " WHERE IDBodega = " & IDBodega.ToString
        Sql += " AND IDCompania = " & IDCompania.ToString
        Sql += " AND IDTipoIngreso = " & IDTipoIngreso.ToString
        Sql += " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        If _EsTransaccion Then
            cDB.EjecutaDB(Sql, Comando)
        Else
            cDB.EjecutaDB(Sql)
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Sub
    Private Function _Selecciona() As DataSet
        Dim cDB As Object = TipoDB("strConnSQL")
        Dim Sql As String
        ' The inner joins drop any row whose warehouse, company, entry type or transaction type
        ' has no match in its lookup table, in every select method.
        Sql = "SELECT CKI.IDBodega, B.Nombre AS NombreBodega, CKI.IDCompania, C.Nombre AS NombreCompania, CKI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, "
        Sql += " CKI.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKI.Tipo"
        Sql += " FROM CreaKardexIngreso AS CKI INNER JOIN"
        Sql += " Bodega AS B ON CKI.IDBodega = B.IDBodega INNER JOIN"
        Sql += " Compania AS C ON CKI.IDCompania = C.IDCompania INNER JOIN"
        Sql += " TipoIngreso AS TI ON CKI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        Sql += " TipoTransaccion AS TT ON CKI.IDTipoTransaccion = TT.IDTipoTransaccion"
        Sql += " WHERE 1 = 1"
        ' IDCompania is a Long, so comparing it with Nothing compares it with 0. A company of 0
        ' therefore means all companies.
        If IDCompania <> Nothing Then
            Sql += " AND CKI.IDCompania = " & IDCompania.ToString
        End If
        Sql += _ClausulaOrden()
        If _EsTransaccion Then
            _Selecciona = cDB.SeleccionaDB(Sql, "CreaKardexIngreso", Comando)
        Else
            _Selecciona = cDB.SeleccionaDB(Sql, "CreaKardexIngreso")
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Function
    ''' <summary>
    ''' Matches all four IDs exactly with no fallback. Unset IDs are sent as 0 and normally match
    ''' nothing.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim cDB As Object = TipoDB("strConnSQL")
        Dim Sql As String
        Sql = "SELECT CKI.IDBodega, B.Nombre AS NombreBodega, CKI.IDCompania, C.Nombre AS NombreCompania, CKI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, "
        Sql += " CKI.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKI.Tipo"
        Sql += " FROM CreaKardexIngreso AS CKI INNER JOIN"
        Sql += " Bodega AS B ON CKI.IDBodega = B.IDBodega INNER JOIN"
        Sql += " Compania AS C ON CKI.IDCompania = C.IDCompania INNER JOIN"
        Sql += " TipoIngreso AS TI ON CKI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        Sql += " TipoTransaccion AS TT ON CKI.IDTipoTransaccion = TT.IDTipoTransaccion"
        Sql += " WHERE CKI.IDBodega = " & IDBodega.ToString
        Sql += " AND CKI.IDCompania = " & IDCompania.ToString
        Sql += " AND CKI.IDTipoIngreso = " & IDTipoIngreso.ToString
        Sql += " AND CKI.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        If _EsTransaccion Then
            _SeleccionaLlave = cDB.SeleccionaDB(Sql, "CreaKardexIngreso", Comando)
        Else
            _SeleccionaLlave = cDB.SeleccionaDB(Sql, "CreaKardexIngreso")
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Function
    Private Function _SeleccionaBusca() As DataSet
        Dim cDB As Object = TipoDB("strConnSQL")
        Dim Sql As String
        Sql = "SELECT CKI.IDBodega, B.Nombre AS NombreBodega, CKI.IDCompania, C.Nombre AS NombreCompania, CKI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, "
        Sql += " CKI.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKI.Tipo"
        Sql += " FROM CreaKardexIngreso AS CKI INNER JOIN"
        Sql += " Bodega AS B ON CKI.IDBodega = B.IDBodega INNER JOIN"
        Sql += " Compania AS C ON CKI.IDCompania = C.IDCompania INNER JOIN"
        Sql += " TipoIngreso AS TI ON CKI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        Sql += " TipoTransaccion AS TT ON CKI.IDTipoTransaccion = TT.IDTipoTransaccion"
        Sql += " WHERE 1 = 1"
        If IDCompania <> Nothing Then
            Sql += " AND CKI.IDCompania = " & IDCompania.ToString
        End If
        ' CampoBusca is compared with enum names, for example "TipoIngreso". A value that matches
        ' no case adds no filter, and the query returns every row for the company.
        Select Case CampoBusca
            Case TipoBusqueda.IDBodega.ToString
                ' Val keeps only the leading numeric part of the text: "12abc" gives 12 and "abc"
                ' gives 0. The invariant culture makes a fraction print with a dot, so "3.5" stays
                ' 3.5.
                Sql += " AND CKI.IDBodega= " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.Bodega.ToString
                ' Text searches are prefix matches, so ValorBusca "Cen" becomes LIKE 'Cen%'.
                ' Quotes are doubled, but % and _ typed by the user still act as wildcards.
                Sql += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDTipoIngreso.ToString
                Sql += " AND CKI.IDTipoIngreso = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.TipoIngreso.ToString
                Sql += " AND TI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDTipoTransaccion.ToString
                Sql += " AND CKI.IDTipoTransaccion = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.TipoTransaccion.ToString
                Sql += " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.Tipo.ToString
                ' Tipo is left unqualified and resolves to CKI.Tipo, the only joined column with
                ' that name in the select list.
                Sql += " AND Tipo LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        Sql += _ClausulaOrden()
        If _EsTransaccion Then
            _SeleccionaBusca = cDB.SeleccionaDB(Sql, "CreaKardexIngreso", Comando)
        Else
            _SeleccionaBusca = cDB.SeleccionaDB(Sql, "CreaKardexIngreso")
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Function

    ''' <summary>
    ''' Loads the row found by SeleccionaLlave into the properties, so the four IDs must be set
    ''' before calling. If the query itself failed, _Err is already set and the properties stay
    ''' untouched.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsDatos As DataSet = _SeleccionaLlave()
        Dim dtDatos As DataTable

        If Not _Err Then
            dtDatos = dsDatos.Tables(0)
            ' Only the first row is read. The four-part key should make it the only one.
            If dtDatos.Rows.Count > 0 Then
                ' The IDs are reassigned through their setters from the returned row. The Nombre
                ' fields go straight into their backing fields because they have no setters.
                IDBodega = dtDatos.Rows(0).Item("IDBodega")
                _NombreBodega = dtDatos.Rows(0).Item("NombreBodega")
                IDCompania = dtDatos.Rows(0).Item("IDCompania")
                _NombreCompania = dtDatos.Rows(0).Item("NombreCompania")
                IDTipoIngreso = dtDatos.Rows(0).Item("IDTipoIngreso")
                _NombreTipoIngreso = dtDatos.Rows(0).Item("NombreTipoIngreso")
                IDTipoTransaccion = dtDatos.Rows(0).Item("IDTipoTransaccion")
                _NombreTipoTransaccion = dtDatos.Rows(0).Item("NombreTipoTransaccion")
                Tipo = dtDatos.Rows(0).Item("Tipo")
            Else
                ' An empty result is reported through the same _Err and _ErrorStr pair as a
                ' database failure, and its message lists the four key values that were searched
                ' for.
                _Err = True
                _ErrorStr = "Falta información en la entidad CreaKardexIngreso para el IDBodega " & IDBodega.ToString & _
                " IDCompania " & IDCompania.ToString & _
                " TipoIngreso " & IDTipoIngreso.ToString & _
                " IDTipoTransaccion " & IDTipoTransaccion.ToString
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike _Selecciona, this method also filters by warehouse. Either filter is skipped when its
    ''' ID is 0.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim cDB As Object = TipoDB("strConnSQL")
        Dim Sql As String
        Sql = "SELECT CKI.IDBodega, B.Nombre AS NombreBodega, CKI.IDCompania, C.Nombre AS NombreCompania, CKI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, "
        Sql += " CKI.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKI.Tipo"
        Sql += " FROM CreaKardexIngreso AS CKI INNER JOIN"
        Sql += " Bodega AS B ON CKI.IDBodega = B.IDBodega INNER JOIN"
        Sql += " Compania AS C ON CKI.IDCompania = C.IDCompania INNER JOIN"
        Sql += " TipoIngreso AS TI ON CKI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        Sql += " TipoTransaccion AS TT ON CKI.IDTipoTransaccion = TT.IDTipoTransaccion"
        Sql += " WHERE 1 = 1"
        If IDBodega <> Nothing Then
            Sql += " AND CKI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> Nothing Then
            Sql += " AND CKI.IDCompania = " & IDCompania.ToString
        End If
        ' Or evaluates both sides. If either sort setting is missing, the fixed key order is used;
        ' otherwise _ClausulaOrden still checks both values.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Sql += " ORDER BY CKI.IDBodega,CKI.IDCompania,CKI.IDTipoIngreso,CKI.IDTipoTransaccion"
        Else
            Sql += _ClausulaOrden()
        End If
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = cDB.SeleccionaDB(Sql, "CreaKardexIngreso", Comando)
        Else
            _SeleccionaBuscaGeneral = cDB.SeleccionaDB(Sql, "CreaKardexIngreso")
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Function
    ''' <summary>
    ''' Builds the ORDER BY clause from CampoOrdena and TipoOrdena only when they have an accepted
    ''' shape. Otherwise it returns the order of the four key columns.
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim Campo As String = CStr(CampoOrdena)
        Dim Sentido As String = CStr(TipoOrdena)
        ' CStr of Nothing gives Nothing, and the regex check needs a real string, so a missing
        ' direction becomes an empty one.
        If Sentido Is Nothing Then Sentido = ""
        ' Campo must be one or more comma-separated names, each optionally prefixed by a table
        ' alias, and the direction must be ASC, DESC or blank, in any case. "CKI.Tipo, B.Nombre"
        ' with "desc" gives " ORDER BY CKI.Tipo, B.Nombre desc", which applies DESC only to
        ' B.Nombre. Anything with other characters, or an empty Campo (which equals Nothing in a
        ' VB string comparison), falls back to the default.
        If Campo <> Nothing _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(Campo, "^\s*[A-Za-z_]\w*(\.[A-Za-z_]\w*)?(\s*,\s*[A-Za-z_]\w*(\.[A-Za-z_]\w*)?)*\s*$") _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(Sentido, "^\s*(ASC|DESC)?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.CultureInvariant) Then
            Return " ORDER BY " & Campo & " " & Sentido
        End If
        Return " ORDER BY CKI.IDBodega,CKI.IDCompania,CKI.IDTipoIngreso,CKI.IDTipoTransaccion"
    End Function
    ''' <summary>
    ''' Maps the integers 0 to 6 to the matching names that _SeleccionaBusca accepts. Any other
    ''' integer matches no case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                _ComboSeleccion = TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega
                _ComboSeleccion = "Bodega"
            Case TipoBusqueda.IDTipoIngreso
                _ComboSeleccion = TipoBusqueda.IDTipoIngreso.ToString
            Case TipoBusqueda.TipoIngreso
                _ComboSeleccion = "TipoIngreso"
            Case TipoBusqueda.IDTipoTransaccion
                _ComboSeleccion = TipoBusqueda.IDTipoTransaccion.ToString
            Case TipoBusqueda.TipoTransaccion
                _ComboSeleccion = "TipoTransaccion"
            Case TipoBusqueda.Tipo
                _ComboSeleccion = TipoBusqueda.Tipo.ToString
        End Select
    End Function
#End Region

    ''' <summary>
    ''' The public methods only delegate to the private ones above, so behavior and error reporting
    ''' are identical through either.
    ''' </summary>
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
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The seven labels appear in the same order as the TipoBusqueda values 0 to 6.
        _ComboBusqueda("IDBodega, Bodega, IDTipoIngreso, NombreTipoIngreso, IDTipoTransaccion, NombreTipoTransaccion,Tipo", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
