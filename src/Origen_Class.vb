' Maps one row of the Origen table to an object and builds the SQL that inserts, updates, deletes,
' reads and counts that row. Each database method gets a connection object from the inherited
' TipoDB with the key "strConnSQL" and assembles a SQL string. It runs that string through
' EjecutaDB or SeleccionaDB, then copies the connection's Err and ErrorStr into the inherited _Err
' and _ErrorStr, so callers check Err after each call. _IDOrigen is the key and must be set before
' Elimina, Modifica, SeleccionaLlave, SeleccionaProceso or a count, while address and contact
' fields come from the base class. Text values pass through _SQLTexto before being placed between
' quotes.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data

Public Class Origen_Class
    Inherits EmpresaGenerica_Class
#Region "Variables"
    ''' <summary>
    ''' Text key of the row; every WHERE clause in this class that targets one row matches on it, so
    ''' it must hold the target ID before any keyed operation.
    ''' </summary>
    Private _IDOrigen As String
    Private _IDTipoOrigen As Integer
    Private _IDPrioridad As Integer
    Private _IDZona As Integer
    ''' <summary>
    ''' Zero is written as NULL by _Agrega and _Modifica, because a Long compared with Nothing is
    ''' compared with 0; _SeleccionaProceso turns a NULL column back into 0.
    ''' </summary>
    Private _IDCompania As Long
    ''' <summary>
    ''' The four name fields have no setters; only _SeleccionaProceso fills them from the joined
    ''' TipoOrigen, Prioridad, Zona and Compania tables, so they stay Nothing until a row is loaded.
    ''' </summary>
    Private _NombreTipo As String
    Private _NombrePrioridad As String
    Private _NombreZona As String
    Private _NombreCompania As String
#End Region
#Region "Propiedades"
    Public Property IDOrigen() As String
        Get
            IDOrigen = _IDOrigen
        End Get
        Set(ByVal NuevoIDOrigen As String)
            _IDOrigen = NuevoIDOrigen
        End Set
    End Property
    Public Property IDTipoOrigen() As Integer
        Get
            IDTipoOrigen = _IDTipoOrigen
        End Get
        Set(ByVal NuevoIDTipoOrigen As Integer)
            _IDTipoOrigen = NuevoIDTipoOrigen
        End Set
    End Property
    Public Property IDPrioridad() As Integer
        Get
            IDPrioridad = _IDPrioridad
        End Get
        Set(ByVal NuevoIDPrioridad As Integer)
            _IDPrioridad = NuevoIDPrioridad
        End Set
    End Property
    Public Property IDZona() As Integer
        Get
            IDZona = _IDZona
        End Get
        Set(ByVal NuevoIDZona As Integer)
            _IDZona = NuevoIDZona
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal NuevoIDCompania As Long)
            _IDCompania = NuevoIDCompania
        End Set
    End Property
    Public ReadOnly Property NombreTipo() As String
        Get
            NombreTipo = _NombreTipo
        End Get
    End Property
    Public ReadOnly Property NombrePrioridad() As String
        Get
            NombrePrioridad = _NombrePrioridad
        End Get
    End Property
    Public ReadOnly Property NombreZona() As String
        Get
            NombreZona = _NombreZona
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            NombreCompania = _NombreCompania
        End Get
    End Property
