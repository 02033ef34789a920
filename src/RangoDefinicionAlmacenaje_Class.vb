''' <summary>
''' Maps rows of the RangoDefinicionAlmacenaje table to an object whose settable properties hold a
''' composite key (IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, IDNave, IDArea,
''' IDSector, IDPasillo, IDLado and the four Pos bounds) plus Prioridad. Each public method forwards
''' to a private twin that builds SQL text from the current property values, runs it through the
''' late-bound object returned by TipoDB, and copies that object's Err and ErrorStr into the
''' inherited _Err and _ErrorStr. Callers therefore set the key properties first and check the error
''' state after each call. Once Comando is set, every later statement runs on that command.
''' SeleccionaProceso is the only path that fills the read-only Nombre properties.
''' </summary>
Public Class RangoDefinicionAlmacenaje_Class
    Inherits EntidadGenerica_Class


    ''' <summary>
    ''' Command object handed to EjecutaDB and SeleccionaDB as an extra argument whenever
    ''' _EsTransaccion is True, so several statements can share it.
    ''' </summary>
    Private _Comando As Object 'Objeto
    ''' <summary>
    ''' Starts False, so statements run without a command. Only the Comando setter turns it True and
    ''' nothing in this class turns it back, so after one assignment every later call on this
    ''' instance passes Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False 'Boolean
    Private _IDBodega As Int32 'Int32
    Private _IDCompania As Int32 'Int32
    Private _IDDefinicionAlmacenaje As Int32 'Int32
    ''' <summary>
    ''' IDEstadoCalidad and IDPasillo are text keys, so every statement wraps them in single quotes
    ''' and doubles any embedded quote, while the integer keys are written as bare numbers.
    ''' </summary>
    Private _IDEstadoCalidad As String 'String
    Private _IDNave As Int32 'Int32
    Private _IDArea As Int32 'Int32
    Private _IDSector As Int32 'Int32
    Private _IDPasillo As String 'String
    Private _IDLado As Int32 'Int32
    ''' <summary>
    ''' PosXI, PosXF, PosYI and PosYF belong to the row key: delete, update and key lookup all match
    ''' on them, so changing one after loading a row points those calls at a different row.
    ''' </summary>
    Private _PosXI As Int32 'Int32
    Private _PosXF As Int32 'Int32
    Private _PosYI As Int32 'Int32
    Private _PosYF As Int32 'Int32
    ''' <summary>
    ''' Prioridad is the only stored column outside the key and the only one _Modifica writes.
    ''' </summary>
    Private _Prioridad As Int32 'Int32


    Public Property Comando() As Object 'Objeto
        Get
            Return _Comando
        End Get
        Set(ByVal Valor As Object)
            _Comando = Valor
            ' The flag is raised without looking at Valor, so even assigning Nothing makes later
            ' calls use the two-argument and three-argument forms with that command.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Int32 'Int32
        Get
            Return _IDBodega
        End Get
        Set(ByVal Valor As Int32)
            _IDBodega = Valor
        End Set
    End Property

    Public Property IDCompania() As Int32 'Int32
        Get
            Return _IDCompania
        End Get
        Set(ByVal Valor As Int32)
            _IDCompania = Valor
        End Set
    End Property

    Public Property IDDefinicionAlmacenaje() As Int32 'Int32
        Get
            Return _IDDefinicionAlmacenaje
        End Get
        Set(ByVal Valor As Int32)
            _IDDefinicionAlmacenaje = Valor
        End Set
    End Property

    Public Property IDEstadoCalidad() As String 'String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Valor As String)
            _IDEstadoCalidad = Valor
        End Set
    End Property

    Public Property IDNave() As Int32 'Int32
        Get
            Return _IDNave
        End Get
        Set(ByVal Valor As Int32)
            _IDNave = Valor
        End Set
    End Property

    Public Property IDArea() As Int32 'Int32
        Get
            Return _IDArea
        End Get
        Set(ByVal Valor As Int32)
            _IDArea = Valor
        End Set
    End Property

    Public Property IDSector() As Int32 'Int32
        Get
            Return _IDSector
        End Get
        Set(ByVal Valor As Int32)
            _IDSector = Valor
        End Set
    End Property

    Public Property IDPasillo() As String 'String
        Get
            Return _IDPasillo
        End Get
        Set(ByVal Valor As String)
            _IDPasillo = Valor
        End Set
    End Property

    Public Property IDLado() As Int32 'Int32
        Get
            Return _IDLado
        End Get
        Set(ByVal Valor As Int32)
            _IDLado = Valor
        End Set
    End Property

    Public Property PosXI() As Int32 'Int32
        Get
            Return _PosXI
        End Get
        Set(ByVal Valor As Int32)
            _PosXI = Valor
        End Set
    End Property

    Public Property PosXF() As Int32 'Int32
        Get
            Return _PosXF
        End Get
        Set(ByVal Valor As Int32)
            _PosXF = Valor
        End Set
    End Property

    Public Property PosYI() As Int32 'Int32
        Get
            Return _PosYI
        End Get
        Set(ByVal Valor As Int32)
            _PosYI = Valor
        End Set
    End Property

    Public Property PosYF() As Int32 'Int32
        Get
            Return _PosYF
        End Get
        Set(ByVal Valor As Int32)
            _PosYF = Valor
        End Set
    End Property

    Public Property Prioridad() As Int32 'Int32
        Get
            Return _Prioridad
        End Get
        Set(ByVal Valor As Int32)
            _Prioridad = Valor
        End Set
    End Property


    ''' <summary>
    ''' Comma-separated sector numbers read only by _SeleccionaBuscaGeneral, which turns each item
    ''' into an integer literal for an IN list; Nothing or an empty string leaves that filter out.
    ''' </summary>
    Private _ListaSector As String 'String

    Public Property ListaSector() As String 'String
        Get
            Return _ListaSector
        End Get
        Set(ByVal Valor As String)
            _ListaSector = Valor
        End Set
    End Property

    Private _IDProducto As String 'String
    Public Property IDProducto() As String 'String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Valor As String)
            _IDProducto = Valor
        End Set
    End Property

    ''' <summary>
    ''' The Nombre fields have no setter. Only _SeleccionaProceso fills them, from the joined Nombre
    ''' columns, so they stay Nothing until a key lookup finds a row.
    ''' </summary>
    Private _NombreBodega As String 'String

    Public ReadOnly Property NombreBodega() As String 'String
        Get
            Return _NombreBodega
        End Get
    End Property


    Private _NombreCompania As String 'String

    Public ReadOnly Property NombreCompania() As String 'String
        Get
            Return _NombreCompania
        End Get
    End Property


    Private _NombreDefinicionAlmacenaje As String 'String

    Public ReadOnly Property NombreDefinicionAlmacenaje() As String 'String
        Get
            Return _NombreDefinicionAlmacenaje
        End Get
    End Property


    Private _NombreEstadoCalidad As String 'String

    Public ReadOnly Property NombreEstadoCalidad() As String 'String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property


    Private _NombreNave As String 'String

    Public ReadOnly Property NombreNave() As String 'String
        Get
            Return _NombreNave
        End Get
    End Property

    Private _NombreArea As String 'String

    Public ReadOnly Property NombreArea() As String 'String
        Get
            Return _NombreArea
        End Get
    End Property

    Private _NombreSector As String 'String

    Public ReadOnly Property NombreSector() As String 'String
        Get
            Return _NombreSector
        End Get
    End Property

    Private _NombrePasillo As String 'String

    Public ReadOnly Property NombrePasillo() As String 'String
        Get
            Return _NombrePasillo
        End Get
    End Property

    ''' <summary>
    ''' The numbers here equal the positions of the names passed by ComboBusqueda and the cases of
    ''' _ComboSeleccion. IDCompania and Compania are searchable in _SeleccionaBusca but have no
    ''' number here.
    ''' </summary>
    Private Enum TipoBusqueda As Int32
        IDBodega = 0
        Bodega = 1
        IDDefinicionAlmacenaje = 2
        DefinicionAlmacenaje = 3
        IDEstadoCalidad = 4
        EstadoCalidad = 5
        IDNave = 6
        Nave = 7
        IDArea = 8
        Area = 9
        IDSector = 10
        Sector = 11
        IDPasillo = 12
        Pasillo = 13
        IDLado = 14
        PosXi = 15
        PosXf = 16
        PosYi = 17
        PosYf = 18
    End Enum

    ''' <summary>
    ''' Turns caller text into an integer literal for SQL. It parses with invariant culture,
    ''' allowing surrounding spaces and a leading sign, so " -7 " gives "-7". Text that does not
    ''' parse as Int64, such as "7a" or an empty string, gives the word NULL. In standard SQL a
    ''' comparison like "= NULL" is never true, so such a filter matches no rows.
    ''' </summary>
    Private Function _ValorEntero(ByVal Valor As String) As String
        Dim numero As Int64
        If Int64.TryParse(Valor, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, numero) Then
            Return numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Splits on commas and passes each piece through _ValorEntero, so "3, 5,x" becomes "3,5,NULL"
    ''' and an IN list built from it still matches 3 and 5. An empty string yields a single NULL.
    ''' The caller must not pass Nothing, because Split is called on it directly.
    ''' </summary>
    Private Function _ListaEnteros(ByVal Lista As String) As String
        Dim valores As New System.Collections.Generic.List(Of String)
        For Each parte As String In Lista.Split(","c)
            valores.Add(_ValorEntero(parte))
        Next
        Return String.Join(",", valores.ToArray())
    End Function

    ''' <summary>
    ''' Builds the ORDER BY text from the inherited CampoOrdena and TipoOrdena. An empty field
    ''' becomes "1", the first selected column. For example, "RDA.Prioridad" with "desc" returns
    ''' "RDA.Prioridad desc".
    ''' </summary>
    Private Function _Ordenamiento() As String
        Dim campo As String = CampoOrdena
        Dim tipo As String = TipoOrdena
        If String.IsNullOrEmpty(campo) Then campo = "1"
        If tipo Is Nothing Then tipo = ""
        ' Any character other than a letter, digit, underscore, dot or comma replaces the whole
        ' field with "1". For example, "RDA.IDNave DESC" contains a space and so orders by column
        ' 1. A multi-column list must therefore be written without spaces, as
        ' "RDA.IDNave,RDA.IDArea".
        For Each c As Char In campo
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c OrElse c = ","c) Then
                campo = "1"
                Exit For
            End If
        Next
        ' Only ASC or DESC, in any letter case, pass through; anything else, including Nothing
        ' turned into "", leaves no direction, so the database default applies. The accepted text
        ' is kept untrimmed.
        If Not (String.Equals(tipo.Trim(), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(tipo.Trim(), "DESC", StringComparison.OrdinalIgnoreCase)) Then
            tipo = ""
        End If
        Return campo & " " & tipo
    End Function

    ''' <summary>
    ''' Inserts one row built from all fourteen properties. Nothing is checked before sending, so
    ''' duplicate keys or codes with no matching parent rows are reported only through objDB.Err.
    ''' </summary>
    Private Sub _Agrega()

        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO RangoDefinicionAlmacenaje(IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad,"
        strSQL &= " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)"
        ' Integer properties are concatenated as their ToString text. The two text keys are
        ' quoted, with single quotes doubled, so a value such as O'R is sent as 'O''R'.
        strSQL &= " VALUES (" & IDBodega.ToString & "," & IDCompania.ToString & ","
        strSQL &= "" & IDDefinicionAlmacenaje.ToString & ",'" & Replace(IDEstadoCalidad, "'", "''") & "'," & IDNave.ToString & ","
        strSQL &= "" & IDArea.ToString & "," & IDSector.ToString & ",'" & Replace(IDPasillo, "'", "''") & "'," & IDLado.ToString & ","
        strSQL &= "" & PosXI.ToString & "," & PosXF.ToString & "," & PosYI.ToString & "," & PosYF.ToString & "," & Prioridad.ToString & ")"

        ' With a Comando assigned, the statement goes through that command so it can join the
        ' caller's shared work; otherwise EjecutaDB is given only the SQL text.
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        ' The outcome is copied into the inherited error fields instead of being returned, so
        ' callers must read them after each call. A later call overwrites them.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes every row whose thirteen key columns equal the current properties. Prioridad is not
    ''' part of the match. If no row matches, the shown code raises no error.
    ''' </summary>
    Private Sub _Elimina()

        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM RangoDefinicionAlmacenaje"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
        strSQL &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND IDNave = " & IDNave.ToString
        strSQL &= " AND IDArea = " & IDArea.ToString
        strSQL &= " AND IDSector = " & IDSector.ToString
        strSQL &= " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND IDLado = " & IDLado.ToString
        strSQL &= " AND PosXI = " & PosXI.ToString
        strSQL &= " AND PosXF = " & PosXF.ToString
        strSQL &= " AND PosYI = " & PosYI.ToString
        strSQL &= " AND PosYF = " & PosYF.ToString

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Rewrites only Prioridad for the row matched by the same thirteen-column key used by _Elimina
    ''' and _SeleccionaLlave. Changing any key property first makes the update target a different
    ''' row, or none.
    ''' </summary>
    Private Sub _Modifica()

        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE RangoDefinicionAlmacenaje"
        strSQL &= " SET Prioridad = " & Prioridad.ToString
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
        strSQL &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND IDNave = " & IDNave.ToString
        strSQL &= " AND IDArea = " & IDArea.ToString
        strSQL &= " AND IDSector = " & IDSector.ToString
        strSQL &= " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND IDLado = " & IDLado.ToString
        strSQL &= " AND PosXI = " & PosXI.ToString
        strSQL &= " AND PosXF = " & PosXF.ToString
        strSQL &= " AND PosYI = " & PosYI.ToString
        strSQL &= " AND PosYF = " & PosYF.ToString

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists every range, joined to the tables named by its IDs so each row also carries a Nombre
    ''' column for each ID. INNER JOIN drops any range whose parent row is missing in one of those
    ''' tables.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT RDA.IDBodega, B.Nombre AS NombreBodega, RDA.IDCompania, C.Nombre AS NombreCompania, RDA.IDDefinicionAlmacenaje, "
        strSQL &= " DA.Nombre AS NombreDefinicionAlmacenaje, RDA.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, RDA.IDNave"
        strSQL &= " ,N.Nombre AS NombreNave, RDA.IDArea,A.Nombre AS NombreArea, RDA.IDSector, S.Nombre AS NombreSector, RDA.IDPasillo"
        strSQL &= " ,P.Nombre AS NombrePasillo, RDA.IDLado, RDA.PosXI, RDA.PosXF, RDA.PosYI,RDA.PosYF, RDA.Prioridad"
        strSQL &= " FROM RangoDefinicionAlmacenaje AS RDA INNER JOIN"
        strSQL &= " Bodega AS B ON RDA.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON RDA.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " DefinicionAlmacenaje AS DA ON RDA.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON RDA.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        ' Nave, Area, Sector and Pasillo are matched on the whole chain of IDs above them. For
        ' example, an Area row must agree on IDBodega, IDNave and IDArea, so equal IDArea values
        ' under different naves are not mixed.
        strSQL &= " Nave AS N ON RDA.IDBodega = N.IDBodega AND RDA.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON RDA.IDBodega = A.IDBodega AND RDA.IDNave = A.IDNave AND RDA.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON RDA.IDBodega = S.IDBodega AND RDA.IDNave = S.IDNave AND RDA.IDArea = S.IDArea AND RDA.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON RDA.IDBodega = P.IDBodega AND RDA.IDNave = P.IDNave AND RDA.IDArea = P.IDArea AND RDA.IDSector = P.IDSector AND "
        strSQL &= " RDA.IDPasillo = P.IDPasillo"


        ' With no WHERE clause in this query, the company condition is appended to the Pasillo
        ' join's ON clause. Because that is an inner join, it still removes rows of other
        ' companies. An IDCompania of 0 lists all companies.
        If IDCompania <> 0 Then
            strSQL &= " AND RDA.IDCompania = " & IDCompania.ToString
        End If

        ' Ordering always comes from _Ordenamiento, so with no CampoOrdena set the rows are sorted
        ' by column 1, IDBodega.
        strSQL &= " ORDER BY " & _Ordenamiento()

        If _EsTransaccion Then
            _Selecciona = objDB.SeleccionaDB(strSQL, "RangoDefinicionAlmacenaje", Comando)
        Else
            _Selecciona = objDB.SeleccionaDB(strSQL, "RangoDefinicionAlmacenaje")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Function

    ''' <summary>
    ''' Fetches the row matching all thirteen key properties, with the same joins and Nombre columns
    ''' as _Selecciona. The result set can be empty when the key does not exist or a parent row is
    ''' missing.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT   RDA.IDBodega, B.Nombre AS NombreBodega, RDA.IDCompania, C.Nombre AS NombreCompania, RDA.IDDefinicionAlmacenaje, "
        strSQL &= " DA.Nombre AS NombreDefinicionAlmacenaje, RDA.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, RDA.IDNave"
        strSQL &= " ,N.Nombre AS NombreNave, RDA.IDArea, A.Nombre AS NombreArea, RDA.IDSector, S.Nombre AS NombreSector"
        strSQL &= " ,RDA.IDPasillo, P.Nombre AS NombrePasillo, RDA.IDLado, RDA.PosXI, RDA.PosXF, RDA.PosYI,RDA.PosYF, RDA.Prioridad"
        strSQL &= " FROM RangoDefinicionAlmacenaje AS RDA INNER JOIN"
        strSQL &= " Bodega AS B ON RDA.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON RDA.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " DefinicionAlmacenaje AS DA ON RDA.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON RDA.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " Nave AS N ON RDA.IDBodega = N.IDBodega AND RDA.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON RDA.IDBodega = A.IDBodega AND RDA.IDNave = A.IDNave AND RDA.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON RDA.IDBodega = S.IDBodega AND RDA.IDNave = S.IDNave AND RDA.IDArea = S.IDArea AND RDA.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON RDA.IDBodega = P.IDBodega AND RDA.IDNave = P.IDNave AND RDA.IDArea = P.IDArea AND RDA.IDSector = P.IDSector AND "
        strSQL &= " RDA.IDPasillo = P.IDPasillo"
        ' Unlike the search methods, every key column is compared here even when its value is 0 or
        ' empty, so all key properties must be set.
        strSQL &= " WHERE RDA.IDBodega = " & IDBodega.ToString
        strSQL &= " AND RDA.IDCompania = " & IDCompania.ToString
        strSQL &= " AND RDA.IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
        strSQL &= " AND RDA.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND RDA.IDNave = " & IDNave.ToString
        strSQL &= " AND RDA.IDArea = " & IDArea.ToString
        strSQL &= " AND RDA.IDSector = " & IDSector.ToString
        strSQL &= " AND RDA.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND RDA.IDLado = " & IDLado.ToString
        strSQL &= " AND RDA.PosXI = " & PosXI.ToString
        strSQL &= " AND RDA.PosXF = " & PosXF.ToString
        strSQL &= " AND RDA.PosYI = " & PosYI.ToString
        strSQL &= " AND RDA.PosYF = " & PosYF.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = objDB.SeleccionaDB(strSQL, "RangoDefinicionAlmacenaje", Comando)
        Else
            _SeleccionaLlave = objDB.SeleccionaDB(strSQL, "RangoDefinicionAlmacenaje")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Function

    ''' <summary>
    ''' Search driven by the inherited CampoBusca and ValorBusca, returning the joined columns of
    ''' _Selecciona. An IDCompania other than 0 always limits results to that company.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT  RDA.IDBodega, B.Nombre AS NombreBodega, RDA.IDCompania, C.Nombre AS NombreCompania, RDA.IDDefinicionAlmacenaje, "
        strSQL &= " DA.Nombre AS NombreDefinicionAlmacenaje, RDA.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad,"
        strSQL &= " RDA.IDNave, N.Nombre AS NombreNave, RDA.IDArea, "
        strSQL &= " A.Nombre AS NombreArea, RDA.IDSector, S.Nombre AS NombreSector, RDA.IDPasillo, P.Nombre AS NombrePasillo,"
        strSQL &= " RDA.IDLado, RDA.PosXI, RDA.PosXF, RDA.PosYI, RDA.PosYF, RDA.Prioridad"
        strSQL &= " FROM RangoDefinicionAlmacenaje AS RDA INNER JOIN"
        strSQL &= " Bodega AS B ON RDA.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON RDA.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " DefinicionAlmacenaje AS DA ON RDA.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON RDA.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " Nave AS N ON RDA.IDBodega = N.IDBodega AND RDA.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON RDA.IDBodega = A.IDBodega AND RDA.IDNave = A.IDNave AND RDA.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON RDA.IDBodega = S.IDBodega AND RDA.IDNave = S.IDNave AND RDA.IDArea = S.IDArea AND RDA.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON RDA.IDBodega = P.IDBodega AND RDA.IDNave = P.IDNave AND RDA.IDArea = P.IDArea AND RDA.IDSector = P.IDSector AND "
        strSQL &= " RDA.IDPasillo = P.IDPasillo"
        ' The constant true condition lets every optional filter below begin with AND.
        strSQL &= " WHERE 1=1"

        If IDCompania <> 0 Then
            strSQL &= " AND RDA.IDCompania = " & IDCompania.ToString
        End If

        ' CampoBusca must match one of these names exactly. Any other value, including Nothing,
        ' adds no filter and returns all rows the company filter allows.
        Select Case CampoBusca
            Case "IDBodega"
                ' Numeric searches use exact equality through _ValorEntero. For example,
                ' ValorBusca "12" gives "RDA.IDBodega = 12", while "abc" gives "= NULL" and finds
                ' nothing.
                strSQL &= " AND RDA.IDBodega = " & _ValorEntero(ValorBusca)

            Case "Bodega"
                ' Name searches are prefix matches: "Nor" becomes LIKE 'Nor%'. Quotes are doubled,
                ' but % and _ typed by the user still act as LIKE wildcards.
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDCompania"
                strSQL &= " AND RDA.IDCompania = " & _ValorEntero(ValorBusca)

            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDDefinicionAlmacenaje"
                strSQL &= " AND RDA.IDDefinicionAlmacenaje = " & _ValorEntero(ValorBusca)

            Case "DefinicionAlmacenaje"
                strSQL &= " AND DA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDEstadoCalidad"
                ' IDEstadoCalidad and IDPasillo are text keys, so their searches use a LIKE prefix
                ' instead of equality, as with the Nombre columns.
                strSQL &= " AND RDA.IDEstadoCalidad LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "EstadoCalidad"
                strSQL &= " AND EC.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDNave"
                strSQL &= " AND RDA.IDNave = " & _ValorEntero(ValorBusca)

            Case "Nave"
                strSQL &= " AND N.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDArea"
                strSQL &= " AND RDA.IDArea = " & _ValorEntero(ValorBusca)

            Case "Area"
                strSQL &= " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDSector"
                strSQL &= " AND RDA.IDSector = " & _ValorEntero(ValorBusca)

            Case "Sector"
                strSQL &= " AND S.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDPasillo"
                strSQL &= " AND RDA.IDPasillo LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "Pasillo"
                strSQL &= " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDLado"
                strSQL &= " AND RDA.IDLado = " & _ValorEntero(ValorBusca)

            ' The four position searches also use _ValorEntero, so they need an integer and match
            ' the exact stored bound.
            Case "PosXi"
                strSQL &= " AND RDA.PosXi = " & _ValorEntero(ValorBusca)

            Case "PosXf"
                strSQL &= " AND RDA.PosXf = " & _ValorEntero(ValorBusca)

            Case "PosYi"
                strSQL &= " AND RDA.PosYi = " & _ValorEntero(ValorBusca)

            Case "PosYf"
                strSQL &= " AND RDA.PosYf = " & _ValorEntero(ValorBusca)


        End Select

        strSQL &= " ORDER BY " & _Ordenamiento()

        If _EsTransaccion Then
            _SeleccionaBusca = objDB.SeleccionaDB(strSQL, "RangoDefinicionAlmacenaje", Comando)
        Else
            _SeleccionaBusca = objDB.SeleccionaDB(strSQL, "RangoDefinicionAlmacenaje")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Function


    ''' <summary>
    ''' Loads the row named by the current key into this object. On success it overwrites the key
    ''' properties and Prioridad with the stored values and fills the read-only Nombre fields. On a
    ''' missing row it sets the error state.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        Dim dt As DataTable
        ds = _SeleccionaLlave()

        ' A failed query leaves every property untouched and keeps the error copied by
        ' _SeleccionaLlave.
        If _Err = False Then
            dt = ds.Tables(0)
            ' Only the first row is read. The thirteen-column key is expected to identify at most
            ' one row.
            If dt.Rows.Count > 0 Then
                ' Values are assigned through late-bound conversion to each property's type. A
                ' DBNull in any of these columns would raise a cast error instead of setting _Err.
                IDBodega = dt.Rows(0).Item("IDBodega")
                _NombreBodega = dt.Rows(0).Item("NombreBodega")
                IDCompania = dt.Rows(0).Item("IDCompania")
                _NombreCompania = dt.Rows(0).Item("NombreCompania")
                IDDefinicionAlmacenaje = dt.Rows(0).Item("IDDefinicionAlmacenaje")
                _NombreDefinicionAlmacenaje = dt.Rows(0).Item("NombreDefinicionAlmacenaje")
                IDEstadoCalidad = dt.Rows(0).Item("IDEstadoCalidad")
                _NombreEstadoCalidad = dt.Rows(0).Item("NombreEstadoCalidad")
                IDNave = dt.Rows(0).Item("IDNave")
                _NombreNave = dt.Rows(0).Item("NombreNave")
                IDArea = dt.Rows(0).Item("IDArea")
                _NombreArea = dt.Rows(0).Item("NombreArea")
                IDSector = dt.Rows(0).Item("IDSector")
                _NombreSector = dt.Rows(0).Item("NombreSector")
                IDPasillo = dt.Rows(0).Item("IDPasillo")
                _NombrePasillo = dt.Rows(0).Item("NombrePasillo")
                IDLado = dt.Rows(0).Item("IDLado")
                PosXI = dt.Rows(0).Item("PosXI")
                PosXF = dt.Rows(0).Item("PosXF")
                PosYI = dt.Rows(0).Item("PosYI")
                PosYF = dt.Rows(0).Item("PosYF")
                Prioridad = dt.Rows(0).Item("Prioridad")
            Else
                ' An empty result is treated as an error even though the query itself succeeded.
                ' The message lists every key value, so the caller can see which lookup failed.
                _Err = True
                _ErrorStr = "Falta información en la entidad RangoDefinicionAlmacenaje para el IDBodega " & IDBodega.ToString & " IDCompania " & IDCompania.ToString & " IDDefinicionAlmacenaje " & IDDefinicionAlmacenaje.ToString & " IDEstadoCalidad " & IDEstadoCalidad & " IDNave " & IDNave.ToString & " IDArea " & IDArea.ToString & " IDSector " & IDSector.ToString & " IDPasillo " & IDPasillo & " IDLado " & IDLado.ToString & " PosXI " & PosXI.ToString & " PosXF " & PosXF.ToString & " PosYI " & PosYI.ToString & " PosYF " & PosYF.ToString
            End If
        End If


        ' The DataSet and table are disposed here because their values have already been copied
        ' into fields, and callers never receive them.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Filtered listing straight from RangoDefinicionAlmacenaje, with no joins and so no Nombre
    ''' columns. Each key property adds an equality filter only when it is set: integers other than
    ''' 0, and text neither Nothing nor empty. The position bounds and Prioridad are never filters.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT RDA.IDBodega, RDA.IDCompania, RDA.IDDefinicionAlmacenaje, RDA.IDEstadoCalidad,"
        strSQL &= " RDA.IDNave, RDA.IDArea, RDA.IDSector, RDA.IDPasillo, RDA.IDLado, RDA.PosXI, RDA.PosXF, RDA.PosYI, RDA.PosYF, RDA.Prioridad"
        strSQL &= " FROM RangoDefinicionAlmacenaje AS RDA"
        strSQL &= " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL &= " AND RDA.IDBodega = " & IDBodega.ToString
        End If


        If IDCompania <> 0 Then
            strSQL &= " AND RDA.IDCompania = " & IDCompania.ToString
        End If


        If IDDefinicionAlmacenaje <> 0 Then
            strSQL &= " AND RDA.IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
        End If


        ' In Visual Basic a string compared with Nothing is compared as the empty string, so both
        ' Nothing and "" skip this filter; the same holds for ListaSector and IDPasillo below.
        If IDEstadoCalidad <> Nothing Then
            strSQL &= " AND RDA.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If


        If IDNave <> 0 Then
            strSQL &= " AND RDA.IDNave = " & IDNave.ToString
        End If


        If IDArea <> 0 Then
            strSQL &= " AND RDA.IDArea = " & IDArea.ToString
        End If


        If IDSector <> 0 Then
            strSQL &= " AND RDA.IDSector = " & IDSector.ToString
        End If


        ' Applies together with IDSector when both are set. For example, IDSector 4 with
        ' ListaSector "4,9" keeps only sector 4, while IDSector 0 with "4,9" gives "RDA.IDSector
        ' IN (4,9)".
        If ListaSector <> Nothing Then
            strSQL &= " AND RDA.IDSector IN (" & _ListaEnteros(ListaSector) & ")"
        End If


        If IDPasillo <> Nothing Then
            strSQL &= " AND RDA.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        End If


        If IDLado <> 0 Then
            strSQL &= " AND RDA.IDLado = " & IDLado.ToString
        End If


        ' When either CampoOrdena or TipoOrdena is missing, a fixed order over the key and
        ' Prioridad is used instead of _Ordenamiento. That fixed order puts PosYI before PosXF.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY RDA.IDBodega, RDA.IDCompania, RDA.IDDefinicionAlmacenaje, RDA.IDEstadoCalidad, RDA.IDNave, RDA.IDArea, RDA.IDSector, RDA.IDPasillo, RDA.IDLado, RDA.PosXI, RDA.PosYI, RDA.PosXF, RDA.PosYF, RDA.Prioridad"
        Else
            strSQL &= " ORDER BY " & _Ordenamiento()
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = objDB.SeleccionaDB(strSQL, "RangoDefinicionAlmacenaje", Comando)
        Else
            _SeleccionaBuscaGeneral = objDB.SeleccionaDB(strSQL, "RangoDefinicionAlmacenaje")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Function

    ''' <summary>
    ''' Agrega, Elimina and Modifica return nothing; success is known only from the error state
    ''' copied after the statement runs.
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

    ''' <summary>
    ''' The query methods return the DataSet from SeleccionaDB unchanged. Their table is named
    ''' RangoDefinicionAlmacenaje, and the caller owns the DataSet.
    ''' </summary>
    Public Function Selecciona() As DataSet

        Return (_Selecciona())

    End Function

    Public Function SeleccionaLlave() As DataSet

        Return (_SeleccionaLlave())

    End Function


    Public Function SeleccionaBusca() As DataSet

        Return (_SeleccionaBusca())

    End Function

    ''' <summary>
    ''' Call this after setting the full key. Afterwards, read the properties for the stored values
    ''' and the error state for a missing row.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Use this when only some key columns are known. Zero or empty properties act as "any value"
    ''' here, unlike SeleccionaLlave.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral() As DataSet

        Return (_SeleccionaBuscaGeneral())

    End Function


    ''' <summary>
    ''' Passes the searchable field names to the inherited _ComboBusqueda to fill the given list
    ''' control. The position of each name matches TipoBusqueda and _ComboSeleccion, and the names
    ''' match the CampoBusca cases, so all four must be kept in step.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        _ComboBusqueda("IDBodega, Bodega, IDDefinicionAlmacenaje, DefinicionAlmacenaje, IDEstadoCalidad, EstadoCalidad, IDNave, Nave, IDArea, Area, IDSector, Sector, IDPasillo, Pasillo, IDLado, PosXi, PosXf, PosYi, PosYf", ddlBusqueda)

    End Sub

    ''' <summary>
    ''' Maps a list position back to the CampoBusca name used by _SeleccionaBusca; for example, 13
    ''' gives "Pasillo" and 15 gives "PosXi".
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Dim valor As String

        Select Case Seleccion

            Case 0
                valor = "IDBodega"
            Case 1
                valor = "Bodega"
            Case 2
                valor = "IDDefinicionAlmacenaje"
            Case 3
                valor = "DefinicionAlmacenaje"
            Case 4
                valor = "IDEstadoCalidad"
            Case 5
                valor = "EstadoCalidad"
            Case 6
                valor = "IDNave"
            Case 7
                valor = "Nave"
            Case 8
                valor = "IDArea"
            Case 9
                valor = "Area"
            Case 10
                valor = "IDSector"
            Case 11
                valor = "Sector"
            Case 12
                valor = "IDPasillo"
            Case 13
                valor = "Pasillo"
            Case 14
                valor = "IDLado"
            Case 15
                valor = "PosXi"
            Case 16
                valor = "PosXf"
            Case 17
                valor = "PosYi"
            Case 18
                valor = "PosYf"

        End Select

        ' For a position outside 0 to 18 no case runs, so valor stays Nothing. Used as CampoBusca,
        ' Nothing adds no filter.
        Return valor

    End Function

    ''' <summary>
    ''' Public form of _ComboSeleccion, so callers turn the chosen list index into a CampoBusca
    ''' value without knowing the name order.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        Return _ComboSeleccion(Seleccion)

    End Function

End Class
