''' <summary>
''' Maps one row of the DocumentoIngresoExportacion table in the database reached through
''' TipoDB("strConnInterfaz"), and builds insert, delete, update, select and count statements from
''' its properties. Callers fill the properties and then call Agrega, Elimina, Modifica, Selecciona
''' or CuentaPorCondicion. Each public method forwards to a private one that builds the SQL text,
''' runs it and copies Err and ErrorStr from the connection object. Properties serve both as row
''' values and as filter values. Blank values (0, empty text, the default date) become NULL on
''' insert or drop the filter on select. Assigning Comando makes every later call pass that object
''' along with the statement.
''' </summary>
Public Class DocumentoIngresoExportacion_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Object handed unchanged to EjecutaDB and SeleccionaDB as their extra argument whenever
    ''' transaction mode is on.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and only the Comando setter turns it on. Nothing turns it off, so once Comando
    ''' is assigned, even to Nothing, every later statement from this instance is sent with it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Text key of the document. It is embedded quoted, and an empty value means no key filter in
    ''' Selecciona.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    ''' <summary>
    ''' A Long equal to 0 compares equal to Nothing, so a zero IDBodega or IDCompania adds no filter
    ''' in Selecciona.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoIngreso As Integer
    Private _IDEstadoIngreso As Integer
    Private _IDProcedencia As Integer
    Private _IDOrigen As String
    Private _IDCondicionIngreso As Integer
    Private _IDDestino As String
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    ''' <summary>
    ''' The default DateTime value equals Nothing, so FechaDocumento, FechaInicio and FechaFin left
    ''' unset are inserted as NULL.
    ''' </summary>
    Private _FechaDocumento As DateTime
    Private _FechaInicio As DateTime
    Private _FechaFin As DateTime
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    ''' <summary>
    ''' Value written: it is inserted as the row's state, set by both update options and matched by
    ''' the count query.
    ''' </summary>
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Value matched: the state a row must already have for the delete, update and select filters.
    ''' A 0 here means no state filter in Selecciona.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    ''' <summary>
    ''' Stored in the DateTime column on insert and reused as the date filter by the other
    ''' operations. Some use its time (FormateaFechaHora) and some only its date (FormateaFecha).
    ''' </summary>
    Private _FechaHora As DateTime
    Private _FechaHoraInicial As DateTime
    Private _FechaHoraFinal As DateTime

    ''' <summary>
    ''' Chooses the WHERE clause built by _CreaCadenaEliminacion.
    ''' </summary>
    Enum TipoEliminacion
        CondicionPorDocumentoEstado
        CondicionFecha
    End Enum

    ''' <summary>
    ''' Chooses the SET and WHERE clauses built by _CreaCadenaModificacion.
    ''' </summary>
    Enum TipoModificacion
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum

    Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Assigning a command is what switches on transaction mode for all later operations.
            _EsTransaccion = True
        End Set
    End Property

    Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal value As String)
            _IDDocumentoIngreso = value
        End Set
    End Property

    Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property

    Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDTipoIngreso = value
        End Set
    End Property

    Property IDEstadoIngreso() As Integer
        Get
            Return _IDEstadoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDEstadoIngreso = value
        End Set
    End Property

    Property IDProcedencia() As Integer
        Get
            Return _IDProcedencia
        End Get
        Set(ByVal value As Integer)
            _IDProcedencia = value
        End Set
    End Property

    Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal value As String)
            _IDOrigen = value
        End Set
    End Property

    Property IDCondicionIngreso() As Integer
        Get
            Return _IDCondicionIngreso
        End Get
        Set(ByVal value As Integer)
            _IDCondicionIngreso = value
        End Set
    End Property

    Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal value As String)
            _IDDestino = value
        End Set
    End Property

    Property DocumentoReferencia() As String
        Get
            Return _DocumentoReferencia
        End Get
        Set(ByVal value As String)
            _DocumentoReferencia = value
        End Set
    End Property

    Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal value As String)
            _DocumentoAlternativo = value
        End Set
    End Property

    Property FechaDocumento() As DateTime
        Get
            Return _FechaDocumento
        End Get
        Set(ByVal value As DateTime)
            _FechaDocumento = value
        End Set
    End Property

    Property FechaInicio() As DateTime
        Get
            Return _FechaInicio
        End Get
        Set(ByVal value As DateTime)
            _FechaInicio = value
        End Set
    End Property

    Property FechaFin() As DateTime
        Get
            Return _FechaFin
        End Get
        Set(ByVal value As DateTime)
            _FechaFin = value
        End Set
    End Property

    Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property

    Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal value As String)
            _Nota1 = value
        End Set
    End Property

    Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal value As String)
            _Nota2 = value
        End Set
    End Property

    Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal value As Integer)
            _IDEstadoInterfaz = value
        End Set
    End Property

    Property IDEstadoInterfazCondicion() As Integer
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal value As Integer)
            _IDEstadoInterfazCondicion = value
        End Set
    End Property

    Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
        Set(ByVal value As DateTime)
            _FechaHora = value
        End Set
    End Property

    Property FechaHoraInicial() As DateTime
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal value As DateTime)
            _FechaHoraInicial = value
        End Set
    End Property

    Property FechaHoraFinal() As DateTime
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal value As DateTime)
            _FechaHoraFinal = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Brien
    ''' becomes O''Brien. Callers add the surrounding quotes themselves.
    ''' </summary>
    Private Function _TextoSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Accepts an ordering only when Tipo is ASC or DESC (trimmed, any case) and every
    ''' comma-separated part of Campo is a listed column, optionally bracketed and optionally
    ''' followed by ASC or DESC. For example "FechaInicio desc, [IDBodega]" with "ASC" passes.
    ''' "FechaInicio DESC X" (three words) and "IDBodega," (empty part) fail.
    ''' </summary>
    Private Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
        ' DateTime here is the table's column name, not the .NET type.
        Dim Columnas As String() = {"IDDocumentoIngreso", "IDBodega", "IDCompania", "IDTipoIngreso", "IDEstadoIngreso", _
                                    "IDProcedencia", "IDOrigen", "IDCondicionIngreso", "IDDestino", "DocumentoReferencia", _
                                    "DocumentoAlternativo", "FechaDocumento", "FechaInicio", "FechaFin", "Observacion", _
                                    "Nota1", "Nota2", "IDEstadoInterfaz", "DateTime"}
        Dim Sentidos As String() = {"ASC", "DESC"}

        If Array.IndexOf(Sentidos, Tipo.Trim().ToUpperInvariant()) < 0 Then Return False

        For Each Parte As String In Campo.Split(","c)
            Dim Tokens As String() = Parte.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' An empty part from a doubled or trailing comma rejects the whole list, as does a
            ' part of more than two words.
            If Tokens.Length = 0 OrElse Tokens.Length > 2 Then Return False
            ' Only surrounding brackets are stripped before the case-insensitive name comparison.
            Dim Columna As String = Tokens(0).Trim("["c, "]"c)
            If Not Array.Exists(Columnas, Function(c As String) String.Equals(c, Columna, StringComparison.OrdinalIgnoreCase)) Then Return False
            If Tokens.Length = 2 AndAlso Array.IndexOf(Sentidos, Tokens(1).ToUpperInvariant()) < 0 Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds one INSERT from the properties and runs it. Numbers go in unquoted and text is quoted
    ''' after _TextoSQL. Optional text and dates that equal Nothing become NULL, while
    ''' IDDocumentoIngreso, IDOrigen and DocumentoReferencia are always written as quoted literals.
    ''' </summary>
    Private Sub _Agrega()
        Dim cConn As Object
        Dim cSQL As String

        cConn = TipoDB("strConnInterfaz")

        'CREA CADENA SQL
        cSQL = "INSERT INTO DocumentoIngresoExportacion (IDDocumentoIngreso,IDBodega,IDCompania,IDTipoIngreso,"
        cSQL = cSQL + " IDEstadoIngreso,IDProcedencia,IDOrigen,IDCondicionIngreso,IDDestino,"
        cSQL = cSQL + " DocumentoReferencia,DocumentoAlternativo,FechaDocumento,FechaInicio,"
        cSQL = cSQL + " FechaFin,Observacion,Nota1,Nota2,IDEstadoInterfaz,DateTime)"
        cSQL = cSQL + " VALUES ('" & _TextoSQL(IDDocumentoIngreso) & "',"
        cSQL = cSQL & IDBodega.ToString & ","
        cSQL = cSQL & IDCompania.ToString & ","
        cSQL = cSQL & IDTipoIngreso.ToString & ","
        cSQL = cSQL & IDEstadoIngreso.ToString & ","
        cSQL = cSQL & IDProcedencia.ToString & ",'"
        cSQL = cSQL & _TextoSQL(IDOrigen) & "',"
        cSQL = cSQL & IDCondicionIngreso.ToString & ","
        ' A string equals Nothing when it is Nothing or empty, so "" is also stored as NULL. IIf
        ' evaluates both branches, so the quoted form is computed even when NULL is chosen.
        cSQL = cSQL + IIf(IDDestino = Nothing, "NULL", "'" & _TextoSQL(IDDestino) & "'") + ",'"
        cSQL = cSQL & _TextoSQL(DocumentoReferencia) & "',"
        cSQL = cSQL + IIf(DocumentoAlternativo = Nothing, "NULL", "'" & _TextoSQL(DocumentoAlternativo) & "'") + ","
        ' These three dates use FormateaFecha, while the final DateTime value uses
        ' FormateaFechaHora on FechaHora.
        cSQL = cSQL + IIf(FechaDocumento = Nothing, "NULL", FormateaFecha(FechaDocumento)) + ","
        cSQL = cSQL + IIf(FechaInicio = Nothing, "NULL", FormateaFecha(FechaInicio)) + ","
        cSQL = cSQL + IIf(FechaFin = Nothing, "NULL", FormateaFecha(FechaFin)) + ","
        cSQL = cSQL + IIf(Observacion = Nothing, "NULL", "'" & _TextoSQL(Observacion) & "'") + ","
        cSQL = cSQL + IIf(Nota1 = Nothing, "NULL", "'" & _TextoSQL(Nota1) & "'") + ","
        cSQL = cSQL + IIf(Nota2 = Nothing, "NULL", "'" & _TextoSQL(Nota2) & "'") + ","
        cSQL = cSQL & IDEstadoInterfaz.ToString & ","
        cSQL = cSQL & FormateaFechaHora(FechaHora) & ")"

        ' With a command assigned the statement runs through it; otherwise the connection object
        ' runs it on its own.
        If _EsTransaccion Then
            cConn.EjecutaDB(cSQL, Comando)
        Else
            cConn.EjecutaDB(cSQL)
        End If
        ' Copies the connection's error state so the caller can inspect it after Agrega returns.
        ' Every operation ends with the same two assignments.
        _Err = cConn.Err
        _ErrorStr = cConn.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns the DELETE text for the chosen option. A value outside the enumeration leaves the
    ''' statement without a WHERE clause.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim cSQL As String

        cSQL = "DELETE FROM DocumentoIngresoExportacion"

        Select Case TipoEliminacion
            Case Is = TipoEliminacion.CondicionPorDocumentoEstado
                ' Removes the rows of one document that are in state IDEstadoInterfazCondicion.
                ' When FechaHora is set, only the row stamped with exactly that date and time is
                ' removed.
                cSQL = cSQL + " WHERE IDDocumentoIngreso = '" & _TextoSQL(IDDocumentoIngreso) & "'"
                cSQL = cSQL + " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                If FechaHora <> Nothing Then cSQL = cSQL + " AND DateTime = " & FormateaFechaHora(FechaHora)

            Case Is = TipoEliminacion.CondicionFecha
                ' Removes every row whose DateTime falls before the date of FechaHora, with no
                ' time part, whatever its document or state.
                cSQL = cSQL + " WHERE DateTime < " & FormateaFecha(FechaHora)
        End Select

        Return cSQL
    End Function

    ''' <summary>
    ''' Builds the DELETE for the option, runs it with or without the command, then records the
    ''' error state.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim cConn As Object
        Dim cSQL As String

        cConn = TipoDB("strConnInterfaz")
        cSQL = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion Then
            cConn.EjecutaDB(cSQL, Comando)
        Else
            cConn.EjecutaDB(cSQL)
        End If
        _Err = cConn.Err()
        _ErrorStr = cConn.ErrorStr()
    End Sub

    ''' <summary>
    ''' Both options set IDEstadoInterfaz to the property value and filter on
    ''' IDEstadoInterfazCondicion, so a state change runs from one value to the other. E.g.
    ''' Condicion 1 and IDEstadoInterfaz 2 moves the matching rows from state 1 to state 2.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim cSQL As String

        cSQL = "UPDATE DocumentoIngresoExportacion SET "

        Select Case TipoModificacion
            Case Is = TipoModificacion.CondicionEstadoInterfaz
                cSQL = cSQL + " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                cSQL = cSQL + " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' Applies to all documents. The date bound is optional and compares against the
                ' date only.
                If FechaHora <> Nothing Then cSQL = cSQL + " AND DateTime >= " & FormateaFecha(FechaHora)

            Case Is = TipoModificacion.CondicionDoctoEdoIntFecha
                cSQL = cSQL + " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                cSQL = cSQL + " WHERE IDDocumentoIngreso = '" & _TextoSQL(IDDocumentoIngreso) & "'"
                cSQL = cSQL + " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' Unlike the other option, this date bound is always added and uses the full date
                ' and time, so FechaHora should be set before the call.
                cSQL = cSQL + " AND DateTime >= " & FormateaFechaHora(FechaHora)

        End Select

        Return cSQL
    End Function

    ''' <summary>
    ''' Same flow as _Elimina: build the text, run it, record the error state.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim cConn As Object
        Dim cSQL As String

        cConn = TipoDB("strConnInterfaz")
        cSQL = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            cConn.EjecutaDB(cSQL, Comando)
        Else
            cConn.EjecutaDB(cSQL)
        End If
        _Err = cConn.Err
        _ErrorStr = cConn.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns the matching rows as a DataSet with a table named DocumentoIngresoExportacion. Each
    ''' filter is skipped when its property equals Nothing.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim cConn As Object
        Dim cSQL As String
        Dim oDataSet As DataSet

        cConn = TipoDB("strConnInterfaz")

        cSQL = "SELECT IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia,"
        cSQL = cSQL + " IDOrigen, IDCondicionIngreso, IDDestino, DocumentoReferencia, DocumentoAlternativo, FechaDocumento,"
        cSQL = cSQL + " FechaInicio, FechaFin, Observacion, Nota1, Nota2, IDEstadoInterfaz, DateTime"
        cSQL = cSQL + " FROM DocumentoIngresoExportacion"
        ' The always-true condition lets every optional filter start with AND.
        cSQL = cSQL + " WHERE 1=1"
        ' The lower bound is the date of FechaHora without its time.
        If FechaHora <> Nothing Then cSQL = cSQL + " AND DateTime >= " + FormateaFecha(FechaHora)
        If IDDocumentoIngreso <> Nothing Then cSQL = cSQL + " AND IDDocumentoIngreso = '" & _TextoSQL(IDDocumentoIngreso) & "'"
        If IDBodega <> Nothing Then cSQL = cSQL + " AND IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then cSQL = cSQL + " AND IDCompania = " & IDCompania.ToString
        If IDEstadoInterfazCondicion <> Nothing Then cSQL = cSQL + " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

        'ORDENACION
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _OrdenValido(CampoOrdena, TipoOrdena) Then
            ' Used when either ordering value is blank or _OrdenValido rejects it.
            cSQL = cSQL + " ORDER BY IDDocumentoIngreso, DateTime"
        Else
            cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            oDataSet = cConn.SeleccionaDB(cSQL, "DocumentoIngresoExportacion", Comando)
        Else
            oDataSet = cConn.SeleccionaDB(cSQL, "DocumentoIngresoExportacion")
        End If
        _Err = cConn.Err
        _ErrorStr = cConn.ErrorStr

        Return oDataSet
    End Function

    ''' <summary>
    ''' Builds the COUNT query. It matches the value field IDEstadoInterfaz rather than
    ''' IDEstadoInterfazCondicion, and matches the exact date and time when FechaHora is set.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim cSQL As String

        Select Case OpcionCuenta
            Case Is = OpcionCuenta.CuentaPorDocumentoEstado
                cSQL = "SELECT Count(*) AS nRegistros"
                cSQL = cSQL + " FROM DocumentoIngresoExportacion"
                cSQL = cSQL + " WHERE IDDocumentoIngreso = '" & _TextoSQL(IDDocumentoIngreso) & "'"
                cSQL = cSQL + " AND IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                If FechaHora <> Nothing Then cSQL = cSQL + " AND DateTime = " & FormateaFechaHora(FechaHora)
        End Select

        Return cSQL
    End Function

    ''' <summary>
    ''' Runs the count and returns it widened to Double. The result stays 0 when the query reports
    ''' an error or returns no row. A NULL count becomes Nothing, which converts to 0.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cConn As Object
        Dim cSQL As String
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable
        Dim nRegistros As Integer = 0

        cConn = TipoDB("strConnInterfaz")

        ' cSQL starts as Nothing, and & treats that as an empty string, so cSQL ends up equal to
        ' the built query.
        cSQL = cSQL & _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion Then
            oDataSet = cConn.SeleccionaDB(cSQL, "DocumentoIngresoExportacion", Comando)
        Else
            oDataSet = cConn.SeleccionaDB(cSQL, "DocumentoIngresoExportacion")
        End If

        _Err = cConn.Err
        _ErrorStr = cConn.ErrorStr
        If Not cConn.err Then
            oDataTable = oDataSet.Tables(0)
            If oDataTable.Rows.Count > 0 Then
                nRegistros = IIf(oDataTable.Rows(0).IsNull("nRegistros"), Nothing, oDataTable.Rows(0).Item("nRegistros"))
            End If
        End If

        ' The DataSet and DataTable are disposed before returning; only the number leaves the
        ' method.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

        If Not oDataTable Is Nothing Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If

        Return nRegistros
    End Function

    ''' <summary>
    ''' Holds the single counting condition that _CreaCuentaCondicion handles.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorDocumentoEstado
    End Enum

    ''' <summary>
    ''' Each public entry point forwards unchanged to its private implementation. Set the relevant
    ''' properties, and Comando if needed, before calling.
    ''' </summary>
    Sub Agrega()
        _Agrega()
    End Sub

    Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
