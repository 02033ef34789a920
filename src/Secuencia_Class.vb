' Keeps one row per warehouse and company in one of several sequence tables, chosen at
' construction, and hands out the next formatted sequence number from it. Insert, update, delete,
' key lookup, search and count all build SQL as text, and every call except the search goes
' through Comando once it has been set. GeneraSecuencia retries _LeeSecuencia, which rereads the
' row, loads its period through PeriodoSecuencia_Class and, by period class, increments or
' restarts the counter. Each of those paths saves the row with _Modifica before it formats the
' number. Errors from this class and from the helper classes it creates are copied into the shared
' _Err and _ErrorStr.
#Region " Imports "
Imports System.data
Imports System.data.sqlclient
#End Region

Public Class Secuencia_Class
    Inherits EntidadGenerica_Class

#Region " Variables Privadas de la Clase "
    'Identifica si es comando o conexión
    Private _Comando
    ''' <summary>
    ''' False from the constructor; only the Comando setter turns it on, and nothing turns it off
    ''' again.
    ''' </summary>
    Private _EsTransaccion As Boolean

    'Propiedades de la Clase
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDPeriodoSecuencia As Integer
    ''' <summary>
    ''' Last counter value issued, as stored in the row; the increment paths change it in memory and
    ''' then save it.
    ''' </summary>
    Private _Secuencia As Long
    Private _FechaInicioSecuencia As Date
    ''' <summary>
    ''' Its length sets the counter width in _ArmaSecuencia and the wrap limit in
    ''' _IncrementaSecuencia: one character gives six digits, any other length gives five.
    ''' </summary>
    Private _Prefijo As String
    ''' <summary>
    ''' Value the counter is set back to when a period restarts; that value is itself the first
    ''' number of the new period.
    ''' </summary>
    Private _ValorInicial As Long

    'Nombre de la Tabla
    Private _NombreTabla As String

    'Propiedades a utilizar dentro de la clase
    Private _sSecuencia As String
    ''' <summary>
    ''' The three name fields come from the joined tables and are filled only by _SeleccionaProceso.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombrePeriodo As String
    ''' <summary>
    ''' Found by _TipoSecuencia from the table name and used as part of the key of the
    ''' ConfiguracionSecuencia_Class lookups.
    ''' </summary>
    Private _IDTipoSecuencia As Integer
#End Region

#Region " Propiedades Publicas de la Clase "
    ''' <summary>
    ''' Assigning any value, even Nothing, makes every later insert, update, delete and query
    ''' through _Consulta use it.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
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
    Public Property IDPeriodoSecuencia() As Integer
        Get
            Return _IDPeriodoSecuencia
        End Get
        Set(ByVal Value As Integer)
            _IDPeriodoSecuencia = Value
        End Set
    End Property
    Public Property Secuencia() As Long
        Get
            Return _Secuencia
        End Get
        Set(ByVal Value As Long)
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
    Public Property ValorInicial() As Long
        Get
            Return _ValorInicial
        End Get
        Set(ByVal Value As Long)
            _ValorInicial = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only; it stays empty until SeleccionaProceso has loaded a row.
    ''' </summary>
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
    Public ReadOnly Property NombrePeriodo() As String
        Get
            Return _NombrePeriodo
        End Get
    End Property
#End Region