#End Region
#Region "Métodos Privados"
    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. a'b becomes
    ''' a''b.
    ''' </summary>
    Private Function _SQLTexto(ByVal Valor As String) As String
        _SQLTexto = Replace(Valor, "'", "''")
    End Function
    ''' <summary>
    ''' Builds one INSERT whose column list and VALUES list are in the same order, so adding a
    ''' column means editing both lists at the same position. IDOrigen, the three numeric IDs,
    ''' Nombre and RazonSocial are always written. Each optional text field becomes NULL when it is
    ''' Nothing or empty, since VB's = treats Nothing and "" as equal for strings.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = _
            "INSERT INTO Origen(IDOrigen, IDTipoOrigen, IDPrioridad, IDZona," & _
            " Nombre, RazonSocial, RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio," & _
            " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax," & _
            " CorreoElectronico, Contacto, Observacion, Nota1, Nota2, IDCompania)"
        ' IDTipoOrigen, IDPrioridad and IDZona are written as bare numbers, so a value of 0 is
        ' stored as 0, not as NULL.
        strSQL = strSQL & " VALUES ('" & _SQLTexto(_IDOrigen) & "'," & CStr(_IDTipoOrigen) & ","
        strSQL = strSQL & CStr(_IDPrioridad) & ","
        strSQL = strSQL & CStr(_IDZona) & ",'"
        strSQL = strSQL & _SQLTexto(Nombre) & "','" & _SQLTexto(RazonSocial) & "',"
        ' Example: RFC = "" gives NULL and RFC = "ABC" gives 'ABC', followed by the separating
        ' comma.
        strSQL = strSQL & IIf(RFC = Nothing, "NULL", "'" & _SQLTexto(RFC) & "'") & ","
        strSQL = strSQL & IIf(CalleNumero = Nothing, "NULL", "'" & _SQLTexto(CalleNumero) & "'") & ","
        strSQL = strSQL & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & _SQLTexto(ColoniaPoblacion) & "'") & ","
        strSQL = strSQL & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & _SQLTexto(DelegacionMunicipio) & "'") & ","
        strSQL = strSQL & IIf(EstadoFederativo = Nothing, "NULL", "'" & _SQLTexto(EstadoFederativo) & "'") & ","
        strSQL = strSQL & IIf(Pais = Nothing, "NULL", "'" & _SQLTexto(Pais) & "'") & ","
        strSQL = strSQL & IIf(CodigoPostal = Nothing, "NULL", "'" & _SQLTexto(CodigoPostal) & "'") & ","
        strSQL = strSQL & IIf(Lada = Nothing, "NULL", "'" & _SQLTexto(Lada) & "'") & ","
        strSQL = strSQL & IIf(Telefono1 = Nothing, "NULL", "'" & _SQLTexto(Telefono1) & "'") & ","
        strSQL = strSQL & IIf(Telefono2 = Nothing, "NULL", "'" & _SQLTexto(Telefono2) & "'") & ","
        strSQL = strSQL & IIf(Fax = Nothing, "NULL", "'" & _SQLTexto(Fax) & "'") & ","
        strSQL = strSQL & IIf(CorreoElectronico = Nothing, "NULL", "'" & _SQLTexto(CorreoElectronico) & "'") & ","
        strSQL = strSQL & IIf(Contacto = Nothing, "NULL", "'" & _SQLTexto(Contacto) & "'") & ","
        strSQL = strSQL & IIf(Observacion = Nothing, "NULL", "'" & _SQLTexto(Observacion) & "'") & ","
        strSQL = strSQL & IIf(Nota1 = Nothing, "NULL", "'" & _SQLTexto(Nota1) & "'") & ","
        strSQL = strSQL & IIf(Nota2 = Nothing, "NULL", "'" & _SQLTexto(Nota2) & "'") & ","
        ' IDCompania 0 produces NULL and 15 produces 15; as the last value it also closes the
        ' parenthesis.
        strSQL = strSQL & IIf(_IDCompania = Nothing, "NULL", CStr(_IDCompania)) & ")"
        ' The outcome is judged only by the Err and ErrorStr copied from db right after this call.
        db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub
    ''' <summary>
    ''' Removes the row whose IDOrigen equals _IDOrigen; when no row matches, the shown code adds no
    ''' error of its own and keeps only what db reports.
    ''' </summary>
    Private Sub _Elimina()
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = "DELETE FROM Origen"
        strSQL = strSQL & " WHERE IDOrigen = '" & _SQLTexto(_IDOrigen) & "'"
        db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub
    ''' <summary>
    ''' Overwrites every column except IDOrigen for the row keyed by _IDOrigen, so the key itself
    ''' cannot be changed here. Fields left unset are still written: optional text as NULL, Nombre
    ''' and RazonSocial as '', the three lookup IDs as 0, and IDCompania as NULL. Loading the row
    ''' first, for example through SeleccionaProceso, keeps untouched values intact.
    ''' </summary>
    Private Sub _Modifica()
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = "UPDATE Origen"
        strSQL = strSQL & " SET IDTipoOrigen        = " & CStr(_IDTipoOrigen) & ","
        strSQL = strSQL & "     IDPrioridad         = " & CStr(_IDPrioridad) & ","
        strSQL = strSQL & "     IDZona              = " & CStr(_IDZona) & ","
        strSQL = strSQL & "     Nombre              = '" & _SQLTexto(Nombre) & "',"
        strSQL = strSQL & "     RazonSocial         = '" & _SQLTexto(RazonSocial) & "',"
        strSQL = strSQL & "     RFC                 = " & IIf(RFC = Nothing, "NULL", "'" & _SQLTexto(RFC) & "'") & ","
        strSQL = strSQL & "     CalleNumero         = " & IIf(CalleNumero = Nothing, "NULL", "'" & _SQLTexto(CalleNumero) & "'") & ","
        strSQL = strSQL & "     ColoniaPoblacion    = " & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & _SQLTexto(ColoniaPoblacion) & "'") & ","
        strSQL = strSQL & "     DelegacionMunicipio = " & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & _SQLTexto(DelegacionMunicipio) & "'") & ","
        strSQL = strSQL & "     EstadoFederativo    = " & IIf(EstadoFederativo = Nothing, "NULL", "'" & _SQLTexto(EstadoFederativo) & "'") & ","
        strSQL = strSQL & "     Pais                = " & IIf(Pais = Nothing, "NULL", "'" & _SQLTexto(Pais) & "'") & ","
        strSQL = strSQL & "     CodigoPostal        = " & IIf(CodigoPostal = Nothing, "NULL", "'" & _SQLTexto(CodigoPostal) & "'") & ","
        strSQL = strSQL & "     Lada                = " & IIf(Lada = Nothing, "NULL", "'" & _SQLTexto(Lada) & "'") & ","
        strSQL = strSQL & "     Telefono1           = " & IIf(Telefono1 = Nothing, "NULL", "'" & _SQLTexto(Telefono1) & "'") & ","
        strSQL = strSQL & "     Telefono2           = " & IIf(Telefono2 = Nothing, "NULL", "'" & _SQLTexto(Telefono2) & "'") & ","
        strSQL = strSQL & "     Fax                 = " & IIf(Fax = Nothing, "NULL", "'" & _SQLTexto(Fax) & "'") & ","
        strSQL = strSQL & "     CorreoElectronico   = " & IIf(CorreoElectronico = Nothing, "NULL", "'" & _SQLTexto(CorreoElectronico) & "'") & ","
        strSQL = strSQL & "     Contacto            = " & IIf(Contacto = Nothing, "NULL", "'" & _SQLTexto(Contacto) & "'") & ","
        strSQL = strSQL & "     Observacion         = " & IIf(Observacion = Nothing, "NULL", "'" & _SQLTexto(Observacion) & "'") & ","
        strSQL = strSQL & "     Nota1               = " & IIf(Nota1 = Nothing, "NULL", "'" & _SQLTexto(Nota1) & "'") & ","
        strSQL = strSQL & "     Nota2               = " & IIf(Nota2 = Nothing, "NULL", "'" & _SQLTexto(Nota2) & "'") & ","
        ' This last SET item has no trailing comma because the WHERE clause follows directly.
        strSQL = strSQL & "     IDCompania          = " & IIf(_IDCompania = Nothing, "NULL", CStr(_IDCompania))
        strSQL = strSQL & " WHERE IDOrigen = '" & _SQLTexto(_IDOrigen) & "'"
        db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns every Origen row joined to its type, priority and zone names, in a DataSet table
    ''' named Origen. With bAlias True the key column comes back as Identificador instead of
    ''' IDOrigen, so code reading the result must use the matching column name.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim strSQL As String
        Dim EOT As DataSet
        db = TipoDB("strConnSQL")
        strSQL = "SELECT IDOrigen"
        If bAlias = True Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " , O.IDTipoOrigen, T.Nombre AS NombreTipo, O.IDPrioridad, P.Nombre AS NombrePrioridad, O.IDZona, Z.Nombre AS NombreZona, O.Nombre, "
        strSQL = strSQL & " O.RazonSocial, O.RFC, O.CalleNumero, O.ColoniaPoblacion, O.DelegacionMunicipio, O.EstadoFederativo, O.Pais, O.CodigoPostal, O.Lada, O.Telefono1, O.Telefono2, "
        strSQL = strSQL & " O.Fax, O.CorreoElectronico, O.Contacto, O.Observacion, O.Nota1, O.Nota2"
        ' INNER JOINs leave out any Origen row whose type, priority or zone has no match in its
        ' lookup table; IDCompania and the company name are not selected here.
        strSQL = strSQL & " FROM Origen AS O INNER JOIN"
        strSQL = strSQL & " TipoOrigen AS T ON O.IDTipoOrigen = T.IDTipoOrigen INNER JOIN"
        strSQL = strSQL & " Prioridad AS P ON O.IDPrioridad = P.IDPrioridad INNER JOIN"
        strSQL = strSQL & " Zona AS Z ON O.IDZona = Z.IDZona"
        ' CampoOrdena and TipoOrdena are inherited and inserted as they stand, so they must hold a
        ' column name valid in this query and a sort direction.
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        EOT = db.SeleccionaDB(strSQL, "Origen")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        _Selecciona = EOT
    End Function
    ''' <summary>
    ''' Reads the row for _IDOrigen with all lookup names, including IDCompania and NombreCompania;
    ''' this is the query behind _SeleccionaProceso.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim db As Object
        Dim strSQL As String
        Dim EOT As DataSet
        db = TipoDB("strConnSQL")
        strSQL = "SELECT O.IDOrigen, O.IDTipoOrigen, T.Nombre AS NombreTipo, O.IDPrioridad, P.Nombre AS NombrePrioridad, O.IDZona, Z.Nombre AS NombreZona, O.Nombre, "
        strSQL = strSQL & " O.RazonSocial, O.RFC, O.CalleNumero, O.ColoniaPoblacion, O.DelegacionMunicipio, O.EstadoFederativo, O.Pais, O.CodigoPostal, O.Lada, O.Telefono1, O.Telefono2, "
        strSQL = strSQL & " O.Fax, O.CorreoElectronico, O.Contacto, O.Observacion, O.Nota1, O.Nota2, O.IDCompania, C.Nombre AS NombreCompania"
        strSQL = strSQL & " FROM Origen AS O INNER JOIN"
        strSQL = strSQL & " TipoOrigen AS T ON O.IDTipoOrigen = T.IDTipoOrigen INNER JOIN"
        strSQL = strSQL & " Prioridad AS P ON O.IDPrioridad = P.IDPrioridad INNER JOIN"
        ' Compania is joined with LEFT OUTER JOIN so an origin with NULL IDCompania is still
        ' returned, with NombreCompania NULL, while the other three joins still require matches.
        strSQL = strSQL & " Zona AS Z ON O.IDZona = Z.IDZona LEFT OUTER JOIN"
        strSQL = strSQL & " Compania AS C ON O.IDCompania = C.IDCompania"
        strSQL = strSQL & " WHERE IDOrigen = '" & _SQLTexto(_IDOrigen) & "'"
        EOT = db.SeleccionaDB(strSQL, "Origen")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        _SeleccionaLlave = EOT
    End Function
    ''' <summary>
    ''' Uses the same columns, joins and ordering as _Selecciona, filtered by the inherited
    ''' CampoBusca and ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim strSQL As String
        Dim EOT As DataSet
        db = TipoDB("strConnSQL")
        strSQL = "SELECT IDOrigen"
        If bAlias = True Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " , O.IDTipoOrigen, T.Nombre AS NombreTipo, O.IDPrioridad, P.Nombre AS NombrePrioridad, O.IDZona, Z.Nombre AS NombreZona, O.Nombre, "
        strSQL = strSQL & " O.RazonSocial, O.RFC, O.CalleNumero, O.ColoniaPoblacion, O.DelegacionMunicipio, O.EstadoFederativo, O.Pais, O.CodigoPostal, O.Lada, O.Telefono1, O.Telefono2, "
        strSQL = strSQL & " O.Fax, O.CorreoElectronico, O.Contacto, O.Observacion, O.Nota1, O.Nota2"
        strSQL = strSQL & " FROM Origen AS O INNER JOIN"
        strSQL = strSQL & " TipoOrigen AS T ON O.IDTipoOrigen = T.IDTipoOrigen INNER JOIN"
        strSQL = strSQL & " Prioridad AS P ON O.IDPrioridad = P.IDPrioridad INNER JOIN"
        strSQL = strSQL & " Zona AS Z ON O.IDZona = Z.IDZona"
        ' WHERE 1 = 1 lets every case below append a clause starting with AND; when CampoBusca
        ' matches no case, nothing is appended and all joined rows come back.
        strSQL = strSQL & " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDOrigen"
                ' Text fields match by prefix: ValorBusca AB gives LIKE 'AB%'.
                strSQL = strSQL & " AND IDOrigen LIKE '" & _SQLTexto(ValorBusca) & "%'"
            Case "Nombre"
                strSQL = strSQL & " AND O.Nombre LIKE '" & _SQLTexto(ValorBusca) & "%'"
            Case "IDTipoOrigen"
                ' ID fields match exactly; Val reads the leading number, so 12x gives 12 and a
                ' non-numeric value gives 0.
                strSQL = strSQL & " AND O.IDTipoOrigen = " & Val(ValorBusca)
            Case "TipoOrigen"
                strSQL = strSQL & " AND T.Nombre LIKE '" & _SQLTexto(ValorBusca) & "%'"
            Case "IDPrioridad"
                strSQL = strSQL & " AND O.IDPrioridad = " & Val(ValorBusca)
            Case "Prioridad"
                strSQL = strSQL & " AND P.Nombre LIKE '" & _SQLTexto(ValorBusca) & "%'"
            Case "IDZona"
                strSQL = strSQL & " AND O.IDZona = " & Val(ValorBusca)
            Case "Zona"
                strSQL = strSQL & " AND Z.Nombre LIKE '" & _SQLTexto(ValorBusca) & "%'"
        End Select
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        EOT = db.SeleccionaDB(strSQL, "Origen")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        _SeleccionaBusca = EOT
    End Function
    ''' <summary>
    ''' Loads the row for _IDOrigen into this object's properties. When the query fails, _Err
    ''' already holds the database error and nothing is copied. When it succeeds but returns no row,
    ''' _Err is set True with a message naming the ID, so callers such as readIndex can test Err
    ''' alone.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        Dim dt As DataTable
        ds = _SeleccionaLlave()
        If _Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Only the first row is read, even if more rows were returned.
                IDOrigen = dt.Rows(0)("IDOrigen")
                IDTipoOrigen = dt.Rows(0)("IDTipoOrigen")
                _NombreTipo = dt.Rows(0)("NombreTipo")
                IDPrioridad = dt.Rows(0)("IDPrioridad")
                _NombrePrioridad = dt.Rows(0)("NombrePrioridad")
                IDZona = dt.Rows(0)("IDZona")
                _NombreZona = dt.Rows(0)("NombreZona")
                Nombre = dt.Rows(0)("Nombre")
                RazonSocial = dt.Rows(0)("RazonSocial")
                ' Nullable columns turn DBNull into Nothing before assignment, so the base-class
                ' text properties receive Nothing instead of DBNull; the required columns above
                ' are assigned directly.
                RFC = IIf(dt.Rows(0).IsNull("RFC"), Nothing, dt.Rows(0)("RFC"))
                CalleNumero = IIf(dt.Rows(0).IsNull("CalleNumero"), Nothing, dt.Rows(0)("CalleNumero"))
                ColoniaPoblacion = IIf(dt.Rows(0).IsNull("ColoniaPoblacion"), Nothing, dt.Rows(0)("ColoniaPoblacion"))
                DelegacionMunicipio = IIf(dt.Rows(0).IsNull("DelegacionMunicipio"), Nothing, dt.Rows(0)("DelegacionMunicipio"))
                EstadoFederativo = IIf(dt.Rows(0).IsNull("EstadoFederativo"), Nothing, dt.Rows(0)("EstadoFederativo"))
                Pais = IIf(dt.Rows(0).IsNull("Pais"), Nothing, dt.Rows(0)("Pais"))
                CodigoPostal = IIf(dt.Rows(0).IsNull("CodigoPostal"), Nothing, dt.Rows(0)("CodigoPostal"))
                Lada = IIf(dt.Rows(0).IsNull("Lada"), Nothing, dt.Rows(0)("Lada"))
                Telefono1 = IIf(dt.Rows(0).IsNull("Telefono1"), Nothing, dt.Rows(0)("Telefono1"))
                Telefono2 = IIf(dt.Rows(0).IsNull("Telefono2"), Nothing, dt.Rows(0)("Telefono2"))
                Fax = IIf(dt.Rows(0).IsNull("Fax"), Nothing, dt.Rows(0)("Fax"))
                CorreoElectronico = IIf(dt.Rows(0).IsNull("CorreoElectronico"), Nothing, dt.Rows(0)("CorreoElectronico"))
                Contacto = IIf(dt.Rows(0).IsNull("Contacto"), Nothing, dt.Rows(0)("Contacto"))
                Observacion = IIf(dt.Rows(0).IsNull("Observacion"), Nothing, dt.Rows(0)("Observacion"))
                Nota1 = IIf(dt.Rows(0).IsNull("Nota1"), Nothing, dt.Rows(0)("Nota1"))
                Nota2 = IIf(dt.Rows(0).IsNull("Nota2"), Nothing, dt.Rows(0)("Nota2"))
                ' For the Long IDCompania, Nothing becomes 0, the same value that _Agrega and
                ' _Modifica write back as NULL.
                IDCompania = IIf(dt.Rows(0).IsNull("IDCompania"), Nothing, dt.Rows(0)("IDCompania"))
                _NombreCompania = IIf(dt.Rows(0).IsNull("NombreCompania"), Nothing, dt.Rows(0)("NombreCompania"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Origen para el IdOrigen " & _IDOrigen
            End If
        End If
        ' dt stays Nothing when the query failed, so each object is disposed only if it was
        ' assigned.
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
    ''' Turns a position picked in the search drop-down into the field name that _SeleccionaBusca
    ''' understands. The positions are the enum values, which follow the order of names that
    ''' ComboBusqueda passes to _ComboBusqueda; e.g. 5 gives Prioridad, which _SeleccionaBusca
    ''' matches as P.Nombre LIKE. A position with no case returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, _
                          Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDOrigen
                    _ComboSeleccion = "IDOrigen"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.IDTipoOrigen
                    _ComboSeleccion = "IDTipoOrigen"
                Case TipoBusqueda.TipoOrigen
                    _ComboSeleccion = "TipoOrigen"
                Case TipoBusqueda.IDPrioridad
                    _ComboSeleccion = "IDPrioridad"
                Case TipoBusqueda.Prioridad
                    _ComboSeleccion = "Prioridad"
                Case TipoBusqueda.IDZona
                    _ComboSeleccion = "IDZona"
                Case TipoBusqueda.Zona
                    _ComboSeleccion = "Zona"
            End Select
        Else
            ' In alias mode only positions 0 and 1 exist, so 2 or higher returns Nothing.
            Select Case Seleccion
                Case TipoBusquedaAlias.IDOrigen
                    _ComboSeleccion = "IDOrigen"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function
#End Region
#Region "Métodos Públicos"
    ''' <summary>
    ''' The public methods forward to the private ones; the _Err and _ErrorStr values set there are
    ''' what callers read afterwards.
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
    ''' <summary>
    ''' Hands a comma-separated list of field names and the control to the inherited _ComboBusqueda.
    ''' The list order must stay in step with TipoBusqueda or TipoBusquedaAlias so that
    ''' ComboSeleccion maps a picked position back to the right name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDOrigen, Nombre, IDTipoOrigen, TipoOrigen, IDPrioridad, Prioridad, IDZona, Zona", ddlBusqueda)
        Else
            _ComboBusqueda("IDOrigen" & "," & "Nombre", ddlBusqueda)
        End If
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer, _
                              Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function
    ''' <summary>
    ''' Returns the Nombre for an ID using a fresh object, or Nothing when the load reports an
    ''' error, including the case where no row has that ID.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As String) As String
        Dim Origen As New Origen_Class()

        Origen.IDOrigen = _ID

        Origen.SeleccionaProceso()

        Dim strOption As String
        If Not Origen.Err Then
            strOption = Origen.Nombre
        Else
            strOption = Nothing
        End If

        Return strOption
    End Function

    ''' <summary>
    ''' Values are positions in the two-item list built by ComboBusqueda with bAlias True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDOrigen = 0
        Nombre = 1
    End Enum
    ''' <summary>
    ''' Values are positions in the eight-item list that ComboBusqueda builds; reordering either
    ''' side breaks the mapping in _ComboSeleccion.
    ''' </summary>
    Private Enum TipoBusqueda
        IDOrigen = 0
        Nombre = 1
        IDTipoOrigen = 2
        TipoOrigen = 3
        IDPrioridad = 4
        Prioridad = 5
        IDZona = 6
        Zona = 7
    End Enum
    ''' <summary>
    ''' Lists only Nombre and IDOrigen and matches Nombre anywhere in the text: ValorBusca ab gives
    ''' LIKE '%ab%'. When ValorBusca is Nothing or empty, no WHERE is added and every row is
    ''' returned. Results are always sorted by Nombre, not by CampoOrdena.
    ''' </summary>
    Private Function _SeleccionaBuscaRF() As DataSet
        Dim db As Object
        Dim strSQL As String
        Dim EOT As DataSet
        db = TipoDB("strConnSQL")
        strSQL = "SELECT Nombre, IDOrigen"
        strSQL = strSQL & " FROM Origen "
        If ValorBusca <> Nothing Then
            strSQL = strSQL & " WHERE Nombre LIKE '%" & _SQLTexto(ValorBusca) & "%'"
        End If
        strSQL = strSQL & " ORDER BY Nombre"
        EOT = db.SeleccionaDB(strSQL, "Origen")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        _SeleccionaBuscaRF = EOT
    End Function
    Public Function SeleccionaBuscaRF() As DataSet
        SeleccionaBuscaRF = _SeleccionaBuscaRF()
    End Function

    ''' <summary>
    ''' The only option is a count by key; _CreaCuentaCondicion has no case for other values and
    ''' returns Nothing for them.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave = 0
    End Enum

    ''' <summary>
    ''' Builds the count query; the column alias nRegistros is the name _CuentaPorCondicion reads
    ''' back.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As Origen_Class.OpcionCuenta) As String
        Select Case OpcionCuenta
            Case Origen_Class.OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " FROM Origen"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " WHERE IDOrigen = '" & _SQLTexto(_IDOrigen) & "'"
        End Select
    End Function
    ''' <summary>
    ''' Runs the count and returns it: 1 when a row with _IDOrigen exists and 0 when none does. On a
    ''' database error it returns 0 and copies the error into _Err and _ErrorStr; on success those
    ''' fields are left as they were. A NULL count becomes Nothing, which is 0 for an Integer.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As Origen_Class.OpcionCuenta) As Double
        Dim nRegistros As Integer = 0
        Dim db As Object
        Dim strSQL As String
        Dim EOT As DataSet
        Dim dt As DataTable
        db = TipoDB("strConnSQL")
        strSQL = _CreaCuentaCondicion(OpcionCuenta)
        EOT = db.SeleccionaDB(strSQL, "Origen")
        If Not db.err Then
            dt = EOT.Tables(0)
            If dt.Rows.Count > 0 Then
                nRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0)("nRegistros"))
            End If
        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If
        If Not EOT Is Nothing Then
            EOT.Dispose()
            EOT = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        _CuentaPorCondicion = nRegistros
    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As Origen_Class.OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region
End Class
