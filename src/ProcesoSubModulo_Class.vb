' Maps one row of the ProcesoSubModulo table onto properties and builds the SQL text to insert,
' delete, update and read it. The row links a process to a system, module and submodule and gives
' it a security state. Each operation gets a connection object from TipoDB("strConnSQL") and runs
' the statement through EjecutaDB or SeleccionaDB. It then copies the object's Err and ErrorStr
' into _Err and _ErrorStr, so callers check those after every call. Reads join Proceso, Sistema,
' Modulo, SubModulo and EstadoSeguridad to add a name for each ID, and the ID properties must be
' set before the calls that filter on them. Sorted reads depend on CampoOrdena and TipoOrdena
' passing _OrdenValido, and searches depend on CampoBusca strings matching those that
' ComboSeleccion produces.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Public Class ProcesoSubModulo_Class
    Inherits EntidadGenerica_Class
#Region "Propiedades"
    ''' <summary>
    ''' IDProceso, IDSistema, IDModulo and IDSubModulo together select the row in every WHERE used
    ''' by delete, update and the key read. IDEstadoSeguridad is the only value that update writes.
    ''' </summary>
    Private _IDProceso As Integer
    Private _IDSistema As Integer
    Private _IDModulo As Integer
    Private _IDSubModulo As Integer
    Private _IDEstadoSeguridad As Integer
    ''' <summary>
    ''' The name fields have no setters and are filled only by _SeleccionaProceso from the joined
    ''' read, so they stay Nothing until that load finds a row.
    ''' </summary>
    Private _NombreProceso As String
    Private _NombreSistema As String
    Private _NombreModulo As String
    Private _NombreSubModulo As String
    Private _NombreEstadoSeguridad As String
    Public Property IDProceso() As Integer
        Get
            Return _IDProceso
        End Get
        Set(ByVal Valor As Integer)
            _IDProceso = Valor
        End Set
    End Property
    Public Property IDSistema() As Integer
        Get
            Return _IDSistema
        End Get
        Set(ByVal Valor As Integer)
            _IDSistema = Valor
        End Set
    End Property
    Public Property IDModulo() As Integer
        Get
            Return _IDModulo
        End Get
        Set(ByVal Valor As Integer)
            _IDModulo = Valor
        End Set
    End Property
    Public Property IDSubModulo() As Integer
        Get
            Return _IDSubModulo
        End Get
        Set(ByVal Valor As Integer)
            _IDSubModulo = Valor
        End Set
    End Property
    Public Property IDEstadoSeguridad() As Integer
        Get
            Return _IDEstadoSeguridad
        End Get
        Set(ByVal Valor As Integer)
            _IDEstadoSeguridad = Valor
        End Set
    End Property
    Public ReadOnly Property NombreProceso() As String
        Get
            Return _NombreProceso
        End Get
    End Property
    Public ReadOnly Property NombreSistema() As String
        Get
            Return _NombreSistema
        End Get
    End Property
    Public ReadOnly Property NombreModulo() As String
        Get
            Return _NombreModulo
        End Get
    End Property
    Public ReadOnly Property NombreSubModulo() As String
        Get
            Return _NombreSubModulo
        End Get
    End Property
    Public ReadOnly Property NombreEstadoSeguridad() As String
        Get
            Return _NombreEstadoSeguridad
        End Get
    End Property
