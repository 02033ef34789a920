''' <summary>
''' Maps one row of the ConjuntoAduana table onto properties and builds each INSERT, UPDATE, DELETE
''' and SELECT as a SQL string. Text is quoted through ComillasSQL, and a property equal to Nothing
''' is written as SQL NULL. Each data method gets a database object from TipoDB, runs the string and
''' copies that object's Err and ErrorStr into _Err and _ErrorStr, so callers check those after each
''' call. Setting Comando routes every later statement through that command, and setting Conexion
''' routes reads through that connection. SeleccionaProceso fills the properties from the row keyed
''' by IDConjunto, and Reinicia clears them so the object can be reused.
''' </summary>
Public Class ConjuntoAduana_Class
    Inherits EntidadGenerica_Class

#Region "Propiedades"
    Private _Comando As Object
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    Private _ConConexion As Boolean = False

    ''' <summary>
    ''' Setting this property, even to Nothing, turns on _EsTransaccion. Only this setter assigns
    ''' that private flag, so the object stays bound to the command for all later reads and writes.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Valor As Object)
            _Comando = Valor
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Setting this turns on _ConConexion. Only the SELECT methods and the count use the
    ''' connection, and only when Comando was never set, because the command is checked first;
    ''' inserts, updates and deletes ignore it.
    ''' </summary>
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal Valor As Object)
            _Conexion = Valor
            _ConConexion = True
        End Set
    End Property

    Private _IDConjunto As String
    Public Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
        Set(ByVal Valor As String)
            _IDConjunto = Valor
        End Set
    End Property

    Private _IDEstadoCalidad As String
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Valor As String)
            _IDEstadoCalidad = Valor
        End Set
    End Property

    Private _LoteInterno As String
    Public Property LoteInterno() As String
        Get
            Return _LoteInterno
        End Get
        Set(ByVal Valor As String)
            _LoteInterno = Valor
        End Set
    End Property

    Private _LoteFabricante As String
    Public Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Valor As String)
            _LoteFabricante = Valor
        End Set
    End Property

    Private _LoteProveedor As String
    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Valor As String)
            _LoteProveedor = Valor
        End Set
    End Property

    Private _CajaXConjunto As Integer
    Public Property CajaXConjunto() As Integer
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Valor As Integer)
            _CajaXConjunto = Valor
        End Set
    End Property

    Private _UnidadXCaja As Double
    Public Property UnidadXCaja() As Double
        Get
            ' Rounded to nDECIMALES places both when stored and when read. For example, if
            ' nDECIMALES were 2, storing 2.345678 would read back as 2.35.
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _UnidadXCaja = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Private _FechaCaducidad As Date
    Public Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Valor As Date)
            _FechaCaducidad = Valor
        End Set
    End Property

    Private _Cantidad As Double
    Public Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _Cantidad = Math.Round(Valor, nDECIMALES)
        End Set
    End Property
    Private _NombreEstadoCalidad As String
    ''' <summary>
    ''' Read-only and filled only by _SeleccionaProceso from the joined EstadoCalidad.Nombre;
    ''' _Reinicia leaves it unchanged.
    ''' </summary>
    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property
#End Region
#Region "Metodos Generador"

    Private Sub _Agrega()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cadena As String
        Cadena = "INSERT INTO ConjuntoAduana(IDConjunto, IDEstadoCalidad,"
        Cadena &= " LoteInterno, LoteFabricante, LoteProveedor, CajaXConjunto,"
        Cadena &= " UnidadXCaja,  FechaCaducidad, Cantidad)"
        Cadena &= " VALUES('" & ComillasSQL(IDConjunto) & "',"
        ' VB compares an empty string as equal to Nothing, so empty text is stored as NULL too.
        ' IIf is a function that evaluates both branches, so ComillasSQL runs even when NULL is
        ' chosen.
        Cadena &= IIf(IDEstadoCalidad = Nothing, "NULL", "'" & ComillasSQL(IDEstadoCalidad) & "'") & ","
        Cadena &= IIf(LoteInterno = Nothing, "NULL", "'" & ComillasSQL(LoteInterno) & "'") & ","
        Cadena &= IIf(LoteFabricante = Nothing, "NULL", "'" & ComillasSQL(LoteFabricante) & "'") & ","
        Cadena &= IIf(LoteProveedor = Nothing, "NULL", "'" & ComillasSQL(LoteProveedor) & "'") & ","
        ' For numbers, Nothing compares as zero, so a CajaXConjunto or UnidadXCaja of 0 is
        ' inserted as NULL.
        Cadena &= IIf(CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) & ","
        Cadena &= IIf(UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString) & ","
        ' A Date equals Nothing only at Date.MinValue. That is what an unset FechaCaducidad, or
        ' one loaded from NULL, holds, so that case becomes NULL.
        Cadena &= IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) & ","
        ' Unlike the other columns, a zero Cantidad is inserted as the number 0, not as NULL.
        Cadena &= IIf(Cantidad = Nothing, "0", Cantidad.ToString) & ")"

        ' With Comando set, the statement runs through that command; Conexion plays no part in
        ' writes.
        If _EsTransaccion = True Then
            DB.EjecutaDB(Cadena, Comando)
        Else
            DB.EjecutaDB(Cadena)
        End If
        ' The error state is overwritten on every call, so read _Err right after this method
        ' returns.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by exact IDConjunto. When no row matches, nothing in this method flags an error.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cadena As String
        Cadena = "DELETE FROM ConjuntoAduana"
        Cadena &= " WHERE IDConjunto = '" & ComillasSQL(IDConjunto) & "'"
        If _EsTransaccion = True Then
            DB.EjecutaDB(Cadena, Comando)
        Else
            DB.EjecutaDB(Cadena)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites every column of the row keyed by IDConjunto from the current properties, so load
    ''' the row with SeleccionaProceso first or any unset field becomes NULL.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cadena As String
        Cadena = "UPDATE ConjuntoAduana SET"
        Cadena &= " IDEstadoCalidad    = " & IIf(IDEstadoCalidad = Nothing, "NULL", "'" & ComillasSQL(IDEstadoCalidad) & "'") & ","
        Cadena &= " LoteInterno        = " & IIf(LoteInterno = Nothing, "NULL", "'" & ComillasSQL(LoteInterno) & "'") & ","
        Cadena &= " LoteFabricante     = " & IIf(LoteFabricante = Nothing, "NULL", "'" & ComillasSQL(LoteFabricante) & "'") & ","
        Cadena &= " LoteProveedor      = " & IIf(LoteProveedor = Nothing, "NULL", "'" & ComillasSQL(LoteProveedor) & "'") & ","
        Cadena &= " CajaXConjunto      = " & IIf(CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) & ","
        Cadena &= " UnidadXCaja        = " & IIf(UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString) & ","
        Cadena &= " FechaCaducidad     = " & IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) & ","
        ' Here a zero Cantidad becomes NULL, whereas _Agrega writes 0.
        Cadena &= " Cantidad           = " & IIf(Cantidad = Nothing, "NULL", Cantidad.ToString)
        Cadena &= " WHERE IDConjunto = '" & ComillasSQL(IDConjunto) & "'"

        If _EsTransaccion = True Then
            DB.EjecutaDB(Cadena, Comando)
        Else
            DB.EjecutaDB(Cadena)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every row with the quality state name joined in. The LEFT OUTER JOIN keeps rows
    ''' whose IDEstadoCalidad is NULL or has no match, and gives them a NULL NombreEstadoCalidad.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim Cadena As String

        Cadena = "SELECT  CA.IDConjunto, CA.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CA.LoteInterno, CA.LoteFabricante, CA.LoteProveedor, CA.CajaXConjunto, CA.UnidadXCaja, " _
        & " CA.FechaCaducidad, CA.Cantidad" _
        & " FROM ConjuntoAduana AS CA LEFT OUTER JOIN EstadoCalidad AS EC ON CA.IDEstadoCalidad = EC.IDEstadoCalidad"

        ' A custom order needs both CampoOrdena and TipoOrdena. If either is Nothing or empty,
        ' rows are sorted by IDConjunto.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena &= " ORDER BY IDConjunto"
        Else
            Cadena = Cadena & " ORDER BY " & ClausulaOrden()
        End If
        ' The command is tried first, then the connection, then a call that passes neither.
        If _EsTransaccion = True Then
            _Selecciona = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Comando)
        ElseIf _ConConexion = True Then
            _Selecciona = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Conexion)
        Else
            _Selecciona = DB.SeleccionaDB(Cadena, "ConjuntoAduana")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    ''' <summary>
    ''' Same columns and join as _Selecciona, but limited to rows whose IDConjunto matches exactly;
    ''' _SeleccionaProceso reads its first row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim Cadena As String
        Cadena = "SELECT CA.IDConjunto, CA.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CA.LoteInterno, CA.LoteFabricante, CA.LoteProveedor, CA.CajaXConjunto, CA.UnidadXCaja, " _
        & " CA.FechaCaducidad, CA.Cantidad" _
        & " FROM ConjuntoAduana AS CA LEFT OUTER JOIN EstadoCalidad AS EC ON CA.IDEstadoCalidad = EC.IDEstadoCalidad"

        Cadena &= " WHERE CA.IDConjunto = '" & ComillasSQL(IDConjunto) & "'"
        If _EsTransaccion = True Then
            _SeleccionaLlave = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Comando)
        ElseIf _ConConexion = True Then
            _SeleccionaLlave = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Conexion)
        Else
            _SeleccionaLlave = DB.SeleccionaDB(Cadena, "ConjuntoAduana")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim Cadena As String
        Cadena = "SELECT CA.IDConjunto, CA.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CA.LoteInterno, CA.LoteFabricante, CA.LoteProveedor, CA.CajaXConjunto, CA.UnidadXCaja, " _
        & " CA.FechaCaducidad, CA.Cantidad" _
        & " FROM ConjuntoAduana AS CA LEFT OUTER JOIN EstadoCalidad AS EC ON CA.IDEstadoCalidad = EC.IDEstadoCalidad WHERE 1=1"

        ' Only a CampoBusca of IDConjunto adds a filter: a prefix match on ValorBusca, so ABC
        ' finds ABC1 and ABC-9. Any other CampoBusca returns every row.
        Select Case CampoBusca
            Case "IDConjunto"
                Cadena &= " AND IDConjunto LIKE '" & ComillasSQL(ValorBusca) & "%'"
        End Select
        ' Without a sort field the default order is used.
        If CampoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY IDConjunto"
        Else
            ' Only CampoOrdena is checked here. If TipoOrdena is Nothing, ClausulaOrden falls back
            ' to ASC.
            Cadena = Cadena & " ORDER BY " & ClausulaOrden()
        End If
        If _EsTransaccion = True Then
            _SeleccionaBusca = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Comando)
        ElseIf _ConConexion = True Then
            _SeleccionaBusca = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Conexion)
        Else
            _SeleccionaBusca = DB.SeleccionaDB(Cadena, "ConjuntoAduana")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    ''' <summary>
    ''' Loads the properties from the row found by _SeleccionaLlave, so IDConjunto must be set
    ''' before calling.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        Dim dt As DataTable

        ds = _SeleccionaLlave()
        If _Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then

                IDConjunto = dt.Rows(0)("IDConjunto")
                ' A NULL column becomes Nothing, which the typed setters hold as Nothing for text,
                ' 0 for numbers and Date.MinValue for the date. _Agrega and _Modifica turn each of
                ' these back into NULL.
                IDEstadoCalidad = IIf(dt.Rows(0).IsNull("IDEstadoCalidad"), Nothing, dt.Rows(0)("IDEstadoCalidad"))
                _NombreEstadoCalidad = IIf(dt.Rows(0).IsNull("NombreEstadoCalidad"), Nothing, dt.Rows(0)("NombreEstadoCalidad"))
                LoteInterno = IIf(dt.Rows(0).IsNull("LoteInterno"), Nothing, dt.Rows(0)("LoteInterno"))
                LoteFabricante = IIf(dt.Rows(0).IsNull("LoteFabricante"), Nothing, dt.Rows(0)("LoteFabricante"))
                LoteProveedor = IIf(dt.Rows(0).IsNull("LoteProveedor"), Nothing, dt.Rows(0)("LoteProveedor"))
                CajaXConjunto = IIf(dt.Rows(0).IsNull("CajaXConjunto"), Nothing, dt.Rows(0)("CajaXConjunto"))
                UnidadXCaja = IIf(dt.Rows(0).IsNull("UnidadXCaja"), Nothing, dt.Rows(0)("UnidadXCaja"))
                FechaCaducidad = IIf(dt.Rows(0).IsNull("FechaCaducidad"), Nothing, dt.Rows(0)("FechaCaducidad"))
                Cantidad = IIf(dt.Rows(0).IsNull("Cantidad"), Nothing, dt.Rows(0)("Cantidad"))

            Else
                ' A missing row is reported as an error with this message, and the properties keep
                ' the values they had before the call.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConjuntoAduana para el IDConjunto " & IDConjunto
            End If
        End If
        ' dt is still Nothing when the query failed, so each object is checked before it is
        ' disposed.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Filters come from the properties themselves: a prefix match on IDConjunto and LoteInterno,
    ''' and an exact match on IDEstadoCalidad. Each filter is added only when that property is
    ''' neither Nothing nor empty, so call Reinicia first to drop values left from an earlier load.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim Cadena As String

        Cadena = "SELECT  CA.IDConjunto, CA.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CA.LoteInterno, CA.LoteFabricante, CA.LoteProveedor, CA.CajaXConjunto, CA.UnidadXCaja, " _
        & " CA.FechaCaducidad, CA.Cantidad" _
        & " FROM ConjuntoAduana AS CA LEFT OUTER JOIN EstadoCalidad AS EC ON CA.IDEstadoCalidad = EC.IDEstadoCalidad" _
        & " WHERE 1 = 1"
        If IDConjunto <> Nothing Then
            Cadena = Cadena & " AND IDConjunto LIKE '" & ComillasSQL(IDConjunto) & "%'"
        End If

        If IDEstadoCalidad <> Nothing Then
            ' The CA prefix is needed because the joined EstadoCalidad table also has an
            ' IDEstadoCalidad column, which would make the bare name ambiguous.
            Cadena = Cadena & " AND CA.IDEstadoCalidad = '" & ComillasSQL(IDEstadoCalidad) & "'"
        End If

        If LoteInterno <> Nothing Then
            Cadena = Cadena & " AND LoteInterno LIKE '" & ComillasSQL(LoteInterno) & "%'"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY IDConjunto"
        Else
            Cadena = Cadena & " ORDER BY " & ClausulaOrden()
        End If

        If _EsTransaccion = True Then
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Comando)
        ElseIf _ConConexion = True Then
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Conexion)
        Else
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(Cadena, "ConjuntoAduana")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    ''' <summary>
    ''' Clears the editable properties and the error state. NombreEstadoCalidad and the Comando and
    ''' Conexion bindings stay as they were.
    ''' </summary>
    Private Sub _Reinicia()
        IDConjunto = Nothing
        IDEstadoCalidad = Nothing
        LoteInterno = Nothing
        LoteFabricante = Nothing
        LoteProveedor = Nothing
        CajaXConjunto = Nothing
        UnidadXCaja = Nothing
        Cantidad = Nothing
        FechaCaducidad = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub
#End Region
#Region "Funciones de apoyo generador"

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal; for example, it's
    ''' becomes it''s.
    ''' </summary>
    Private Function ComillasSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    Private Function ClausulaOrden() As String
        ' Splits a dotted name and brackets each part. For example, CA.[Fecha] becomes
        ' [CA].[Fecha], and a part such as a]b becomes [a]]b].
        Dim Partes() As String = Split(CStr(CampoOrdena), ".")
        For i As Integer = 0 To Partes.Length - 1
            Dim Parte As String = Trim(Partes(i))
            ' A part that is already bracketed is unwrapped and its ]] unescaped first, so it is
            ' not bracketed twice.
            If Parte.Length >= 2 AndAlso Parte.StartsWith("[") AndAlso Parte.EndsWith("]") Then
                Parte = Replace(Parte.Substring(1, Parte.Length - 2), "]]", "]")
            End If
            Partes(i) = "[" & Replace(Parte, "]", "]]") & "]"
        Next
        Dim Tipo As String = UCase(Trim(CStr(TipoOrdena)))
        ' Any value other than DESC, including Nothing, empty or desc with spaces before trimming,
        ' sorts ascending; for example, " desc " is trimmed and upper-cased to DESC.
        If Tipo <> "DESC" Then
            Tipo = "ASC"
        End If
        Return Join(Partes, ".") & " " & Tipo
    End Function

    Private Function _CreaCadenaCuentaPorLlave() As String

        Dim Cadena As String

        ' Counts the rows with exactly this IDConjunto, so the result shows whether that key
        ' already exists.
        Cadena = "SELECT Count(*) AS nRegistros" & " FROM ConjuntoAduana" & " WHERE IDConjunto = '" & ComillasSQL(IDConjunto) & "'"
        Return Cadena
    End Function

    ''' <summary>
    ''' Only CuentaPorLlave is defined. For any other value, Cadena stays Nothing and that is what
    ''' the method returns.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim Cadena As String
        Select Case OpcionCuenta
            Case Is = OpcionCuenta.CuentaPorLlave
                Cadena = _CreaCadenaCuentaPorLlave()
        End Select
        Return Cadena
    End Function

    ''' <summary>
    ''' Runs the count string and returns the value read into an Integer, typed as Double. A failed
    ''' query returns 0 and sets _Err, while a successful one leaves _Err as it was.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cadOuter As String
        Dim DB As Object
        Dim Cadena As String
        Dim ds As DataSet
        Dim dt As DataTable
        Dim nRegistros As Integer = 0

        DB = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()
        Cadena = _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion = True Then
            ds = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Comando)
        ElseIf _ConConexion = True Then
            ds = DB.SeleccionaDB(Cadena, "ConjuntoAduana", Conexion)
        Else
            ds = DB.SeleccionaDB(Cadena, "ConjuntoAduana")
        End If
        ' Unlike the other methods, _Err and _ErrorStr are copied only on failure, so an earlier
        ' error stays set after a successful count.
        If Not DB.err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which is stored as 0 in the Integer.
                nRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0)("nRegistros"))
            End If
        Else
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        End If
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        Return nRegistros

    End Function
#End Region
#Region "Metodos"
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

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub
#End Region
#Region "Funciones de apoyo"

    ''' <summary>
    ''' Pass OpcionCuenta.CuentaPorLlave with IDConjunto set; a result above 0 means a row with that
    ''' key exists.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region

    ''' <summary>
    ''' Selects which count string _CreaCuentaCondicion builds; CuentaPorLlave is its only member.
    ''' </summary>
    Public Enum OpcionCuenta As Integer
        CuentaPorLlave = 0
    End Enum
End Class
