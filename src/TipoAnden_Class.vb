' Reads and writes rows of the TipoAnden table, each tied to a ClaseTipoAnden row through
' IDClaseTipoAnden, by building SQL text and sending it through the late-bound object returned by
' TipoDB("strConnSQL"). The properties hold one record: Agrega, Modifica and Elimina write it with
' IDTipoAnden as the key, and SeleccionaProceso fills it back from the database. Listing queries
' join in the class name as NombreClase and sort by CampoOrdena and TipoOrdena, while
' SeleccionaBusca also filters by CampoBusca and ValorBusca. Every database call copies the
' driver's Err and ErrorStr into _Err and _ErrorStr, so callers check them after each call.
Imports LORSANIX.General_Module

Public Class TipoAnden_Class
    Inherits EntidadGenerica_Class

#Region "Declaraciones"

    ''' <summary>
    ''' The numeric values are the indexes _ComboSeleccion turns into field names, in the same order
    ''' as the field list ComboBusqueda passes when bAlias is False.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoAnden = 0
        Nombre = 1
        IDClaseTipoAnden = 2
        ClaseTipoAnden = 3
    End Enum
    ''' <summary>
    ''' Index set used when bAlias is True; it covers only the two fields in the shorter
    ''' ComboBusqueda list.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDTipoAnden = 0
        Nombre = 1
    End Enum

    ''' <summary>
    ''' One record's values; _NombreClase has no setter and is filled only by _SeleccionaProceso
    ''' from the joined ClaseTipoAnden row.
    ''' </summary>
    Private _IDTipoAnden As Integer
    Private _IDClaseTipoAnden As Integer
    Private _Nombre As String
    Private _NombreClase As String
#End Region
    Public Property IDTipoAnden() As Integer
        Get
            Return _IDTipoAnden
        End Get
        Set(value As Integer)
            _IDTipoAnden = value
        End Set
    End Property
    Public Property IDClaseTipoAnden() As Integer
        Get
            Return _IDClaseTipoAnden
        End Get
        Set(value As Integer)
            _IDClaseTipoAnden = value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            _Nombre = value
        End Set
    End Property
    Public ReadOnly Property NombreClase() As String
        Get
            Return _NombreClase
        End Get
    End Property

