' Maps one row of the RotacionABC table onto properties and builds SQL text from them for insert,
' update, delete, single-row load, listing, filtered search, highest key and key count. Every
' database method gets a connection object from TipoDB("strConnSQL"), runs its statement through
' it and copies that object's Err and ErrorStr into _Err and _ErrorStr, so callers check those
' after each call. Key-based operations read the IDRotacionABC property, so it must be set first.
' Search and listing read CampoBusca, ValorBusca, CampoOrdena and TipoOrdena, which
' _SeleccionaBusca and _Orden turn into WHERE and ORDER BY clauses. Most public members forward
' unchanged to the private method of the same name.
Imports System.Data
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls

'-----------------------------------------------
' ClaseRotacionABC_Class
'-----------------------------------------------
Public Class RotacionABC_Class
    Inherits EntidadGenerica_Class

    'Campos 
    Private _IDRotacionABC As Integer
    Private _Nombre As String
    Private _ConteoXCiclo As Integer
    Private _Dispersion As Integer
    ''' <summary>
    ''' Trabajo is kept rounded to nDECIMALES places, so SQL text and comparisons always see the
    ''' rounded value.
    ''' </summary>
    Private _Trabajo As Double
    ''' <summary>
    ''' Nmonico may be Nothing; it is written to and read from the database as NULL.
    ''' </summary>
    Private _Nmonico As String
 
    Public Property IDRotacionABC As Integer
        Get
            Return _IDRotacionABC
        End Get
        Set(ByVal Value As Integer)
            _IDRotacionABC = Value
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

    Public Property ConteoXCiclo As Integer
        Get
            Return _ConteoXCiclo
        End Get
        Set(ByVal Value As Integer)
            _ConteoXCiclo = Value
        End Set
    End Property

    Public Property Dispersion As Integer
        Get
            Return _Dispersion
        End Get
        Set(ByVal Value As Integer)
            _Dispersion = Value
        End Set
    End Property

    Public Property Trabajo As Double
        Get
            Return Math.Round(_Trabajo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            ' Rounded on write, so with nDECIMALES of 2 a value of 3.14159 is stored as 3.14; the
            ' getter rounds again, which leaves an already rounded value unchanged.
            _Trabajo = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Nmonico As String
        Get
            Return _Nmonico
        End Get
        Set(ByVal Value As String)
            _Nmonico = Value
        End Set
    End Property

    ''' <summary>
    ''' Values 0 to 5 follow the same order as the column list ComboBusqueda passes, and
    ''' _ComboSeleccion uses them to turn a selected index back into a column name.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRotacionABC
        Nombre
        ConteoXCiclo
        Dispersion
        Trabajo
        Nmonico
    End Enum

    ''' <summary>
    ''' Same mapping for the two-column list used when the key is aliased.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDRotacionABC
        Nombre
    End Enum

    ''' <summary>
    ''' Inserts the current property values as a new row; the key is written exactly as set, and
    ''' nothing here assigns it.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object
        Dim SentenciaSQL As String

        'Conexión con la base de datos
        objDB = TipoDB("strConnSQL")

        'Establecimiento de la sentencia SQL
        SentenciaSQL = "INSERT INTO RotacionABC(IDRotacionABC, Nombre, ConteoXCiclo, Dispersion, Trabajo, Nmonico)"
        ' Single quotes inside Nombre are doubled so the text stays one SQL string literal, e.g.
        ' O'Neil becomes 'O''Neil'.
        SentenciaSQL += " VALUES (" & IDRotacionABC.ToString & ",'" & Replace(Nombre, "'", "''") & "'," & ConteoXCiclo.ToString & ","
        ' Trabajo is formatted with the invariant culture so the decimal separator is a dot; under
        ' a culture that uses a comma, 2,5 would read as two separate values.
        SentenciaSQL += "" & Dispersion.ToString & "," & Trabajo.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        ' In VB a string compared with = Nothing is also equal when it is empty, so both Nothing
        ' and "" insert NULL.
        SentenciaSQL += IIf(Nmonico = Nothing, "NULL", "'" & Replace(Nmonico, "'", "''") & "'") + ")"

        'Ejecución de la sentencia SQL
        objDB.EjecutaDB(SentenciaSQL)

        'Control de Error
        _Err = objDB.Err
        ' The error state reflects only this statement; any earlier error is overwritten.
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Removes the row whose key equals IDRotacionABC; the other properties play no part.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB As Object
        Dim SentenciaSQL As String

        'Conexión con la base de datos
        objDB = TipoDB("strConnSQL")

        'Establecimiento de la sentencia SQL
        SentenciaSQL = "DELETE FROM RotacionABC"
        SentenciaSQL += " WHERE IDRotacionABC = " & IDRotacionABC.ToString

        'Ejecución de la sentencia SQL
        objDB.EjecutaDB(SentenciaSQL)

        'Control de Error
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row matched by IDRotacionABC with the current
    ''' properties, so all of them must be loaded or set first, or stored values are replaced by
    ''' defaults.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object
        Dim SentenciaSQL As String

        'Conexión con la base de datos
        objDB = TipoDB("strConnSQL")

        'Establecimiento de la sentencia SQL
        SentenciaSQL = "UPDATE RotacionABC"
        SentenciaSQL += " SET Nombre = '" & Replace(Nombre, "'", "''") & "',"
        SentenciaSQL += " ConteoXCiclo =" & ConteoXCiclo.ToString & ","
        SentenciaSQL += " Dispersion =" & Dispersion.ToString & ","
        SentenciaSQL += " Trabajo =" & Trabajo.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        ' Same rule as the insert: an empty or Nothing Nmonico sets the column to NULL.
        SentenciaSQL += " Nmonico =" & IIf(Nmonico = Nothing, "NULL", "'" & Replace(Nmonico, "'", "''") & "'")
        SentenciaSQL += " WHERE IDRotacionABC = " & IDRotacionABC.ToString

        'Ejecución de la sentencia SQL
        objDB.EjecutaDB(SentenciaSQL)

        'Control de Error
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns all rows; with bAlias the key column is renamed Identificador, which _Orden then
    ''' also accepts as a sort field.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim objDB As Object
        Dim SentenciaSQL As String

        'Conexión con la base de datos
        objDB = TipoDB("strConnSQL")

        'Establecimiento de la sentencia SQL
        SentenciaSQL = "SELECT IDRotacionABC"
        If bAlias Then
            SentenciaSQL += " AS Identificador"
        End If
        SentenciaSQL += " ,Nombre, ConteoXCiclo, Dispersion, Trabajo, Nmonico"
        SentenciaSQL += " FROM RotacionABC"
        ' Column and direction come from _Orden, which emits only names from its fixed list.
        SentenciaSQL += " ORDER BY " & _Orden(bAlias)

        'Ejecución de la sentencia SQL
        Dim dataSet As DataSet = objDB.SeleccionaDB(SentenciaSQL, "RotacionABC")

        'Control de Error
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        'Retorno de Datos
        Return dataSet

    End Function

    ''' <summary>
    ''' Returns the single row for IDRotacionABC, or an empty table when no row has that key;
    ''' _SeleccionaProceso relies on this to fill the properties.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object
        Dim SentenciaSQL As String

        'Conexión con la base de datos
        objDB = TipoDB("strConnSQL")

        'Establecimiento de la sentencia SQL
        SentenciaSQL = "SELECT IDRotacionABC, Nombre, ConteoXCiclo, Dispersion, Trabajo, Nmonico FROM RotacionABC"
        SentenciaSQL += " WHERE IDRotacionABC = " & IDRotacionABC.ToString

        'Ejecución de la sentencia SQL
        Dim dataSet As DataSet = objDB.SeleccionaDB(SentenciaSQL, "RotacionABC")

        'Control de Error
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        'Retorno de Datos
        Return dataSet

    End Function

    ''' <summary>
    ''' Like _Selecciona but filtered by CampoBusca and ValorBusca; an unrecognised CampoBusca adds
    ''' no WHERE clause, so all rows come back.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim objDB As Object
        Dim SentenciaSQL As String

        'Conexión con la base de datos
        objDB = TipoDB("strConnSQL")

        'Establecimiento de la sentencia SQL
        SentenciaSQL = "SELECT IDRotacionABC"
        If bAlias Then
            SentenciaSQL += " AS Identificador"
        End If
        SentenciaSQL += " ,Nombre, ConteoXCiclo, Dispersion, Trabajo, Nmonico"
        SentenciaSQL += " FROM RotacionABC "

        'Selección de campo, tipo, valor de busqueda y orden
        Select Case CampoBusca
            Case "IDRotacionABC"
                ' Val reads the leading number of the text and Str writes it back with a dot
                ' decimal, e.g. "12abc" gives " 12" and "abc" gives " 0", so the clause always
                ' compares against a number.
                SentenciaSQL += " WHERE IDRotacionABC = " & Str(Val(ValorBusca))
            Case "Nombre"
                ' Text fields match by prefix: searching "Al" finds both "Alta" and "Alba".
                SentenciaSQL += " WHERE Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ConteoXCiclo"
                SentenciaSQL += " WHERE ConteoXCiclo = " & Str(Val(ValorBusca))
            Case "Dispersion"
                SentenciaSQL += " WHERE Dispersion = " & Str(Val(ValorBusca))
            Case "Trabajo"
                ' Trabajo is compared for equality, so the search value must match the stored
                ' rounded value exactly.
                SentenciaSQL += " WHERE Trabajo = " & Str(Val(ValorBusca))
            Case "Nmonico"
                SentenciaSQL += " WHERE Nmonico LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        SentenciaSQL += " ORDER BY " & _Orden(bAlias)


        'Ejecución de la sentencia SQL
        Dim dataSet As DataSet = objDB.SeleccionaDB(SentenciaSQL, "RotacionABC")

        'Control de Error
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        'Retorno de Datos
        Return dataSet

    End Function

    ''' <summary>
    ''' Builds the ORDER BY text by comparing CampoOrdena and TipoOrdena case-insensitively against
    ''' fixed lists: "nombre" with "desc" gives "Nombre DESC", an unknown field falls back to
    ''' IDRotacionABC, and a direction other than ASC or DESC is left out so the database default
    ''' applies.
    ''' </summary>
    Private Function _Orden(ByVal bAlias As Boolean) As String
        Dim campos As String() = {"IDRotacionABC", "Nombre", "ConteoXCiclo", "Dispersion", "Trabajo", "Nmonico"}
        Dim campoPedido As String = Trim(CStr(CampoOrdena))
        Dim tipoPedido As String = Trim(CStr(TipoOrdena))
        Dim campo As String = "IDRotacionABC"
        For Each c As String In campos
            If String.Equals(campoPedido, c, StringComparison.OrdinalIgnoreCase) Then
                campo = c
            End If
        Next
        ' Identificador exists only when the SELECT added that alias, so it is accepted only with
        ' bAlias.
        If bAlias AndAlso String.Equals(campoPedido, "Identificador", StringComparison.OrdinalIgnoreCase) Then
            campo = "Identificador"
        End If
        Dim tipo As String = ""
        If String.Equals(tipoPedido, "DESC", StringComparison.OrdinalIgnoreCase) Then
            tipo = " DESC"
        ElseIf String.Equals(tipoPedido, "ASC", StringComparison.OrdinalIgnoreCase) Then
            tipo = " ASC"
        End If
        Return campo & tipo
    End Function

    ''' <summary>
    ''' Loads the row for IDRotacionABC into the properties; when no row exists it sets _Err and a
    ''' message naming the Id, leaving the properties as they were.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dataSet As DataSet = _SeleccionaLlave()
        Dim dataTable As DataTable = Nothing
        If _Err = False Then
            dataTable = dataSet.Tables(0)
            If dataTable.Rows.Count > 0 Then
                With dataTable
                    IDRotacionABC = .Rows(0)("IDRotacionABC")
                    Nombre = .Rows(0)("Nombre")
                    ConteoXCiclo = .Rows(0)("ConteoXCiclo")
                    Dispersion = .Rows(0)("Dispersion")
                    Trabajo = .Rows(0)("Trabajo")
                    ' DBNull cannot be assigned to a String property, so a NULL Nmonico becomes
                    ' Nothing.
                    Nmonico = IIf(.Rows(0).IsNull("Nmonico"), Nothing, .Rows(0)("Nmonico"))
                End With
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RotacionABC para el Id " + IDRotacionABC.ToString
            End If
        End If
        ' The DataSet and table are disposed on every path, including after an error.
        If dataSet IsNot Nothing Then
            dataSet.Dispose()
            dataSet = Nothing
        End If
        If dataTable IsNot Nothing Then
            dataTable.Dispose()
            dataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest key in the table; Val turns the returned text into a number and yields 0
    ''' for text that does not start with a digit.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim objDB As Object
        Dim SentenciaSQL As String

        'Conexión con la base de datos
        objDB = TipoDB("strConnSQL")

        'Establecimiento de la sentencia SQL
        SentenciaSQL = "SELECT Max(IDRotacionABC) FROM RotacionABC"

        'Ejecución de la sentencia SQL
        Dim Maximo As Long = CLng(Val(CStr(objDB.CampoDB(SentenciaSQL))))

        'Control de Error
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        'Retorno de Datos
        Return Maximo

    End Function

    ''' <summary>
    ''' Turns a combo index back into a column name; with bAlias only 0 and 1 are known, and index 0
    ''' gives IDRotacionABC, not Identificador. Any other index returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDRotacionABC
                    Return "IDRotacionABC"
                Case TipoBusqueda.Nombre
                    Return "Nombre"
                Case TipoBusqueda.ConteoXCiclo
                    Return "ConteoXCiclo"
                Case TipoBusqueda.Dispersion
                    Return "Dispersion"
                Case TipoBusqueda.Trabajo
                    Return "Trabajo"
                Case TipoBusqueda.Nmonico
                    Return "Nmonico"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDRotacionABC
                    Return "IDRotacionABC"
                Case TipoBusquedaAlias.Nombre
                    Return "Nombre"
            End Select
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills a DropDownList with Nombre as the visible text and IDRotacionABC as the value, ordered
    ''' by key.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)

        Dim objDB As Object
        Dim SentenciaSQL As String

        'Conexión con la base de datos
        objDB = TipoDB("strConnSQL")

        'Establecimiento de la sentencia SQL
        SentenciaSQL = "SELECT IDRotacionABC, Nombre, ConteoXCiclo, Dispersion, Trabajo, Nmonico FROM RotacionABC"
        SentenciaSQL += " ORDER BY IDRotacionABC"

        'Ejecución de la sentencia SQL
        Dim dataSet As DataSet = objDB.SeleccionaDB(SentenciaSQL, "RotacionABC")
        Dim dataTable As DataTable = Nothing

        'Control de Error
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        'Carga de datos
        If _Err = False Then
            dataTable = dataSet.Tables(0)
            ' The list is cleared only after a successful query; on error it keeps its old items.
            ComboBox.Items.Clear()
            If dataTable.Rows.Count > 0 Then
                Dim dataRow As DataRow
                For Each dataRow In dataTable.Rows
                    ComboBox.Items.Add(dataRow("Nombre"))
                    ' The item just added is the last one, so its Value is reached through Count -
                    ' 1.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = dataRow("IDRotacionABC")
                Next
            End If
        End If

        If dataSet IsNot Nothing Then
            dataSet.Dispose()
            dataSet = Nothing
        End If
        If dataTable IsNot Nothing Then
            dataTable.Dispose()
            dataTable = Nothing
        End If
    End Sub

    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    ''' <summary>
    ''' Returns the counting SQL for the chosen option, or Nothing for a value outside the enum.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String

        Dim SentenciaSQL As String = Nothing

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                SentenciaSQL = "SELECT Count(*) AS nRegistros"
                SentenciaSQL += " FROM RotacionABC"
                SentenciaSQL += " WHERE IDRotacionABC = " & IDRotacionABC.ToString
        End Select

        Return SentenciaSQL

    End Function

    ''' <summary>
    ''' Counts rows matching the chosen condition; for CuentaPorLlave the result is 0 when no row
    ''' has the current IDRotacionABC.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegistros As Integer = 0
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")

        Dim strSQL As String = Nothing
        strSQL += _CreaCuentaCondicion(OpcionCuenta)

        Dim dataSet As DataSet = objDB.SeleccionaDB(strSQL, "RotacionABC")
        Dim dataTable As DataTable = Nothing

        ' _Err and _ErrorStr are written on every call, so a flag left over from an earlier call
        ' is cleared after a successful count.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        If Not objDB.err Then
            dataTable = dataSet.Tables(0)
            If dataTable.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which converts to 0 in the Integer.
                nRegistros = IIf(dataTable.Rows(0).IsNull("nRegistros"), Nothing, dataTable.Rows(0)("nRegistros"))
            End If
        End If
        If dataSet IsNot Nothing Then
            dataSet.Dispose()
            dataSet = Nothing
        End If
        If dataTable IsNot Nothing Then
            dataTable.Dispose()
            dataTable = Nothing
        End If

        ' The Integer count is widened to Double on return.
        Return nRegistros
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
    ''' Fills the search combo through _ComboBusqueda with either all six column names or only the
    ''' two that exist in the aliased form, matching TipoBusqueda or TipoBusquedaAlias.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, _
                             Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDRotacionABC, Nombre, ConteoXCiclo, Dispersion, Trabajo, Nmonico", _
                            ddlBusqueda)
        Else
            _ComboBusqueda("IDRotacionABC,Nombre", _
                            ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
