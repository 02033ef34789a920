''' <summary>
''' Manages the rows that link a user to a warehouse and a company, each with a supervisor flag, by
''' building SQL text from its properties and running it through the database object that TipoDB
''' returns. Callers set IDUsuario, IDBodega, IDCompania and EsSupervisor, call a public method,
''' then read Err and ErrorStr, which each database method copies from the database object
''' afterwards. Assigning Comando sends all later statements through that command. SeleccionaProceso
''' loads one row into the properties and the read-only name fields, and ValidaSupervisor uses it to
''' check a supervisor's password.
''' </summary>
Public Class UsuarioBodegaCompania_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Command handed to EjecutaDB and SeleccionaDB when _EsTransaccion is set; it is declared
    ''' without a type, so it holds any object.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Only the Comando setter changes this, and nothing in the class sets it back to False, so
    ''' once a command is given every later statement of this instance runs through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDUsuario As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _EsSupervisor As String
    ''' <summary>
    ''' Search field indexes in the same order as the full name list in ComboBusqueda;
    ''' _ComboSeleccion maps an index back to its field name.
    ''' </summary>
    Private Enum TipoBusqueda
        IDUsuario
        Nombre
        ApellidoPaterno
        ApellidoMaterno
        IDBodega
        Bodega
        IDCompania
        Compania
        EsSupervisor
    End Enum
    ''' <summary>
    ''' Short search list for the aliased results, in the same order as the two-name list in
    ''' ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDBodega
        Bodega
    End Enum
    ''' <summary>
    ''' Picks which fixed query _CreaCadenaConsulta builds for the user in IDUsuario.
    ''' </summary>
    Public Enum TipoConsulta
        Companias
        Bodegas
        CompaniasBodega
    End Enum
    ''' <summary>
    ''' Filled only by _SeleccionaProceso, from the joined Usuario, Bodega and Compania rows.
    ''' </summary>
    Private _NombreUsuario As String
    Private _NombreBodega As String
    Private _NombreCompania As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Public Property EsSupervisor() As String
        Get
            Return _EsSupervisor
        End Get
        Set(ByVal Value As String)
            _EsSupervisor = Value
        End Set
    End Property
    Public ReadOnly Property NombreUsuario() As String
        Get
            Return _NombreUsuario
        End Get
    End Property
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

    ''' <summary>
    ''' Checks the sort settings before they are pasted into ORDER BY. CampoOrdena must be one or
    ''' more comma-separated names, each with an optional single alias prefix, and TipoOrdena must
    ''' be ASC or DESC in any case. Example: "U.Nombre, UBC.IDBodega" with "desc" passes, but
    ''' "Nombre DESC" in CampoOrdena fails because of the second word.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim strCampo As String = CStr(CampoOrdena)
        Dim strTipo As String = CStr(TipoOrdena)

        If strCampo Is Nothing OrElse strTipo Is Nothing Then
            Return False
        End If

        ' With a comma list, SQL applies the direction only to the last column: "a, b" with DESC
        ' sorts a ascending and b descending.
        Return System.Text.RegularExpressions.Regex.IsMatch(strCampo, "^\s*\w+(\.\w+)?(\s*,\s*\w+(\.\w+)?)*\s*$") _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(strTipo, "^\s*(ASC|DESC)\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Inserts one link row. String values have their single quotes doubled so they stay inside
    ''' their SQL literals, and the Long keys are written as plain numbers.
    ''' </summary>
    Private Sub _Agrega()
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = " INSERT INTO UsuarioBodegaCompania(IDUsuario,IDBodega,IDCompania,EsSupervisor)"
        strSQL &= " VALUES ('"
        strSQL &= Replace(IDUsuario, "'", "''") & "',"
        strSQL &= IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & ",'"
        strSQL &= Replace(EsSupervisor, "'", "''") & "')"

        ' Runs inside the caller's command when Comando was assigned, otherwise on the connection
        ' that TipoDB names.
        If _EsTransaccion = True Then
            varDB.EjecutaDB(strSQL, Comando)
        Else
            varDB.EjecutaDB(strSQL)
        End If

        ' Results come back through these inherited fields rather than a return value, so callers
        ' test Err after each call.
        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Removes every company link the user has in the warehouse; unlike _Elimina, it ignores
    ''' IDCompania.
    ''' </summary>
    Private Sub _EliminaXUsuarioBodega()
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM UsuarioBodegaCompania"
        strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL &= " AND IDBodega = " & IDBodega.ToString
        If _EsTransaccion = True Then
            varDB.EjecutaDB(strSQL, Comando)
        Else
            varDB.EjecutaDB(strSQL)
        End If

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Removes only the row matched by all three keys.
    ''' </summary>
    Private Sub _Elimina()
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM UsuarioBodegaCompania"
        strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL &= " AND IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        If _EsTransaccion = True Then
            varDB.EjecutaDB(strSQL, Comando)
        Else
            varDB.EjecutaDB(strSQL)
        End If

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Only EsSupervisor changes; the three keys select the row and can't be updated here.
    ''' </summary>
    Private Sub _Modifica()
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE UsuarioBodegaCompania"
        strSQL &= " SET EsSupervisor = '" & Replace(EsSupervisor, "'", "''") & "'"
        strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL &= " AND IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        If _EsTransaccion = True Then
            varDB.EjecutaDB(strSQL, Comando)
        Else
            varDB.EjecutaDB(strSQL)
        End If

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists links with user, warehouse and company names. With bAlias the warehouse ID comes back
    ''' as Identificador and its name as Nombre, the shape that matches the two-field
    ''' TipoBusquedaAlias list. Without it, the name column is NombreBodega.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dtsDatos As DataSet

        strSQL = " SELECT UBC.IDUsuario,U.Nombre AS NombreUsuario,U.ApellidoPaterno,U.ApellidoMaterno,UBC.IDBodega"
        If bAlias = True Then
            strSQL &= " AS Identificador"
            strSQL &= " ,B.Nombre as Nombre,"
        Else
            strSQL &= " ,B.Nombre as NombreBodega,"
        End If
        strSQL &= " UBC.IDCompania,C.Nombre AS NombreCompania,UBC.EsSupervisor"
        strSQL &= " FROM UsuarioBodegaCompania AS UBC INNER JOIN"
        strSQL &= " Usuario AS U ON UBC.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL &= " Bodega AS B ON UBC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON UBC.IDCompania = C.IDCompania"
        ' WHERE 1 = 1 lets each optional filter start with AND.
        strSQL &= " WHERE 1 = 1"
        ' A filter applies only when its value is set: a Nothing or empty IDUsuario and a zero
        ' IDCompania count as not given. IDBodega is not filtered in this method.
        If IDUsuario <> Nothing Then
            strSQL &= " AND UBC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If
        If IDCompania <> Nothing Then
            strSQL &= " AND UBC.IDCompania = " & IDCompania.ToString
        End If
        ' Falls back to key order unless both sort settings are present and pass _OrdenValido. Or
        ' and OrElse group left to right, so the validation runs only when both settings are
        ' present.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL &= " ORDER BY UBC.IDUsuario,UBC.IDBodega,UBC.IDCompania"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania", Comando)
        Else
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania")
        End If

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr

        Return dtsDatos
    End Function
    ''' <summary>
    ''' Builds one of three fixed queries for IDUsuario. Companias and Bodegas use GROUP BY to list
    ''' each company or warehouse once, even when the user has several rows for it. CompaniasBodega
    ''' lists the companies the user has in IDBodega, with Nombre as the first column. Any other
    ''' Opcion leaves the string empty.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal Opcion As TipoConsulta) As String
        Dim strSQL As String = ""

        Select Case Opcion
            Case TipoConsulta.Companias
                strSQL = " SELECT UBC.IDCompania,C.Nombre"
                strSQL &= " FROM UsuarioBodegaCompania AS UBC INNER JOIN Compania AS C ON UBC.IDCompania = C.IDCompania"
                strSQL &= " WHERE UBC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                strSQL &= " GROUP BY UBC.IDCompania, C.Nombre"
                strSQL &= " ORDER BY UBC.IDCompania"
            Case TipoConsulta.Bodegas
                ' Alias C names the Bodega table in this query.
                strSQL = " SELECT UBC.IDBodega,C.Nombre"
                strSQL &= " FROM UsuarioBodegaCompania AS UBC INNER JOIN Bodega AS C ON UBC.IDBodega = C.IDBodega"
                strSQL &= " WHERE UBC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                strSQL &= " GROUP BY UBC.IDBodega, C.Nombre"
                strSQL &= " ORDER BY UBC.IDBodega"
            Case TipoConsulta.CompaniasBodega
                strSQL = " SELECT C.Nombre,UBC.IDCompania"
                strSQL &= " FROM UsuarioBodegaCompania AS UBC INNER JOIN Compania AS C ON UBC.IDCompania = C.IDCompania"
                strSQL &= " WHERE UBC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                strSQL &= " AND UBC.IDBodega = " & IDBodega.ToString
                strSQL &= " ORDER BY UBC.IDCompania"
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' The overload is chosen by argument type: a TipoConsulta runs a fixed query, and a Boolean
    ''' runs the general listing.
    ''' </summary>
    Private Function _Selecciona(ByVal Opcion As TipoConsulta) As DataSet
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dtsDatos As DataSet

        strSQL = _CreaCadenaConsulta(Opcion)

        If _EsTransaccion = True Then
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania", Comando)
        Else
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania")
        End If

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr

        Return dtsDatos
    End Function
    ''' <summary>
    ''' Reads the row for IDUsuario and IDBodega, narrowed to IDCompania only when that is nonzero.
    ''' Example: user U1, warehouse 3 and company 0 return every company linked to that pair, and
    ''' _SeleccionaProceso keeps only the first.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dtsDatos As DataSet

        strSQL = " SELECT UBC.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, U.ApellidoMaterno, UBC.IDBodega, B.Nombre AS NombreBodega, UBC.IDCompania, "
        strSQL &= " C.Nombre AS NombreCompania, UBC.EsSupervisor"
        strSQL &= " FROM UsuarioBodegaCompania AS UBC INNER JOIN"
        strSQL &= " Usuario AS U ON UBC.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL &= " Bodega AS B ON UBC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON UBC.IDCompania = C.IDCompania"
        strSQL &= " WHERE UBC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL &= " AND UBC.IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then
            strSQL &= " AND UBC.IDCompania = " & IDCompania.ToString
        End If

        If _EsTransaccion = True Then
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania", Comando)
        Else
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania")
        End If

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr

        Return dtsDatos
    End Function

    ''' <summary>
    ''' Same columns and base filters as _Selecciona, plus one search filter chosen by CampoBusca
    ''' and applied to ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dtsDatos As DataSet

        strSQL = " SELECT UBC.IDUsuario,U.Nombre NombreUsuario,U.ApellidoPaterno,U.ApellidoMaterno,UBC.IDBodega"
        If bAlias = True Then
            strSQL &= " AS Identificador"
            strSQL &= " ,B.Nombre as Nombre,"
        Else
            strSQL &= " ,B.Nombre as NombreBodega,"
        End If
        strSQL &= " UBC.IDCompania,C.Nombre AS NombreCompania,UBC.EsSupervisor"
        strSQL &= " FROM UsuarioBodegaCompania AS UBC INNER JOIN"
        strSQL &= " Usuario AS U ON UBC.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL &= " Bodega AS B ON UBC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON UBC.IDCompania = C.IDCompania"
        strSQL &= " WHERE 1 = 1"
        If IDUsuario <> Nothing Then
            strSQL &= " AND UBC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If
        If IDCompania <> Nothing Then
            strSQL &= " AND UBC.IDCompania = " & IDCompania.ToString
        End If
        ' Text fields match by prefix, so a ValorBusca of "Gar" becomes LIKE 'Gar%'. A CampoBusca
        ' that matches no case adds no filter and returns the whole base list.
        Select Case CampoBusca
            Case "IDUsuario"
                strSQL &= " AND UBC.IDUsuario LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Nombre"
                strSQL &= " AND U.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ApellidoPaterno"
                strSQL &= " AND U.ApellidoPaterno LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ApellidoMaterno"
                strSQL &= " AND U.ApellidoMaterno LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                ' Val reads leading digits only, so "12abc" filters on 12 and "abc" filters on 0.
                strSQL &= " AND UBC.IDBodega = " & Val(ValorBusca).ToString
            Case "Bodega"
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDCompania"
                strSQL &= " AND UBC.IDCompania = " & Val(ValorBusca).ToString
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "EsSupervisor"
                strSQL &= " AND UBC.EsSupervisor LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL &= " ORDER BY UBC.IDUsuario,UBC.IDBodega,UBC.IDCompania"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania", Comando)
        Else
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania")
        End If

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr

        Return dtsDatos
    End Function
    ''' <summary>
    ''' Loads the key row into the properties and name fields. The user name joins Nombre,
    ''' ApellidoPaterno and ApellidoMaterno with single spaces. An empty result becomes an error
    ''' that lists the keys searched, so Err is the one check for both a failed query and a missing
    ''' row.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsDatos As DataSet
        Dim dtbDatos As DataTable

        dtsDatos = _SeleccionaLlave()
        If _Err = False Then
            dtbDatos = dtsDatos.Tables(0)
            If dtbDatos.Rows.Count > 0 Then
                ' The keys are overwritten from the row, so a zero IDCompania becomes the company
                ' of the first row found.
                IDUsuario = dtbDatos.Rows(0)("IDUsuario")
                _NombreUsuario = dtbDatos.Rows(0)("NombreUsuario") & " " & dtbDatos.Rows(0)("ApellidoPaterno") & " " & dtbDatos.Rows(0)("ApellidoMaterno")
                IDBodega = dtbDatos.Rows(0)("IDBodega")
                _NombreBodega = dtbDatos.Rows(0)("NombreBodega")
                IDCompania = dtbDatos.Rows(0)("IDCompania")
                _NombreCompania = dtbDatos.Rows(0)("NombreCompania")
                EsSupervisor = dtbDatos.Rows(0)("EsSupervisor")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad UsuarioBodegaCompania IDUsuario,IDBodega,IDCompania "
                _ErrorStr &= IDUsuario & "," & IDBodega.ToString & "," & IDCompania.ToString
            End If
        End If

        ' Both objects are released whether or not the load succeeded; dtbDatos stays Nothing when
        ' the query failed.
        If Not dtsDatos Is Nothing Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
        If Not dtbDatos Is Nothing Then
            dtbDatos.Dispose()
            dtbDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Like _Selecciona, but it also filters on IDBodega when that is nonzero, and it always
    ''' returns NombreBodega rather than the aliased columns.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dtsDatos As DataSet

        strSQL = " SELECT  UBC.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, U.ApellidoMaterno, UBC.IDBodega, B.Nombre AS NombreBodega, UBC.IDCompania, "
        strSQL &= " C.Nombre AS NombreCompania, UBC.EsSupervisor"
        strSQL &= " FROM UsuarioBodegaCompania AS UBC INNER JOIN"
        strSQL &= " Usuario AS U ON UBC.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL &= " Bodega AS B ON UBC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON UBC.IDCompania = C.IDCompania"
        strSQL &= " WHERE 1 = 1"
        If IDUsuario <> Nothing Then
            strSQL &= " AND UBC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If
        If IDBodega <> Nothing Then
            strSQL &= " AND UBC.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> Nothing Then
            strSQL &= " AND UBC.IDCompania = " & IDCompania.ToString
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL &= " ORDER BY UBC.IDUsuario,UBC.IDBodega,UBC.IDCompania"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania", Comando)
        Else
            dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania")
        End If

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr

        Return dtsDatos
    End Function

    ''' <summary>
    ''' Turns a combo index into a field name for the chosen list: TipoBusqueda order without the
    ''' alias, TipoBusquedaAlias order with it, so index 1 gives Nombre or Bodega. An index outside
    ''' the list returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, ByVal bAlias As Boolean) As String
        Dim Texto As String

        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDUsuario
                    Texto = "IDUsuario"
                Case TipoBusqueda.Nombre
                    Texto = "Nombre"
                Case TipoBusqueda.ApellidoPaterno
                    Texto = "ApellidoPaterno"
                Case TipoBusqueda.ApellidoMaterno
                    Texto = "ApellidoMaterno"
                Case TipoBusqueda.IDBodega
                    Texto = "IDBodega"
                Case TipoBusqueda.Bodega
                    Texto = "Bodega"
                Case TipoBusqueda.IDCompania
                    Texto = "IDcompania"
                Case TipoBusqueda.Compania
                    Texto = "Compania"
                Case TipoBusqueda.EsSupervisor
                    Texto = "EsSupervisor"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDBodega
                    Texto = "IDBodega"
                Case TipoBusquedaAlias.Bodega
                    Texto = "Bodega"
            End Select
        End If

        Return Texto
    End Function

    ''' <summary>
    ''' Fills the drop-down with the warehouses IDUsuario has in IDCompania, showing Nombre and
    ''' storing IDBodega as each item's value. It doesn't use Comando. The list is cleared only
    ''' after a successful query, so on failure the old items stay.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim dtrFila As DataRow
        Dim varDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dtsDatos As DataSet
        Dim dtbDatos As DataTable

        strSQL = "SELECT UBC.IDBodega, B.Nombre FROM UsuarioBodegaCompania AS UBC INNER JOIN Bodega AS B ON UBC.IDBodega = B.IDBodega"
        strSQL &= " WHERE UBC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL &= " AND UBC.IDCompania = " & IDCompania.ToString
        strSQL &= " ORDER BY UBC.IDBodega"

        dtsDatos = varDB.SeleccionaDB(strSQL, "UsuarioBodegaCompania")

        _Err = varDB.Err
        _ErrorStr = varDB.ErrorStr

        If _Err = False Then
            dtbDatos = dtsDatos.Tables(0)
            ComboBox.Items.Clear()
            If dtbDatos.Rows.Count > 0 Then
                For Each dtrFila In dtbDatos.Rows
                    ComboBox.Items.Add(dtrFila("Nombre"))
                    ' The item just added is the last one, so its Value is set through Count - 1.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = dtrFila("IDBodega")
                Next
            End If
        End If

        If Not dtsDatos Is Nothing Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
        If Not dtbDatos Is Nothing Then
            dtbDatos.Dispose()
            dtbDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Checks that a user is a supervisor for a warehouse and company and that the password
    ''' matches. The parameters shadow the fields with the same names, so the property setters are
    ''' what store the keys. Calling it replaces this instance's keys and loaded names.
    ''' </summary>
    Public Function _ValidaSupervisor(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _Password As String) As Boolean
        Dim objUsuario As New Usuario_Class
        Dim blnResultado As Boolean = False

        IDUsuario = _IDUsuario
        IDBodega = _IDBodega
        IDCompania = _IDCompania

        ' Loads the link row; a zero company matches any company for the pair, as in
        ' _SeleccionaLlave.
        _SeleccionaProceso()

        ' Err reflects what _SeleccionaProceso left in the error fields; if it is already set,
        ' that message is kept and False is returned.
        If Err = False Then
            ' The flag must be exactly "SI"; any other text, including lower case, counts as not a
            ' supervisor.
            If EsSupervisor = "SI" Then
                ' The framework returns an upper-case hexadecimal digest, and the comparison below
                ' is an exact string match, so the stored Password must be in that same form.
                _Password = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(_Password, "MD5")

                objUsuario.IDUsuario = _IDUsuario
                ' Loads the user record by ID on a separate Usuario_Class object; if that load
                ' fails, its error text is passed on.
                objUsuario.SeleccionaProceso()
                If objUsuario.Err = False Then
                    If objUsuario.Password = _Password Then
                        blnResultado = True
                    Else
                        _Err = True
                        _ErrorStr = "El password es incorrecto"
                    End If
                Else
                    _Err = True
                    _ErrorStr = objUsuario.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "El usuario " & IDUsuario & " no es supervisor en la bodega " & IDBodega.ToString
                _ErrorStr &= " para la compañia " & IDCompania.ToString
            End If
        End If

        ' True only when both checks pass; every failure also sets _Err and _ErrorStr.
        Return blnResultado
    End Function

    ''' <summary>
    ''' The public methods only forward to the private ones; the real inputs are the property values
    ''' set beforehand.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub EliminaXUsuarioBodega()
        _EliminaXUsuarioBodega()
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function
    Public Function Selecciona(ByVal Opcion As TipoConsulta) As DataSet
        Return _Selecciona(Opcion)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Passes the field names, comma-separated in enum order, to the inherited _ComboBusqueda
    ''' together with the control. That order matches the enums that ComboSeleccion uses to map an
    ''' index back.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDUsuario,Nombre,ApellidoPaterno,ApellidoMaterno,IDBodega,Bodega,IDCompania,Compania,EsSupervisor", ddlBusqueda)
        Else
            _ComboBusqueda("IDBodega,Bodega", ddlBusqueda)
        End If
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub
    ''' <summary>
    ''' Takes the keys as arguments instead of using the properties already set, and overwrites
    ''' those properties.
    ''' </summary>
    Public Function ValidaSupervisor(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _Password As String) As Boolean
        Return _ValidaSupervisor(_IDUsuario, _IDBodega, _IDCompania, _Password)
    End Function
End Class
