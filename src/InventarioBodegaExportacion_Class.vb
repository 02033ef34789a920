''' <summary>
''' Copies warehouse stock, summed per warehouse, company and product, from the InventarioBodega
''' table of another database into InventarioBodegaExportacion, then deletes, re-flags, lists or
''' counts those rows. Each public method forwards to a private one that builds SQL text from the
''' properties and runs it through the object returned by TipoDB("strConnInterfaz"). After each run,
''' that object's Err and ErrorStr are copied into _Err and _ErrorStr. Callers set the filter
''' properties first; for most filters a zero number or empty string means no filter. Once Comando
''' is set, every later statement runs with that command object, so several operations can share one
''' transaction.
''' </summary>
Public Class InventarioBodegaExportacion_Class
    Inherits EntidadGenerica_Class

#Region "Enumeraciones"

    ''' <summary>
    ''' CuentaTodo is the only counting option, and it counts every row of the table.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaTodo = 0
    End Enum

    ''' <summary>
    ''' Selects which WHERE clause _CreaCadenaEliminacion adds to the DELETE.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionCompleto
        CondicionEstadoInterfaz
        CondicionFecha
    End Enum

    Public Enum TipoModificacion
        CondicionEstadoInterfaz
    End Enum

#End Region

#Region "Variables privadas"

    Private _Comando As Object
    ''' <summary>
    ''' Starts False and only the Comando setter changes it; nothing here sets it back, so one
    ''' object stays in transaction mode after Comando is first set.
    ''' </summary>
    Private _EsTransaccion As Boolean = 0

    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDEstadoCalidad As String

    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Holds the state a row must currently have to be matched by a delete, update or select;
    ''' IDEstadoInterfaz holds the new value an update writes.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer

    ''' <summary>
    ''' Serves as the cutoff in all three statement builders: strict "older than" for deletes, and
    ''' "on or after" for updates and selects.
    ''' </summary>
    Private _FechaHora As Date
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date

#End Region

#Region "Propiedades públicas"
    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal vNewValue As Object)
            _Comando = vNewValue
            _EsTransaccion = 1
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal vNewValue As Long)
            _IDBodega = vNewValue
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal vNewValue As Long)
            _IDCompania = vNewValue
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            IDProducto = _IDProducto
        End Get
        Set(ByVal vNewValue As String)
            _IDProducto = vNewValue
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            IDEstadoCalidad = _IDEstadoCalidad
        End Get
        Set(ByVal vNewValue As String)
            _IDEstadoCalidad = vNewValue
        End Set
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Get
            IDEstadoInterfaz = _IDEstadoInterfaz
        End Get
        Set(ByVal vNewValue As Integer)
            _IDEstadoInterfaz = vNewValue
        End Set
    End Property

    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            IDEstadoInterfazCondicion = _IDEstadoInterfazCondicion
        End Get
        Set(ByVal vNewValue As Integer)
            _IDEstadoInterfazCondicion = vNewValue
        End Set
    End Property

    Public Property FechaHora() As Date
        Get
            FechaHora = _FechaHora
        End Get
        Set(ByVal vNewValue As Date)
            _FechaHora = vNewValue
        End Set
    End Property

    Public Property FechaHoraInicial() As Date
        Get
            FechaHoraInicial = _FechaHoraInicial
        End Get
        Set(ByVal vNewValue As Date)
            _FechaHoraInicial = vNewValue
        End Set
    End Property

    Public Property FechaHoraFinal() As Date
        Get
            FechaHoraFinal = _FechaHoraFinal
        End Get
        Set(ByVal vNewValue As Date)
            _FechaHoraFinal = vNewValue
        End Set
    End Property
#End Region

#Region "Métodos públicos"

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region

#Region "Métodos privados"

    Private Sub _Agrega()
        Dim lgcComando As Object
        Dim strSQL As String
        Dim strNombreDB As String

        ' An empty name means the source database cannot be reached, so the insert is skipped and
        ' the else branch reports an error instead.
        strNombreDB = ObtieneNombreDB("strConnSQL")
        If strNombreDB <> vbNullString Then
            lgcComando = TipoDB("strConnInterfaz")
            strSQL = "INSERT INTO InventarioBodegaExportacion (IDBodega, IDCompania, IDProducto, "
            strSQL = strSQL & " Disponible, Asignado, IDEstadoInterfaz, DateTime)"

            ' Each group yields one row, where Disponible is total stock minus total assigned, and
            ' every new row starts in interface state 1 with the server's current time. For
            ' example, two source rows for the same key with Inventario 10, Asignado 3 and
            ' Inventario 5, Asignado 1 give Disponible 11 and Asignado 4.
            strSQL = strSQL & " SELECT IDBodega, IDCompania, IDProducto, SUM(Inventario - Asignado), SUM(Asignado), 1, GetDate()"

            strSQL = strSQL & " FROM " & strNombreDB & ".." & "InventarioBodega"
            ' The quality-state filter is always applied, and single quotes are doubled so the
            ' value stays inside the SQL literal.
            strSQL = strSQL & " WHERE IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"

            ' A zero warehouse or company, or an empty product, leaves that column unfiltered, so
            ' one call can export many keys at once.
            If IDBodega <> 0 Then
                strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
            End If

            If IDCompania <> 0 Then
                strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
            End If

            If IDProducto <> vbNullString Then
                strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
            End If

            strSQL = strSQL & " GROUP BY IDBodega, IDCompania, IDProducto"

            ' The same pattern appears in every operation: with a shared command the statement
            ' joins the caller's transaction, otherwise the data object runs it on its own.
            If _EsTransaccion Then
                lgcComando.EjecutaDB(strSQL, Comando)
            Else
                lgcComando.EjecutaDB(strSQL)
            End If

            _Err = CBool(lgcComando.Err)
            _ErrorStr = CStr(lgcComando.ErrorStr)
        Else
            _Err = True
            _ErrorStr = "No se puede obtener el nombre de la base de datos del LORSANIX"
        End If
    End Sub

    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim strSQL As String
        strSQL = "DELETE FROM InventarioBodegaExportacion"

        Select Case TipoEliminacion
            Case InventarioBodegaExportacion_Class.TipoEliminacion.CondicionCompleto
                ' "1 = 1" matches every row, so this option empties the table.
                strSQL = strSQL & " WHERE 1 = 1"

            Case InventarioBodegaExportacion_Class.TipoEliminacion.CondicionEstadoInterfaz
                ' Removes only rows whose current state equals IDEstadoInterfazCondicion, not
                ' IDEstadoInterfaz.
                strSQL = strSQL & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

            Case InventarioBodegaExportacion_Class.TipoEliminacion.CondicionFecha
                ' Rows stamped exactly at FechaHora are kept, because the comparison is strict.
                strSQL = strSQL & " WHERE DateTime < " & FormateaFecha(FechaHora)
        End Select

        Return strSQL
    End Function

    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim lgcComando As Object
        Dim strSQL As String
        lgcComando = TipoDB("strConnInterfaz")
        strSQL = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion Then
            lgcComando.EjecutaDB(strSQL, Comando)
        Else
            lgcComando.EjecutaDB(strSQL)
        End If

        _Err = CBool(lgcComando.Err)
        _ErrorStr = CStr(lgcComando.ErrorStr)
    End Sub

    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim strSQL As String
        strSQL = "UPDATE InventarioBodegaExportacion SET "

        Select Case TipoModificacion
            Case InventarioBodegaExportacion_Class.TipoModificacion.CondicionEstadoInterfaz
                strSQL = strSQL & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strSQL = strSQL & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' A Date compared with Nothing tests for the default value, so an unset FechaHora
                ' updates rows of any age. For example, with IDEstadoInterfaz 2 and
                ' IDEstadoInterfazCondicion 1, every row in state 1 moves to state 2.
                If FechaHora <> Nothing Then
                    strSQL = strSQL & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If
        End Select

        Return strSQL

    End Function

    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim lgcComando As Object
        Dim strSQL As String
        lgcComando = TipoDB("strConnInterfaz")
        strSQL = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            lgcComando.EjecutaDB(strSQL, Comando)
        Else
            lgcComando.EjecutaDB(strSQL)
        End If

        _Err = CBool(lgcComando.Err)
        _ErrorStr = CStr(lgcComando.ErrorStr)
    End Sub

    Private Function _Selecciona() As DataSet
        Dim lgcComando As Object
        Dim strSelect As String
        Dim dstResultado As DataSet
        Dim strCadenaInner As String

        lgcComando = TipoDB("strConnInterfaz")
        strCadenaInner = CadenaOuter()

        strSelect = "SELECT IDBodega, IDCompania, IDProducto, Disponible, Asignado, IDEstadoInterfaz, DateTime"
        strSelect = strSelect & " FROM InventarioBodegaExportacion"
        ' Unlike the update, this date filter is always added, so FechaHora must be set to the
        ' earliest time wanted.
        strSelect = strSelect & " WHERE DateTime >= " & FormateaFecha(FechaHora)

        If IDBodega <> 0 Then
            strSelect = strSelect & " AND IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            strSelect = strSelect & " AND IDCompania = " & IDCompania.ToString
        End If

        ' Zero here means any state; the product is never filtered in this query.
        If IDEstadoInterfazCondicion <> 0 Then
            strSelect = strSelect & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        End If

        ' The caller's sort is used only when both the sort field and the sort direction are
        ' non-empty; otherwise rows come back grouped by key and in time order.
        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            strSelect = strSelect & " ORDER BY IDBodega, IDCompania, IDProducto, DateTime"
        Else
            strSelect = strSelect & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            ' The second argument names the table inside the returned DataSet.
            dstResultado = lgcComando.SeleccionaDB(strSelect, "InventarioBodegaExportacion", Comando)
        Else
            dstResultado = lgcComando.SeleccionaDB(strSelect, "InventarioBodegaExportacion")
        End If

        _Err = CBool(lgcComando.Err)
        _ErrorStr = CStr(lgcComando.ErrorStr)

        Return dstResultado
    End Function

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strSelect As String

        Select Case OpcionCuenta
            Case InventarioBodegaExportacion_Class.OpcionCuenta.CuentaTodo
                strSelect = "SELECT Count(*) AS nRegistros"
                strSelect = strSelect & " FROM InventarioBodegaExportacion"
                strSelect = strSelect & " WHERE 1=1"
        End Select

        Return strSelect
    End Function

    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim lgcComando As Object
        Dim dstResultado As DataSet
        Dim strSelect As String
        Dim CtaRegistros As Integer = 0
        Dim dttTmp As DataTable

        lgcComando = TipoDB("strConnInterfaz")
        ' The count query text comes entirely from _CreaCuentaCondicion.
        strSelect = strSelect & _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion Then
            dstResultado = lgcComando.SeleccionaDB(strSelect, "InventarioBodegaExportacion", Comando)
        Else
            dstResultado = lgcComando.SeleccionaDB(strSelect, "InventarioBodegaExportacion")
        End If

        _Err = CBool(lgcComando.Err)
        _ErrorStr = CStr(lgcComando.ErrorStr)

        ' The result table is read only when the query succeeded; on failure the count stays 0.
        If Not lgcComando.err Then
            dttTmp = dstResultado.Tables(0)
            If dttTmp.Rows.Count > 0 Then
                ' IIf evaluates both branches before choosing, and a null count becomes Nothing,
                ' which the Integer variable turns into 0.
                CtaRegistros = IIf(dttTmp.Rows(0).IsNull("nRegistros"), Nothing, dttTmp.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = lgcComando.Err
            _ErrorStr = lgcComando.ErrorStr
        End If

        ' The DataSet and its table are released before returning, because only the number is
        ' passed back.
        If dstResultado IsNot Nothing Then
            dstResultado.Dispose()
            dstResultado = Nothing
        End If

        If dttTmp IsNot Nothing Then
            dttTmp.Dispose()
            dttTmp = Nothing
        End If


        ' The Integer count widens to the Double the function declares; 0 covers both an error and
        ' an empty table.
        Return CtaRegistros
    End Function

#End Region

End Class
