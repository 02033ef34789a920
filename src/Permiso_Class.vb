' Reads and writes rows of the Permiso table, where each permission is keyed by five IDs: process,
' system, module, submodule and role. The five ID properties are the key for inserts, deletes and
' key lookups. CampoBusca, ValorBusca, CampoOrdena and TipoOrdena shape the list and search
' queries. Each database method gets an object from TipoDB("strConnSQL"), builds SQL text by
' concatenation, and runs it either alone or on the shared Comando when one has been assigned. It
' then copies Err and ErrorStr back, so callers check _Err after every call. SeleccionaProceso
' fills the read-only name properties from a key lookup, so the five IDs must be set before it is
' called.
Imports System.Configuration
Imports System.Text.RegularExpressions

Public Class Permiso_Class : Inherits EntidadGenerica_Class

#Region "Atributos"
    ''' <summary>
    ''' Late-bound command object that is passed through to EjecutaDB and SeleccionaDB so that
    ''' statements run on the caller's command instead of on their own.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and is only ever set to True, by the Comando setter. No method here sets it
    ''' back, so once Comando is assigned every later call on this instance uses the command
    ''' overloads.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDProceso As Integer
    Private _IDSistema As Integer
    Private _IDModulo As Integer
    Private _IDSubModulo As Integer
    Private _IDRol As Integer
    Private _NombreProceso As String
    Private _NombreSistema As String
    Private _NombreModulo As String
    Private _NombreSubModulo As String
    Private _NombreRol As String
    ''' <summary>
    ''' Comma-separated list of process IDs, read only by the ProcesosActivosSubmodulo query, which
    ''' rebuilds it through _ListaNumeros before it reaches the SQL.
    ''' </summary>
    Private _LstProcesos As String
#End Region

#Region "Constructores"
#End Region

#Region "Propiedades"
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment, even of Nothing, switches the entity to transactional mode, because
            ' the flag is set here and not derived from whether Comando holds a value.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDProceso() As Integer
        Get
            IDProceso = _IDProceso
        End Get
        Set(ByVal Value As Integer)
            _IDProceso = Value
        End Set
    End Property

    Public Property IDSistema() As Integer
        Get
            IDSistema = _IDSistema
        End Get
        Set(ByVal Value As Integer)
            _IDSistema = Value
        End Set
    End Property

    Public Property IDModulo() As Integer
        Get
            IDModulo = _IDModulo
        End Get
        Set(ByVal Value As Integer)
            _IDModulo = Value
        End Set
    End Property

    Public Property IDSubModulo() As Integer
        Get
            IDSubModulo = _IDSubModulo
        End Get
        Set(ByVal Value As Integer)
            _IDSubModulo = Value
        End Set
    End Property

    Public Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property

    ''' <summary>
    ''' The Nombre* properties have no setters; they stay Nothing until _SeleccionaProceso copies
    ''' them from a successful key lookup.
    ''' </summary>
    Public ReadOnly Property NombreProceso() As String
        Get
            NombreProceso = _NombreProceso
        End Get
    End Property

    Public ReadOnly Property NombreSistema() As String
        Get
            NombreSistema = _NombreSistema
        End Get
    End Property

    Public ReadOnly Property NombreModulo() As String
        Get
            NombreModulo = _NombreModulo
        End Get
    End Property

    Public ReadOnly Property NombreSubModulo() As String
        Get
            NombreSubModulo = _NombreSubModulo
        End Get
    End Property

    Public ReadOnly Property NombreRol() As String
        Get
            NombreRol = _NombreRol
        End Get
    End Property

    Public Property LstProcesos() As String
        Get
            LstProcesos = _LstProcesos
        End Get
        Set(ByVal Value As String)
            _LstProcesos = Value
        End Set
    End Property

#End Region

#Region "Métodos Privados"
    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal: O'Brien becomes
    ''' O''Brien, which the search builders then wrap as 'O''Brien%'.
    ''' </summary>
    Private Function _ValorTexto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Parses with invariant culture and the Float style, which allows a sign, a decimal point and
    ''' an exponent but not thousands separators. For example, "12.5" gives 12.5, "1e3" gives 1000,
    ''' and "1,000" or "abc" give the literal NULL.
    ''' </summary>
    Private Function _ValorNumero(ByVal Valor As String) As String
        Dim Numero As Decimal
        If Decimal.TryParse(Valor, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Numero) Then Return Numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Return "NULL"
    End Function

    ''' <summary>
    ''' Guards the caller-supplied sort. CampoOrdena must be one or more identifiers, each
    ''' optionally prefixed by a table alias, separated by commas, and TipoOrdena must be ASC or
    ''' DESC in any case. For example, "Per.IDRol, P.Nombre" with "desc" passes, but "Nombre DESC"
    ''' as the field fails. An empty or unset value also fails, because VB treats an empty string as
    ''' equal to Nothing.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return False
        If Not Regex.IsMatch(CampoOrdena, "^\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?(\s*,\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?)*\s*$") Then Return False
        Return Regex.IsMatch(TipoOrdena, "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Strips surrounding parentheses, splits on commas, trims spaces and single quotes from each
    ''' element and keeps only those that parse as Long. For example, "(1, '2', x)" becomes "(1,2)".
    ''' When nothing survives, "(NULL)" is returned, so the IN clause still parses but matches no
    ''' rows.
    ''' </summary>
    Private Function _ListaNumeros(ByVal Lista As String) As String
        Dim Valores As New System.Collections.Generic.List(Of String)
        For Each Elemento As String In Lista.Trim().TrimStart("("c).TrimEnd(")"c).Split(","c)
            Dim Numero As Long
            If Long.TryParse(Elemento.Trim().Trim("'"c), Numero) Then
                Valores.Add(Numero.ToString(System.Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        If Valores.Count = 0 Then Return "(NULL)"
        Return "(" & String.Join(",", Valores.ToArray()) & ")"
    End Function

    ''' <summary>
    ''' Inserts one permission from the five ID properties. It returns True only when the database
    ''' object reports no error, and _ErrorStr holds the message otherwise.
    ''' </summary>
    Private Function _Agrega() As Boolean
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")

        Dim Sql As String = "INSERT INTO Permiso(IDProceso, IDSistema, IDModulo, IDSubModulo, IDRol)"

        Sql = Sql & " VALUES (" & IDProceso.ToString & "," & IDSistema.ToString & "," & IDModulo.ToString & "," & IDSubModulo.ToString & "," & IDRol.ToString & ")"

        If _EsTransaccion = True Then
            Call objDB.EjecutaDB(Sql, Comando)
        Else
            Call objDB.EjecutaDB(Sql)
        End If

        ' Error state is copied from the database object so callers can inspect _Err and _ErrorStr
        ' on this entity after the call.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return Not _Err
    End Function

    ''' <summary>
    ''' Deletes only the row whose five IDs all match the current properties. Leaving any ID at its
    ''' default of 0 targets a key with that 0 in it, not a wildcard.
    ''' </summary>
    Private Function _Elimina() As Boolean
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")

        Dim Sql As String = "DELETE FROM Permiso"
        Sql = Sql & " WHERE IDProceso = " & IDProceso.ToString
        Sql = Sql & " AND IDSistema = " & IDSistema.ToString
        Sql = Sql & " AND IDModulo = " & IDModulo.ToString
        Sql = Sql & " AND IDSubModulo = " & IDSubModulo.ToString
        Sql = Sql & " AND IDRol = " & IDRol.ToString

        If _EsTransaccion = True Then
            Call objDB.EjecutaDB(Sql, Comando)
        Else
            Call objDB.EjecutaDB(Sql)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return Not _Err
    End Function

    ''' <summary>
    ''' Lists every permission with the names of its process, system, module, submodule and role.
    ''' Because all joins are INNER, a Permiso row whose referenced record is absent from any joined
    ''' table does not appear.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")

        Dim SQL As String = "SELECT Per.IDProceso, P.Nombre AS NombreProceso, Per.IDSistema, S.Nombre AS NombreSistema, Per.IDModulo, M.Nombre AS NombreModulo, Per.IDSubModulo, "
        SQL &= " SM.Nombre AS NombreSubModulo, Per.IDRol, R.Nombre AS NombreRol"
        SQL &= " FROM Permiso AS Per INNER JOIN"
        SQL &= " Proceso AS P ON Per.IDProceso = P.IDProceso INNER JOIN"
        SQL &= " Sistema AS S ON Per.IDSistema = S.IDSistema INNER JOIN"
        ' Modules are matched on both system and module ID, and submodules on all three, so a
        ' module or submodule is identified by the pair or triple, not by its own ID alone.
        SQL &= " Modulo AS M ON Per.IDSistema = M.IDSistema AND Per.IDModulo = M.IDModulo INNER JOIN"
        SQL &= " SubModulo AS SM ON Per.IDSistema = SM.IDSistema AND Per.IDModulo = SM.IDModulo AND Per.IDSubModulo = SM.IDSubModulo INNER JOIN"
        SQL &= " Rol AS R ON Per.IDRol = R.IDRol"

        ' Falls back to ordering by the full five-part key whenever the caller's sort settings
        ' fail _OrdenValido, so an unusable sort never reaches the SQL.
        If Not _OrdenValido() Then
            SQL = SQL & " ORDER BY Per.IDProceso, Per.IDSistema,Per.IDModulo,Per.IDSubModulo,Per.IDRol"
        Else
            SQL = SQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim ds As DataSet
        If _EsTransaccion = True Then
            ds = objDB.SeleccionaDB(SQL, "Permiso", Comando)
        Else
            ds = objDB.SeleccionaDB(SQL, "Permiso")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Builds the query for the processes granted to role IDRol, returning module, submodule and
    ''' process IDs with their names.
    ''' </summary>
    Private Function _CreaCadenaPermisoParaRol() As String
        Dim strSQL As New System.Text.StringBuilder
        strSQL.Append(" SELECT Per.IDModulo, M.Nombre AS NombreModulo, Per.IDSubModulo, SM.Nombre AS NombreSubModulo, Per.IDProceso, P.Nombre AS NombreProceso")
        strSQL.Append(" FROM Permiso AS Per INNER JOIN")
        strSQL.Append(" Proceso AS P ON Per.IDProceso = P.IDProceso INNER JOIN")
        strSQL.Append(" Sistema AS S ON Per.IDSistema = S.IDSistema INNER JOIN")
        strSQL.Append(" Modulo AS M ON Per.IDSistema = M.IDSistema AND Per.IDModulo = M.IDModulo INNER JOIN")
        strSQL.Append(" SubModulo AS SM ON Per.IDSistema = SM.IDSistema AND Per.IDModulo = SM.IDModulo AND Per.IDSubModulo = SM.IDSubModulo INNER JOIN")
        strSQL.Append(" Rol AS R ON Per.IDRol = R.IDRol")
        ' The system is fixed at 1 here, and the IDSistema property is ignored by this query.
        strSQL.Append(" WHERE Per.IDSistema = 1")
        strSQL.Append(" AND Per.IDRol = ")
        strSQL.Append(IDRol.ToString)

        If Not _OrdenValido() Then
            strSQL.Append(" ORDER BY Per.IDProceso,Per.IDSistema,Per.IDModulo,Per.IDSubmodulo,Per.IDRol")
        Else
            strSQL.Append(" ORDER BY ")
            strSQL.Append(CampoOrdena)
            strSQL.Append(" ")
            strSQL.Append(TipoOrdena)
        End If

        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Builds the query for the process and submodule combinations of system 1 that role IDRol has
    ''' not been granted yet, by excluding the role's Permiso keys with NOT IN. The SQL dialect is
    ''' chosen from the strDB application setting.
    ''' </summary>
    Private Function _CreaCadenaNoPermisoRol() As String
        ' The strDB key must exist in AppSettings, because GetValue(0) is called directly on the
        ' result of GetValues. A value other than SQL, ORA or DB2 adds no exclusion, so every
        ' combination of system 1 is returned.
        Dim strDB As String : strDB = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
        Dim strSQL As New System.Text.StringBuilder
        strSQL.Append(" SELECT  PSM.IDModulo, M.Nombre AS NombreModulo, PSM.IDSubModulo, SM.Nombre AS NombreSubModulo, PSM.IDProceso, P.Nombre AS NombreProceso")
        strSQL.Append(" FROM ProcesoSubModulo AS PSM INNER JOIN")
        strSQL.Append(" Proceso AS P ON PSM.IDProceso = P.IDProceso INNER JOIN")
        strSQL.Append(" Modulo AS M ON PSM.IDSistema = M.IDSistema AND PSM.IDModulo = M.IDModulo INNER JOIN")
        strSQL.Append(" SubModulo AS SM ON PSM.IDSistema = SM.IDSistema AND PSM.IDModulo = SM.IDModulo AND PSM.IDSubModulo = SM.IDSubModulo")
        strSQL.Append(" WHERE PSM.IDSistema = 1")

        Select Case strDB
            Case "SQL"
                ' STR pads each number to ten characters, so the concatenated keys stay aligned.
                ' For example, process 1 with system 12 and process 11 with system 2 yield
                ' different strings instead of both reading 112.
                strSQL.Append(" AND (STR(PSM.IDProceso)+STR(PSM.IDSistema)+STR(PSM.IDModulo)+STR(PSM.IDSubModulo))")
                strSQL.Append(" NOT IN (SELECT STR(IDProceso)+STR(IDSistema)+STR(IDModulo)+STR(IDSubModulo)")
                strSQL.Append(" FROM Permiso")
                strSQL.Append(" WHERE IDRol = " + IDRol.ToString + ")")
            Case "ORA"
                ' Compares the four IDs as a row value, so no string conversion is needed in this
                ' branch.
                strSQL.Append(" AND (PSM.IDProceso,PSM.IDSistema,PSM.IDModulo,PSM.IDSubModulo)")
                strSQL.Append(" NOT IN (SELECT IDProceso,IDSistema,IDModulo,IDSubModulo")
                strSQL.Append(" FROM Permiso")
                strSQL.Append(" WHERE IDRol = " + IDRol.ToString + ")")
            Case "DB2"
                strSQL.Append(" AND (CHAR(PSM.IDProceso) CONCAT CHAR(PSM.IDSistema) CONCAT CHAR(PSM.IDModulo) CONCAT CHAR(PSM.IDSubModulo))")
                strSQL.Append(" NOT IN (SELECT CHAR(IDProceso)CONCAT CHAR(IDSistema)CONCAT CHAR(IDModulo) CONCAT CHAR(IDSubModulo)")
                strSQL.Append(" FROM Permiso")
                strSQL.Append(" WHERE IDRol = " + IDRol.ToString + ")")
        End Select

        ' The default order here has no IDRol, because ProcesoSubModulo rows carry no role.
        If Not _OrdenValido() Then
            strSQL.Append(" ORDER BY PSM.IDProceso,PSM.IDSistema,PSM.IDModulo,PSM.IDSubmodulo")
        Else
            strSQL.Append(" ORDER BY ")
            strSQL.Append(CampoOrdena)
            strSQL.Append(" ")
            strSQL.Append(TipoOrdena)
        End If
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Returns only the IDProceso values that role IDRol holds in the given system, module and
    ''' submodule, limited to ProcesoSubModulo rows whose IDEstadoSeguridad is 1.
    ''' </summary>
    Private Function _CreaCadenaProcesosActivosSubmodulo() As String
        Dim strSQL As New System.Text.StringBuilder
        strSQL.Append(" SELECT Per.IDProceso")
        strSQL.Append(" FROM Permiso AS Per INNER JOIN")
        strSQL.Append(" ProcesoSubModulo AS PSM ON Per.IDProceso = PSM.IDProceso AND Per.IDSistema = PSM.IDSistema AND Per.IDModulo = PSM.IDModulo AND ")
        strSQL.Append(" Per.IDSubModulo = PSM.IDSubModulo")
        strSQL.Append(" WHERE PSM.IDEstadoSeguridad = 1")
        strSQL.Append(" AND Per.IDSistema = ")
        strSQL.Append(IDSistema.ToString)
        strSQL.Append(" AND Per.IDModulo = ")
        strSQL.Append(IDModulo.ToString)
        strSQL.Append(" AND Per.IDSubModulo = ")
        strSQL.Append(IDSubModulo.ToString)
        ' An empty LstProcesos compares equal to Nothing, so both skip the filter and return every
        ' matching process. A list such as "3, 7" adds IN (3,7).
        If LstProcesos <> Nothing Then
            strSQL.Append(" AND Per.IDProceso IN ")
            strSQL.Append(_ListaNumeros(LstProcesos))
        End If
        strSQL.Append(" AND Per.IDRol = ")
        strSQL.Append(IDRol.ToString)
        ' No ORDER BY is added for this query, so CampoOrdena and TipoOrdena have no effect on it.
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Selects which query text _CreaCadenaConsulta builds for the Selecciona and SeleccionaBusca
    ''' overloads.
    ''' </summary>
    Public Enum TipoConsulta
        PermisoParaRol
        NoPermisoRol
        ProcesosActivosSubmodulo
    End Enum

    ''' <summary>
    ''' Dispatches to the builder for the chosen option. A value outside the enum appends nothing
    ''' and returns an empty string.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As New System.Text.StringBuilder
        Select Case OpcionConsulta
            Case TipoConsulta.PermisoParaRol
                strSQL.Append(_CreaCadenaPermisoParaRol)
            Case TipoConsulta.NoPermisoRol
                strSQL.Append(_CreaCadenaNoPermisoRol)
            Case TipoConsulta.ProcesosActivosSubmodulo
                strSQL.Append(_CreaCadenaProcesosActivosSubmodulo)
        End Select
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta, using the same transactional choice and error
    ''' copying as the other selects, and returns the DataSet into table "Permiso".
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim objDB As Object
        Dim dsDatos As DataSet
        Dim SQL As New System.Text.StringBuilder
        objDB = TipoDB("strConnSQL")
        SQL.Append(_CreaCadenaConsulta(OpcionConsulta))
        If _EsTransaccion = True Then
            dsDatos = objDB.SeleccionaDB(SQL.ToString, "Permiso", Comando)
        Else
            dsDatos = objDB.SeleccionaDB(SQL.ToString, "Permiso")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        ' The local references are dropped only after the error state has been copied from objDB.
        objDB = Nothing
        SQL = Nothing

        Return dsDatos
    End Function

    ''' <summary>
    ''' Looks up one permission by its full five-part key, with names from the same INNER joins as
    ''' _Selecciona. A missing joined record therefore also yields zero rows.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")

        Dim Sql As String = "SELECT  Per.IDProceso, P.Nombre AS NombreProceso, Per.IDSistema, S.Nombre AS NombreSistema, Per.IDModulo, M.Nombre AS NombreModulo, Per.IDSubModulo, "
        Sql &= " SM.Nombre AS NombreSubModulo, Per.IDRol, R.Nombre AS NombreRol"
        Sql &= " FROM Permiso AS Per INNER JOIN"
        Sql &= " Proceso AS P ON Per.IDProceso = P.IDProceso INNER JOIN"
        Sql &= " Sistema AS S ON Per.IDSistema = S.IDSistema INNER JOIN"
        Sql &= " Modulo AS M ON Per.IDSistema = M.IDSistema AND Per.IDModulo = M.IDModulo INNER JOIN"
        Sql &= " SubModulo AS SM ON Per.IDSistema = SM.IDSistema AND Per.IDModulo = SM.IDModulo AND Per.IDSubModulo = SM.IDSubModulo INNER JOIN"
        Sql &= " Rol AS R ON Per.IDRol = R.IDRol"

        ' All five IDs take part in the WHERE clause, so at most the single row with that key is
        ' returned.
        Sql = Sql & " WHERE Per.IDProceso = " & IDProceso.ToString
        Sql = Sql & " AND Per.IDSistema = " & IDSistema.ToString
        Sql = Sql & " AND Per.IDModulo = " & IDModulo.ToString
        Sql = Sql & " AND Per.IDSubModulo = " & IDSubModulo.ToString
        Sql = Sql & " AND Per.IDRol = " & IDRol.ToString

        Dim ds As DataSet
        If _EsTransaccion = True Then
            ds = objDB.SeleccionaDB(Sql, "Permiso", Comando)
        Else
            ds = objDB.SeleccionaDB(Sql, "Permiso")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' General search over all permissions. CampoBusca picks one column, and ValorBusca is matched
    ''' exactly for IDs or as a name prefix.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")

        Dim Sql As String = "SELECT Per.IDProceso, P.Nombre AS NombreProceso, Per.IDSistema, S.Nombre AS NombreSistema, Per.IDModulo, M.Nombre AS NombreModulo, Per.IDSubModulo, "
        Sql &= " SM.Nombre AS NombreSubModulo, Per.IDRol, R.Nombre AS NombreRol"
        Sql &= " FROM Permiso AS Per INNER JOIN"
        Sql &= " Proceso AS P ON Per.IDProceso = P.IDProceso INNER JOIN"
        Sql &= " Sistema AS S ON Per.IDSistema = S.IDSistema INNER JOIN"
        Sql &= " Modulo AS M ON Per.IDSistema = M.IDSistema AND Per.IDModulo = M.IDModulo INNER JOIN"
        Sql &= " SubModulo AS SM ON Per.IDSistema = SM.IDSistema AND Per.IDModulo = SM.IDModulo AND Per.IDSubModulo = SM.IDSubModulo INNER JOIN"
        Sql &= " Rol AS R ON Per.IDRol = R.IDRol"
        ' The always-true condition lets each optional filter start with AND whether or not one is
        ' added.
        Sql &= " WHERE 1 = 1"

        ' Numeric searches go through _ValorNumero, so a non-numeric value such as "abc" produces
        ' "= NULL", which is never true and returns an empty set. A CampoBusca not listed adds no
        ' filter and returns all rows.
        Select Case CampoBusca
            Case "IDProceso"
                Sql = Sql & " AND Per.IDProceso = " & _ValorNumero(ValorBusca)
            Case "Proceso"
                ' Name searches are prefix matches: ValorBusca "Ven" adds LIKE 'Ven%'.
                Sql = Sql & " AND P.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
            Case "IDSistema"
                Sql = Sql & " AND Per.IDSistema = " & _ValorNumero(ValorBusca)
            Case "Sistema"
                Sql = Sql & " AND S.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
            Case "IDModulo"
                Sql = Sql & " AND Per.IDModulo = " & _ValorNumero(ValorBusca)
            Case "Modulo"
                Sql = Sql & " AND M.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
            Case "IDSubmodulo"
                Sql = Sql & " AND Per.IDSubModulo = " & _ValorNumero(ValorBusca)
            Case "Submodulo"
                Sql = Sql & " AND SM.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
            Case "IDRol"
                Sql = Sql & " AND Per.IDRol = " & _ValorNumero(ValorBusca)
            Case "Rol"
                Sql = Sql & " AND R.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
        End Select

        If Not _OrdenValido() Then
            Sql &= " ORDER BY Per.IDProceso, Per.IDSistema,Per.IDModulo,Per.IDSubModulo,Per.IDRol"
        Else
            Sql = Sql & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim ds As DataSet
        If _EsTransaccion = True Then
            ds = objDB.SeleccionaDB(Sql, "Permiso", Comando)
        Else
            ds = objDB.SeleccionaDB(Sql, "Permiso")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Search version of the role queries. It reuses the PermisoParaRol and NoPermisoRol SQL and
    ''' adds the CampoBusca filter. Only those two options build text; any other value falls through
    ''' and the function returns Nothing.
    ''' </summary>
    Private Function _CreaCadenaConsultaBusca(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strDB As String : strDB = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        Select Case OpcionConsulta
            Case TipoConsulta.PermisoParaRol
                Dim strSQL As String
                strSQL = " SELECT Per.IDModulo, M.Nombre AS NombreModulo, Per.IDSubModulo, SM.Nombre AS NombreSubModulo, Per.IDProceso, P.Nombre AS NombreProceso"
                strSQL &= " FROM Permiso AS Per INNER JOIN"
                strSQL &= " Proceso AS P ON Per.IDProceso = P.IDProceso INNER JOIN"
                strSQL &= " Sistema AS S ON Per.IDSistema = S.IDSistema INNER JOIN"
                strSQL &= " Modulo AS M ON Per.IDSistema = M.IDSistema AND Per.IDModulo = M.IDModulo INNER JOIN"
                strSQL &= " SubModulo AS SM ON Per.IDSistema = SM.IDSistema AND Per.IDModulo = SM.IDModulo AND Per.IDSubModulo = SM.IDSubModulo INNER JOIN"
                strSQL &= " Rol AS R ON Per.IDRol = R.IDRol"
                strSQL &= " WHERE Per.IDSistema = 1"
                strSQL = strSQL & " AND Per.IDRol = " & IDRol.ToString

                ' Only process, module and submodule fields are searchable here, because the
                ' system is fixed at 1 and the role comes from IDRol.
                Select Case CampoBusca
                    Case "IDProceso"
                        strSQL = strSQL & " AND Per.IDProceso = " & _ValorNumero(ValorBusca)
                    Case "Proceso"
                        strSQL = strSQL & " AND P.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
                    Case "IDModulo"
                        strSQL = strSQL & " AND Per.IDModulo = " & _ValorNumero(ValorBusca)
                    Case "Modulo"
                        strSQL = strSQL & " AND M.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
                    Case "IDSubmodulo"
                        strSQL = strSQL & " AND Per.IDSubModulo = " & _ValorNumero(ValorBusca)
                    Case "Submodulo"
                        strSQL = strSQL & " AND SM.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
                End Select

                If Not _OrdenValido() Then
                    strSQL = strSQL & " ORDER BY Per.IDProceso,Per.IDSistema,Per.IDModulo,Per.IDSubmodulo,Per.IDRol"
                Else
                    strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If

                Return strSQL
            Case TipoConsulta.NoPermisoRol
                Dim strSQL As String
                strSQL = " SELECT PSM.IDModulo, M.Nombre AS NombreModulo, PSM.IDSubModulo, SM.Nombre AS NombreSubModulo, PSM.IDProceso, P.Nombre AS NombreProceso"
                strSQL &= " FROM ProcesoSubModulo AS PSM INNER JOIN"
                strSQL &= " Proceso AS P ON PSM.IDProceso = P.IDProceso INNER JOIN"
                strSQL &= " Modulo AS M ON PSM.IDSistema = M.IDSistema AND PSM.IDModulo = M.IDModulo INNER JOIN"
                strSQL &= " SubModulo AS SM ON PSM.IDSistema = SM.IDSistema AND PSM.IDModulo = SM.IDModulo AND PSM.IDSubModulo = SM.IDSubModulo"
                strSQL &= " WHERE PSM.IDSistema = 1"

                ' Same per-dialect exclusion of the role's existing Permiso keys as in
                ' _CreaCadenaNoPermisoRol, again driven by the strDB setting.
                Select Case strDB
                    Case "SQL"
                        strSQL &= " AND (STR(PSM.IDProceso)+STR(PSM.IDSistema)+STR(PSM.IDModulo)+STR(PSM.IDSubModulo))"
                        strSQL &= " NOT IN (SELECT STR(IDProceso)+STR(IDSistema)+STR(IDModulo)+STR(IDSubModulo)"
                        strSQL &= " FROM Permiso"
                        strSQL &= " WHERE IDRol = " + IDRol.ToString + ")"
                    Case "ORA"
                        strSQL &= " AND (PSM.IDProceso,PSM.IDSistema,PSM.IDModulo,PSM.IDSubModulo)"
                        strSQL &= " NOT IN (SELECT IDProceso,IDSistema,IDModulo,IDSubModulo"
                        strSQL &= " FROM Permiso"
                        strSQL &= " WHERE IDRol = " + IDRol.ToString + ")"
                    Case "DB2"
                        strSQL &= " AND (CHAR(PSM.IDProceso) CONCAT CHAR(PSM.IDSistema) CONCAT CHAR(PSM.IDModulo) CONCAT CHAR(PSM.IDSubModulo))"
                        strSQL &= " NOT IN (SELECT CHAR(IDProceso)CONCAT CHAR(IDSistema)CONCAT CHAR(IDModulo) CONCAT CHAR(IDSubModulo)"
                        strSQL &= " FROM Permiso"
                        strSQL &= " WHERE IDRol = " + IDRol.ToString + ")"
                End Select


                ' The search filter is appended after the NOT IN clause, so it narrows only the
                ' combinations that the role does not hold yet.
                Select Case CampoBusca
                    Case "IDProceso"
                        strSQL = strSQL & " AND PSM.IDProceso = " & _ValorNumero(ValorBusca)
                    Case "Proceso"
                        strSQL = strSQL & " AND P.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
                    Case "IDModulo"
                        strSQL = strSQL & " AND PSM.IDModulo = " & _ValorNumero(ValorBusca)
                    Case "Modulo"
                        strSQL = strSQL & " AND M.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
                    Case "IDSubmodulo"
                        strSQL = strSQL & " AND PSM.IDSubModulo = " & _ValorNumero(ValorBusca)
                    Case "Submodulo"
                        strSQL = strSQL & " AND SM.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
                End Select

                If Not _OrdenValido() Then
                    strSQL = strSQL & " ORDER BY PSM.IDProceso,PSM.IDSistema,PSM.IDModulo,PSM.IDSubmodulo"
                Else
                    strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If
                Return strSQL
        End Select

    End Function

    ''' <summary>
    ''' Executes the search text from _CreaCadenaConsultaBusca. Sorting is whatever that builder
    ''' already placed in the text.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim objDB As Object
        Dim dsDatos As DataSet
        objDB = TipoDB("strConnSQL")

        Dim SQL As String = _CreaCadenaConsultaBusca(OpcionConsulta)

        If _EsTransaccion = True Then
            dsDatos = objDB.SeleccionaDB(SQL, "Permiso", Comando)
        Else
            dsDatos = objDB.SeleccionaDB(SQL, "Permiso")
        End If

        If Not _OrdenValido() Then
            SQL = SQL & " ORDER BY Per.IDProceso,Per.IDSistema,Per.IDModulo,Per.IDSubmodulo,Per.IDRol"
        Else
            SQL = SQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dsDatos
    End Function

    ''' <summary>
    ''' Numeric codes for the six searchable fields, which _ComboSeleccion maps to the exact
    ''' CampoBusca strings that the role search builders test for.
    ''' </summary>
    Private Enum TipoBusqueda
        IDProceso
        Proceso
        IDModulo
        Modulo
        IDSubmodulo
        Submodulo
    End Enum

    ''' <summary>
    ''' Fills this entity from its current five-ID key. On a hit, the IDs are reassigned from the
    ''' row and the five names are copied into the read-only properties. With no row, _Err and a
    ''' message are set instead. If the query itself fails, the existing error is left as it is.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsDatos As DataSet : Dim dtDatos As DataTable

        dsDatos = _SeleccionaLlave()
        If _Err = False Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                IDProceso = dtDatos.Rows(0).Item("IDProceso")
                _NombreProceso = dtDatos.Rows(0).Item("NombreProceso")
                IDSistema = dtDatos.Rows(0).Item("IDSistema")
                _NombreSistema = dtDatos.Rows(0).Item("NombreSistema")
                IDModulo = dtDatos.Rows(0).Item("IDModulo")
                _NombreModulo = dtDatos.Rows(0).Item("NombreModulo")
                IDSubModulo = dtDatos.Rows(0).Item("IDSubModulo")
                _NombreSubModulo = dtDatos.Rows(0).Item("NombreSubModulo")
                IDRol = dtDatos.Rows(0).Item("IDRol")
                _NombreRol = dtDatos.Rows(0).Item("NombreRol")
            Else
                ' An empty result is reported as an error, so callers can tell "not found" apart
                ' from success by _Err alone.
                _Err = True
                _ErrorStr = "Falta información en la entidad ProcesoSubModulo para el IDProceso " + _
                    IDProceso.ToString + " y para el IDSistema " + _
                    IDSistema.ToString + " y para el IDModulo " + _
                    IDModulo.ToString + " y para el IDSubModulo " + _
                    IDSubModulo.ToString + " y para el IDRol " + _
                    IDRol.ToString
            End If
        End If

        ' dtDatos is only assigned when the query succeeded, which is why both objects are checked
        ' for Nothing before Dispose.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps a selection index to a CampoBusca string. For example, 3 gives "Modulo" and 4 gives
    ''' "IDSubmodulo". An index outside 0 to 5 matches no case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDProceso
                _ComboSeleccion = "IDProceso"
            Case TipoBusqueda.Proceso
                _ComboSeleccion = "Proceso"
            Case TipoBusqueda.IDModulo
                _ComboSeleccion = "IDModulo"
            Case TipoBusqueda.Modulo
                _ComboSeleccion = "Modulo"
            Case TipoBusqueda.IDSubmodulo
                _ComboSeleccion = "IDSubmodulo"
            Case TipoBusqueda.Submodulo
                _ComboSeleccion = "Submodulo"
        End Select
    End Function
#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' The public members below only forward to the private implementations, so behaviour and error
    ''' reporting live in the private methods above.
    ''' </summary>
    Public Function Agrega() As Boolean
        Return _Agrega()
    End Function

    Public Function Elimina() As Boolean
        Return _Elimina()
    End Function

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _SeleccionaBusca(OpcionConsulta)
    End Function

    Public Sub SeleccionaProceso()
        Call _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes the six field names in the same order as TipoBusqueda, so position N in this list
    ''' corresponds to what ComboSeleccion(N) returns.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Call _ComboBusqueda("IDProceso, Proceso, IDModulo, Modulo, IDSubmodulo, Submodulo", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' Converts a selected index back to the field name to store in CampoBusca before calling
    ''' SeleccionaBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region


End Class
