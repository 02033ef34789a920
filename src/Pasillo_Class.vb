' Builds and runs SQL against the Pasillo table and its Bodega, Nave, Area and Sector parents. The
' instance's properties serve both as the row being written and as the filter being queried. Each
' public method forwards to a private counterpart, which gets a late-bound database object from
' TipoDB("strConnSQL"), runs the statement through EjecutaDB or SeleccionaDB, and copies that
' object's Err and ErrorStr into the inherited _Err and _ErrorStr, so callers check Err after each
' call. Callers set the key properties first; SeleccionaProceso then fills the rest, including the
' read-only parent names, from the first row returned. Search and sort text comes from the
' inherited CampoBusca, ValorBusca, CampoOrdena and TipoOrdena, and the combo helpers map list
' positions to the field names the search recognises.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports LORSANIX.General_Module
Imports System.Web.UI.WebControls

Public Class Pasillo_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' The four integer parts plus _IDPasillo form the row key used by update, delete and the key
    ''' lookup. In the filtered queries a zero integer or an empty _IDPasillo counts as unset and
    ''' adds no condition.
    ''' </summary>
    Private _IDBodega As Integer
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _Nombre As String

    ''' <summary>
    ''' Parent names are filled only by _SeleccionaProceso from the joined query and stay Nothing
    ''' until it finds a row.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreNave As String
    Private _NombreArea As String
    Private _NombreSector As String

    ''' <summary>
    ''' Values 0 and 1 follow the order of the short list that ComboBusqueda passes when bAlias is
    ''' set, and both names also match cases handled by _SeleccionaBusca.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDPasillo = 0
        Nombre = 1
    End Enum
    ''' <summary>
    ''' Values 0 to 9 follow the order of the full ComboBusqueda list. The names, obtained with
    ''' Enum.GetName, are the exact strings _SeleccionaBusca compares CampoBusca against.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDNave = 2
        Nave = 3
        IDArea = 4
        Area = 5
        IDSector = 6
        Sector = 7
        IDPasillo = 8
        Nombre = 9
    End Enum


    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
        Set(ByVal Value As Integer)
            _IDNave = Value
        End Set
    End Property
    Public Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
        Set(ByVal Value As Integer)
            _IDArea = Value
        End Set
    End Property
    Public Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
        Set(ByVal Value As Integer)
            _IDSector = Value
        End Set
    End Property
    Public Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
        Set(ByVal Value As String)
            _IDPasillo = Value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property


    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreNave() As String
        Get
            Return _NombreNave
        End Get
    End Property
    Public ReadOnly Property NombreArea() As String
        Get
            Return _NombreArea
        End Get
    End Property
    Public ReadOnly Property NombreSector() As String
        Get
            Return _NombreSector
        End Get
    End Property


    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal; for example, A'1
    ''' is written into the statement as 'A''1'.
    ''' </summary>
    Private Shared Function TextoSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Accepts a sort field only as a comma-separated list of word or dotted names, each optionally
    ''' followed by ASC or DESC, ignoring case. "P.Nombre DESC, IDPasillo" passes, while "Nombre)"
    ''' or a Nothing field fails. The direction passes when it is Nothing, blank, or a lone ASC or
    ''' DESC.
    ''' </summary>
    Private Shared Function OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
        If Campo Is Nothing OrElse Not Regex.IsMatch(Campo, "^\s*[\w.]+(\s+(ASC|DESC))?\s*(,\s*[\w.]+(\s+(ASC|DESC))?\s*)*$", RegexOptions.IgnoreCase) Then
            Return False
        End If
        Return Tipo Is Nothing OrElse Regex.IsMatch(Tipo, "^\s*(ASC|DESC)?\s*$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Inserts one row from all six properties: integers go in unquoted, and the two strings go in
    ''' quotes after TextoSQL. No check for an existing row is made first; whatever the database
    ''' object reports lands in _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object
        Dim LaSQL As String

        db = TipoDB("strConnSQL")

        LaSQL = "INSERT INTO" & _
                " Pasillo(IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre)" & _
                " VALUES (" & _
                IDBodega.ToString & "," & _
                IDNave.ToString & "," & _
                IDArea.ToString & "," & _
                IDSector.ToString & ",'" & _
                TextoSQL(IDPasillo) & "','" & _
                TextoSQL(Nombre) & "')"

        db.EjecutaDB(LaSQL)
        ' Overwrites any earlier error state, so _Err reflects only the latest statement.
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by the full five-part key. Unlike the filtered queries, zero parts are written into
    ''' the WHERE clause as they are, so a zero key part matches only rows stored with 0.
    ''' </summary>
    Private Sub _Elimina()
        Dim db As Object
        Dim LaSQL As String

        db = TipoDB("strConnSQL")

        LaSQL = "DELETE FROM" & _
                " Pasillo"

        LaSQL = LaSQL & _
            " WHERE IDBodega = " & IDBodega.ToString & _
            " AND IDNave = " & IDNave.ToString & _
            " AND IDArea = " & IDArea.ToString & _
            " AND IDSector = " & IDSector.ToString & _
            " AND IDPasillo = '" & TextoSQL(IDPasillo) & "'"

        db.EjecutaDB(LaSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub
    ''' <summary>
    ''' Changes only Nombre. The key parts locate the row and cannot be changed by this method.
    ''' </summary>
    Private Sub _Modifica()
        Dim db As Object
        Dim LaSQL As String

        db = TipoDB("strConnSQL")

        LaSQL = "UPDATE" & _
                " Pasillo" & _
                " SET Nombre = '" & TextoSQL(Nombre) & "'"

        LaSQL = LaSQL & _
                " WHERE IDBodega = " & IDBodega.ToString & _
                " AND IDNave = " & IDNave.ToString & _
                " AND IDArea = " & IDArea.ToString & _
                " AND IDSector = " & IDSector.ToString & _
                " AND IDPasillo = '" & TextoSQL(IDPasillo) & "'"

        db.EjecutaDB(LaSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists Pasillo rows joined to all four parents, so each row carries the parent names. The
    ''' inner joins leave out any Pasillo whose parent chain is incomplete. When bAlias is True, the
    ''' IDPasillo column comes back named Identificador.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim LaSQL As String

        db = TipoDB("strConnSQL")

        LaSQL = "SELECT P.IDBodega, B.Nombre AS NombreBodega, P.IDNave, N.Nombre AS NombreNave," & _
                        " P.IDArea, A.Nombre AS NombreArea, P.IDSector, S.Nombre AS NombreSector, IDPasillo"

        If bAlias Then
            LaSQL = LaSQL & _
                    " AS Identificador"
        End If

        LaSQL = LaSQL & _
                        " ,P.Nombre"

        LaSQL = LaSQL & _
                        " FROM Bodega AS B INNER JOIN" & _
                        " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN" & _
                        " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN" & _
                        " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN" & _
                        " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector"

        LaSQL = LaSQL & _
                        " WHERE 1 = 1"

        ' An Integer compared with Nothing is compared with 0, so zero means no filter at that
        ' level; for example, IDBodega 3 with IDNave 0 lists every Pasillo in bodega 3.
        If IDBodega <> Nothing Then
            LaSQL = LaSQL & _
                        " AND P.IDBodega = " & IDBodega.ToString
        End If

        If IDNave <> Nothing Then
            LaSQL = LaSQL & _
                        " AND P.IDNave = " & IDNave.ToString
        End If

        If IDArea <> Nothing Then
            LaSQL = LaSQL & _
                        " AND P.IDArea = " & IDArea.ToString
        End If

        If IDSector <> Nothing Then
            LaSQL = LaSQL & _
                        " AND P.IDSector = " & IDSector.ToString
        End If

        ' For strings, <> Nothing is False for both Nothing and "", so an empty IDPasillo adds no
        ' condition.
        If IDPasillo <> Nothing Then
            LaSQL = LaSQL & _
                        " AND P.IDPasillo = '" & TextoSQL(IDPasillo) & "'"
        End If

        ' A custom order is used only when both field and direction are non-empty and pass
        ' OrdenValido; otherwise rows come back in key order.
        If (CampoOrdena <> Nothing And TipoOrdena <> Nothing) AndAlso OrdenValido(CampoOrdena, TipoOrdena) Then
            LaSQL = LaSQL & _
                    " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            LaSQL = LaSQL & _
                        " ORDER BY P.IDBodega, P.IDNave, P.IDArea, P.IDSector, IDPasillo"
        End If

        _Selecciona = db.SeleccionaDB(LaSQL, "Pasillo")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function
    ''' <summary>
    ''' Exact lookup by all five key parts, always added even when zero. It returns the same columns
    ''' as _Selecciona, without the alias option.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim db As Object
        Dim LaSQL As String

        db = TipoDB("strConnSQL")

        LaSQL = "SELECT P.IDBodega, B.Nombre AS NombreBodega, P.IDNave, N.Nombre AS NombreNave," & _
                        " P.IDArea, A.Nombre AS NombreArea, P.IDSector, S.Nombre AS NombreSector, IDPasillo, P.Nombre" & _
                        " FROM Bodega AS B INNER JOIN" & _
                        " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN" & _
                        " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN" & _
                        " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN" & _
                        " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector"

        LaSQL = LaSQL & _
                " WHERE P.IDBodega = " & IDBodega.ToString & _
                " AND P.IDNave = " & IDNave.ToString & _
                " AND P.IDArea = " & IDArea.ToString & _
                " AND P.IDSector = " & IDSector.ToString & _
                " AND IDPasillo = '" & TextoSQL(IDPasillo) & "'"

        _SeleccionaLlave = db.SeleccionaDB(LaSQL, "Pasillo")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function
    ''' <summary>
    ''' Uses the same base query and integer filters as _Selecciona, but does not filter on
    ''' IDPasillo; the search column comes from CampoBusca instead.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim LaSQL As String

        db = TipoDB("strConnSQL")

        LaSQL = "SELECT P.IDBodega, B.Nombre AS NombreBodega, P.IDNave, N.Nombre AS NombreNave," & _
                " P.IDArea, A.Nombre AS NombreArea, P.IDSector, S.Nombre AS NombreSector, IDPasillo"

        If bAlias Then
            LaSQL = LaSQL & _
                    " AS Identificador"
        End If

        LaSQL = LaSQL & _
                        " ,P.Nombre"

        LaSQL = LaSQL & _
                        " FROM Bodega AS B INNER JOIN" & _
                        " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN" & _
                        " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN" & _
                        " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN" & _
                        " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector"

        LaSQL = LaSQL & _
                " WHERE 1 = 1"

        If IDBodega <> Nothing Then
            LaSQL = LaSQL & _
                " AND P.IDBodega = " & IDBodega.ToString
        End If

        If IDNave <> Nothing Then
            LaSQL = LaSQL & _
                " AND P.IDNave = " & IDNave.ToString
        End If

        If IDArea <> Nothing Then
            LaSQL = LaSQL & _
                " AND P.IDArea = " & IDArea.ToString
        End If

        If IDSector <> Nothing Then
            LaSQL = LaSQL & _
                " AND P.IDSector = " & IDSector.ToString
        End If

        ' CampoBusca must equal an enum name exactly, for example "Sector". Any other value,
        ' including Nothing, adds no search condition, leaving only the integer filters.
        Select Case CampoBusca
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDBodega)
                ' Val reads the leading number and gives 0 when there is none, and Str puts a
                ' space before non-negative numbers. So "12abc" becomes " 12" and "abc" becomes "
                ' 0".
                LaSQL = LaSQL & " AND P.IDBodega = " & Str(Val(ValorBusca))
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Bodega)
                ' Name searches match by prefix: a ValorBusca of "Nor" finds every Bodega name
                ' starting with "Nor".
                LaSQL = LaSQL & " AND B.Nombre LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDNave)
                LaSQL = LaSQL & " AND P.IDNave = " & Str(Val(ValorBusca))
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Nave)
                LaSQL = LaSQL & " AND N.Nombre LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDArea)
                LaSQL = LaSQL & " AND P.IDArea = " & Str(Val(ValorBusca))
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Area)
                LaSQL = LaSQL & " AND A.Nombre LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDSector)
                LaSQL = LaSQL & " AND P.IDSector = " & Str(Val(ValorBusca))
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Sector)
                LaSQL = LaSQL & " AND S.Nombre LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDPasillo)
                ' IDPasillo is text, so it is searched by prefix like the names rather than by
                ' numeric equality.
                LaSQL = LaSQL & " AND IDPasillo LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Nombre)
                LaSQL = LaSQL & " AND P.Nombre LIKE '" & TextoSQL(ValorBusca) & "%'"
        End Select

        ' Here only OrdenValido decides, so a valid field with a Nothing direction still sorts by
        ' that field, where _Selecciona would fall back to key order.
        If OrdenValido(CampoOrdena, TipoOrdena) Then
            LaSQL = LaSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            LaSQL = LaSQL & " ORDER BY P.IDBodega, P.IDNave, P.IDArea, P.IDSector, IDPasillo"
        End If

        _SeleccionaBusca = db.SeleccionaDB(LaSQL, "Pasillo")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function
    ''' <summary>
    ''' Loads one Pasillo into this instance. With all five key parts set it uses the exact lookup;
    ''' with any part zero or empty it uses the filtered list and takes the first row. That row
    ''' depends on the current sort: with only IDBodega 2 set and the default order, it loads the
    ''' lowest-keyed Pasillo of bodega 2.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dts As DataSet
        Dim dtt As DataTable

        If IDBodega <> Nothing And IDNave <> Nothing And IDArea <> Nothing And IDSector <> Nothing And IDPasillo <> Nothing Then
            dts = _SeleccionaLlave()
        Else
            dts = _Selecciona(False)
        End If

        ' On a database error nothing is loaded, and the properties keep the values the caller
        ' set.
        If _Err = False Then
            dtt = dts.Tables(0)
            ' Row values overwrite the inputs, so after a partial-key load the key properties hold
            ' the key of the row found.
            If dtt.Rows.Count > 0 Then
                IDBodega = dtt.Rows(0)("IDBodega")
                _NombreBodega = dtt.Rows(0)("NombreBodega")
                IDNave = dtt.Rows(0)("IDNave")
                _NombreNave = dtt.Rows(0)("NombreNave")
                IDArea = dtt.Rows(0)("IDArea")
                _NombreArea = dtt.Rows(0)("NombreArea")
                IDSector = dtt.Rows(0)("IDSector")
                _NombreSector = dtt.Rows(0)("NombreSector")
                ' DataRow lookup by column name falls back to a case-insensitive match, so
                ' "IDpasillo" finds the IDPasillo column.
                IDPasillo = dtt.Rows(0)("IDpasillo")
                Nombre = dtt.Rows(0)("Nombre")
            Else
                ' An empty result is turned into an error, so callers such as readIndex can rely
                ' on Err alone. The message lists the key values used.
                _Err = True
                _ErrorStr = "Falta información en la entidad Pasillo" & _
                            " para el IDBodega " & IDBodega.ToString & _
                            " y para el IDNave " & IDNave.ToString & _
                            " y para el IDArea " & IDArea.ToString & _
                            " y para el IDSector " & IDSector.ToString & _
                            " y para el IDPasillo " & IDPasillo
            End If
        End If
        ' Disposal runs on both the success and failure paths; dtt is still Nothing when the query
        ' failed.
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        If Not dtt Is Nothing Then
            dtt.Dispose()
            dtt = Nothing
        End If
    End Sub
    
    ''' <summary>
    ''' Turns a list position into the field name _SeleccionaBusca expects. Without bAlias, 5 gives
    ''' "Area"; with bAlias, 0 gives "IDPasillo" and 1 gives "Nombre". A position outside the chosen
    ''' enum matches no case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDBodega
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDBodega)
                Case TipoBusqueda.Bodega
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Bodega)
                Case TipoBusqueda.IDNave
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDNave)
                Case TipoBusqueda.Nave
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Nave)
                Case TipoBusqueda.IDArea
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDArea)
                Case TipoBusqueda.Area
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Area)
                Case TipoBusqueda.IDSector
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDSector)
                Case TipoBusqueda.Sector
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Sector)
                Case TipoBusqueda.IDPasillo
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDPasillo)
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Nombre)
            End Select
            Exit Function
        End If
        Select Case Seleccion
            Case TipoBusquedaAlias.IDPasillo
                _ComboSeleccion = [Enum].GetName(GetType(TipoBusquedaAlias), TipoBusquedaAlias.IDPasillo)
            Case TipoBusquedaAlias.Nombre
                _ComboSeleccion = [Enum].GetName(GetType(TipoBusquedaAlias), TipoBusquedaAlias.Nombre)
        End Select
    End Function
    ''' <summary>
    ''' Fills a drop-down with the Pasillos of one sector, shown by Nombre with IDPasillo as the
    ''' value and ordered by IDPasillo. All four parent IDs always go into the WHERE clause, so a
    ''' zero parent lists only rows stored with 0.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim db As Object
        Dim dst As DataSet
        Dim dtt As DataTable
        Dim drw As DataRow
        Dim LaSQL As String

        db = TipoDB("strConnSQL")

        LaSQL = "SELECT IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre FROM Pasillo"

        LaSQL = LaSQL & _
                " WHERE IDBodega = " & IDBodega.ToString & _
                " AND IDNave = " & IDNave.ToString & _
                " AND IDArea = " & IDArea.ToString & _
                " AND IDSector = " & IDSector.ToString

        LaSQL = LaSQL & _
                " ORDER BY IDBodega, IDNave, IDArea, IDSector, IDPasillo"

        dst = db.SeleccionaDB(LaSQL, "Pasillo")

        _Err = db.Err
        _ErrorStr = db.ErrorStr

        If _Err = False Then
            dtt = dst.Tables(0)

            ' The list is cleared only after a successful query, so on error the previous items
            ' stay.
            ComboBox.Items.Clear()

            If dtt.Rows.Count > 0 Then
                For Each drw In dtt.Rows
                    ComboBox.Items.Add(drw("Nombre"))
                    ' Value is set on the item just added, at index Count - 1, which keeps each
                    ' text paired with its own IDPasillo.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = drw("IDPasillo")
                Next
            End If
        End If

        If Not dst Is Nothing Then
            dst.Dispose()
            dst = Nothing
        End If

        If Not dtt Is Nothing Then
            dtt.Dispose()
            dtt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The public members only forward to the private methods, so results and error state are the
    ''' same as the private calls.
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
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Both name lists follow the order of TipoBusqueda and TipoBusquedaAlias, the same order
    ''' ComboSeleccion uses to turn a position back into a name with the same bAlias.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            _ComboBusqueda("IDBodega, Bodega, IDNave, Nave, IDArea, Area, IDSector, Sector, IDPasillo, Nombre", ddlBusqueda)
            Exit Sub
        End If

        _ComboBusqueda("IDPasillo,Nombre", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Returns the Nombre for a key, or Nothing when the lookup fails or finds no row. The Long
    ''' arguments are narrowed to Integer on assignment, so a value outside the Integer range raises
    ''' OverflowException. Zero or empty key parts send SeleccionaProceso to its first-row search,
    ''' so the name returned may belong to any matching Pasillo.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDBodega As Long, ByVal _IDNave As Long, ByVal _IDArea As Long, ByVal _IDSector As Long, ByVal _IDPasillo As String) As String
        Dim oPasillo As New Pasillo_Class
        oPasillo.IDBodega = _IDBodega
        oPasillo.IDNave = _IDNave
        oPasillo.IDArea = _IDArea
        oPasillo.IDSector = _IDSector
        oPasillo.IDPasillo = _IDPasillo
        oPasillo.SeleccionaProceso()

        If Not oPasillo.Err Then
            Return oPasillo.Nombre
        End If
        Return Nothing
    End Function
End Class
