''' <summary>
''' Reads and writes rows of the Lado table, whose key has six parts: bodega, nave, area, sector,
''' pasillo and lado. Each public method passes straight to a private one, which builds a SQL string
''' from the current property values, gets a database object from TipoDB("strConnSQL"), runs the
''' string with EjecutaDB or SeleccionaDB, and copies that object's Err and ErrorStr into _Err and
''' _ErrorStr. Callers set the key properties first and check those error fields afterwards. The
''' list queries skip any key part left at zero or empty, while insert, delete and key lookup use
''' every part. SeleccionaProceso copies a key lookup back into the properties, and the combo
''' helpers map search-list positions to field names.
''' </summary>
Public Class Lado_Class
    Inherits EntidadGenerica_Class

#Region "VARIABLES PRIVADAS"
    Private _IDBodega As Integer
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    ''' <summary>
    ''' IDPasillo is the only text key part, so every query quotes it and doubles its single quotes,
    ''' while the other parts go in as bare numbers.
    ''' </summary>
    Private _IDPasillo As String
    Private _IDLado As Integer
    ''' <summary>
    ''' These name fields have no setters and are filled only by _SeleccionaProceso from the joined
    ''' parent tables; until that runs they stay Nothing.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreNave As String
    Private _NombreArea As String
    Private _NombreSector As String
    Private _NombrePasillo As String


#End Region

#Region "VARIABLES PUBLICAS"
    Public Property IDBodega() As Integer
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDNave() As Integer
        Get
            IDNave = _IDNave
        End Get
        Set(ByVal Value As Integer)
            _IDNave = Value
        End Set
    End Property
    Public Property IDArea() As Integer
        Get
            IDArea = _IDArea
        End Get
        Set(ByVal Value As Integer)
            _IDArea = Value
        End Set
    End Property

    Public Property IDSector() As Integer
        Get
            IDSector = _IDSector
        End Get
        Set(ByVal Value As Integer)
            _IDSector = Value
        End Set
    End Property

    Public Property IDPasillo() As String
        Get
            IDPasillo = _IDPasillo

        End Get
        Set(ByVal Value As String)
            _IDPasillo = Value
        End Set
    End Property
    Public Property IDLado() As Integer
        Get
            IDLado = _IDLado
        End Get
        Set(ByVal Value As Integer)
            _IDLado = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreNave() As String
        Get
            NombreNave = _NombreNave
        End Get
    End Property
    Public ReadOnly Property NombreArea() As String
        Get
            NombreArea = _NombreArea
        End Get

    End Property
    Public ReadOnly Property NombreSector() As String
        Get
            NombreSector = _NombreSector
        End Get
    End Property
    Public ReadOnly Property NombrePasillo() As String
        Get
            NombrePasillo = _NombrePasillo
        End Get
    End Property

#End Region

#Region "METODOS PRIVADOS"
    ''' <summary>
    ''' Inserts one row using all six key values as they stand, so a key part still at zero is
    ''' stored as 0. The outcome is reported only through _Err and _ErrorStr, which are copied right
    ''' after EjecutaDB.
    ''' </summary>
    Private Sub _Agrega()

        Dim cDataBase As Object
        Dim strSql As String

        cDataBase = TipoDB("strConnSQL")

        strSql = "INSERT INTO Lado(IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado)"
        strSql = strSql & " VALUES (" & IDBodega.ToString & "," & IDNave.ToString & "," & IDArea.ToString & "," & IDSector.ToString & ",'" & Replace(IDPasillo, "'", "''") & "'," & IDLado.ToString & ")"

        Call cDataBase.EjecutaDB(strSql)

        _Err = cDataBase.Err
        _ErrorStr = cDataBase.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes only the row that matches all six key parts, because every condition is joined with
    ''' AND. A zero or empty part is matched literally and is not treated as a wildcard.
    ''' </summary>
    Private Sub _Elimina()

        Dim cDataBase As Object
        Dim strSql As String

        cDataBase = TipoDB("strConnSQL")

        strSql = "DELETE FROM Lado"
        strSql = strSql & " WHERE IDBodega = " & IDBodega.ToString
        strSql = strSql & " AND IDNave = " & IDNave.ToString
        strSql = strSql & " AND IDArea = " & IDArea.ToString
        strSql = strSql & " AND IDSector = " & IDSector.ToString
        strSql = strSql & " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSql = strSql & " AND IDLado = " & IDLado.ToString

        Call cDataBase.EjecutaDB(strSql)

        _Err = cDataBase.Err
        _ErrorStr = cDataBase.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists Lado rows with the names of their bodega, nave, area, sector and pasillo. Each key
    ''' part that is set narrows the result, and rows come back in the order given by
    ''' _ClausulaOrden.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet

        Dim cDataBase As Object
        Dim strSql As String

        cDataBase = TipoDB("strConnSQL")

        ' Esta consulta sirve PARA CUALQUIER interfaz que requiera cargar los nombres de cada entidad
        strSql = "SELECT  L.IDBodega, B.Nombre AS NombreBodega, L.IDNave, N.Nombre AS NombreNave,"
        strSql = strSql & " L.IDArea, A.Nombre AS NombreArea, L.IDSector, S.Nombre AS NombreSector, "
        strSql = strSql & " L.IDPasillo, P.Nombre AS NombrePasillo, L.IDLado"

        ' With bAlias the lado column is returned as Identificador instead of IDLado, so callers
        ' must read that column name.
        If bAlias Then
        strSql = strSql & " AS Identificador"
        End If

        ' The parent tables are nested inner joins, and the join from Lado to Pasillo is written
        ' last. A Lado row appears only if its whole chain of Pasillo, Sector, Area, Nave and
        ' Bodega rows exists.
        strSql = strSql & " FROM Lado AS L INNER JOIN"
        strSql = strSql & " Bodega AS B INNER JOIN"
        strSql = strSql & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSql = strSql & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        strSql = strSql & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        strSql = strSql & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector ON L.IDBodega = P.IDBodega AND "
        strSql = strSql & " L.IDNave = P.IDNave And L.IDArea = P.IDArea And L.IDSector = P.IDSector And L.IDPasillo = P.IDPasillo"
       
        ' The always-true condition lets each optional filter below start with AND whether or not
        ' an earlier one was added.
        strSql = strSql & " WHERE 1 = 1"

        ' Zero means "no filter" for the numeric parts, so a real key value of 0 cannot be used as
        ' a filter here.
        If IDBodega <> 0 Then
            strSql = strSql & " AND L.IDBodega = " & IDBodega.ToString
        End If
        If IDNave <> 0 Then
            strSql = strSql & " AND L.IDNave = " & IDNave.ToString
        End If
        If IDArea <> 0 Then
            strSql = strSql & " AND L.IDArea = " & IDArea.ToString
        End If
        If IDSector <> 0 Then
            strSql = strSql & " AND L.IDSector = " & IDSector.ToString
        End If
        ' In VB, comparing a string to Nothing with <> treats Nothing as an empty string, so both
        ' Nothing and "" skip the pasillo filter.
        If IDPasillo <> Nothing Then
            strSql = strSql & " AND L.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        End If

        strSql = strSql & _ClausulaOrden()

        _Selecciona = cDataBase.SeleccionaDB(strSql, "Lado")

        _Err = cDataBase.Err
        _ErrorStr = cDataBase.ErrorStr

    End Function

    ''' <summary>
    ''' Looks up one row by its full key with the same joins as _Selecciona. There is no alias and
    ''' no ordering, and every key part is required, so a zero value is compared literally.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim cDataBase As Object
        Dim strSql As String

        cDataBase = TipoDB("strConnSQL")

        ' Esta consulta sirve PARA CUALQUIER interfaz que requiera cargar los nombres de cada entidad
        strSql = "SELECT  L.IDBodega, B.Nombre AS NombreBodega, L.IDNave, N.Nombre AS NombreNave,"
        strSql = strSql & " L.IDArea, A.Nombre AS NombreArea, L.IDSector, S.Nombre AS NombreSector, "
        strSql = strSql & " L.IDPasillo, P.Nombre AS NombrePasillo, L.IDLado"

        strSql = strSql & " FROM Lado AS L INNER JOIN"
        strSql = strSql & " Bodega AS B INNER JOIN"
        strSql = strSql & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSql = strSql & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        strSql = strSql & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        strSql = strSql & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector ON L.IDBodega = P.IDBodega AND "
        strSql = strSql & " L.IDNave = P.IDNave And L.IDArea = P.IDArea And L.IDSector = P.IDSector And L.IDPasillo = P.IDPasillo"
        strSql = strSql & " WHERE L.IDBodega = " & IDBodega.ToString
        strSql = strSql & " AND L.IDNave = " & IDNave.ToString
        strSql = strSql & " AND L.IDArea = " & IDArea.ToString
        strSql = strSql & " AND L.IDSector = " & IDSector.ToString
        strSql = strSql & " AND L.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSql = strSql & " AND IDLado = " & IDLado.ToString


        _SeleccionaLlave = cDataBase.SeleccionaDB(strSql, "Lado")

        _Err = cDataBase.Err
        _ErrorStr = cDataBase.ErrorStr

    End Function

    ''' <summary>
    ''' Works like _Selecciona and adds one condition picked by CampoBusca with ValorBusca. If
    ''' CampoBusca matches none of the cases, only the key filters apply.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet

        Dim cDataBase As Object
        Dim strSql As String

        cDataBase = TipoDB("strConnSQL")

        ' Esta consulta sirve PARA CUALQUIER interfaz que requiera cargar los nombres de cada entidad
        strSql = "SELECT L.IDBodega, B.Nombre AS NombreBodega, L.IDNave, N.Nombre AS NombreNave,"
        strSql = strSql & " L.IDArea, A.Nombre AS NombreArea, L.IDSector, S.Nombre AS NombreSector, "
        strSql = strSql & " L.IDPasillo, P.Nombre AS NombrePasillo, L.IDLado"

        If bAlias Then
            strSql = strSql & " AS Identificador"
        End If

        strSql = strSql & " FROM Lado AS L INNER JOIN"
        strSql = strSql & " Bodega AS B INNER JOIN"
        strSql = strSql & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSql = strSql & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        strSql = strSql & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        strSql = strSql & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector ON L.IDBodega = P.IDBodega AND "
        strSql = strSql & " L.IDNave = P.IDNave And L.IDArea = P.IDArea And L.IDSector = P.IDSector And L.IDPasillo = P.IDPasillo"
        strSql = strSql & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSql = strSql & " AND L.IDBodega = " & IDBodega.ToString
        End If
        If IDNave <> 0 Then
            strSql = strSql & " AND L.IDNave = " & IDNave.ToString
        End If
        If IDArea <> 0 Then
            strSql = strSql & " AND L.IDArea = " & IDArea.ToString
        End If
        If IDSector <> 0 Then
            strSql = strSql & " AND L.IDSector = " & IDSector.ToString
        End If
        If IDPasillo <> Nothing Then
            strSql = strSql & " AND L.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        End If


        ' ID fields go through Val, which reads only the leading number and gives 0 for text with
        ' none. For example, "12abc" becomes 12. The result is formatted with InvariantCulture so
        ' any decimal point is always ".". Name fields, and the text IDPasillo, use a prefix LIKE
        ' match, so "Nor" finds names beginning with "Nor".
        Select Case CampoBusca
            Case "IDBodega" : strSql = strSql & " AND L.IDBodega = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Bodega" : strSql = strSql & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDNave" : strSql = strSql & " AND L.IDNave = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Nave" : strSql = strSql & " AND N.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDArea" : strSql = strSql & " AND L.IDArea = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Area" : strSql = strSql & " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDSector" : strSql = strSql & " AND L.IDSector = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Sector" : strSql = strSql & " AND S.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDPasillo" : strSql = strSql & " AND L.IDPasillo LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Pasillo" : strSql = strSql & " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDLado" : strSql = strSql & " AND IDLado = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Select

        strSql = strSql & _ClausulaOrden()

        _SeleccionaBusca = cDataBase.SeleccionaDB(strSql, "Lado")

        _Err = cDataBase.Err
        _ErrorStr = cDataBase.ErrorStr

    End Function

    ''' <summary>
    ''' Fills every key property and the read-only names from the first row of the key lookup. If
    ''' the lookup finds no row, it sets _Err and a message that lists all six key values. If the
    ''' lookup itself fails, the properties are left unchanged.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim CustomDS As DataSet
        Dim CustomDataTable As DataTable

        CustomDS = _SeleccionaLlave()

        If Not _Err Then
            CustomDataTable = CustomDS.Tables(0)

            If CustomDataTable.Rows.Count > 0 Then
                ' The row values are assigned to typed properties through implicit conversion.
                ' Only the first row is read; since the lookup uses the full key, at most one row
                ' is expected.
                IDBodega = CustomDataTable.Rows(0).Item("IDBodega")
                _NombreBodega = CustomDataTable.Rows(0).Item("NombreBodega")
                IDNave = CustomDataTable.Rows(0).Item("IDNave")
                _NombreNave = CustomDataTable.Rows(0).Item("NombreNave")
                IDArea = CustomDataTable.Rows(0).Item("IDArea")
                _NombreArea = CustomDataTable.Rows(0).Item("NombreArea")
                IDSector = CustomDataTable.Rows(0).Item("IDSector")
                _NombreSector = CustomDataTable.Rows(0).Item("NombreSector")
                IDPasillo = CustomDataTable.Rows(0).Item("IDPasillo")
                _NombrePasillo = CustomDataTable.Rows(0).Item("NombrePasillo")
                IDLado = CustomDataTable.Rows(0).Item("IDLado")

            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Lado para el IDBodega " &
                IDBodega.ToString & " y para el IDNave " & IDNave.ToString & " y para el IDArea " &
                IDArea.ToString & " y para el IDSector " & IDSector.ToString & " y para el IDPasillo " & IDPasillo & " y para el IDLado " &
                IDLado.ToString
            End If
        End If

        If Not CustomDS Is Nothing Then
            CustomDS.Dispose()
            CustomDS = Nothing
        End If
        If Not CustomDataTable Is Nothing Then
            CustomDataTable.Dispose()
            CustomDataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Accepts only ASC or DESC, ignoring case and surrounding spaces, and returns it with a
    ''' leading space. For example, " desc " gives " DESC". Any other text gives "", so it never
    ''' reaches the SQL.
    ''' </summary>
    Private Function _DireccionOrden(ByVal Valor As String) As String
        Dim Direccion As String = UCase(Trim(Convert.ToString(Valor)))
        If Direccion = "ASC" OrElse Direccion = "DESC" Then
            Return " " & Direccion
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from the comma-separated CampoOrdena. Each entry's first word is
    ''' the column and may be dotted; the second word, if present, is its direction, and any further
    ''' words are ignored.
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim Partes As New System.Collections.Generic.List(Of String)
        Dim UltimaDireccion As String = ""
        For Each Parte As String In Convert.ToString(CampoOrdena).Split(","c)
            Dim Tokens() As String = Parte.Trim().Split(New Char() {" "c, ControlChars.Tab}, System.StringSplitOptions.RemoveEmptyEntries)
            If Tokens.Length = 0 Then Continue For
            Dim Nombres() As String = Tokens(0).Split("."c)
            For i As Integer = 0 To Nombres.Length - 1
                ' Each dotted part is stripped of existing brackets, has any "]" doubled, and is
                ' wrapped in brackets. For example, "L.IDNave" becomes "[L].[IDNave]", and
                ' "[IDNave]" stays "[IDNave]".
                Nombres(i) = "[" & Nombres(i).Trim("["c, "]"c).Replace("]", "]]") & "]"
            Next
            Dim Columna As String = String.Join(".", Nombres)
            ' This is reset for every entry, so by the end it holds only the last column's
            ' direction. A direction word other than ASC or DESC also leaves it empty.
            UltimaDireccion = ""
            If Tokens.Length > 1 Then
                UltimaDireccion = _DireccionOrden(Tokens(1))
                Columna = Columna & UltimaDireccion
            End If
            Partes.Add(Columna)
        Next
        ' TipoOrdena is appended after the whole list, so in SQL it applies only to the last
        ' column, and only when that column has no direction of its own.
        Return " ORDER BY " & String.Join(", ", Partes.ToArray()) & If(UltimaDireccion = "", _DireccionOrden(Convert.ToString(TipoOrdena)), "")
    End Function

    ''' <summary>
    ''' Turns a position in the search list into the field name that _SeleccionaBusca expects in
    ''' CampoBusca. The order matches the list passed in ComboBusqueda, so position 3 gives "Nave".
    ''' A position outside the cases returns Nothing. In alias mode only position 0 exists, and it
    ''' gives "IDLado".
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, ByVal bAlias As Boolean) As String


        If Not bAlias Then
            Select Case Seleccion
                Case 0 : _ComboSeleccion = "IDBodega"
                Case 1 : _ComboSeleccion = "Bodega"
                Case 2 : _ComboSeleccion = "IDNave"
                Case 3 : _ComboSeleccion = "Nave"
                Case 4 : _ComboSeleccion = "IDArea"
                Case 5 : _ComboSeleccion = "Area"
                Case 6 : _ComboSeleccion = "IDSector"
                Case 7 : _ComboSeleccion = "Sector"
                Case 8 : _ComboSeleccion = "IDPasillo"
                Case 9 : _ComboSeleccion = "Pasillo"
                Case 10 : _ComboSeleccion = "IDLado"
            End Select
        Else
            Select Case Seleccion
                Case 0 : _ComboSeleccion = "IDLado"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Fills the drop-down with the lado numbers under one pasillo. The pasillo is chosen by the
    ''' first five key parts, all required, and IDLado plays no part in the query. Each item uses
    ''' IDLado as both its text and its value.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)

        Dim cDataBase As Object
        Dim strSql As String
        Dim CustomDS As DataSet
        Dim CustomDataTable As DataTable
        Dim CustomDataRow As DataRow

        cDataBase = TipoDB("strConnSQL")

        strSql = "SELECT IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado FROM Lado"
        strSql = strSql & " WHERE IDBodega = " & IDBodega.ToString
        strSql = strSql & " AND IDNave = " & IDNave.ToString
        strSql = strSql & " AND IDArea = " & IDArea.ToString
        strSql = strSql & " AND IDSector = " & IDSector.ToString
        strSql = strSql & " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSql = strSql & " ORDER BY IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado"

        CustomDS = cDataBase.SeleccionaDB(strSql, "Pasillo")

        _Err = cDataBase.Err
        _ErrorStr = cDataBase.ErrorStr

        ' The list is cleared only when the query succeeds, so after a failure the drop-down keeps
        ' its earlier items.
        If Not _Err Then
            CustomDataTable = CustomDS.Tables(0)

            ComboBox.Items.Clear()
            If CustomDataTable.Rows.Count > 0 Then
                For Each CustomDataRow In CustomDataTable.Rows
                    ComboBox.Items.Add(CustomDataRow("IDLado"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CustomDataRow("IDLado")
                Next
            End If
        End If

        If Not CustomDS Is Nothing Then
            CustomDS.Dispose()
            CustomDS = Nothing
        End If
        If Not CustomDataTable Is Nothing Then
            CustomDataTable.Dispose()
            CustomDataTable = Nothing
        End If

    End Sub

#End Region

#Region "METODOS PUBLICOS"
    ''' <summary>
    ''' Callers must set all six key properties first and then check _Err.
    ''' </summary>
    Public Sub Agrega()

        Call _Agrega()

    End Sub


    Public Sub Elimina()

        Call _Elimina()

    End Sub

    ''' <summary>
    ''' Optional filters come from the key properties left non-zero or non-empty; bAlias renames the
    ''' lado column to Identificador.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet

        Selecciona = _Selecciona(bAlias)

    End Function

    Public Function SeleccionaLlave() As DataSet

        SeleccionaLlave = _SeleccionaLlave()

    End Function

    ''' <summary>
    ''' CampoBusca and ValorBusca must be set before calling, along with any key filters.
    ''' </summary>
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet

        SeleccionaBusca = _SeleccionaBusca(bAlias)

    End Function

    ''' <summary>
    ''' Requires the full key to be set. On success, the properties and names hold the stored row.
    ''' </summary>
    Public Sub SeleccionaProceso()

        Call _SeleccionaProceso()

    End Sub

    ''' <summary>
    ''' The comma-separated field list must stay in the same order as the cases in _ComboSeleccion,
    ''' because a selected position is mapped back to a field name by that order.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)

        If Not bAlias Then
            Call _ComboBusqueda("IDBodega, Bodega, IDNave, Nave, IDArea, Area, IDSector, Sector, IDPasillo, Pasillo, IDLado", ddlBusqueda)
        Else
            Call _ComboBusqueda("IDLado", ddlBusqueda)
        End If

    End Sub

    ''' <summary>
    ''' Pass the same bAlias used to fill the search list, otherwise positions map to the wrong
    ''' field names.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)

    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)

        Call _CargaComboDB(ComboBox)

    End Sub
#End Region

    ''' <summary>
    ''' These members follow the same order as the search list and the cases in _ComboSeleccion, so
    ''' each member's value equals its position there.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDNave
        Nave
        IDArea
        Area
        IDSector
        Sector
        IDPasillo
        Pasillo
        IDLado
    End Enum

    ''' <summary>
    ''' Alias-mode counterpart, holding only the single lado position used when bAlias is true.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDLado
    End Enum

End Class