#Region " Métodos Privados de la Clase "
    ''' <summary>
    ''' Numbers go in through ToString, the date through FormateaFecha and the prefix as a quoted
    ''' literal. The DB layer's error state is copied afterwards, so the caller checks Err.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB
        DB = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "INSERT INTO " & _NombreTabla & " (IDBodega,IDCompania,IDPeriodoSecuencia,"
        strSQL = strSQL + " Secuencia,FechaInicioSecuencia,Prefijo,ValorInicial)"
        strSQL = strSQL & " VALUES ("
        strSQL = strSQL & Me.IDBodega.ToString & ","
        strSQL = strSQL & Me.IDCompania.ToString & ","
        strSQL = strSQL & Me.IDPeriodoSecuencia.ToString & ","
        strSQL = strSQL & Me.Secuencia.ToString & ","
        strSQL = strSQL & FormateaFecha(Me.FechaInicioSecuencia) & ","
        ' Doubling single quotes keeps the prefix inside the literal, so O'X is written as 'O''X'.
        strSQL = strSQL & "'" & Replace(Me.Prefijo, "'", "''") & "',"
        strSQL = strSQL & Me.ValorInicial.ToString & ")"

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by the warehouse and company pair, the same key that every other statement here
    ''' uses.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB
        DB = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "DELETE FROM " & _NombreTabla
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' The key columns appear only in WHERE, so this can't move a row to another warehouse or
    ''' company. Every counter step calls it to save the new value before the number is formatted.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB
        DB = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "UPDATE " & _NombreTabla & " SET "
        strSQL = strSQL & " IDPeriodoSecuencia = " & Me.IDPeriodoSecuencia.ToString & ","
        strSQL = strSQL & " Secuencia = " & Me.Secuencia.ToString & ","
        strSQL = strSQL & " FechaInicioSecuencia = " & FormateaFecha(Me.FechaInicioSecuencia) & ","
        strSQL = strSQL & " Prefijo = '" & Replace(Me.Prefijo, "'", "''") & "',"
        strSQL = strSQL & " ValorInicial = " & Me.ValorInicial.ToString
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Columns and names that _SeleccionaProceso reads; the sequence table is S, as the page's sort
    ''' fields name it.
    ''' </summary>
    Private Function _CadenaSelecciona() As String
        Dim strSQL As String

        strSQL = "SELECT S.IDBodega, B.Nombre AS NombreBodega, S.IDCompania, C.Nombre AS NombreCompania,"
        strSQL = strSQL & " S.IDPeriodoSecuencia, PS.Nombre AS NombrePeriodo, S.Secuencia,"
        strSQL = strSQL & " S.FechaInicioSecuencia, S.Prefijo, S.ValorInicial"
        strSQL = strSQL & " FROM " & _NombreTabla & " AS S"
        strSQL = strSQL & " INNER JOIN Bodega AS B ON S.IDBodega = B.IDBodega"
        strSQL = strSQL & " INNER JOIN Compania AS C ON S.IDCompania = C.IDCompania"
        strSQL = strSQL & " INNER JOIN PeriodoSecuencia AS PS ON S.IDPeriodoSecuencia = PS.IDPeriodoSecuencia"
        Return strSQL
    End Function
    ''' <summary>
    ''' Falls back to key order when either CampoOrdena or TipoOrdena is Nothing; otherwise both are
    ''' appended exactly as given.
    ''' </summary>
    Private Function _Orden() As String
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return " ORDER BY S.IDBodega, S.IDCompania"
        End If
        Return " ORDER BY " & CampoOrdena & " " & TipoOrdena
    End Function
    ''' <summary>
    ''' Shared path for lookups and counts. It names the result table after _NombreTabla and copies
    ''' the DB error state.
    ''' </summary>
    Private Function _Consulta(ByVal strSQL As String) As DataSet
        Dim DB = TipoDB("strConnSQL")
        Dim DS As DataSet
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, _NombreTabla, Me.Comando)
        Else
            DS = DB.SeleccionaDB(strSQL, _NombreTabla)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return DS
    End Function
    ''' <summary>
    ''' Rows of the company in IDCompania.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Return _Consulta(_CadenaSelecciona() & " WHERE S.IDCompania = " & Me.IDCompania.ToString & _Orden())
    End Function
    ''' <summary>
    ''' No ORDER BY; callers read only the first row of the result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Return _Consulta(_CadenaSelecciona() & " WHERE S.IDBodega = " & Me.IDBodega.ToString & " AND S.IDCompania = " & Me.IDCompania.ToString)
    End Function
    ''' <summary>
    ''' Rows of the company whose CampoBusca field (a ComboSeleccion name) matches ValorBusca: numbers
    ''' by value, text by prefix. The text goes in as a parameter.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim DS As New DataSet
        Dim strSQL As String = _CadenaSelecciona() & " WHERE S.IDCompania = " & Me.IDCompania.ToString

        ' A CampoBusca that matches no case adds no condition, so the result is every row of the
        ' company.
        Select Case CampoBusca
            Case "IDBodega", "IDCompania", "IDPeriodoSecuencia", "Secuencia", "ValorInicial"
                ' Val reads the leading number of the text, so "12abc" searches 12 and "abc"
                ' searches 0.
                strSQL = strSQL & " AND S." & CampoBusca & " = " & Val(ValorBusca).ToString
            Case "Bodega"
                strSQL = strSQL & " AND B.Nombre LIKE @Valor"
            Case "Compania"
                strSQL = strSQL & " AND C.Nombre LIKE @Valor"
            Case "PeriodoSecuencia"
                strSQL = strSQL & " AND PS.Nombre LIKE @Valor"
            Case "FechaInicioSecuencia", "Prefijo"
                strSQL = strSQL & " AND S." & CampoBusca & " LIKE @Valor"
        End Select
        strSQL = strSQL & _Orden()

        ' Opens its own connection through ConectaSqlDB instead of using Comando, and Finally
        ' disposes it whether the fill succeeds or fails.
        Dim cn As SqlConnection = TipoDB("strConnSQL").ConectaSqlDB("strConnSQL")
        Try
            Dim Adaptador As New SqlDataAdapter(strSQL, cn)
            ' The parameter is added in every case, even when the WHERE clause has no @Valor.
            Adaptador.SelectCommand.Parameters.AddWithValue("@Valor", ValorBusca & "%")
            Adaptador.Fill(DS, _NombreTabla)
            ' Cleared by hand here because this path does not go through DB.Err.
            _Err = False
            _ErrorStr = Nothing
        Catch deb As SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Dispose()
        End Try
        Return DS
    End Function
    ''' <summary>
    ''' Returns 0 on an error, on no rows and on a null count, so a caller checks Err to tell a
    ''' failure from a real zero. The CadenaOuter argument is passed along but not used in the SQL.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim DS As DataSet = _Consulta(_CreaCuentaCondicion(OpcionCuenta, CadenaOuter()))
        If Not _Err AndAlso DS.Tables(0).Rows.Count > 0 AndAlso Not DS.Tables(0).Rows(0).IsNull("nRegistros") Then
            Return DS.Tables(0).Rows(0)("nRegistros")
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Loads the whole row, joined names included, into the properties. A missing row sets _Err
    ''' with a message that names the table and the key.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DS As DataSet

        DS = _SeleccionaLlave()

        Dim DT As DataTable
        If Not _Err Then
            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then
                Me.IDBodega = DT.Rows(0)("IDBodega")
                _NombreBodega = DT.Rows(0)("NombreBodega")
                Me.IDCompania = DT.Rows(0)("IDCompania")
                _NombreCompania = DT.Rows(0)("NombreCompania")
                Me.IDPeriodoSecuencia = DT.Rows(0)("IDPeriodoSecuencia")
                _NombrePeriodo = DT.Rows(0)("NombrePeriodo")
                Me.Secuencia = DT.Rows(0)("Secuencia")
                Me.FechaInicioSecuencia = DT.Rows(0)("FechaInicioSecuencia")
                Me.Prefijo = DT.Rows(0)("Prefijo")
                Me.ValorInicial = DT.Rows(0)("ValorInicial")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & _NombreTabla & _
                            " para la bodega " & Me.IDBodega.ToString & _
                            " y compania " & Me.IDCompania.ToString
            End If
        End If

        ' DS and DT are disposed whether the read succeeded or not; DT is still unassigned when
        ' _Err was set.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns a TipoBusqueda index into the field name that _SeleccionaBusca recognizes. An index
    ''' outside 0 to 9 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return "IDBodega"
            Case TipoBusqueda.Bodega
                Return "Bodega"
            Case TipoBusqueda.IDCompania
                Return "IDCompania"
            Case TipoBusqueda.Compania
                Return "Compania"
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
    ''' Clears the non-key fields and the error but keeps IDBodega and IDCompania, so the same key
    ''' can be reused or read again.
    ''' </summary>
    Private Sub _Reinicia()
        _IDPeriodoSecuencia = Nothing
        _FechaInicioSecuencia = Nothing
        _Secuencia = Nothing
        _Prefijo = Nothing
        _ValorInicial = Nothing

        _Err = False
        _ErrorStr = Nothing
    End Sub
    ''' <summary>
    ''' CuentaPorLlave counts rows with this key. CuentaPrefijo counts the whole table by prefix,
    ''' whatever the warehouse or company. Any other option returns Nothing. cadOuter is not used.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                Dim strSQL As String

                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM " & _NombreTabla
                strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
                strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString

                Return strSQL
            Case OpcionCuenta.CuentaPrefijo
                Dim strSQL As String

                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM " & _NombreTabla
                strSQL = strSQL & " WHERE Prefijo = '" & Replace(Me.Prefijo, "'", "''") & "'"

                Return strSQL
        End Select
    End Function

    ''' <summary>
    ''' Forces the code to exactly eight characters: shorter text is padded on the right with zeros
    ''' and longer text keeps its first eight characters. For example, "AB" becomes "AB000000" and
    ''' "ABCDEFGHIJ" becomes "ABCDEFGH". Nothing becomes eight zeros.
    ''' </summary>
    Private Sub _ValidaNmonico(ByRef sNmonico As String)
        If Not sNmonico = Nothing Then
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
    ''' Loads the company by IDCompania and passes its Nmonico through _ValidaNmonico. On failure it
    ''' copies the error and leaves sNmonico untouched.
    ''' </summary>
    Private Sub _NmonicoCompania(ByRef sNmonico As String)
        Dim Com As New Compania_Class

        Com.IDCompania = Me.IDCompania
        Com.SeleccionaProceso()

        If Not Com.Err Then
            sNmonico = Com.Nmonico
            _ValidaNmonico(sNmonico)
        Else
            _Err = Com.Err
            _ErrorStr = Com.ErrorStr
        End If
        Com = Nothing
    End Sub
    ''' <summary>
    ''' Same as _NmonicoCompania, but it loads the warehouse by IDBodega.
    ''' </summary>
    Private Sub _NmonicoBodega(ByRef sNmonico As String)
        Dim Bod As New Bodega_Class

        Bod.IDBodega = Me.IDBodega
        Bod.SeleccionaProceso()

        If Not Bod.Err Then
            sNmonico = Bod.Nmonico
            _ValidaNmonico(sNmonico)
        Else
            _Err = Bod.Err
            _ErrorStr = Bod.ErrorStr
        End If
        Bod = Nothing
    End Sub
    ''' <summary>
    ''' Chooses the middle code of the number. Anio "SI" gives the year, plus the month if Mes is
    ''' "SI", plus the day if Dia is also "SI". Mes and Dia are read only when Anio is "SI". Without
    ''' Anio it uses the warehouse field, then the company field, else eight zeros.
    ''' </summary>
    Private Sub _ConfiguracionSecuencia(ByVal dFechaHoy As Date)
        Dim Conf As New ConfiguracionSecuencia_Class

        Conf.IDBodega = Me.IDBodega
        Conf.IDCompania = Me.IDCompania
        Conf.IDTipoSecuencia = _IDTipoSecuencia
        Conf.SeleccionaProceso()

        If Not Conf.Err Then
            Dim sCodigoTipoSecuencia As String
            If Conf.Anio = "SI" Then
                If Conf.Mes = "SI" Then
                    If Conf.Dia = "SI" Then
                        sCodigoTipoSecuencia = FormatoYYYYMMDD(dFechaHoy)
                    Else
                        sCodigoTipoSecuencia = FormatoYYYYMM(dFechaHoy)
                    End If
                Else
                    sCodigoTipoSecuencia = FormatoYYYY(dFechaHoy)
                End If
            Else
                If Conf.NmonicoBodega = "SI" Then
                    _NmonicoBodega(sCodigoTipoSecuencia)
                Else
                    If Conf.NmonicoCompania = "SI" Then
                        _NmonicoCompania(sCodigoTipoSecuencia)
                    Else
                        sCodigoTipoSecuencia = "00000000"
                    End If
                End If
            End If
            ' Err is checked here because _NmonicoBodega or _NmonicoCompania may have set it. On
            ' failure _sSecuencia keeps only the padded counter.
            If Not Err Then
                ' The final layout is prefix, then code, then padded counter: prefix "A" with
                ' counter "000042" gives "A", the code, then "000042".
                _sSecuencia = _Prefijo & sCodigoTipoSecuencia & _sSecuencia
            End If
        Else
            _Err = Conf.Err
            _ErrorStr = Conf.ErrorStr
        End If
        Conf = Nothing
    End Sub
    ''' <summary>
    ''' With no configuration row for this warehouse, company and type, the full year-month-day code
    ''' is used by default.
    ''' </summary>
    Private Sub _ExisteConfiguracionSecuencia(ByVal dFechaHoy As Date)
        Dim Conf As New ConfiguracionSecuencia_Class

        Conf.IDBodega = Me.IDBodega
        Conf.IDCompania = Me.IDCompania
        Conf.IDTipoSecuencia = _IDTipoSecuencia

        Dim nCuenta As Long
        nCuenta = Conf.CuentaPorCondicion(ConfiguracionSecuencia_Class.OpcionCuenta.CuentaPorLlave)
        ' Si tiene registros la tabla
        If Not Conf.Err Then
            If nCuenta > 0 Then
                _ConfiguracionSecuencia(dFechaHoy)
            Else
                Dim sCodigoTipoSecuencia As String
                sCodigoTipoSecuencia = FormatoYYYYMMDD(dFechaHoy)
                _sSecuencia = _Prefijo & sCodigoTipoSecuencia & _sSecuencia
            End If
        Else
            _Err = Conf.Err
            _ErrorStr = Conf.ErrorStr
        End If
        Conf = Nothing
    End Sub
    ''' <summary>
    ''' Finds the sequence type whose name equals the table name and keeps its ID for the
    ''' configuration lookups.
    ''' </summary>
    Private Sub _TipoSecuencia()
        Dim TipSec As New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuencia)

        TipSec.Nombre = _NombreTabla
        TipSec.SeleccionaProceso(True)

        If Not TipSec.Err Then
            _IDTipoSecuencia = TipSec.ID
        Else
            _Err = TipSec.Err
            _ErrorStr = TipSec.ErrorStr
        End If
        TipSec = Nothing
    End Sub
    ''' <summary>
    ''' Pads the saved counter before the prefix and code are added in front. Counter 42 with prefix
    ''' "A" gives "000042"; with prefix "AB" it gives "00042". A value wider than the mask keeps all
    ''' its digits.
    ''' </summary>
    Private Sub _ArmaSecuencia()
        Dim dFechaHoy As Date

        ' Today is read once, so the date code and every check below it use the same day.
        dFechaHoy = Today
        If _Prefijo.Length = 1 Then
            _sSecuencia = Format(_Secuencia, "000000")
        Else
            _sSecuencia = Format(_Secuencia, "00000")
        End If

        _TipoSecuencia()

        If Not Err Then
            _ExisteConfiguracionSecuencia(dFechaHoy)
        End If
    End Sub
    ''' <summary>
    ''' Reaching 999999 with a one-character prefix, or 99999 otherwise, sets the counter to 1 and
    ''' the prefix to zeros of the same length. For example, prefix "A" at 999998 becomes 1 with
    ''' prefix "0", so 999999 itself is never issued.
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
        ' The row is saved before formatting, so a failed update leaves _sSecuencia Nothing with
        ' _Err set and no number is issued.
        _Modifica()

        If Not _Err Then
            _ArmaSecuencia()
        End If
    End Sub
    ''' <summary>
    ''' Plain counter, with no padding, prefix or date code; for example, 41 becomes "42".
    ''' </summary>
    Private Sub _IncrementaSecuenciaUnica()
        _Secuencia += 1
        _Modifica()

        If Not _Err Then
            _sSecuencia = _Secuencia.ToString
        End If
    End Sub
    ''' <summary>
    ''' Prefix followed by the raw counter, with no padding; for example, "F" with 6 becomes "F7".
    ''' </summary>
    Private Sub _IncrementaSecuenciaUnicaConPrefijo()
        _Secuencia += 1
        _Modifica()

        If Not _Err Then
            _sSecuencia = _Prefijo & _Secuencia.ToString
        End If
    End Sub
    ''' <summary>
    ''' No increment here: the restart issues ValorInicial itself and moves the start date to today.
    ''' </summary>
    Private Sub _ReiniciaSecuencia()
        _Secuencia = _ValorInicial
        _FechaInicioSecuencia = Today
        _Modifica()

        If Not _Err Then
            _ArmaSecuencia()
        End If
    End Sub
    ''' <summary>
    ''' Shared by the Usuario, Semanal and Quincenal classes, which differ only in DiasPeriodo. With
    ''' 7 days and start day D, day D+7 still increments and D+8 restarts. A today earlier than the
    ''' start date is treated as a clock mismatch between stations.
    ''' </summary>
    Private Sub _SecuenciaUsuSemQuinc(ByVal PeriodoSecuencia As PeriodoSecuencia_Class)
        Dim dFechaHoy As Date
        Dim dFechaTope As Date
        dFechaHoy = Today

        If dFechaHoy >= _FechaInicioSecuencia Then
            dFechaTope = DateAdd(DateInterval.Day, PeriodoSecuencia.DiasPeriodo, _FechaInicioSecuencia)

            If dFechaHoy > dFechaTope Then
                _ReiniciaSecuencia()
            Else
                _IncrementaSecuencia()
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación " & _
                        "tiene fecha atrasada, fecha de la estación: " & Today
        End If
    End Sub
    ''' <summary>
    ''' Compares today with the start date. The same date increments and any other date
    ''' restarts.
    ''' </summary>
    Private Sub _SecuenciaDiario()
        Dim dFechaHoy As Date
        dFechaHoy = Today

        ' The first test compares with the whole stored value, time included, and the second
        ' compares only its date part.
        If dFechaHoy >= _FechaInicioSecuencia Then
            If dFechaHoy = _FechaInicioSecuencia.Date Then
                _IncrementaSecuencia()
            Else
                _ReiniciaSecuencia()
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación " & _
                        "tiene fecha atrasada, fecha de la estación: " & Today
        End If
    End Sub
    ''' <summary>
    ''' Compares the month and year of today and of the start date.
    ''' </summary>
    Private Sub _SecuenciaMensual()
        Dim dFechaHoy As Date
        Dim nFechaHoy, nFechaInicioSecuencia As Integer
        dFechaHoy = Today

        If dFechaHoy >= _FechaInicioSecuencia Then
            nFechaHoy = Month(dFechaHoy)
            nFechaInicioSecuencia = Month(_FechaInicioSecuencia)

            ' Both the month and the year must match, so the same month of a different year
            ' restarts.
            If nFechaHoy = nFechaInicioSecuencia And Year(dFechaHoy) = Year(_FechaInicioSecuencia) Then
                _IncrementaSecuencia()
            Else
                _ReiniciaSecuencia()
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación " & _
                        "tiene fecha atrasada, fecha de la estación: " & Today
        End If
    End Sub
    ''' <summary>
    ''' Increments while the year matches and restarts on any later year. A today before the start
    ''' date sets the same clock error as the other dated classes.
    ''' </summary>
    Private Sub _SecuenciaAnual()
        Dim dFechaHoy As Date
        Dim nFechaHoy, nFechaInicioSecuencia As Integer
        dFechaHoy = Today

        If dFechaHoy >= _FechaInicioSecuencia Then
            nFechaHoy = Year(dFechaHoy)
            nFechaInicioSecuencia = Year(_FechaInicioSecuencia)

            If nFechaHoy = nFechaInicioSecuencia Then
                _IncrementaSecuencia()
            Else
                _ReiniciaSecuencia()
            End If
        Else
            _Err = True
            _ErrorStr = "Alguna estación tiene adelantada la fecha o bien ésta estación " & _
                        "tiene fecha atrasada, fecha de la estación: " & Today
        End If
    End Sub
    ''' <summary>
    ''' The Unico classes skip every date check and never restart.
    ''' </summary>
    Private Sub _SecuenciaUnica()
        _IncrementaSecuenciaUnica()
    End Sub
    Private Sub _SecuenciaUnicaConPrefijo()
        _IncrementaSecuenciaUnicaConPrefijo()
    End Sub
    ''' <summary>
    ''' Copies IDClasePeriodoSecuencia and DiasPeriodo from the period's key row into the object the
    ''' caller passes in. A missing row sets _Err.
    ''' </summary>
    Private Sub _PeriodoSec(ByRef PeriodoSecuencia As PeriodoSecuencia_Class)
        PeriodoSecuencia.IDPeriodoSecuencia = IDPeriodoSecuencia

        Dim DS As DataSet

        DS = PeriodoSecuencia.SeleccionaLlave()

        Dim DT As DataTable
        If Not PeriodoSecuencia.Err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                PeriodoSecuencia.IDClasePeriodoSecuencia = DT.Rows(0)("IDClasePeriodoSecuencia")
                PeriodoSecuencia.DiasPeriodo = DT.Rows(0)("DiasPeriodo")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad PeriodoSecuencia " & _
                            "para el periodo secuencia" & IDPeriodoSecuencia
            End If
        Else
            _Err = PeriodoSecuencia.Err
            _ErrorStr = PeriodoSecuencia.ErrorStr
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub
    ''' <summary>
    ''' A class value outside the enum matches no case and leaves _sSecuencia Nothing, which
    ''' _GeneraSecuencia counts as another attempt.
    ''' </summary>
    Private Sub _SiguienteSecuencia()
        Dim PeriodoSecuencia As New PeriodoSecuencia_Class
        Dim dFechaHoy As Date
        dFechaHoy = Today

        _PeriodoSec(PeriodoSecuencia)

        If Not _Err Then
            Select Case PeriodoSecuencia.IDClasePeriodoSecuencia
                Case ClasePeriodoSecuencia.Usuario
                    _SecuenciaUsuSemQuinc(PeriodoSecuencia)
                Case ClasePeriodoSecuencia.Diario
                    _SecuenciaDiario()
                Case ClasePeriodoSecuencia.Semanal
                    _SecuenciaUsuSemQuinc(PeriodoSecuencia)
                Case ClasePeriodoSecuencia.Quincenal
                    _SecuenciaUsuSemQuinc(PeriodoSecuencia)
                Case ClasePeriodoSecuencia.Mensual
                    _SecuenciaMensual()
                Case ClasePeriodoSecuencia.Anual
                    _SecuenciaAnual()
                Case ClasePeriodoSecuencia.Unico
                    _SecuenciaUnica()
                Case ClasePeriodoSecuencia.UnicoConPrefijo
                    _SecuenciaUnicaConPrefijo()
            End Select
        End If
        PeriodoSecuencia = Nothing
    End Sub
    ''' <summary>
    ''' Rereads the row on every attempt, so the next value is built from the stored counter rather
    ''' than from the properties. The key fields are not touched.
    ''' </summary>
    Private Sub _LeeSecuencia()
        Dim DS As DataSet

        DS = _SeleccionaLlave()

        Dim DT As DataTable
        If Not _Err Then
            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then
                _IDPeriodoSecuencia = DT.Rows(0)("IDPeriodoSecuencia")
                _FechaInicioSecuencia = DT.Rows(0)("FechaInicioSecuencia")
                _Secuencia = DT.Rows(0)("Secuencia")
                _Prefijo = DT.Rows(0)("Prefijo")
                _ValorInicial = DT.Rows(0)("ValorInicial")
                _SiguienteSecuencia()
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & _NombreTabla & _
                            " para la bodega " & Me.IDBodega.ToString & _
                            " y compania " & Me.IDCompania.ToString
            End If
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Makes up to 60 attempts while there is no result and no error; an attempt that yields
    ''' neither is counted. If _Err is already set from an earlier call, the loop does not run;
    ''' Reinicia clears it. The return can be non-Nothing while Err is set, so callers check Err
    ''' first.
    ''' </summary>
    Private Function _GeneraSecuencia() As String
        _sSecuencia = Nothing
        Dim nContTranzas As Integer
        While _sSecuencia = Nothing And nContTranzas < 60 And Not _Err
            _LeeSecuencia()
            If _sSecuencia = Nothing And Not _Err Then
                nContTranzas += 1
            End If
        End While
        If _sSecuencia = Nothing And nContTranzas >= 60 And Not _Err Then
            _Err = True
            _ErrorStr = "Hay un usuario usando la secuencia, espere un momento y reintente nuevamente"
        End If

        Return _sSecuencia
    End Function
