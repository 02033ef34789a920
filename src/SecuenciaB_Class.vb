' Keeps one sequence row per warehouse (IDBodega) in one of three tables chosen by the
' constructor, offers insert, update, delete, query and search over it, and builds the next
' formatted sequence string. GeneraSecuencia reads the stored row and looks up its period class,
' then either increments or restarts the counter. It writes the counter back with _Modifica and
' joins the prefix, a date or warehouse-code segment, and the zero-padded counter. Every database
' step writes the shared _Err and _ErrorStr, and each later step runs only while _Err is false.
' Assigning Comando sends every statement except the search through that command.
Partial Public Class SecuenciaB_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Command object passed to EjecutaDB and SeleccionaDB while _EsTransaccion is true.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Set to False by the constructor; becomes true once Comando is assigned and nothing in this
    ''' class sets it back.
    ''' </summary>
    Private _EsTransaccion As Boolean
    Private _IDBodega As Int64
    Private _IDPeriodoSecuencia As Integer
    Private _Secuencia As Int64
    Private _FechaInicioSecuencia As Date
    Private _Prefijo As String
    Private _ValorInicial As Int64
    Private _NombreTabla As String
    ''' <summary>
    ''' Result that GeneraSecuencia returns; Nothing means no number has been built yet in the
    ''' current attempt.
    ''' </summary>
    Private _sSecuencia As String
    Private _NombreBodega As String
    Private _NombrePeriodo As String
    ''' <summary>
    ''' Sequence-type key found by _TipoSecuenciaB from the table name; together with IDBodega it
    ''' selects the configuration row.
    ''' </summary>
    Private _IDTipoSecuenciaB As Integer
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Assigning any value, even Nothing, makes later statements use the overloads that
            ' take Comando.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Int64)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDPeriodoSecuencia() As Integer
        Get
            Return _IDPeriodoSecuencia
        End Get
        Set(ByVal Value As Integer)
            _IDPeriodoSecuencia = Value
        End Set
    End Property
    Public Property Secuencia() As Int64
        Get
            Return _Secuencia
        End Get
        Set(ByVal Value As Int64)
            _Secuencia = Value
        End Set
    End Property
    Public Property FechaInicioSecuencia() As Date
        Get
            Return _FechaInicioSecuencia
        End Get
        Set(ByVal Value As Date)
            _FechaInicioSecuencia = Value
        End Set
    End Property
    Public Property Prefijo() As String
        Get
            Return _Prefijo
        End Get
        Set(ByVal Value As String)
            _Prefijo = Value
        End Set
    End Property
    Public Property ValorInicial() As Int64
        Get
            Return _ValorInicial
        End Get
        Set(ByVal Value As Int64)
            _ValorInicial = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled only by _SeleccionaProceso, from the joined Bodega name.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombrePeriodo() As String
        Get
            Return _NombrePeriodo
        End Get
    End Property
    Private Sub _Agrega()
        Dim Cnn As Object = General_Module.TipoDB("strConnSQL")
        ' Numbers go in as text and Prefijo has single quotes doubled, so O'A is written as 'O''A'
        ' and stored as O'A.
        Dim sSQL As String = "INSERT INTO " & _NombreTabla & "(IDBodega,IDPeriodoSecuencia,"
        sSQL = sSQL & " Secuencia,FechaInicioSecuencia,Prefijo,ValorInicial)"
        sSQL = sSQL & " VALUES ("
        sSQL = sSQL & IDBodega.ToString & ","
        sSQL = sSQL & IDPeriodoSecuencia.ToString & ","
        sSQL = sSQL & Me.Secuencia.ToString & ","
        sSQL = sSQL & FormateaFecha(FechaInicioSecuencia) & ","
        sSQL = sSQL & "'" & Replace(Prefijo, "'", "''") & "',"
        sSQL = sSQL & ValorInicial.ToString & ")"
        If _EsTransaccion Then
            Cnn.EjecutaDB(sSQL, Comando)
        Else
            Cnn.EjecutaDB(sSQL)
        End If
        ' Error state is copied from the connection object after every statement, so callers check
        ' _Err right after Agrega.
        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr
    End Sub
    Private Sub _Elimina()
        Dim Cnn As Object = General_Module.TipoDB("strConnSQL")
        Dim sSQL As String
        ' Every row of the table with this IDBodega is removed; IDBodega is the only key used.
        sSQL = "DELETE FROM " & _NombreTabla
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString
        If _EsTransaccion Then
            Cnn.EjecutaDB(sSQL, Comando)
        Else
            Cnn.EjecutaDB(sSQL)
        End If
        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr
    End Sub
    Private Sub _Modifica()
        Dim Cnn As Object = General_Module.TipoDB("strConnSQL")
        Dim sSQL As String
        ' Writes every column except IDBodega, keyed by IDBodega; the counter methods rely on it
        ' to save the advanced or restarted value before the string is built.
        sSQL = "UPDATE " & _NombreTabla & " SET "
        sSQL = sSQL & " IDPeriodoSecuencia = " & IDPeriodoSecuencia.ToString & ","
        sSQL = sSQL & " Secuencia = " & Me.Secuencia.ToString & ","
        sSQL = sSQL & " FechaInicioSecuencia = " & _
                   FormateaFecha(FechaInicioSecuencia) & ","
        sSQL = sSQL & " Prefijo = '" & Replace(Prefijo, "'", "''") & "',"
        sSQL = sSQL & " ValorInicial = " & ValorInicial.ToString
        sSQL = sSQL & " WHERE IDBodega = " & _
               IDBodega.ToString
        If _EsTransaccion Then
            Cnn.EjecutaDB(sSQL, Comando)
        Else
            Cnn.EjecutaDB(sSQL)
        End If
        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr
    End Sub
    ''' <summary>
    ''' Columns and names that _SeleccionaProceso reads; the sequence table is S.
    ''' </summary>
    Private Function _CadenaSelecciona() As String
        Dim sql As String = "SELECT S.IDBodega, B.Nombre AS NombreBodega,"
        sql = sql & " S.IDPeriodoSecuencia, PS.Nombre AS NombrePeriodo, S.Secuencia,"
        sql = sql & " S.FechaInicioSecuencia, S.Prefijo, S.ValorInicial"
        sql = sql & " FROM " & _NombreTabla & " AS S"
        ' Inner joins drop a sequence row whose warehouse or period has no match, so a key lookup
        ' for that warehouse returns no rows.
        sql = sql & " INNER JOIN Bodega AS B ON S.IDBodega = B.IDBodega"
        sql = sql & " INNER JOIN PeriodoSecuencia AS PS ON S.IDPeriodoSecuencia = PS.IDPeriodoSecuencia"
        Return sql
    End Function
    Private Function _Orden() As String
        ' If either the field or the direction is Nothing, rows are ordered by S.IDBodega.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return " ORDER BY S.IDBodega"
        Return " ORDER BY " & CampoOrdena & " " & TipoOrdena
    End Function
    ''' <summary>
    ''' Shared by _Selecciona, _SeleccionaLlave and _CuentaPorCondicion; it picks the overload by
    ''' _EsTransaccion and copies the error state, so callers test _Err before reading the DataSet.
    ''' </summary>
    Private Function _Consulta(ByVal sql As String) As DataSet
        Dim Cnn As Object = TipoDB("strConnSQL")
        Dim rs As DataSet
        If _EsTransaccion Then
            rs = Cnn.SeleccionaDB(sql, _NombreTabla, Comando)
        Else
            rs = Cnn.SeleccionaDB(sql, _NombreTabla)
        End If
        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr
        Return rs
    End Function
    Private Function _Selecciona() As DataSet
        Return _Consulta(_CadenaSelecciona() & _Orden())
    End Function
    Private Function _SeleccionaLlave() As DataSet
        Return _Consulta(_CadenaSelecciona() & " WHERE S.IDBodega = " & IDBodega.ToString)
    End Function
    ''' <summary>
    ''' Rows whose CampoBusca field (a ComboSeleccion name) matches ValorBusca: numbers by value,
    ''' text by prefix. The text goes in as a parameter.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim rs As New DataSet
        ' WHERE 1 = 1 lets each case append with AND; a CampoBusca matching no case adds no
        ' filter, so every row is returned.
        Dim sql As String = _CadenaSelecciona() & " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDBodega", "IDPeriodoSecuencia", "Secuencia", "ValorInicial"
                ' Val reads only the leading number, so "12abc" searches for 12 and text without
                ' leading digits searches for 0.
                sql = sql & " AND S." & CampoBusca & " = " & Val(ValorBusca).ToString
            Case "Bodega"
                sql = sql & " AND B.Nombre LIKE @Valor"
            Case "PeriodoSecuencia"
                sql = sql & " AND PS.Nombre LIKE @Valor"
            Case "FechaInicioSecuencia", "Prefijo"
                sql = sql & " AND S." & CampoBusca & " LIKE @Valor"
        End Select
        sql = sql & _Orden()
        ' This search opens its own SqlConnection through ConectaSqlDB and does not pass Comando,
        ' even when _EsTransaccion is true.
        Dim cn As System.Data.SqlClient.SqlConnection = TipoDB("strConnSQL").ConectaSqlDB("strConnSQL")
        Try
            Dim da As New System.Data.SqlClient.SqlDataAdapter(sql, cn)
            ' The parameter is added in every case, and numeric branches simply don't reference
            ' it; with "Bod" the pattern is "Bod%", matching values that start with Bod.
            da.SelectCommand.Parameters.AddWithValue("@Valor", ValorBusca & "%")
            da.Fill(rs, _NombreTabla)
            ' A successful fill clears any error left by an earlier call.
            _Err = False
            _ErrorStr = Nothing
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            ' The connection is disposed whether the fill succeeded or threw; after an error the
            ' returned DataSet is empty.
            cn.Dispose()
        End Try
        Return rs
    End Function
    ''' <summary>
    ''' Returns 0 when the query fails, returns no row or yields a null count; otherwise the count
    ''' is converted to Double.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim rs As DataSet = _Consulta(_CreaCuentaCondicion(OpcionCuenta, CadenaOuter()))
        If Not _Err AndAlso rs.Tables(0).Rows.Count > 0 AndAlso Not rs.Tables(0).Rows(0).IsNull("nRegistros") Then
            Return rs.Tables(0).Rows(0).Item("nRegistros")
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Loads the row for IDBodega into the public properties, including the read-only names; a
    ''' missing row sets _Err with a message naming the table and warehouse.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim rs As DataSet = _SeleccionaLlave()
        Dim rw As DataTable
        If Not _Err Then
            rw = rs.Tables(0)
            If rw.Rows.Count > 0 Then
                IDBodega = rw.Rows(0).Item("IDBodega")
                _NombreBodega = rw.Rows(0).Item("NombreBodega")
                IDPeriodoSecuencia = rw.Rows(0).Item("IDPeriodoSecuencia")
                _NombrePeriodo = rw.Rows(0).Item("NombrePeriodo")
                Me.Secuencia = rw.Rows(0).Item("Secuencia")
                FechaInicioSecuencia = rw.Rows(0).Item("FechaInicioSecuencia")
                Prefijo = rw.Rows(0).Item("Prefijo")
                ValorInicial = rw.Rows(0).Item("ValorInicial")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & _
                            _NombreTabla & " para la bodega " & _
                            IDBodega.ToString
            End If
        End If
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not rw Is Nothing Then
            rw.Dispose()
            rw = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Maps a TipoBusqueda index to the field name that _SeleccionaBusca recognises; an index
    ''' outside 0 to 7 falls through and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return "IDBodega"
            Case TipoBusqueda.Bodega
                Return "Bodega"
            Case TipoBusqueda.IDPeriodoSecuencia
                Return "IDPeriodoSecuencia"
            Case TipoBusqueda.PeriodoSecuencia
                Return "PeriodoSecuencia"
            Case TipoBusqueda.Secuencia
                Return "Secuencia"
            Case TipoBusqueda.FechaInicioSecuencia
                Return "FechaInicioSecuencia"
            Case TipoBusqueda.Prefijo
                Return "Prefijo"
            Case TipoBusqueda.ValorInicial
                Return "ValorInicial"
        End Select
    End Function
    ''' <summary>
    ''' IDBodega, the table name and the read-only names are kept, so the same warehouse can be
    ''' loaded again.
    ''' </summary>
    Private Sub _Reinicia()
        _IDPeriodoSecuencia = Nothing
        _FechaInicioSecuencia = Nothing
        _Secuencia = Nothing
        _Prefijo = Nothing
        _ValorInicial = Nothing
        _Err = Nothing
        _ErrorStr = Nothing
    End Sub
    ''' <summary>
    ''' Order matches the list in ComboBusqueda, so index 1 is Bodega in both and index 7 is
    ''' ValorInicial.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDPeriodoSecuencia
        PeriodoSecuencia
        Secuencia
        FechaInicioSecuencia
        Prefijo
        ValorInicial
    End Enum
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPrefijo
    End Enum
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, _
                                          ByVal cadOuter As String) As String
        ' CuentaPorLlave counts rows for this IDBodega; CuentaPrefijo counts rows with the same
        ' Prefijo across every warehouse in the table.
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                Dim sql As String = "SELECT Count(*) AS nRegistros"
                sql = sql & " FROM " & _NombreTabla
                sql = sql & " WHERE IDBodega = " & IDBodega.ToString
                Return sql
            Case OpcionCuenta.CuentaPrefijo
                Dim sql As String = "SELECT Count(*) AS nRegistros"
                sql = sql & " FROM " & _NombreTabla
                sql = sql & " WHERE Prefijo = '" & Replace(Prefijo, "'", "''") & "'"
                Return sql
        End Select
    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
    ''' <summary>
    ''' Normalises to exactly eight characters: shorter text is padded on the right with zeros and
    ''' longer text is cut to its first eight, so "AB1" becomes "AB100000" and "ABCDEFGHIJ" becomes
    ''' "ABCDEFGH"; Nothing becomes "00000000".
    ''' </summary>
    Private Sub _ValidaNmonico(ByRef sNmonico As String)
        If sNmonico <> Nothing Then
            Select Case sNmonico.Length
                Case 1
                    sNmonico = sNmonico & "0000000"
                Case 2
                    sNmonico = sNmonico & "000000"
                Case 3
                    sNmonico = sNmonico & "00000"
                Case 4
                    sNmonico = sNmonico & "0000"
                Case 5
                    sNmonico = sNmonico & "000"
                Case 6
                    sNmonico = sNmonico & "00"
                Case 7
                    sNmonico = sNmonico & "0"
                Case 8
                    sNmonico = sNmonico
                Case Else
                    sNmonico = Mid(sNmonico, 1, 8)
            End Select
        Else
            sNmonico = "00000000"
        End If
    End Sub
    ''' <summary>
    ''' Loads the warehouse by IDBodega and takes its Nmonico; on failure sNmonico stays unchanged
    ''' and the warehouse's error is copied here.
    ''' </summary>
    Private Sub _NmonicoBodega(ByRef sNmonico As String)
        Dim Bodega As New Bodega_Class
        Bodega.IDBodega = IDBodega
        Bodega.SeleccionaProceso()
        If Not Bodega.Err Then
            sNmonico = Bodega.Nmonico
            _ValidaNmonico(sNmonico)
        Else
            _Err = Bodega.Err
            _ErrorStr = Bodega.ErrorStr
        End If
        Bodega = Nothing
    End Sub
    ''' <summary>
    ''' Picks the middle segment from the configuration row for this warehouse and sequence type,
    ''' then prepends it and the prefix to the padded counter already in _sSecuencia.
    ''' </summary>
    Private Sub _ConfiguracionSecuenciaB(ByVal dFechaHoy As Date)
        Dim Config As New ConfiguracionSecuenciaB_Class
        Config.IDBodega = IDBodega
        Config.IDTipoSecuenciaB = _IDTipoSecuenciaB
        Config.SeleccionaProceso()
        Dim sFecha As String
        If Not Config.Err Then
            ' Mes is checked only when Anio is "SI", and Dia only when Mes is "SI", so Anio and
            ' Dia without Mes still gives the YYYY form.
            If Config.Anio = "SI" Then
                If Config.Mes = "SI" Then
                    If Config.Dia = "SI" Then
                        sFecha = FormatoYYYYMMDD(dFechaHoy)
                    Else
                        sFecha = FormatoYYYYMM(dFechaHoy)
                    End If
                Else
                    sFecha = FormatoYYYY(dFechaHoy)
                End If
            Else
                ' Without the year flag the segment is the eight-character warehouse code, or
                ' eight zeros when that flag is not "SI".
                If Config.NmonicoBodega = "SI" Then
                    _NmonicoBodega(sFecha)
                Else
                    sFecha = "00000000"
                End If
            End If
            ' The string is assembled only if nothing failed; for example prefix "A", segment
            ' "AB100000" and counter "000042" give "AAB100000000042".
            If Not Err Then _sSecuencia = _Prefijo & sFecha & _sSecuencia
        Else
            _Err = Config.Err
            _ErrorStr = Config.ErrorStr
        End If
        Config = Nothing
    End Sub
    ''' <summary>
    ''' Counts configuration rows for this warehouse and sequence type; when there are none the
    ''' segment defaults to today in YYYYMMDD form.
    ''' </summary>
    Private Sub _ExisteConfiguracionSecuenciaB(ByVal dFechaHoy As Date)
        Dim Config As New ConfiguracionSecuenciaB_Class
        Config.IDBodega = IDBodega
        Config.IDTipoSecuenciaB = _IDTipoSecuenciaB
        Dim nReg As Long = CLng(Config.CuentaPorCondicion(ConfiguracionSecuenciaB_Class.OpcionCuenta.CuentaPorLlave))
        If Not Config.Err Then
            If nReg > 0 Then
                _ConfiguracionSecuenciaB(dFechaHoy)
            Else
                Dim sFecha As String = FormatoYYYYMMDD(dFechaHoy)
                _sSecuencia = _Prefijo & sFecha & _sSecuencia
            End If
        Else
            _Err = Config.Err
            _ErrorStr = Config.ErrorStr
        End If
        Config = Nothing
    End Sub
    Private Sub _TipoSecuenciaB()
        ' The sequence-type row is found by a Nombre equal to the table name, so each of the three
        ' tables gets its own type ID.
        Dim TipoB As New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaB)
        TipoB.Nombre = _NombreTabla
        TipoB.SeleccionaProceso(True)
        If Not TipoB.Err Then
            _IDTipoSecuenciaB = TipoB.ID
        Else
            _Err = TipoB.Err
            _ErrorStr = TipoB.ErrorStr
        End If
        TipoB = Nothing
    End Sub
    ''' <summary>
    ''' The counter width depends on the prefix length: a one-character prefix gives six digits and
    ''' any other length five, so 42 becomes "000042" with "A" and "00042" with "AB". _Prefijo must
    ''' already be loaded.
    ''' </summary>
    Private Sub _ArmaSecuencia()
        Dim dFechaHoy As Date = Date.Today
        If _Prefijo.Length = 1 Then
            _sSecuencia = Format(_Secuencia, "000000")
        Else
            _sSecuencia = Format(_Secuencia, "00000")
        End If
        _TipoSecuenciaB()
        If Not Err Then _ExisteConfiguracionSecuenciaB(dFechaHoy)
    End Sub
    ''' <summary>
    ''' Adds one, wraps if needed, saves with _Modifica and then builds the string. With a
    ''' one-character prefix, 999998 becomes 999999, which is replaced by 1 with prefix "0"; other
    ''' prefixes wrap the same way at 99999 to 1 with prefix "00".
    ''' </summary>
    Private Sub _IncrementaSecuencia()
        _Secuencia += 1
        If _Prefijo.Length = 1 Then
            If _Secuencia = 999999 Then
                _Secuencia = 1
                _Prefijo = "0"
            End If
        Else
            If _Secuencia = 99999 Then
                _Secuencia = 1
                _Prefijo = "00"
            End If
        End If
        _Modifica()
        If Not _Err Then _ArmaSecuencia()
    End Sub
    ''' <summary>
    ''' The first number of a new period is ValorInicial itself, not ValorInicial plus one; the
    ''' start date moves to today and is saved, so later calls on the same day take the increment
    ''' branch.
    ''' </summary>
    Private Sub _ReiniciaSecuencia()
        _Secuencia = _ValorInicial
        _FechaInicioSecuencia = Date.Today
        _Modifica()
        If Not _Err Then _ArmaSecuencia()
    End Sub
    Private Sub _SecuenciaUsuario(ByVal PeriodoSecuencia As PeriodoSecuencia_Class)
        Dim dFechaHoy As Date = Date.Today
        If dFechaHoy >= _FechaInicioSecuencia Then
            ' Only the day of the month is compared: with a start on day 10 and DiasPeriodo 7, the
            ' restart happens on any day 17, in any month.
            If Day(dFechaHoy) = Day(DateAdd(DateInterval.Day, PeriodoSecuencia.DiasPeriodo, _FechaInicioSecuencia)) Then
                _ReiniciaSecuencia()
            Else
                _IncrementaSecuencia()
            End If
        Else
            ' A start date later than today is reported as an error and the counter is neither
            ' advanced nor saved.
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación tiene fecha atrasada, " & _
                        "fecha de la estación: " & Today
        End If
    End Sub
    Private Sub _SecuenciaDiario()
        Dim dFechaHoy As Date = Date.Today
        If dFechaHoy >= _FechaInicioSecuencia Then
            ' The whole date is compared with the start date. A different day restarts at
            ' ValorInicial.
            If dFechaHoy = _FechaInicioSecuencia.Date Then
                _IncrementaSecuencia()
            Else
                _ReiniciaSecuencia()
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación tiene fecha atrasada, " & _
                        "fecha de la estación: " & Date.Today
        End If
    End Sub
    Private Sub _SecuenciaSemanal()
        Dim dFechaHoy As Date = Date.Today
        If dFechaHoy >= _FechaInicioSecuencia Then
            ' Checked first because a restart stores today as the start date, so later calls on a
            ' restart day increment instead of restarting again.
            If dFechaHoy = _FechaInicioSecuencia Then
                _IncrementaSecuencia()
            Else
                Dim Dia As Integer = Day(dFechaHoy)
                ' Restarts on days 1, 8, 16 and 23; the first call on day 8 restarts, and a second
                ' call that day matches the start date and increments.
                If Dia = 1 Or Dia = 8 Or Dia = 16 Or Dia = 23 Then
                    _ReiniciaSecuencia()
                Else
                    _IncrementaSecuencia()
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación tiene fecha atrasada, " & _
                        "fecha de la estación: " & Date.Today
        End If
    End Sub
    Private Sub _SecuenciaQuincenal()
        Dim dFechaHoy As Date = Date.Today
        If dFechaHoy >= _FechaInicioSecuencia Then
            If dFechaHoy = _FechaInicioSecuencia Then
                _IncrementaSecuencia()
            Else
                Dim Dia As Integer = Day(dFechaHoy)
                ' Restarts on days 1 and 16 unless today is already the saved start date, in which
                ' case it increments.
                If Dia = 1 Or Dia = 16 Then
                    _ReiniciaSecuencia()
                Else
                    _IncrementaSecuencia()
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación tiene fecha atrasada, " & _
                        "fecha de la estación: " & Date.Today
        End If
    End Sub
    Private Sub _SecuenciaMensual()
        Dim dFechaHoy As Date = Date.Today
        dFechaHoy = Date.Today
        If dFechaHoy >= _FechaInicioSecuencia Then
            Dim Mes As Integer = Month(dFechaHoy)
            ' The month and year are compared with the start date.
            If Mes = Month(_FechaInicioSecuencia) And Year(dFechaHoy) = Year(_FechaInicioSecuencia) Then
                _IncrementaSecuencia()
            Else
                _ReiniciaSecuencia()
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación tiene fecha atrasada, " & _
                        "fecha de la estación: " & Date.Today
        End If
    End Sub
    Private Sub _SecuenciaAnual()
        Dim dFechaHoy As Date = Date.Today
        If dFechaHoy >= _FechaInicioSecuencia Then
            Dim Anio As Integer = Year(dFechaHoy)
            ' Only the year is compared, so any call in the start year increments and the first
            ' call in a later year restarts.
            If Anio = Year(_FechaInicioSecuencia) Then
                _IncrementaSecuencia()
            Else
                _ReiniciaSecuencia()
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación tiene fecha atrasada, " & _
                        "fecha de la estación: " & Date.Today
        End If
    End Sub
    ''' <summary>
    ''' Values must equal the IDClasePeriodoSecuencia stored for a period; _SiguienteSecuencia
    ''' dispatches on them.
    ''' </summary>
    Private Enum ClasePeriodoSecuencia
        Usuario = 1
        Diario = 2
        Semanal = 3
        Quincenal = 4
        Mensual = 5
        Anual = 6
    End Enum
    ''' <summary>
    ''' Copies the class and DiasPeriodo from the period's key row into the passed object; a missing
    ''' row sets this object's error instead.
    ''' </summary>
    Private Sub _PeriodoSec(ByRef PeriodoSecuencia As PeriodoSecuencia_Class)
        PeriodoSecuencia.IDPeriodoSecuencia = IDPeriodoSecuencia
        Dim rs As DataSet = PeriodoSecuencia.SeleccionaLlave()
        Dim rw As DataTable
        If Not PeriodoSecuencia.Err Then
            rw = rs.Tables(0)
            If rw.Rows.Count > 0 Then
                PeriodoSecuencia.IDClasePeriodoSecuencia = rw.Rows(0).Item("IDClasePeriodoSecuencia")
                PeriodoSecuencia.DiasPeriodo = rw.Rows(0).Item("DiasPeriodo")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad PeriodoSecuencia para el periodo secuencia" & IDPeriodoSecuencia
            End If
        Else
            _Err = PeriodoSecuencia.Err
            _ErrorStr = PeriodoSecuencia.ErrorStr
        End If
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not rw Is Nothing Then
            rw.Dispose()
            rw = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Dispatches on the period class; a class outside 1 to 6 matches no case and leaves
    ''' _sSecuencia Nothing with no error, so _GeneraSecuencia makes another attempt.
    ''' </summary>
    Private Sub _SiguienteSecuencia()
        Dim PeriodoSecuencia As New PeriodoSecuencia_Class
        Dim dFechaHoy As Date = Date.Today
        _PeriodoSec(PeriodoSecuencia)
        If Not _Err Then
            Select Case PeriodoSecuencia.IDClasePeriodoSecuencia
                Case ClasePeriodoSecuencia.Usuario
                    _SecuenciaUsuario(PeriodoSecuencia)
                Case ClasePeriodoSecuencia.Diario
                    _SecuenciaDiario()
                Case ClasePeriodoSecuencia.Semanal
                    _SecuenciaSemanal()
                Case ClasePeriodoSecuencia.Quincenal
                    _SecuenciaQuincenal()
                Case ClasePeriodoSecuencia.Mensual
                    _SecuenciaMensual()
                Case ClasePeriodoSecuencia.Anual
                    _SecuenciaAnual()
            End Select
        End If
        PeriodoSecuencia = Nothing
    End Sub
    ''' <summary>
    ''' Reloads the saved row into the fields on every attempt, bypassing the properties and names,
    ''' so each attempt starts from the latest stored counter.
    ''' </summary>
    Private Sub _LeeSecuencia()
        Dim rs As DataSet = _SeleccionaLlave()
        Dim rw As DataTable
        If Not _Err Then
            rw = rs.Tables(0)
            If rw.Rows.Count > 0 Then
                _IDPeriodoSecuencia = rw.Rows(0).Item("IDPeriodoSecuencia")
                _FechaInicioSecuencia = rw.Rows(0).Item("FechaInicioSecuencia")
                _Secuencia = rw.Rows(0).Item("Secuencia")
                _Prefijo = rw.Rows(0).Item("Prefijo")
                _ValorInicial = rw.Rows(0).Item("ValorInicial")
                _SiguienteSecuencia()
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & _
                            _NombreTabla & " para la bodega " & _
                            IDBodega.ToString
            End If
        End If
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not rw Is Nothing Then
            rw.Dispose()
            rw = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Up to 60 attempts; i counts only attempts that ended with no string and no error, and the
    ''' loop stops at the first string or error. After 60 empty attempts _Err is set with the
    ''' message below.
    ''' </summary>
    Private Function _GeneraSecuencia() As String
        _sSecuencia = Nothing
        Dim i As Integer
        While _sSecuencia = Nothing And i < 60 And Not _Err
            _LeeSecuencia()
            If _sSecuencia = Nothing And Not _Err Then i += 1
        End While
        If _sSecuencia = Nothing And i >= 60 And Not _Err Then
            _Err = True
            _ErrorStr = "Hay un usuario usando la secuencia, espere " & _
                        "un momento y reintente nuevamente"
        End If
        Return _sSecuencia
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
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The order of this list matches TipoBusqueda, so a selected position can be turned into a
        ' field name by ComboSeleccion.
        _ComboBusqueda("IDBodega, Bodega, " & _
                       "IDPeriodoSecuencia, PeriodoSecuencia, " & _
                       "Secuencia, FechaInicioSecuencia, " & _
                       "Prefijo, ValorInicial", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    Public Enum Entidad
        SecuenciaEtiquetaMaestra
        SecuenciaBitacora
        SecuenciaEmpaque
    End Enum
    Public Function GeneraSecuencia() As String
        Return _GeneraSecuencia()
    End Function
    ''' <summary>
    ''' The table chosen here is used by every statement; statements run without Comando until it is
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal iEntidad As Entidad)
        _EsTransaccion = False
        Select Case iEntidad
            Case Entidad.SecuenciaEtiquetaMaestra
                _NombreTabla = "SecuenciaEtiquetaMaestra"
            Case Entidad.SecuenciaBitacora
                _NombreTabla = "SecuenciaBitacora"
            Case Entidad.SecuenciaEmpaque
                _NombreTabla = "SecuenciaEmpaque"
        End Select
    End Sub
End Class
