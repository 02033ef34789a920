''' <summary>
''' Maps rows of the DefinicionAlmacenaje table to an object and back. It builds SQL text by
''' concatenation and runs it through the connection object returned by TipoDB("strConnSQL").
''' Callers set IDDefinicionAlmacenaje, plus the class id and name for writes, before calling
''' Agrega, Modifica, Elimina, SeleccionaLlave or SeleccionaProceso, because each statement reads
''' the current property values. Each public method forwards to a private underscore counterpart,
''' and after database calls the connection's Err and ErrorStr are copied into the inherited _Err
''' and _ErrorStr fields for the caller to check. Listing and search queries join
''' ClaseDefinicionAlmacenaje to return the class name and sort by the inherited CampoOrdena and
''' TipoOrdena.
''' </summary>
Public Class DefinicionAlmacenaje_Class
    Inherits EntidadGenerica_Class

#Region "DECLARACIONES"
    ''' <summary>
    ''' Numeric codes for the four searchable fields when aliases are off; _ComboSeleccion turns
    ''' each code into the field name that _SeleccionaBusca compares against CampoBusca.
    ''' </summary>
    Private Enum TipoBusqueda
        IDDefinicionAlmacenaje = 0
        Nombre = 1
        IDClaseDefinicionAlmacenaje = 2
        ClaseDefinicionAlmacenaje = 3
    End Enum
    ''' <summary>
    ''' Reduced code set used when bAlias is True: only the key and the name can be searched,
    ''' matching the two entries ComboBusqueda lists in that mode.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDDefinicionAlmacenaje = 0
        Nombre = 1
    End Enum

    Private _IDDefinicionAlmacenaje As Integer
    Private _IDClaseDefinicionAlmacenaje As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Has no setter and is filled only by _SeleccionaProceso from the joined class row, so
    ''' NombreClase stays Nothing until a key lookup succeeds.
    ''' </summary>
    Private _NombreClase As String

    ''' <summary>
    ''' Selects which count query _CreaCuentaCondicion builds; CuentaPorLlave is the only option.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave = 0
    End Enum

#End Region

#Region "PROPIEDADES"
    Public Property IDDefinicionAlmacenaje As Integer
        Get
            Return _IDDefinicionAlmacenaje
        End Get
        Set(ByVal Value As Integer)
            _IDDefinicionAlmacenaje = Value
        End Set
    End Property
    Public Property IDClaseDefinicionAlmacenaje As Integer
        Get
            Return _IDClaseDefinicionAlmacenaje
        End Get
        Set(ByVal Value As Integer)
            _IDClaseDefinicionAlmacenaje = Value
        End Set
    End Property
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property
    Public ReadOnly Property NombreClase As String
        Get
            Return _NombreClase
        End Get
    End Property
#End Region