#End Region
#Region "Procedimientos"
#Region "Operaciones CRUD"
    ''' <summary>
    ''' Writes all five IDs as integer literals without quotes, so IDs 3, 1, 2, 5 and 1 give "VALUES
    ''' (3,1,2,5,1)". Callers learn the outcome from _Err and _ErrorStr, not from the returned
    ''' value.
    ''' </summary>
    Private Function _Agrega() As Boolean
        Dim Consulta As String
        ' TipoDB returns Object, and with Option Strict Off the calls to EjecutaDB, Err and
        ' ErrorStr bind at run time. A misspelled member therefore fails only when the line
        ' executes, not when it compiles.
        Dim Conn As Object = TipoDB("strConnSQL")
        Consulta = "INSERT INTO ProcesoSubModulo(IDProceso, IDSistema, IDModulo, IDSubModulo, IDEstadoSeguridad)"
        Consulta += " VALUES (" & _
           IDProceso.ToString & "," & _
           IDSistema.ToString & "," & _
           IDModulo.ToString & "," & _
           IDSubModulo.ToString & "," & _
           IDEstadoSeguridad.ToString & ")"
        Conn.EjecutaDB(Consulta)
        ' Each operation overwrites _Err and _ErrorStr with the connection's state, so an earlier
        ' error is lost once the next call runs.
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr
    End Function
    ''' <summary>
    ''' Matches on the four key IDs only. Any IDs still at their default 0 match only rows that hold
    ''' 0 in that column.
    ''' </summary>
    Private Function _Elimina() As Boolean
        Dim Consulta As String
        Dim Conn As Object = TipoDB("strConnSQL")
        Consulta = "DELETE FROM ProcesoSubModulo"
        Consulta += " WHERE IDProceso = " & IDProceso.ToString
        Consulta += " AND IDSistema = " & IDSistema.ToString
        Consulta += " AND IDModulo = " & IDModulo.ToString
        Consulta += " AND IDSubModulo = " & IDSubModulo.ToString
        Conn.EjecutaDB(Consulta)
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr
    End Function
    ''' <summary>
    ''' Only the security state changes here. The four IDs locate the row, so this method cannot
    ''' move a row to a different process, system, module or submodule.
    ''' </summary>
    Private Function _Modifica() As Boolean
        Dim Consulta As String
        Dim Conn As Object = TipoDB("strConnSQL")
        Consulta = "UPDATE ProcesoSubModulo"
        Consulta += " SET IDEstadoSeguridad = " & IDEstadoSeguridad.ToString
        Consulta += " WHERE IDProceso = " & IDProceso.ToString
        Consulta += " AND IDSistema = " & IDSistema.ToString
        Consulta += " AND IDModulo = " & IDModulo.ToString
        Consulta += " AND IDSubModulo = " & IDSubModulo.ToString
        Conn.EjecutaDB(Consulta)
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr
    End Function
    ''' <summary>
    ''' CampoOrdena and TipoOrdena are pasted straight into ORDER BY, so they are checked first. The
    ''' field must be one identifier or a comma-separated list of them, each optionally bracketed
    ''' and optionally qualified once, as in "PSM.IDProceso" or "PSM.IDSistema, [P].[Nombre]". The
    ''' direction must be empty, ASC or DESC in any case.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' Concatenating with "" turns Nothing into an empty string before Trim. An unset
        ' CampoOrdena reaches the pattern as "", which fails because at least one identifier is
        ' required. An unset TipoOrdena passes as an empty direction.
        Dim Campo As String = Trim("" & CampoOrdena)
        Dim Tipo As String = Trim("" & TipoOrdena)
        ' A column name starts with a letter or underscore and continues with letters, digits or
        ' underscores. It may have a bracket on either side and may be followed by one dotted part
        ' of the same form.
        Dim Columna As String = "\[?[A-Za-z_][A-Za-z0-9_]*\]?(\.\[?[A-Za-z_][A-Za-z0-9_]*\]?)?"
        ' \z anchors at the true end of the text, whereas $ would also accept a trailing newline,
        ' which Trim does not remove. For example, "IDProceso DESC" in CampoOrdena fails because a
        ' space is not allowed there; the direction belongs in TipoOrdena.
        Return Regex.IsMatch(Campo, "^" & Columna & "(\s*,\s*" & Columna & ")*\z") _
            AndAlso Regex.IsMatch(Tipo, "^(?i:ASC|DESC)?\z")
    End Function
    ''' <summary>
    ''' Returns all linked rows in the requested order. When the order check fails it returns
    ''' Nothing with _Err set, so callers must test for Nothing before reading Tables.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Orden no válido para la entidad ProcesoSubModulo"
            Return Nothing
        End If
        Dim Consulta As String
        Dim Conn As Object = TipoDB("strConnSQL")
        ' The INNER JOINs drop any ProcesoSubModulo row whose process, system, module, submodule
        ' or security state has no matching row. Modulo is joined on system plus module, and
        ' SubModulo on all three parts of its key.
        Consulta = "SELECT  PSM.IDProceso, P.Nombre AS NombreProceso, PSM.IDSistema, S.Nombre AS NombreSistema, PSM.IDModulo, M.Nombre AS NombreModulo, PSM.IDSubModulo, "
        Consulta += " SM.Nombre AS NombreSubModulo, PSM.IDEstadoSeguridad, ES.Nombre AS NombreEstadoSeguridad"
        Consulta += " FROM ProcesoSubModulo AS PSM INNER JOIN"
        Consulta += " Proceso AS P ON PSM.IDProceso = P.IDProceso INNER JOIN"
        Consulta += " Sistema AS S ON PSM.IDSistema = S.IDSistema INNER JOIN"
        Consulta += " Modulo AS M ON PSM.IDSistema = M.IDSistema AND PSM.IDModulo = M.IDModulo INNER JOIN"
        Consulta += " SubModulo AS SM ON PSM.IDSistema = SM.IDSistema AND PSM.IDModulo = SM.IDModulo AND PSM.IDSubModulo = SM.IDSubModulo INNER JOIN"
        Consulta += " EstadoSeguridad AS ES ON PSM.IDEstadoSeguridad = ES.IDEstadoSeguridad"
        ' CampoOrdena is placed as given after ORDER BY. The table aliases PSM, P, S, M, SM and ES
        ' can appear there, as can output aliases such as NombreProceso.
        Consulta += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Dim ds As DataSet = Conn.SeleccionaDB(Consulta, "ProcesoSubModulo")
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr
        Return ds
    End Function
    ''' <summary>
    ''' There is no ORDER BY here, so no order check is made. The four key IDs filter the rows, and
    ''' _SeleccionaProceso builds on this read.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Consulta As String
        Dim Conn As Object = TipoDB("strConnSQL")
        Consulta = "SELECT PSM.IDProceso, P.Nombre AS NombreProceso, PSM.IDSistema, S.Nombre AS NombreSistema, PSM.IDModulo, M.Nombre AS NombreModulo, PSM.IDSubModulo, "
        Consulta += " SM.Nombre AS NombreSubModulo, PSM.IDEstadoSeguridad, ES.Nombre AS NombreEstadoSeguridad"
        Consulta += " FROM ProcesoSubModulo AS PSM INNER JOIN"
        Consulta += " Proceso AS P ON PSM.IDProceso = P.IDProceso INNER JOIN"
        Consulta += " Sistema AS S ON PSM.IDSistema = S.IDSistema INNER JOIN"
        Consulta += " Modulo AS M ON PSM.IDSistema = M.IDSistema AND PSM.IDModulo = M.IDModulo INNER JOIN"
        Consulta += " SubModulo AS SM ON PSM.IDSistema = SM.IDSistema AND PSM.IDModulo = SM.IDModulo AND PSM.IDSubModulo = SM.IDSubModulo INNER JOIN"
        Consulta += " EstadoSeguridad AS ES ON PSM.IDEstadoSeguridad = ES.IDEstadoSeguridad"
        Consulta += " WHERE PSM.IDProceso = " & IDProceso.ToString
        Consulta += " AND PSM.IDSistema = " & IDSistema.ToString
        Consulta += " AND PSM.IDModulo = " & IDModulo.ToString
        Consulta += " AND PSM.IDSubModulo = " & IDSubModulo.ToString
        Dim ds As DataSet = Conn.SeleccionaDB(Consulta, "ProcesoSubModulo")
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr
        Return ds
    End Function
    ''' <summary>
    ''' "WHERE 1 = 1" lets every optional filter begin with AND. A CampoBusca that matches no Case,
    ''' including a different letter case, adds no filter, so every row is returned.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Orden no válido para la entidad ProcesoSubModulo"
            Return Nothing
        End If
        Dim Consulta As String
        Dim Conn As Object = TipoDB("strConnSQL")
        Consulta = "SELECT  PSM.IDProceso, P.Nombre AS NombreProceso, PSM.IDSistema, S.Nombre AS NombreSistema, PSM.IDModulo, M.Nombre AS NombreModulo, PSM.IDSubModulo, "
        Consulta += " SM.Nombre AS NombreSubModulo, PSM.IDEstadoSeguridad, ES.Nombre AS NombreEstadoSeguridad"
        Consulta += " FROM ProcesoSubModulo AS PSM INNER JOIN"
        Consulta += " Proceso AS P ON PSM.IDProceso = P.IDProceso INNER JOIN"
        Consulta += " Sistema AS S ON PSM.IDSistema = S.IDSistema INNER JOIN"
        Consulta += " Modulo AS M ON PSM.IDSistema = M.IDSistema AND PSM.IDModulo = M.IDModulo INNER JOIN"
        Consulta += " SubModulo AS SM ON PSM.IDSistema = SM.IDSistema AND PSM.IDModulo = SM.IDModulo AND PSM.IDSubModulo = SM.IDSubModulo INNER JOIN"
        Consulta += " EstadoSeguridad AS ES ON PSM.IDEstadoSeguridad = ES.IDEstadoSeguridad"
        Consulta += " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDProceso"
                ' Val reads only the leading numeric part of ValorBusca, so "12abc" becomes 12 and
                ' "abc" becomes 0. The numeric filters therefore always receive a number.
                Consulta += " AND PSM.IDProceso = " & Val(ValorBusca)
            Case "Proceso"
                ' Name filters are prefix matches: ValorBusca "Ven" gives LIKE 'Ven%'. Single
                ' quotes are doubled, so "O'Neil" gives 'O''Neil%'. A % or _ in the value still
                ' acts as a wildcard.
                Consulta += " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDSistema"
                ' SM.IDSistema equals PSM.IDSistema through the join, so filtering on the
                ' SubModulo column selects the same rows.
                Consulta += " AND SM.IDSistema = " & Val(ValorBusca)
            Case "Sistema"
                Consulta += " AND S.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDModulo"
                Consulta += " AND SM.IDModulo = " & Val(ValorBusca)
            Case "Modulo"
                Consulta += " AND M.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDSubModulo"
                Consulta += " AND SM.IDSubModulo = " & Val(ValorBusca)
            Case "SubModulo"
                Consulta += " AND SM.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoSeguridad"
                Consulta += " AND PSM.IDEstadoSeguridad = " & Val(ValorBusca)
            Case "EstadoSeguridad"
                Consulta += " AND ES.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        Consulta += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Dim ds As DataSet = Conn.SeleccionaDB(Consulta, "ProcesoSubModulo")
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr
        Return ds
    End Function
    ''' <summary>
    ''' An ID left at 0 adds no filter, and IDProceso is never used as a filter here. With IDSistema
    ''' 2 and the others 0, only "AND PSM.IDSistema = 2" is added. Without ORDER BY the row order is
    ''' whatever the database returns, and no order check is made.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Consulta As String
        Dim Conn As Object = TipoDB("strConnSQL")
        Consulta = "SELECT PSM.IDProceso, P.Nombre AS NombreProceso, PSM.IDSistema, S.Nombre AS NombreSistema, PSM.IDModulo, M.Nombre AS NombreModulo, PSM.IDSubModulo, "
        Consulta += " SM.Nombre AS NombreSubModulo, PSM.IDEstadoSeguridad, ES.Nombre AS NombreEstadoSeguridad"
        Consulta += " FROM ProcesoSubModulo AS PSM INNER JOIN"
        Consulta += " Proceso AS P ON PSM.IDProceso = P.IDProceso INNER JOIN"
        Consulta += " Sistema AS S ON PSM.IDSistema = S.IDSistema INNER JOIN"
        Consulta += " Modulo AS M ON PSM.IDSistema = M.IDSistema AND PSM.IDModulo = M.IDModulo INNER JOIN"
        Consulta += " SubModulo AS SM ON PSM.IDSistema = SM.IDSistema AND PSM.IDModulo = SM.IDModulo AND PSM.IDSubModulo = SM.IDSubModulo INNER JOIN"
        Consulta += " EstadoSeguridad AS ES ON PSM.IDEstadoSeguridad = ES.IDEstadoSeguridad"
        Consulta += " WHERE 1 = 1"
        If IDSistema <> 0 Then
            Consulta += " AND PSM.IDSistema = " & IDSistema.ToString
        End If
        If IDModulo <> 0 Then
            Consulta += " AND PSM.IDModulo = " & IDModulo.ToString
        End If
        If IDSubModulo <> 0 Then
            Consulta += " AND PSM.IDSubModulo = " & IDSubModulo.ToString
        End If
        If IDEstadoSeguridad <> 0 Then
            Consulta += " AND PSM.IDEstadoSeguridad = " & IDEstadoSeguridad.ToString
        End If
        Dim ds As DataSet = Conn.SeleccionaDB(Consulta, "ProcesoSubModulo")
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr
        Return ds
    End Function
    ''' <summary>
    ''' Applies the nonzero ID filters and then the CampoBusca filter, joined with AND, and sorts
    ''' the result. For example, IDSistema 2 with CampoBusca "Modulo" and ValorBusca "Cat" returns
    ''' the modules of system 2 whose names start with "Cat".
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral(ByVal Ordena As Boolean) As DataSet
        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Orden no válido para la entidad ProcesoSubModulo"
            Return Nothing
        End If
        Dim Consulta As String
        Dim Conn As Object = TipoDB("strConnSQL")
        Consulta = "SELECT PSM.IDProceso, P.Nombre AS NombreProceso, PSM.IDSistema, S.Nombre AS NombreSistema, PSM.IDModulo, M.Nombre AS NombreModulo, PSM.IDSubModulo, "
        Consulta += " SM.Nombre AS NombreSubModulo, PSM.IDEstadoSeguridad, ES.Nombre AS NombreEstadoSeguridad"
        Consulta += " FROM ProcesoSubModulo AS PSM INNER JOIN"
        Consulta += " Proceso AS P ON PSM.IDProceso = P.IDProceso INNER JOIN"
        Consulta += " Sistema AS S ON PSM.IDSistema = S.IDSistema INNER JOIN"
        Consulta += " Modulo AS M ON PSM.IDSistema = M.IDSistema AND PSM.IDModulo = M.IDModulo INNER JOIN"
        Consulta += " SubModulo AS SM ON PSM.IDSistema = SM.IDSistema AND PSM.IDModulo = SM.IDModulo AND PSM.IDSubModulo = SM.IDSubModulo INNER JOIN"
        Consulta += " EstadoSeguridad AS ES ON PSM.IDEstadoSeguridad = ES.IDEstadoSeguridad"
        Consulta += " WHERE 1 = 1"
        If IDSistema <> 0 Then
            Consulta += " AND PSM.IDSistema = " & IDSistema.ToString
        End If
        If IDModulo <> 0 Then
            Consulta += " AND PSM.IDModulo = " & IDModulo.ToString
        End If
        If IDSubModulo <> 0 Then
            Consulta += " AND PSM.IDSubModulo = " & IDSubModulo.ToString
        End If
        If IDEstadoSeguridad <> 0 Then
            Consulta += " AND PSM.IDEstadoSeguridad = " & IDEstadoSeguridad.ToString
        End If
        Select Case CampoBusca
            Case "IDProceso"
                Consulta += " AND PSM.IDProceso = " & Val(ValorBusca)
            Case "Proceso"
                Consulta += " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDSistema"
                Consulta += " AND SM.IDSistema = " & Val(ValorBusca)
            Case "Sistema"
                Consulta += " AND S.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDModulo"
                Consulta += " AND SM.IDModulo = " & Val(ValorBusca)
            Case "Modulo"
                Consulta += " AND M.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDSubModulo"
                Consulta += " AND SM.IDSubModulo = " & Val(ValorBusca)
            Case "SubModulo"
                Consulta += " AND SM.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoSeguridad"
                Consulta += " AND PSM.IDEstadoSeguridad = " & Val(ValorBusca)
            Case "EstadoSeguridad"
                Consulta += " AND ES.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        Consulta += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Dim ds As DataSet = Conn.SeleccionaDB(Consulta, "ProcesoSubModulo")
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr
        Return ds
    End Function
    ''' <summary>
    ''' Loads the first row of the key read into the properties, filling the names along with the
    ''' IDs. If the read succeeded but found no row, it sets _Err and a message listing the four IDs
    ''' that were searched.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet = _SeleccionaLlave()
        Dim dt As DataTable
        ' If the key read itself failed, no property is touched and the error copied from the
        ' connection remains in _Err and _ErrorStr.
        If _Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                IDProceso = dt.Rows(0)("IDProceso")
                _NombreProceso = dt.Rows(0)("NombreProceso")
                IDSistema = dt.Rows(0)("IDSistema")
                _NombreSistema = dt.Rows(0)("NombreSistema")
                IDModulo = dt.Rows(0)("IDModulo")
                _NombreModulo = dt.Rows(0)("NombreModulo")
                IDSubModulo = dt.Rows(0)("IDSubModulo")
                _NombreSubModulo = dt.Rows(0)("NombreSubModulo")
                IDEstadoSeguridad = dt.Rows(0)("IDEstadoSeguridad")
                _NombreEstadoSeguridad = dt.Rows(0)("NombreEstadoSeguridad")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ProcesoSubModulo" & _
                " para el IDProceso " & IDProceso.ToString & _
                " y para el IDSistema " & IDSistema.ToString & _
                " y para el IDModulo " & IDModulo.ToString & _
                " y para el IDSubModulo " & IDSubModulo.ToString
            End If
        End If
        ' The DataSet and table are disposed only after their values have been copied into plain
        ' fields, so the loaded properties are unaffected.
        If Not ds Is Nothing Then
            ds.Dispose() : ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose() : dt = Nothing
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Turns a TipoBusqueda number into the CampoBusca string the search methods recognize; for
    ''' example, 5 gives "Modulo". A number outside 0 to 9 leaves the result Nothing, which matches
    ''' no search Case and so adds no filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim StrSeleccion As String
        Select Case Seleccion
            Case TipoBusqueda.IDProceso
                StrSeleccion = "IDProceso"
            Case TipoBusqueda.Proceso
                StrSeleccion = "Proceso"
            Case TipoBusqueda.IDSistema
                StrSeleccion = "IDSistema"
            Case TipoBusqueda.Sistema
                StrSeleccion = "Sistema"
            Case TipoBusqueda.IDModulo
                StrSeleccion = "IDModulo"
            Case TipoBusqueda.Modulo
                StrSeleccion = "Modulo"
            Case TipoBusqueda.IDSubModulo
                StrSeleccion = "IDSubModulo"
            Case TipoBusqueda.SubModulo
                StrSeleccion = "SubModulo"
            Case TipoBusqueda.IDEstadoSeguridad
                StrSeleccion = "IDEstadoSeguridad"
            Case TipoBusqueda.EstadoSeguridad
                StrSeleccion = "EstadoSeguridad"
        End Select
        Return StrSeleccion
    End Function
#End Region
#Region "Interfase"
#Region "Operaciones CRUD"
    ''' <summary>
    ''' The public members forward unchanged to the private ones, so results and error state are
    ''' exactly those described there.
    ''' </summary>
    Public Function Agrega() As Boolean
        Return _Agrega()
    End Function
    Public Function Elimina() As Boolean
        Return _Elimina()
    End Function
    Public Function Modifica() As Boolean
        Return _Modifica()
    End Function
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Function SeleccionaBuscaGeneral(ByVal Ordena As Boolean) As DataSet
        Return _SeleccionaBuscaGeneral(Ordena)
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
#End Region
    ''' <summary>
    ''' The names are listed in the order of the TipoBusqueda values 0 to 9. A new search field
    ''' needs matching entries in this list, the enum, _ComboSeleccion and both search Select Case
    ''' blocks.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Dim StrBusqueda As String = "IDProceso, Proceso, IDSistema, Sistema, IDModulo, Modulo, IDSubModulo, SubModulo, IDEstadoSeguridad, EstadoSeguridad"
        _ComboBusqueda(StrBusqueda, ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
#End Region
    ''' <summary>
    ''' The enum is Private, so outside callers pass plain integers to ComboSeleccion. Each value is
    ''' the position of its name in the ComboBusqueda list.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDProceso = 0
        Proceso = 1
        IDSistema = 2
        Sistema = 3
        IDModulo = 4
        Modulo = 5
        IDSubModulo = 6
        SubModulo = 7
        IDEstadoSeguridad = 8
        EstadoSeguridad = 9
    End Enum
End Class
