''' <summary>
''' Maps one row of the Sector table, keyed by the bodega, nave, area and sector IDs, onto
''' properties, and builds the SQL that inserts, updates, deletes and queries that row through the
''' connection returned by TipoDB. Each data method reads the current property values, runs its
''' statement, then copies the connection's Err and ErrorStr into the inherited error fields.
''' Callers therefore set the IDs (and Nombre) first and check Err afterwards. Queries join Bodega,
''' Nave and Area to return their names, and SeleccionaProceso loads the first matching row back
''' into the properties. Other helpers fill drop-down lists with sectors or with the searchable
''' field names.
''' </summary>
Public Class Sector_Class : Inherits EntidadGenerica_Class
#Region "Campos de la tabla Meson"
    ' llave primaria comp.
    Private _IDBodega As Integer
    Private _IDNave As Integer
    Private _IDArea As Integer
    'llave primaria 
    Private _IDSector As Integer
    Private _Nombre As String
    'comp. con otras tablas
    Private _NombreBodega As String
    Private _NombreNave As String
    Private _NombreArea As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' An ID of 0, the Integer default, counts as unset in Selecciona, SeleccionaBusca and
    ''' SeleccionaProceso, which then skip its filter. The insert, update, delete and combo
    ''' statements use the value as is, including 0.
    ''' </summary>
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
#End Region
#Region "Métodos de acceso a la información"
    ''' <summary>
    ''' Inserts all five columns, so the caller must already have chosen IDSector. The statement
    ''' does not generate it.
    ''' </summary>
    Private Sub _Agrega()
        Dim objBD
        Dim strSQL As String

        objBD = TipoDB("strConnSQL")
        strSQL = "INSERT INTO Sector(IDBodega, IDNave, IDArea, IDSector, Nombre)"
        ' Only Nombre is quoted, with each single quote doubled so it stays inside the literal;
        ' for example Sur'A becomes 'Sur''A'. The IDs go in as plain numbers.
        strSQL = strSQL & " VALUES (" & IDBodega.ToString & "," & IDNave.ToString & "," & IDArea.ToString & "," & IDSector.ToString & ",'" & Replace(Nombre, "'", "''") & "')"

        objBD.EjecutaDB(strSQL)
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes the one row that matches all four key parts. A wrong or zero part simply matches
    ''' nothing, and no error is raised for that.
    ''' </summary>
    Private Sub _Elimina()
        Dim objBD
        Dim strSQL As String

        objBD = TipoDB("strConnSQL")
        strSQL = "DELETE FROM Sector"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDNave = " & IDNave.ToString
        strSQL = strSQL & " AND IDArea = " & IDArea.ToString
        strSQL = strSQL & " AND IDSector = " & IDSector.ToString
        objBD.EjecutaDB(strSQL)
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites only Nombre. The four IDs are used solely to locate the row, so changing a key part
    ''' this way is not possible.
    ''' </summary>
    Private Sub _Modifica()
        Dim objBD
        Dim strSQL As String

        objBD = TipoDB("strConnSQL")
        strSQL = "UPDATE Sector"
        strSQL = strSQL & " SET Nombre = '" & Replace(Nombre, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDNave = " & IDNave.ToString
        strSQL = strSQL & " AND IDArea = " & IDArea.ToString
        strSQL = strSQL & " AND IDSector = " & IDSector.ToString
        objBD.EjecutaDB(strSQL)
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr

    End Sub
    ''' <summary>
    ''' Returns every joined sector row whose key parts match the non-zero IDs. With all IDs at 0 it
    ''' returns the whole table.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim objBD
        Dim strSQL As String

        objBD = TipoDB("strConnSQL")
        strSQL = "SELECT S.IDBodega, B.Nombre AS NombreBodega, S.IDNave, N.Nombre AS NombreNave,"
        strSQL = strSQL & " S.IDArea, A.Nombre AS NombreArea, IDSector"
        ' With bAlias the sector ID column is returned as Identificador instead of IDSector.
        ' SeleccionaProceso reads IDSector by name, so it calls this with False.
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If

        strSQL = strSQL & " ,S.Nombre"

        ' Bodega, Nave and Area are joined first, and Sector is then joined on the full area key.
        ' A sector with no matching area, nave or bodega row is therefore left out of the result.
        strSQL = strSQL & " FROM Sector AS S INNER JOIN"
        strSQL = strSQL & " Bodega AS B INNER JOIN"
        strSQL = strSQL & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSQL = strSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave ON S.IDBodega = A.IDBodega AND S.IDNave = A.IDNave AND S.IDArea = A.IDArea"

        strSQL = strSQL & " WHERE 1 = 1"
        ' Comparing an Integer with Nothing compares it with 0, so each filter is added only for a
        ' non-zero ID.
        If Not IDBodega = Nothing Then
            strSQL = strSQL & " AND S.IDBodega = " & IDBodega.ToString
        End If
        If Not IDNave = Nothing Then
            strSQL = strSQL & " AND S.IDNave = " & IDNave.ToString
        End If
        If Not IDArea = Nothing Then
            strSQL = strSQL & " AND S.IDArea = " & IDArea.ToString
        End If
        If Not IDSector = Nothing Then
            strSQL = strSQL & " AND S.IDSector = " & IDSector.ToString
        End If
        ' A custom sort is tried only when both sort settings are present. _Ordena still falls
        ' back to the key order if they fail its checks.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            strSQL = strSQL & _Ordena("S.IDBodega, S.IDNave, S.IDArea, IDSector")
        Else
            strSQL = strSQL & " ORDER BY S.IDBodega, S.IDNave, S.IDArea, IDSector"
        End If
        _Selecciona = objBD.SeleccionaDB(strSQL, "Sector")
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
    End Function

    ''' <summary>
    ''' Exact lookup by the full composite key. All four IDs are written into the WHERE clause even
    ''' when they are 0.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objBD
        Dim strSQL As String

        objBD = TipoDB("strConnSQL")


        strSQL = "SELECT  S.IDBodega, B.Nombre AS NombreBodega, S.IDNave, N.Nombre AS NombreNave, S.IDArea, A.Nombre AS NombreArea, S.IDSector, S.Nombre"
        strSQL = strSQL & " FROM Sector AS S INNER JOIN"
        strSQL = strSQL & " Bodega AS B INNER JOIN"
        strSQL = strSQL & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSQL = strSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave ON S.IDBodega = A.IDBodega AND S.IDNave = A.IDNave AND S.IDArea = A.IDArea"


        strSQL = strSQL & " WHERE S.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND S.IDNave = " & IDNave.ToString
        strSQL = strSQL & " AND S.IDArea = " & IDArea.ToString
        strSQL = strSQL & " AND IDSector = " & IDSector.ToString
        _SeleccionaLlave = objBD.SeleccionaDB(strSQL, "Sector")
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
    End Function

    ''' <summary>
    ''' Applies the same non-zero parent filters as _Selecciona but ignores IDSector. It narrows the
    ''' result instead by the field named in CampoBusca and the text in ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim objBD
        Dim strSQL As String
        objBD = TipoDB("strConnSQL")

        strSQL = "SELECT S.IDBodega, B.Nombre AS NombreBodega, S.IDNave, N.Nombre AS NombreNave,"
        strSQL = strSQL & " S.IDArea, A.Nombre AS NombreArea, IDSector"
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If

        strSQL = strSQL & " ,S.Nombre"


        strSQL = strSQL & " FROM Sector AS S INNER JOIN"
        strSQL = strSQL & " Bodega AS B INNER JOIN"
        strSQL = strSQL & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSQL = strSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave ON S.IDBodega = A.IDBodega AND S.IDNave = A.IDNave AND S.IDArea = A.IDArea"


        strSQL = strSQL & " WHERE 1 = 1"
        If Not IDBodega = Nothing Then
            strSQL = strSQL & " AND S.IDBodega = " & IDBodega.ToString
        End If
        If Not IDNave = Nothing Then
            strSQL = strSQL & " AND S.IDNave = " & IDNave.ToString
        End If
        If Not IDArea = Nothing Then
            strSQL = strSQL & " AND S.IDArea = " & IDArea.ToString
        End If
        ' ID fields are compared as equal to a quoted value. Name fields get a prefix match. An
        ' unrecognised CampoBusca adds no condition.
        Select Case CampoBusca
            Case "IDBodega"
                strSQL = strSQL & " AND S.IDBodega = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Bodega"
                ' A trailing % turns the value into a prefix search; for example ValorBusca "Nor"
                ' gives B.Nombre LIKE 'Nor%'.
                strSQL = strSQL & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDNave"
                strSQL = strSQL & " AND S.IDNave = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Nave"
                strSQL = strSQL & " AND N.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDArea"
                strSQL = strSQL & " AND S.IDArea = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Area"
                strSQL = strSQL & " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDSector"
                strSQL = strSQL & " AND IDSector = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Nombre"
                strSQL = strSQL & " AND S.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        ' Unlike _Selecciona, this always goes through _Ordena, which itself returns the key order
        ' when the sort settings are empty or rejected.
        strSQL = strSQL & _Ordena("S.IDBodega, S.IDNave, S.IDArea, IDSector")
        _SeleccionaBusca = objBD.SeleccionaDB(strSQL, "Sector")
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from CampoOrdena and TipoOrdena when they pass the checks below.
    ''' Otherwise it orders by strDefecto.
    ''' </summary>
    Private Function _Ordena(ByVal strDefecto As String) As String
        Dim strCampo As String = Trim(Convert.ToString(CampoOrdena))
        Dim strTipo As String = Trim(Convert.ToString(TipoOrdena))
        ' Matches a bracketed name or a name made of letters, digits and underscores that does not
        ' start with a digit. The pattern below allows one optional qualifier, such as S.Nombre or
        ' [B].[Nombre]. Spaces, commas and other symbols fail the match.
        Dim strIdent As String = "(\[[^\[\]]+\]|[\p{L}_][\p{L}\p{Nd}_]*)"
        If strCampo <> "" _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(strCampo, "^" & strIdent & "(\." & strIdent & ")?$") _
            AndAlso (strTipo = "" _
                OrElse String.Equals(strTipo, "ASC", StringComparison.OrdinalIgnoreCase) _
                OrElse String.Equals(strTipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            ' For example CampoOrdena "S.Nombre" with TipoOrdena "desc" gives " ORDER BY S.Nombre
            ' desc". An empty TipoOrdena leaves a trailing space and the database's default
            ' direction.
            Return " ORDER BY " & strCampo & " " & strTipo
        End If
        Return " ORDER BY " & strDefecto
    End Function

#End Region
#Region "Métodos y propiedades propios"
    ''' <summary>
    ''' Fills the properties from the first row found for the current IDs. If no row is found, it
    ''' sets Err and a message instead.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsDatos As DataSet
        Dim dtMeson As DataTable

        ' The exact key query is used only when all four IDs are non-zero. Otherwise the filtered
        ' list is used, and its first row in sort order wins. With only IDBodega set, for example,
        ' the lowest nave, area and sector under that bodega is loaded.
        If Not IDBodega = Nothing And Not IDNave = Nothing And Not IDArea = Nothing And Not IDSector = Nothing Then
            dsDatos = _SeleccionaLlave()
        Else
            dsDatos = _Selecciona(False)
        End If
        ' Overwrites the ID properties with the row's values, so IDs that were 0 on entry now hold
        ' the loaded sector's key.
        If Not _Err Then
            dtMeson = dsDatos.Tables(0)
            If dtMeson.Rows.Count > 0 Then
                With dtMeson
                    IDBodega = .Rows(0).Item("IDBodega")
                    _NombreBodega = .Rows(0).Item("NombreBodega")
                    IDNave = .Rows(0).Item("IDNave")
                    _NombreNave = .Rows(0).Item("NombreNave")
                    IDArea = .Rows(0).Item("IDArea")
                    _NombreArea = .Rows(0).Item("NombreArea")
                    IDSector = .Rows(0).Item("IDSector")

                    Nombre = .Rows(0).Item("Nombre")

                End With
            Else
                ' An empty result is reported as an error so that callers such as readIndex can
                ' tell "not found" apart from a loaded row.
                _Err = True
                _ErrorStr = "Falta información en la entidad Sector" & _
                        " para el IDBodega " & IDBodega.ToString & " y para el IDNave " & _
                        IDNave.ToString & " y para el IDArea " & IDArea.ToString & " y para el IDSector " & IDSector.ToString
            End If
        End If
        ' Locals start as Nothing in VB, so these checks also hold when the query failed and no
        ' table was taken.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtMeson Is Nothing Then
            dtMeson.Dispose()
            dtMeson = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Turns the numeric choice from a search list into the field name that _SeleccionaBusca
    ''' expects in CampoBusca. For example 3 gives "Nave" and, with bAlias, 1 gives "Nombre". A
    ''' number outside the enum returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDBodega
                    _ComboSeleccion = "IDBodega"
                Case TipoBusqueda.Bodega
                    _ComboSeleccion = "Bodega"
                Case TipoBusqueda.IDNave
                    _ComboSeleccion = "IDNave"
                Case TipoBusqueda.Nave
                    _ComboSeleccion = "Nave"
                Case TipoBusqueda.IDArea
                    _ComboSeleccion = "IDArea"
                Case TipoBusqueda.Area
                    _ComboSeleccion = "Area"
                Case TipoBusqueda.IDSector
                    _ComboSeleccion = "IDSector"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDSector
                    _ComboSeleccion = "IDSector"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Lists the sectors of one area, with Nombre as the text and IDSector as the value. The list
    ''' is filtered by IDBodega, IDNave and IDArea as they stand.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim objBD
        Dim strSQL As String
        Dim dsDatos As DataSet
        Dim dtMeson As DataTable
        Dim drMeson As DataRow

        objBD = TipoDB("strConnSQL")
        strSQL = "SELECT IDBodega, IDNave, IDArea, IDSector, Nombre FROM Sector"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDNave = " & IDNave.ToString
        strSQL = strSQL & " AND IDArea = " & IDArea.ToString

        strSQL = strSQL & " ORDER BY IDBodega, IDNave, IDArea, IDSector"
        dsDatos = objBD.SeleccionaDB(strSQL, "Sector")
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
        If Not _Err Then
            dtMeson = dsDatos.Tables(0)
            ' The list is cleared only after a successful query. After a failed query it keeps its
            ' old items.
            ComboBox.Items.Clear()
            If dtMeson.Rows.Count > 0 Then
                For Each drMeson In dtMeson.Rows
                    ComboBox.Items.Add(drMeson.Item("Nombre"))
                    ' Sets the value on the item just added, which is always the last one in the
                    ' list.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = drMeson.Item("IDSector")
                Next
            End If
        End If
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtMeson Is Nothing Then
            dtMeson.Dispose()
            dtMeson = Nothing
        End If


    End Sub
#End Region
#Region "Métodos públicos"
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
    ''' The names are given in the same order as the TipoBusqueda members, and the alias list in the
    ''' order of TipoBusquedaAlias. Keep each list and its enum in step.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            _ComboBusqueda("IDBodega, Bodega, IDNave, Nave, IDArea, Area, IDSector, Nombre", ddlBusqueda)
        Else
            _ComboBusqueda("IDSector,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

#End Region
#Region "Funciones útiles"
    ''' <summary>
    ''' Returns the sector's name for a full key, or Nothing when it is not found or the query
    ''' fails. The Long arguments are narrowed to the Integer properties, so a value outside the
    ''' Integer range raises an overflow error.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDBodega As Long, ByVal _IDNave As Long, ByVal _IDArea As Long, ByVal _IDSector As Long) As String

        Dim Sector As Sector_Class
        Sector = New Sector_Class
        Sector.IDBodega = _IDBodega
        Sector.IDNave = _IDNave
        Sector.IDArea = _IDArea
        Sector.IDSector = _IDSector
        Sector.SeleccionaProceso()
        If Not Sector.Err Then
            Return Sector.Nombre
        Else
            Return Nothing
        End If
    End Function

#End Region
#Region "Enumeraciones para ordenar"
    ''' <summary>
    ''' Members count up from 0, so IDBodega is 0 and Nombre is 7. These numbers are what
    ''' ComboSeleccion receives.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDNave
        Nave
        IDArea
        Area
        IDSector
        Nombre
    End Enum

    ''' <summary>
    ''' Numbered separately from 0, IDSector is 0 and Nombre is 1, for the shorter alias search
    ''' list.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDSector
        Nombre
    End Enum

#End Region
End Class