#Region "Procedimientos Generados"

    ''' <summary>
    ''' The key is not generated here, so IDTipoAnden must be set before the call; Maximo returns
    ''' the highest existing key for a caller to pick from.
    ''' </summary>
    Private Sub _Agrega()

        Dim Consulta As String = ""
        Dim SQL As Object = TipoDB("strConnSQL")

        Consulta = "INSERT INTO TipoAnden(IDTipoAnden, IDClaseTipoAnden, Nombre)"
        Consulta = Consulta & " VALUES (" & IDTipoAnden.ToString & "," & IDClaseTipoAnden.ToString
        ' Single quotes are doubled so the name stays inside the SQL literal, e.g. O'Neil is sent
        ' as 'O''Neil'.
        Consulta = Consulta & ",'" & Replace(Nombre, "'", "''") & "')"
        SQL.EjecutaDB(Consulta)
        _Err = SQL.Err
        _ErrorStr = SQL.ErrorStr
    End Sub

    Private Sub _Elimina()

        Dim Consulta As String = ""
        Dim SQL As Object = TipoDB("strConnSQL")

        Consulta = "DELETE FROM TipoAnden"
        ' Only the row whose key equals the current IDTipoAnden is removed; if no row matches,
        ' nothing is deleted.
        Consulta = Consulta & " WHERE IDTipoAnden = " & IDTipoAnden.ToString
        SQL.EjecutaDB(Consulta)
        _Err = SQL.Err
        _ErrorStr = SQL.ErrorStr
    End Sub

    Private Sub _Modifica()

        Dim Consulta As String = ""
        Dim SQL As Object = TipoDB("strConnSQL")

        Consulta = "UPDATE TipoAnden "
        ' The key itself is never changed; IDTipoAnden only selects which row gets the new class
        ' and name.
        Consulta = Consulta & " SET IDClaseTipoAnden = " & IDClaseTipoAnden.ToString & ","
        Consulta = Consulta & " Nombre = '" & Replace(Nombre, "'", "''") & "'"
        Consulta = Consulta & " WHERE IDTipoAnden = " & IDTipoAnden.ToString
        SQL.EjecutaDB(Consulta)
        _Err = SQL.Err
        _ErrorStr = SQL.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet

        Dim Consulta As String = ""
        Dim SQL As Object = TipoDB("strConnSQL")

        Consulta = "SELECT IDTipoAnden"
        ' With bAlias the key column comes back as Identificador instead of IDTipoAnden; the other
        ' columns keep their names.
        If bAlias = True Then
            Consulta = Consulta & " AS " & "Identificador"
        End If
        Consulta = Consulta & " ,T.Nombre, C.IDClaseTipoAnden, C.Nombre AS NombreClase"
        Consulta = Consulta & " FROM TipoAnden AS T INNER JOIN ClaseTipoAnden AS C ON T.IDClaseTipoAnden = C.IDClaseTipoAnden"
        ' The sort column and direction are placed into the text as they are, so CampoOrdena must
        ' name a column the query returns.
        Consulta = Consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Dim DSTrabajo As DataSet = SQL.SeleccionaDB(Consulta, "TipoAnden")
        _Err = SQL.Err
        _ErrorStr = SQL.ErrorStr
        _Selecciona = DSTrabajo
    End Function

    Private Function _SeleccionaLlave() As DataSet

        Dim Consulta As String = ""
        Dim SQL As Object = TipoDB("strConnSQL")

        Consulta = "SELECT IDTipoAnden, T.Nombre, C.IDClaseTipoAnden, C.Nombre AS NombreClase"
        Consulta = Consulta & " FROM TipoAnden AS T INNER JOIN ClaseTipoAnden AS C ON T.IDClaseTipoAnden = C.IDClaseTipoAnden"
        ' Returns at most the rows for one key; an empty table means the key does not exist, which
        ' _SeleccionaProceso reports as an error.
        Consulta = Consulta & " WHERE IDTipoAnden = " & IDTipoAnden.ToString
        Dim DSTrabajo As DataSet = SQL.SeleccionaDB(Consulta, "TipoAnden")
        _Err = SQL.Err
        _ErrorStr = SQL.ErrorStr
        _SeleccionaLlave = DSTrabajo
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet

        Dim Consulta As String = ""

        Dim SQL As Object = TipoDB("strConnSQL")

        Consulta = "SELECT IDTipoAnden"
        If bAlias = True Then
            Consulta = Consulta & " AS " & "Identificador"
        End If
        Consulta = Consulta & " ,T.Nombre, C.IDClaseTipoAnden, C.Nombre AS NombreClase"
        Consulta = Consulta & " FROM TipoAnden AS T INNER JOIN ClaseTipoAnden AS C ON T.IDClaseTipoAnden = C.IDClaseTipoAnden"
        ' The filter is joined to the ON condition with AND, which for an inner join drops
        ' non-matching rows just as a WHERE would; a CampoBusca that matches no case adds no
        ' filter and every row is returned.
        Select Case CampoBusca
            Case "IDTipoAnden"
                ' Val reads the leading number and yields 0 for text that has none, e.g. "12abc"
                ' becomes 12; invariant culture keeps a "." decimal point in the SQL.
                Consulta = Consulta & " AND " & "IDTipoAnden = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Nombre"
                ' Prefix match: ValorBusca "And" finds names starting with "And".
                Consulta = Consulta & " AND " & "T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClaseTipoAnden"
                Consulta = Consulta & " AND " & "T.IDClaseTipoAnden = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "ClaseTipoAnden"
                Consulta = Consulta & " AND " & "C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        Consulta = Consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Dim DSTrabajo As DataSet = SQL.SeleccionaDB(Consulta, "TipoAnden")
        _Err = SQL.Err
        _ErrorStr = SQL.ErrorStr
        _SeleccionaBusca = DSTrabajo
    End Function

    Private Sub _SeleccionaProceso()

        Dim DSTrabajo As DataSet
        Dim TBTrabajo As DataTable

        ' Loads the record whose key is already in IDTipoAnden; on a query error the fields keep
        ' their old values.
        DSTrabajo = _SeleccionaLlave()
        If _Err = False Then
            TBTrabajo = DSTrabajo.Tables(0)
            If TBTrabajo.Rows.Count > 0 Then
                _IDTipoAnden = TBTrabajo.Rows(0)("IDTipoAnden")
                _Nombre = TBTrabajo.Rows(0)("Nombre")
                _IDClaseTipoAnden = TBTrabajo.Rows(0)("IDClaseTipoAnden")
                _NombreClase = TBTrabajo.Rows(0)("NombreClase")
            Else
                ' No row for the key counts as a failure with its own message, so _Err is True
                ' even though the query itself succeeded.
                _Err = True
                _ErrorStr = "Falta información en la entidad TipoAnden para el IDTipoAnden " & _IDTipoAnden.ToString
            End If
        End If
        ' Both objects are released whether or not the load worked; TBTrabajo is only assigned
        ' when the query succeeded.
        If DSTrabajo IsNot Nothing Then
            DSTrabajo.Dispose()
            DSTrabajo = Nothing
        End If
        If TBTrabajo IsNot Nothing Then
            TBTrabajo.Dispose()
            TBTrabajo = Nothing
        End If
    End Sub

    Private Function _Maximo() As Long

        Dim Consulta As String = ""
        Dim SQL As Object = TipoDB("strConnSQL")

        Consulta = "SELECT Max(IDTipoAnden) FROM TipoAnden"
        Dim strResultado As String = SQL.CampoDB(Consulta)
        ' Val turns the returned text into a number and gives 0 for a result with no leading
        ' digits.
        Dim lngRes As Long = Val(strResultado)
        _Err = SQL.Err
        _ErrorStr = SQL.ErrorStr
        _Maximo = lngRes
    End Function

    ''' <summary>
    ''' Turns a search index into the field name that _SeleccionaBusca's Select Case expects, e.g.
    ''' index 2 without alias gives "IDClaseTipoAnden"; an index with no case leaves the result
    ''' Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Dim strRes As String

        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDTipoAnden
                    strRes = "IDTipoAnden"
                Case TipoBusqueda.IDClaseTipoAnden
                    strRes = "IDClaseTipoAnden"
                Case TipoBusqueda.Nombre
                    strRes = "Nombre"
                Case TipoBusqueda.ClaseTipoAnden
                    strRes = "ClaseTipoAnden"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDTipoAnden
                    strRes = "IDTipoAnden"
                Case TipoBusquedaAlias.Nombre
                    strRes = "Nombre"
            End Select
        End If
        _ComboSeleccion = strRes

    End Function

    ''' <summary>
    ''' Fills a web drop-down with each name as text and its IDTipoAnden as the value, ordered by
    ''' key.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim Consulta As String = ""
        Dim SQL As Object = TipoDB("strConnSQL")
        Dim DSTrabajo As DataSet
        Dim TBTrabajo As DataTable
        Dim DRTrabajo As DataRow

        Consulta = "SELECT IDTipoAnden, IDClaseTipoAnden, Nombre FROM TipoAnden"
        Consulta = Consulta & " ORDER BY IDTipoAnden"
        DSTrabajo = SQL.SeleccionaDB(Consulta, "TipoAnden")
        _Err = SQL.Err
        _ErrorStr = SQL.ErrorStr
        If _Err = False Then
            TBTrabajo = DSTrabajo.Tables(0)
            ' Items are cleared only after a successful query, so a failed query leaves the list
            ' as it was.
            ComboBox.Items.Clear()
            If TBTrabajo.Rows.Count > 0 Then
                For Each DRTrabajo In TBTrabajo.Rows
                    ComboBox.Items.Add(DRTrabajo("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = DRTrabajo("IDTipoAnden")
                Next
            End If
        End If
        If DSTrabajo IsNot Nothing Then
            DSTrabajo.Dispose()
            DSTrabajo = Nothing
        End If
        If TBTrabajo IsNot Nothing Then
            TBTrabajo.Dispose()
            TBTrabajo = Nothing
        End If

    End Sub

#End Region

    ''' <summary>
    ''' The public members pass straight through to the private procedures above and add no checks
    ''' of their own.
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

        Selecciona = _Selecciona(bAlias)
    End Function
    Public Function SeleccionaLlave() As DataSet

        SeleccionaLlave = _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet

        SeleccionaBusca = _SeleccionaBusca(bAlias)
    End Function
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()
    End Sub
    Public Function Maximo() As Long

        Maximo = _Maximo()
    End Function

    ''' <summary>
    ''' The comma-separated field order must match TipoBusqueda or TipoBusquedaAlias so that the
    ''' index chosen in the list maps back to the right field in ComboSeleccion.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)

        If bAlias = False Then
            _ComboBusqueda("IDTipoAnden, Nombre, IDClaseTipoAnden, ClaseTipoAnden", ddlBusqueda)
        Else
            _ComboBusqueda("IDTipoAnden,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub
End Class