#End Region

#Region " Métodos Públicos de la Clase "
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
    ''' <summary>
    ''' The names are listed in TipoBusqueda order, so a selected index passed to ComboSeleccion
    ''' gives back the matching field name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDCompania, Compania, " & _
                    "IDPeriodoSecuencia, PeriodoSecuencia, Secuencia, " & _
                    "FechaInicioSecuencia, Prefijo, ValorInicial", _
                     ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
    Public Function GeneraSecuencia() As String
        Return _GeneraSecuencia()
    End Function
#End Region

#Region " Métodos Friend de la Clase "
    ''' <summary>
    ''' Each Entidad member maps to the table of the same name. A value outside the enum leaves
    ''' _NombreTabla Nothing.
    ''' </summary>
    Public Sub New(ByVal iEntidad As Entidad)
        'Inicializa Comando y Tipo de Conexión
        _EsTransaccion = False

        'Inicializa Clase
        Select Case iEntidad
            Case Entidad.SecuenciaCitaTransporte
                _NombreTabla = "SecuenciaCitaTransporte"
            Case Entidad.SecuenciaConjunto
                _NombreTabla = "SecuenciaConjunto"
            Case Entidad.SecuenciaContenedor
                _NombreTabla = "SecuenciaContenedor"
            Case Entidad.SecuenciaDocumentoIngreso
                _NombreTabla = "SecuenciaDocumentoIngreso"
            Case Entidad.SecuenciaDocumentoSalida
                _NombreTabla = "SecuenciaDocumentoSalida"
            Case Entidad.SecuenciaEmbarque
                _NombreTabla = "SecuenciaEmbarque"
            Case Entidad.SecuenciaEmpaque
                _NombreTabla = "SecuenciaEmpaque"
            Case Entidad.SecuenciaLote
                _NombreTabla = "SecuenciaLote"
            Case Entidad.SecuenciaPresurtido
                _NombreTabla = "SecuenciaPresurtido"
            Case Entidad.SecuenciaRecepcionTransporte
                _NombreTabla = "SecuenciaRecepcionTransporte"
            Case Entidad.SecuenciaTarea
                _NombreTabla = "SecuenciaTarea"
            Case Entidad.SecuenciaMovimientoInterno
                _NombreTabla = "SecuenciaMovimientoInterno"
            Case Entidad.SecDoctoIngresoAlternativo
                _NombreTabla = "SecDoctoIngresoAlternativo"
            Case Entidad.SecDoctoSalidaAlternativo
                _NombreTabla = "SecDoctoSalidaAlternativo"
            Case Entidad.SecuenciaMovtoIntAlternativo
                _NombreTabla = "SecuenciaMovtoIntAlternativo"
        End Select
    End Sub
#End Region

#Region " Enumeradores Publicos "
    ''' <summary>
    ''' Public so callers can choose the table when they construct the class.
    ''' </summary>
    Public Enum Entidad
        SecuenciaCitaTransporte = 0
        SecuenciaConjunto = 1
        SecuenciaContenedor = 2
        SecuenciaDocumentoIngreso = 3
        SecuenciaDocumentoSalida = 4
        SecuenciaEmbarque = 5
        SecuenciaEmpaque = 6
        SecuenciaLote = 7
        SecuenciaPresurtido = 8
        SecuenciaRecepcionTransporte = 9
        SecuenciaTarea = 10
        SecuenciaMovimientoInterno = 11
        SecDoctoIngresoAlternativo = 12
        SecDoctoSalidaAlternativo = 13
        SecuenciaMovtoIntAlternativo = 14
    End Enum
#End Region

#Region " Enumeradores Privados "
    ''' <summary>
    ''' Compared with the IDClasePeriodoSecuencia read from the period row in _SiguienteSecuencia.
    ''' </summary>
    Private Enum ClasePeriodoSecuencia
        Usuario = 1
        Diario = 2
        Semanal = 3
        Quincenal = 4
        Mensual = 5
        Anual = 6
        Unico = 7
        UnicoConPrefijo = 8
    End Enum
    ''' <summary>
    ''' Values line up with the ComboBusqueda list and the cases of _ComboSeleccion.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDCompania = 2
        Compania = 3
        IDPeriodoSecuencia = 4
        PeriodoSecuencia = 5
        Secuencia = 6
        FechaInicioSecuencia = 7
        Prefijo = 8
        ValorInicial = 9
    End Enum
    ''' <summary>
    ''' CuentaPorLlave counts by warehouse and company; CuentaPrefijo counts every row with the same
    ''' prefix.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave = 0
        CuentaPrefijo = 1
    End Enum
#End Region

End Class