#Region "METODOS"

    Private Sub _Agrega()
        Dim strConnection As Object
        Dim strSQL As String

        ' The connection is typed Object, so EjecutaDB, SeleccionaDB, CampoDB, Err and ErrorStr
        ' are resolved by late binding at run time.
        strConnection = TipoDB("strConnSQL")

        ' The key is written explicitly from the property rather than generated by the database,
        ' so it must be set before calling; Maximo reports the current highest key.
        strSQL = "INSERT INTO DefinicionAlmacenaje(IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre)"
        strSQL = strSQL & " VALUES (" & IDDefinicionAlmacenaje.ToString & "," & IDClaseDefinicionAlmacenaje.ToString
        ' Single quotes in Nombre are doubled so the name stays inside the SQL literal, e.g.
        ' Caja's becomes 'Caja''s'.
        strSQL = strSQL & ",'" & Replace(Nombre, "'", "''") & "')"

        strConnection.EjecutaDB(strSQL)

        ' Error state is copied right after the statement, so Err reflects only this insert.
        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim strConnection As Object
        Dim strSQL As String

        strConnection = TipoDB("strConnSQL")

        strSQL = "DELETE FROM DefinicionAlmacenaje"
        ' Uses the current key; if the property was never set, the Integer default 0 is used in
        ' the condition.
        strSQL = strSQL & " WHERE IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString

        strConnection.EjecutaDB(strSQL)

        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim strConnection As Object
        Dim strSQL As String

        strConnection = TipoDB("strConnSQL")

        ' Changes the class and name of the row keyed by the current IDDefinicionAlmacenaje; the
        ' key itself cannot be changed here.
        strSQL = "UPDATE DefinicionAlmacenaje "
        strSQL = strSQL & " SET IDClaseDefinicionAlmacenaje = " & IDClaseDefinicionAlmacenaje.ToString & ","
        strSQL = strSQL & " Nombre = '" & Replace(Nombre, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString

        strConnection.EjecutaDB(strSQL)

        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim strConnection As Object
        Dim strSQL As String
        Dim Ds As DataSet

        strConnection = TipoDB("strConnSQL")

        strSQL = "SELECT IDDefinicionAlmacenaje"
        ' With bAlias True the key column is returned as Identificador; the other columns keep
        ' their names.
        If bAlias = True Then
            strSQL = strSQL & " AS Identificador"
        End If
        ' The class id is read from C here, whereas _SeleccionaBusca reads it from D; the join
        ' condition makes both values equal.
        strSQL = strSQL & " , D.Nombre, C.IDClaseDefinicionAlmacenaje, C.Nombre AS NombreClase"
        ' INNER JOIN leaves out any definition whose class id has no matching
        ' ClaseDefinicionAlmacenaje row.
        strSQL = strSQL & " FROM DefinicionAlmacenaje AS D INNER JOIN"
        strSQL = strSQL & " ClaseDefinicionAlmacenaje AS C ON D.IDClaseDefinicionAlmacenaje = C.IDClaseDefinicionAlmacenaje"
        ' The sort column and direction are inserted verbatim from CampoOrdena and TipoOrdena, so
        ' they must hold a valid column and ASC or DESC.
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        Ds = strConnection.SeleccionaDB(strSQL, "DefinicionAlmacenaje")

        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr

        Return Ds
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim strConnection As Object
        Dim strSQL As String
        Dim Ds As DataSet

        strConnection = TipoDB("strConnSQL")

        strSQL = "SELECT D.IDDefinicionAlmacenaje, D.Nombre, D.IDClaseDefinicionAlmacenaje, C.Nombre AS NombreClase"
        strSQL = strSQL & " FROM DefinicionAlmacenaje AS D INNER JOIN"
        strSQL = strSQL & " ClaseDefinicionAlmacenaje AS C ON D.IDClaseDefinicionAlmacenaje = C.IDClaseDefinicionAlmacenaje"
        ' Filters on the current key; _SeleccionaProceso reads only the first row of this result.
        strSQL = strSQL & " WHERE IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString

        Ds = strConnection.SeleccionaDB(strSQL, "DefinicionAlmacenaje")

        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr

        Return Ds
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim strConnection As Object
        Dim strSQL As String
        Dim Ds As DataSet

        strConnection = TipoDB("strConnSQL")

        strSQL = "SELECT IDDefinicionAlmacenaje"
        If bAlias = True Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " , D.Nombre, D.IDClaseDefinicionAlmacenaje, C.Nombre AS NombreClase"
        strSQL = strSQL & " FROM DefinicionAlmacenaje AS D INNER JOIN"
        strSQL = strSQL & " ClaseDefinicionAlmacenaje AS C ON D.IDClaseDefinicionAlmacenaje = C.IDClaseDefinicionAlmacenaje"
        ' WHERE 1 = 1 lets every optional filter below start with AND. If CampoBusca matches no
        ' case, no filter is added and all rows are returned.
        strSQL = strSQL & " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDDefinicionAlmacenaje"
                ' Val converts the search text to a number: "12abc" gives 12 and "abc" gives 0.
                strSQL = strSQL & " AND IDDefinicionAlmacenaje = " & Val(ValorBusca)
            Case "Nombre"
                ' Name searches are prefix matches, e.g. ValorBusca "Ca" becomes LIKE 'Ca%', with
                ' quotes doubled.
                strSQL = strSQL & " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClaseDefinicionAlmacenaje"
                strSQL = strSQL & " AND D.IDClaseDefinicionAlmacenaje = " & Val(ValorBusca)
            Case "ClaseDefinicionAlmacenaje"
                ' Matches on the class name, not on the definition name.
                strSQL = strSQL & " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Ds = strConnection.SeleccionaDB(strSQL, "DefinicionAlmacenaje")

        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr

        Return Ds
    End Function

    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet
        Dim nRegs As DataTable

        Ds = _SeleccionaLlave()

        ' Properties are overwritten only when the query succeeded and returned a row; otherwise
        ' they keep their prior values.
        If Not _Err Then
            nRegs = Ds.Tables(0)
            If nRegs.Rows.Count > 0 Then
                ' The direct casts require non-NULL values in all four columns.
                IDDefinicionAlmacenaje = CInt(nRegs.Rows(0).Item("IDDefinicionAlmacenaje"))
                Nombre = CStr(nRegs.Rows(0).Item("Nombre"))
                IDClaseDefinicionAlmacenaje = CInt(nRegs.Rows(0).Item("IDClaseDefinicionAlmacenaje"))
                _NombreClase = CStr(nRegs.Rows(0).Item("NombreClase"))
            Else
                ' A missing row is reported as an error, so readIndex returns Nothing for an
                ' unknown key.
                _Err = True
                _ErrorStr = "Falta información en la entidad DefinicionAlmacenaje para el IDDefinicionAlmacenaje " & IDDefinicionAlmacenaje.ToString()
            End If
        End If
        ' The DataSet and table are disposed whether or not the load succeeded.
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If nRegs IsNot Nothing Then
            nRegs.Dispose()
            nRegs = Nothing
        End If
    End Sub

    Private Function _Maximo() As Long
        Dim strConnection As Object
        Dim strSQL As String
        Dim MaxDef As String

        strConnection = TipoDB("strConnSQL")

        strSQL = "SELECT Max(IDDefinicionAlmacenaje) FROM DefinicionAlmacenaje"
        MaxDef = strConnection.CampoDB(strSQL)
        ' Val turns the returned text into a number, so "17" gives 17 and an empty or non-numeric
        ' value gives 0.
        _Maximo = CLng(Val(MaxDef))

        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr
    End Function

    ''' <summary>
    ''' Translates a numeric code from the search combo into the field name _SeleccionaBusca
    ''' expects. For example, 3 gives ClaseDefinicionAlmacenaje without aliases, while with bAlias
    ''' True only 0 and 1 are recognised. An unknown code returns Nothing, which then matches no
    ''' search case.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Dim ComboSeleccion As String

        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDDefinicionAlmacenaje
                    ComboSeleccion = "IDDefinicionAlmacenaje"
                Case TipoBusqueda.IDClaseDefinicionAlmacenaje
                    ComboSeleccion = "IDClaseDefinicionAlmacenaje"
                Case TipoBusqueda.Nombre
                    ComboSeleccion = "Nombre"
                Case TipoBusqueda.ClaseDefinicionAlmacenaje
                    ComboSeleccion = "ClaseDefinicionAlmacenaje"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDDefinicionAlmacenaje
                    ComboSeleccion = "IDDefinicionAlmacenaje"
                Case TipoBusquedaAlias.Nombre
                    ComboSeleccion = "Nombre"
            End Select
        End If

        Return ComboSeleccion
    End Function

    ''' <summary>
    ''' Fills a drop-down with every definition ordered by key, showing Nombre as the text and the
    ''' key as the value.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim strConnection As Object
        Dim strSQL As String
        Dim Ds As DataSet
        Dim nRegs As DataTable
        Dim nRows As DataRow

        strConnection = TipoDB("strConnSQL")

        strSQL = "SELECT IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre FROM DefinicionAlmacenaje"
        strSQL = strSQL & " ORDER BY IDDefinicionAlmacenaje"

        Ds = strConnection.SeleccionaDB(strSQL, "DefinicionAlmacenaje")

        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr

        If Not _Err Then
            nRegs = Ds.Tables(0)
            ' Items are cleared only after a successful query, so on error the control keeps its
            ' previous items.
            ComboBox.Items.Clear()
            If nRegs.Rows.Count > 0 Then
                For Each nRows In nRegs.Rows
                    ComboBox.Items.Add(nRows("Nombre"))
                    ' The item just added is the last one, so its value is then set to the key.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(nRows("IDDefinicionAlmacenaje"))
                Next
            End If
        End If
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If nRegs IsNot Nothing Then
            nRegs.Dispose()
            nRegs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the single-argument overload, but with bNinguna True a leading "Ninguno" item is
    ''' added first; its value is not set, so it reads back as its text.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList, ByVal bNinguna As Boolean)
        Dim strConnection As Object
        Dim strSQL As String
        Dim Ds As DataSet
        Dim nRegs As DataTable
        Dim nRows As DataRow

        strConnection = TipoDB("strConnSQL")

        strSQL = "SELECT IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre FROM DefinicionAlmacenaje"
        strSQL = strSQL & " ORDER BY IDDefinicionAlmacenaje"

        Ds = strConnection.SeleccionaDB(strSQL, "DefinicionAlmacenaje")

        _Err = strConnection.Err
        _ErrorStr = strConnection.ErrorStr

        If Not _Err Then
            nRegs = Ds.Tables(0)
            ComboBox.Items.Clear()
            If bNinguna Then
                ComboBox.Items.Add("Ninguno")
            End If
            If nRegs.Rows.Count > 0 Then
                For Each nRows In nRegs.Rows
                    ComboBox.Items.Add(nRows("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(nRows("IDDefinicionAlmacenaje"))
                Next
            End If
        End If
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If nRegs IsNot Nothing Then
            nRegs.Dispose()
            nRegs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the count query for the chosen option. CuentaPorLlave counts rows with the current
    ''' key, so a result above 0 means that key already exists.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim sCondicion As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                sCondicion = "SELECT Count(*) AS nRegistros"
                sCondicion = sCondicion & " FROM DefinicionAlmacenaje"
                sCondicion = sCondicion & " WHERE IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
        End Select

        Return sCondicion
    End Function

    ''' <summary>
    ''' Computes the count as an Integer but returns it as Double. It returns 0 on a query error or
    ''' an empty result.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim strSQL As String = ""
        Dim nRegistros As Integer = 0
        Dim strConnection As Object
        Dim Ds As DataSet
        Dim nRegs As DataTable

        strConnection = TipoDB("strConnSQL")

        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta)
        Ds = CType(strConnection.SeleccionaDB(strSQL, "DefinicionAlmacenaje"), DataSet)
        ' Unlike the other methods, _Err is written only on failure, so an earlier error stays set
        ' after a successful count.
        If Not strConnection.err Then
            nRegs = Ds.Tables(0)
            If nRegs.Rows.Count > 0 Then
                ' IIf maps a NULL count to Nothing, which CInt converts to 0.
                nRegistros = CInt(IIf(nRegs.Rows(0).IsNull("nRegistros"), Nothing, nRegs.Rows(0).Item("nRegistros")))
            End If
        Else
            _Err = strConnection.Err
            _ErrorStr = strConnection.ErrorStr
        End If
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If nRegs IsNot Nothing Then
            nRegs.Dispose()
            nRegs = Nothing
        End If

        Return nRegistros
    End Function

#End Region

#Region "FUNCIONES"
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
    Public Function Maximo() As Long
        Return _Maximo()
    End Function
    ''' <summary>
    ''' Passes a comma-separated list of searchable fields to the inherited _ComboBusqueda; the
    ''' order of the names matches the codes in TipoBusqueda or TipoBusquedaAlias.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDDefinicionAlmacenaje, Nombre, IDClaseDefinicionAlmacenaje, ClaseDefinicionAlmacenaje", ddlBusqueda)
        Else
            _ComboBusqueda("IDDefinicionAlmacenaje,Nombre", ddlBusqueda)
        End If
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub
    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList, ByVal bNinguna As Boolean)
        _CargaComboDB(ComboBox, bNinguna)
    End Sub
    ''' <summary>
    ''' Shared helper that loads a definition by key into a new instance and returns its Nombre, or
    ''' Nothing when the query fails or no row exists. The Long argument is narrowed with CInt,
    ''' which throws above the Integer range.
    ''' </summary>
    Public Overloads Shared Function readIndex(ByVal _DefinicionAlmacenaje As Long) As String
        Dim classRd As DefinicionAlmacenaje_Class

        classRd = New DefinicionAlmacenaje_Class
        classRd.IDDefinicionAlmacenaje = CInt(_DefinicionAlmacenaje)
        classRd.SeleccionaProceso()
        If Not classRd.Err Then
            readIndex = classRd.Nombre
        Else
            readIndex = Nothing
        End If
    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region

End Class
