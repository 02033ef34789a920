''' <summary>
''' Maps rows of the ConfiguracionEquipo table to an object, where a row is identified by
''' IDConfiguracionEquipo together with IDEquipo. The caller sets the ID properties, and they are
''' spliced into SQL for insert, update, delete, key lookup, filtered search and a per-IDEquipo
''' maximum. Each public method forwards to a private one. That method gets a database object from
''' TipoDB, runs the text through EjecutaDB, SeleccionaDB or CampoDB, and copies the object's Err
''' and ErrorStr into _Err and _ErrorStr, so callers check those after every call. Every read joins
''' Equipo, LineaVenta, TipoTarea and TipoMovimiento to add their Nombre columns, and
''' SeleccionaProceso loads one such row back into the properties. Once Comando is assigned, every
''' later statement is passed that command.
''' </summary>
Public Class ConfiguracionEquipo_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Command handed to every database call once assigned; it is late-bound, so its type is
    ''' whatever the database object accepts.
    ''' </summary>
    Private _Comando As Object
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning Comando switches the object into transaction mode for good. Nothing in
            ' this class sets _EsTransaccion back to False, so even assigning Nothing keeps
            ' routing calls through the overloads that take a command.
            _EsTransaccion = True
        End Set
    End Property
    ''' <summary>
    ''' False until Comando is set; every data method branches on it to choose the overload.
    ''' </summary>
    Private _EsTransaccion As Boolean = False


    ''' <summary>
    ''' First half of the two-part key; Agrega writes it exactly as given, so it must be set before
    ''' inserting.
    ''' </summary>
    Private _IDConfiguracionEquipo As Integer
    Public Property IDConfiguracionEquipo() As Integer
        Get
            Return _IDConfiguracionEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDConfiguracionEquipo = Value
        End Set
    End Property

    ''' <summary>
    ''' Second half of the key; it also scopes Maximo and, when nonzero, filters
    ''' SeleccionaBuscaGeneral.
    ''' </summary>
    Private _IDEquipo As Integer
    Public Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
        End Set
    End Property

    Private _IDLineaVenta As Integer
    Public Property IDLineaVenta() As Integer
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property

    Private _IDTipoTarea As Integer
    Public Property IDTipoTarea() As Integer
        Get
            Return _IDTipoTarea
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTarea = Value
        End Set
    End Property

    Private _IDTipoMovimiento As Integer
    Public Property IDTipoMovimiento() As Integer
        Get
            Return _IDTipoMovimiento
        End Get
        Set(ByVal Value As Integer)
            _IDTipoMovimiento = Value
        End Set
    End Property

    ''' <summary>
    ''' The name fields have no setters; only SeleccionaProceso fills them from the joined lookup
    ''' tables.
    ''' </summary>
    Private _NombreEquipo As String
    Public ReadOnly Property NombreEquipo() As String
        Get
            Return _NombreEquipo
        End Get
    End Property

    Private _NombreLineaVenta As String
    Public ReadOnly Property NombreLineaVenta() As String
        Get
            Return _NombreLineaVenta
        End Get
    End Property

    Private _NombreTipoTarea As String
    Public ReadOnly Property NombreTipoTarea() As String
        Get
            Return _NombreTipoTarea
        End Get
    End Property

    Private _NombreTipoMovimiento As String
    Public ReadOnly Property NombreTipoMovimiento() As String
        Get
            Return _NombreTipoMovimiento
        End Get
    End Property


    ''' <summary>
    ''' The order matches the list passed in ComboBusqueda and the Case names in _SeleccionaBusca,
    ''' so a position maps to a search field: 2 gives Equipo.
    ''' </summary>
    Private Enum TipoBusqueda
        IDConfiguracionEquipo
        IDEquipo
        Equipo
        IDLineaVenta
        LineaVenta
        IDTipoTarea
        TipoTarea
        IDTipoMovimiento
        TipoMovimiento
    End Enum

    ''' <summary>
    ''' Only one query shape exists; _CreaCadenaConsulta returns Nothing for any other value.
    ''' </summary>
    Public Enum TipoConsulta
        PorTipoDeMovimiento
    End Enum

    ''' <summary>
    ''' Every value is an Integer, so ToString yields plain digits, and all five columns, key
    ''' included, come from the properties.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "INSERT INTO ConfiguracionEquipo (IDConfiguracionEquipo,IDEquipo,"
        strSQL &= " IDLineaVenta,IDTipoTarea,IDTipoMovimiento)"
        strSQL &= " VALUES ("
        strSQL &= IDConfiguracionEquipo.ToString & ","
        strSQL &= IDEquipo.ToString & ","
        strSQL &= IDLineaVenta.ToString & ","
        strSQL &= IDTipoTarea.ToString & ","
        strSQL &= IDTipoMovimiento.ToString & ")"
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If
        ' Errors are copied, not raised, so a failed insert shows only in _Err and _ErrorStr.
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "DELETE FROM ConfiguracionEquipo"
        ' Both halves of the key must match, so leaving IDEquipo unset targets IDEquipo 0.
        strSQL &= " WHERE IDConfiguracionEquipo = " & IDConfiguracionEquipo.ToString
        strSQL &= " AND IDEquipo = " & IDEquipo.ToString
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        ' Only the three lookup IDs change; key columns appear only in WHERE, so this update
        ' cannot move a row to another key.
        strSQL = "UPDATE ConfiguracionEquipo SET "
        strSQL &= " IDLineaVenta = " & IDLineaVenta.ToString & ","
        strSQL &= " IDTipoTarea = " & IDTipoTarea.ToString & ","
        strSQL &= " IDTipoMovimiento = " & IDTipoMovimiento.ToString
        strSQL &= " WHERE IDConfiguracionEquipo = " & IDConfiguracionEquipo.ToString
        strSQL &= " AND IDEquipo = " & IDEquipo.ToString
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT CE.IDConfiguracionEquipo, CE.IDEquipo, E.Nombre AS NombreEquipo, CE.IDLineaVenta, LV.Nombre AS NombreLineaVenta, CE.IDTipoTarea, "
        strSQL &= " TT.Nombre AS NombreTipoTarea, CE.IDTipoMovimiento, TM.Nombre AS NombreTipoMovimiento"
        ' INNER JOINs drop any configuration whose lookup ID has no match in one of the four
        ' tables.
        strSQL &= " FROM ConfiguracionEquipo AS CE INNER JOIN"
        strSQL &= " Equipo AS E ON CE.IDEquipo = E.IDEquipo INNER JOIN"
        strSQL &= " LineaVenta AS LV ON CE.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        strSQL &= " TipoTarea AS TT ON CE.IDTipoTarea = TT.IDTipoTarea INNER JOIN"
        strSQL &= " TipoMovimiento AS TM ON CE.IDTipoMovimiento = TM.IDTipoMovimiento"
        ' The caller's sort is used only when _OrdenValido accepts both parts; otherwise rows come
        ' back in key order.
        If Not _OrdenValido() Then
            strSQL += " ORDER BY CE.IDConfiguracionEquipo,CE.IDEquipo"
        Else
            strSQL = strSQL + " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            _Selecciona = db.SeleccionaDB(strSQL, "ConfiguracionEquipo", Comando)
        Else
            _Selecciona = db.SeleccionaDB(strSQL, "ConfiguracionEquipo")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' The query text comes from _CreaCadenaConsulta, which already applies the ordering.
    ''' </summary>
    Private Function _Selecciona(ByVal _tipoConsulta As TipoConsulta) As DataSet
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = _CreaCadenaConsulta(_tipoConsulta)
        If _EsTransaccion Then
            _Selecciona = db.SeleccionaDB(strSQL, "ConfiguracionEquipo", Comando)
        Else
            _Selecciona = db.SeleccionaDB(strSQL, "ConfiguracionEquipo")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT CE.IDConfiguracionEquipo, CE.IDEquipo, E.Nombre AS NombreEquipo, CE.IDLineaVenta, LV.Nombre AS NombreLineaVenta, CE.IDTipoTarea, "
        strSQL &= " TT.Nombre AS NombreTipoTarea, CE.IDTipoMovimiento, TM.Nombre AS NombreTipoMovimiento"
        strSQL &= " FROM ConfiguracionEquipo AS CE INNER JOIN"
        strSQL &= " Equipo AS E ON CE.IDEquipo = E.IDEquipo INNER JOIN"
        strSQL &= " LineaVenta AS LV ON CE.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        strSQL &= " TipoTarea AS TT ON CE.IDTipoTarea = TT.IDTipoTarea INNER JOIN"
        strSQL &= " TipoMovimiento AS TM ON CE.IDTipoMovimiento = TM.IDTipoMovimiento"
        ' Looks up by the full key, so at most one row is expected.
        strSQL &= " WHERE CE.IDConfiguracionEquipo = " & IDConfiguracionEquipo.ToString
        strSQL &= " AND CE.IDEquipo = " & IDEquipo.ToString
        If _EsTransaccion Then
            _SeleccionaLlave = db.SeleccionaDB(strSQL, "ConfiguracionEquipo", Comando)
        Else
            _SeleccionaLlave = db.SeleccionaDB(strSQL, "ConfiguracionEquipo")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT CE.IDConfiguracionEquipo, CE.IDEquipo, E.Nombre AS NombreEquipo, CE.IDLineaVenta, LV.Nombre AS NombreLineaVenta, CE.IDTipoTarea, "
        strSQL &= " TT.Nombre AS NombreTipoTarea, CE.IDTipoMovimiento, TM.Nombre AS NombreTipoMovimiento"
        strSQL &= " FROM ConfiguracionEquipo AS CE INNER JOIN"
        strSQL &= " Equipo AS E ON CE.IDEquipo = E.IDEquipo INNER JOIN"
        strSQL &= " LineaVenta AS LV ON CE.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        strSQL &= " TipoTarea AS TT ON CE.IDTipoTarea = TT.IDTipoTarea INNER JOIN"
        strSQL &= " TipoMovimiento AS TM ON CE.IDTipoMovimiento = TM.IDTipoMovimiento"
        ' The always-true predicate lets each filter below start with AND; when CampoBusca matches
        ' no Case, no filter is added and every joined row is returned.
        strSQL &= " WHERE 1 = 1"
        Select Case CampoBusca
            ' Val reads the leading number and CLng converts it, so a ValorBusca of "12abc"
            ' becomes 12 and "abc" becomes 0.
            Case "IDConfiguracionEquipo" : strSQL &= " AND CE.IDConfiguracionEquipo = " & CLng(Val(ValorBusca)).ToString
            Case "IDEquipo" : strSQL &= " AND CE.IDEquipo = " & CLng(Val(ValorBusca)).ToString
            ' Name filters are prefix matches; quotes are doubled so a'b becomes 'a''b%', while %
            ' or _ typed in ValorBusca still act as wildcards.
            Case "Equipo" : strSQL &= " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDLineaVenta" : strSQL &= " AND CE.IDLineaVenta = " & CLng(Val(ValorBusca)).ToString
            Case "LineaVenta" : strSQL &= " AND LV.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoTarea" : strSQL &= " AND CE.IDTipoTarea = " & CLng(Val(ValorBusca)).ToString
            Case "TipoTarea" : strSQL &= " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoMovimiento" : strSQL &= " AND CE.IDTipoMovimiento = " & CLng(Val(ValorBusca)).ToString
            Case "TipoMovimiento" : strSQL &= " AND TM.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        If Not _OrdenValido() Then
            strSQL += " ORDER BY CE.IDConfiguracionEquipo,CE.IDEquipo"
        Else
            strSQL = strSQL + " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            _SeleccionaBusca = db.SeleccionaDB(strSQL, "ConfiguracionEquipo", Comando)
        Else
            _SeleccionaBusca = db.SeleccionaDB(strSQL, "ConfiguracionEquipo")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    Private Sub _SeleccionaProceso()
        Dim rs As DataSet = _SeleccionaLlave()
        Dim dt As DataTable
        ' The row is read only when the lookup succeeded; on failure the error from
        ' _SeleccionaLlave is left as it is.
        If Not _Err Then
            dt = rs.Tables(0)
            ' Only the first row is used; the key filter allows at most one.
            If dt.Rows.Count > 0 Then
                IDConfiguracionEquipo = CInt(dt.Rows(0)("IDConfiguracionEquipo"))
                IDEquipo = CInt(dt.Rows(0)("IDEquipo"))
                _NombreEquipo = CStr(dt.Rows(0)("NombreEquipo"))
                IDLineaVenta = CInt(dt.Rows(0)("IDLineaVenta"))
                _NombreLineaVenta = CStr(dt.Rows(0)("NombreLineaVenta"))
                IDTipoTarea = CInt(dt.Rows(0)("IDTipoTarea"))
                _NombreTipoTarea = CStr(dt.Rows(0)("NombreTipoTarea"))
                IDTipoMovimiento = CInt(dt.Rows(0)("IDTipoMovimiento"))
                _NombreTipoMovimiento = CStr(dt.Rows(0)("NombreTipoMovimiento"))

            Else
                ' No row, because the key is absent or a join found no lookup match, becomes an
                ' error carrying the key: IDEquipo 3 with IDConfiguracionEquipo 7 appends "3,7".
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionEquipo para el IDEquipo,IDConfiguracionEquipo,IDTipoIngreso "
                _ErrorStr &= IDEquipo.ToString & "," & IDConfiguracionEquipo.ToString
            End If
        End If
        ' The dataset and table are released whether or not the lookup succeeded.
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Private Function _Maximo() As Long
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        ' The maximum is taken only among rows of the current IDEquipo.
        strSQL = "SELECT Max(IDConfiguracionEquipo) FROM ConfiguracionEquipo"
        strSQL &= " WHERE IDEquipo = " & IDEquipo.ToString
        Dim s As String
        If _EsTransaccion Then
            s = db.CampoDB(strSQL, Comando)
        Else
            s = db.CampoDB(strSQL)
        End If
        ' CampoDB returns text; Val gives 0 when it holds no leading number, so stored values 1, 2
        ' and 5 give 5, and a result with no number gives 0.
        _Maximo = CLng(Val(s))
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT CE.IDConfiguracionEquipo, CE.IDEquipo, E.Nombre AS NombreEquipo, CE.IDLineaVenta, LV.Nombre AS NombreLineaVenta, CE.IDTipoTarea, "
        strSQL &= " TT.Nombre AS NombreTipoTarea, CE.IDTipoMovimiento, TM.Nombre AS NombreTipoMovimiento"
        strSQL &= " FROM ConfiguracionEquipo AS CE INNER JOIN"
        strSQL &= " Equipo AS E ON CE.IDEquipo = E.IDEquipo INNER JOIN"
        strSQL &= " LineaVenta AS LV ON CE.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        strSQL &= " TipoTarea AS TT ON CE.IDTipoTarea = TT.IDTipoTarea INNER JOIN"
        strSQL &= " TipoMovimiento AS TM ON CE.IDTipoMovimiento = TM.IDTipoMovimiento"
        strSQL &= " WHERE 1 = 1"
        ' An Integer compared with Nothing is compared with 0, so a zero ID means no filter:
        ' IDEquipo 4 with IDConfiguracionEquipo 0 returns every configuration of IDEquipo 4.
        If IDEquipo <> Nothing Then
            strSQL &= " AND CE.IDEquipo = " & IDEquipo.ToString
        End If
        If IDConfiguracionEquipo <> Nothing Then
            strSQL &= " AND CE.IDConfiguracionEquipo = " & IDConfiguracionEquipo.ToString
        End If
        If Not _OrdenValido() Then
            strSQL += " ORDER BY CE.IDConfiguracionEquipo,CE.IDEquipo"
        Else
            strSQL = strSQL + " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = db.SeleccionaDB(strSQL, "ConfiguracionEquipo", Comando)
        Else
            _SeleccionaBuscaGeneral = db.SeleccionaDB(strSQL, "ConfiguracionEquipo")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' Turns a TipoBusqueda position into the CampoBusca text that _SeleccionaBusca expects. A
    ''' value outside 0 to 8 returns Nothing, which matches no Case there and so searches
    ''' unfiltered.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDConfiguracionEquipo
                _ComboSeleccion = "IDConfiguracionEquipo"
            Case TipoBusqueda.IDEquipo
                _ComboSeleccion = "IDEquipo"
            Case TipoBusqueda.Equipo
                _ComboSeleccion = "Equipo"
            Case TipoBusqueda.IDLineaVenta
                _ComboSeleccion = "IDLineaVenta"
            Case TipoBusqueda.LineaVenta
                _ComboSeleccion = "LineaVenta"
            Case TipoBusqueda.IDTipoTarea
                _ComboSeleccion = "IDTipoTarea"
            Case TipoBusqueda.TipoTarea
                _ComboSeleccion = "TipoTarea"
            Case TipoBusqueda.IDTipoMovimiento
                _ComboSeleccion = "IDTipoMovimiento"
            Case TipoBusqueda.TipoMovimiento
                _ComboSeleccion = "TipoMovimiento"
        End Select

    End Function

    Private Function _CreaCadenaConsulta(ByVal _TipoConsulta As TipoConsulta) As String
        Select Case _TipoConsulta
            Case [TipoConsulta].PorTipoDeMovimiento
                _CreaCadenaConsulta = "SELECT CE.IDConfiguracionEquipo, CE.IDEquipo, E.Nombre AS NombreEquipo, CE.IDLineaVenta, LV.Nombre AS NombreLineaVenta, CE.IDTipoTarea, "
                _CreaCadenaConsulta &= " TT.Nombre AS NombreTipoTarea, CE.IDTipoMovimiento, TM.Nombre AS NombreTipoMovimiento"
                _CreaCadenaConsulta &= " FROM ConfiguracionEquipo AS CE INNER JOIN"
                _CreaCadenaConsulta &= " Equipo AS E ON CE.IDEquipo = E.IDEquipo INNER JOIN"
                _CreaCadenaConsulta &= " LineaVenta AS LV ON CE.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
                _CreaCadenaConsulta &= " TipoTarea AS TT ON CE.IDTipoTarea = TT.IDTipoTarea INNER JOIN"
                _CreaCadenaConsulta &= " TipoMovimiento AS TM ON CE.IDTipoMovimiento = TM.IDTipoMovimiento"
                ' The & operator converts each Integer to digits. All three filters are always
                ' applied, so an unset IDTipoTarea is matched literally as 0, unlike in
                ' SeleccionaBuscaGeneral.
                _CreaCadenaConsulta &= " WHERE CE.IDEquipo=" & IDEquipo
                _CreaCadenaConsulta &= " AND CE.IDTipoMovimiento=" & IDTipoMovimiento
                _CreaCadenaConsulta &= " AND CE.IDTipoTarea=" & IDTipoTarea
                If Not _OrdenValido() Then
                    _CreaCadenaConsulta += " ORDER BY CE.IDConfiguracionEquipo,CE.IDEquipo"
                Else
                    _CreaCadenaConsulta = _CreaCadenaConsulta + " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If

        End Select
    End Function

    ''' <summary>
    ''' Checks the caller-supplied sort field and direction before either is spliced into a list
    ''' query.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' For strings, = Nothing is also true for an empty string, so an empty part falls back to
        ' the default order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return False
        Dim tipo As String = CStr(TipoOrdena).Trim()
        ' The direction must be ASC or DESC in any letter case, with surrounding spaces ignored: "
        ' desc " passes, "DESCENDING" fails.
        If Not (String.Equals(tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(tipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then Return False
        ' The field list must be comma-separated tokens of word characters, dots and brackets:
        ' "E.Nombre, CE.IDEquipo" passes, while "Nombre DESC" and "Nombre;x" fail.
        Return System.Text.RegularExpressions.Regex.IsMatch(CStr(CampoOrdena), "^\s*[\w\.\[\]]+(\s*,\s*[\w\.\[\]]+)*\s*$")
    End Function


    ''' <summary>
    ''' The public methods only forward; the SQL, the transaction choice and the error copy all
    ''' happen in the private ones.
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

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function
    ''' <summary>
    ''' Overload that picks a fixed query shape instead of the unfiltered list.
    ''' </summary>
    Public Function Selecciona(ByVal _tipoConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(_tipoConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Set both key properties first; on success the name properties become readable.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Returns 0 when no row exists for the current IDEquipo.
    ''' </summary>
    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

    ''' <summary>
    ''' The field names follow TipoBusqueda order, so a position chosen from this list can be passed
    ''' to ComboSeleccion to obtain CampoBusca text.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDConfiguracionEquipo,IDEquipo,Equipo,IDLineaVenta,LineaVenta,IDTipoTarea,TipoTarea,IDTipoMovimiento,TipoMovimiento", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

End Class
