''' <summary>
''' Reads and writes rows of the DocumentoSalidaExportacion table, and inserts into
''' DocumentoSalidaRemisionExportacion, through the "strConnInterfaz" connection. Callers set
''' properties and then call Agrega, AgregaDoctoRemision, Modifica, Elimina, Selecciona or
''' CuentaPorCondicion. Each one hands off to a private method that builds a SQL string from the
''' current property values and runs it. Text is quoted through _EscapaTexto and dates through
''' FormateaFecha or FormateaFechaHora. Default values (empty strings, zero numbers, the default
''' Date) mean "absent": they become NULL on insert or drop a filter from a query. After each
''' database call the connection's Err and ErrorStr are copied into _Err and _ErrorStr, and once
''' Comando has been assigned, every call runs on that command.
''' </summary>
Public Class DocumentoSalidaExportacion_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Untyped and passed unchanged as the last argument to EjecutaDB or SeleccionaDB when
    ''' _EsTransaccion is True.
    ''' </summary>
    Private _Comando
    Private _EsTransaccion As Boolean = False
    Private _IDDocumentoSalida As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoSalida As Integer
    Private _IDDestino As String
    Private _IDOrigen As String
    Private _IDProducto As String
    Private _IDPrioridad As Integer
    Private _IDTipoBackOrder As Integer
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _FechaDocumento As Date
    Private _FechaInicio As Date
    Private _FechaFin As Date
    Private _Cantidad As Double
    Private _FechaCaducidad As Date
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _IDOpcionExportacion As Integer
    Private _IDEstatusPedido As Integer
    ''' <summary>
    ''' Holds the state value that is written: the inserted column, the SET value in updates, the
    ''' remission row's state and the count filter.
    ''' </summary>
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Holds the state value that is matched: the WHERE filter in deletes, updates and Selecciona,
    ''' as opposed to the value written.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    ''' <summary>
    ''' Supplies the DateTime column on insert and the DateTime bound in filters; left at the
    ''' default Date, it drops that filter from Selecciona, case 0 deletes, case 0 updates and
    ''' counts.
    ''' </summary>
    Private _FechaHora As Date
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date

    ''' <summary>
    ''' Members are matched by their underlying values 0 and 1 in _CreaCadenaModificacion's Select
    ''' Case, so reordering or inserting members changes which UPDATE is built.
    ''' </summary>
    Public Enum TipoModificacion
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum

    ''' <summary>
    ''' _CreaCadenaEliminacion selects its WHERE clause by the values 0 and 1, so the member order
    ''' here decides which DELETE runs.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionPorDocumentoEstado
        CondicionFecha
    End Enum

    ''' <summary>
    ''' The single member has value 0, the only case _CreaCuentaCondicion handles.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorDocumentoEstado
    End Enum

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(value As Object)
            _Comando = value
            ' Any assignment turns transaction mode on, even assigning Nothing, and nothing turns
            ' it off. After that, inserts, updates, deletes, selects and counts are passed this command.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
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

    Public Property IDTipoSalida() As Integer
        Get
            Return _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property

    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDPrioridad() As Integer
        Get
            Return _IDPrioridad
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridad = Value
        End Set
    End Property

    Public Property IDTipoBackOrder() As Integer
        Get
            Return _IDTipoBackOrder
        End Get
        Set(ByVal Value As Integer)
            _IDTipoBackOrder = Value
        End Set
    End Property

    Public Property DocumentoReferencia() As String
        Get
            Return _DocumentoReferencia
        End Get
        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property

    Public Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal Value As String)
            _DocumentoAlternativo = Value
        End Set
    End Property

    Public Property FechaDocumento() As Date
        Get
            Return _FechaDocumento
        End Get
        Set(ByVal Value As Date)
            _FechaDocumento = Value
        End Set
    End Property

    Public Property FechaInicio() As Date
        Get
            Return _FechaInicio
        End Get
        Set(ByVal Value As Date)
            _FechaInicio = Value
        End Set
    End Property

    Public Property FechaFin() As Date
        Get
            Return _FechaFin
        End Get
        Set(ByVal Value As Date)
            _FechaFin = Value
        End Set
    End Property

    Public Property Cantidad() As Double
        Get
            ' Rounded to nDECIMALES places both when stored and when read; with 2 places, setting
            ' 3.14159 stores 3.14.
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    Public Property IDOpcionExportacion() As Integer
        Get
            Return _IDOpcionExportacion
        End Get
        Set(ByVal Value As Integer)
            _IDOpcionExportacion = Value
        End Set
    End Property

    Public Property IDEstatusPedido() As Integer
        Get
            Return _IDEstatusPedido
        End Get
        Set(ByVal Value As Integer)
            _IDEstatusPedido = Value
        End Set
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
        End Set
    End Property

    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Public Property FechaHoraInicial() As Date
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Value As Date)
            _FechaHoraInicial = Value
        End Set
    End Property

    Public Property FechaHoraFinal() As Date
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Value As Date)
            _FechaHoraFinal = Value
        End Set
    End Property

    Private Function _EscapaTexto(ByVal Valor As String) As String
        ' Doubles each single quote so the value stays inside its SQL literal: A'B becomes A''B.
        _EscapaTexto = Replace(Valor, "'", "''")
    End Function

    Private Function _EsOrdenValido(ByVal Campos As String, ByVal Tipo As String) As Boolean
        ' Whitelist of sortable columns matching the insert and select column lists; a new column
        ' must be added here before Selecciona can order by it.
        Dim Columnas() As String = {"IDDocumentoSalida", "IDBodega", "IDCompania", "IDTipoSalida", "IDDestino", "IDOrigen", "IDProducto", "IDPrioridad", _
            "IDTipoBackOrder", "DocumentoReferencia", "DocumentoAlternativo", "FechaDocumento", "FechaInicio", "FechaFin", _
            "Cantidad", "FechaCaducidad", "Observacion", "Nota1", "Nota2", "IDOpcionExportacion", "IDEstatusPedido", "IDEstadoInterfaz", "DateTime"}
        Dim Direcciones() As String = {"ASC", "DESC"}

        ' Tipo is checked first, trimmed and case-insensitive, so " desc" passes and "DOWN"
        ' rejects the whole ordering.
        If Array.IndexOf(Direcciones, Tipo.Trim.ToUpperInvariant) < 0 Then Return False
        ' CampoOrdena may list several comma-separated fields, each optionally with its own ASC or
        ' DESC.
        For Each Parte As String In Campos.Split(","c)
            Dim Tokens() As String = Parte.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' An empty part, as after a trailing comma in "IDBodega,", gives zero tokens and
            ' fails; three or more words also fail.
            If Tokens.Length = 0 OrElse Tokens.Length > 2 Then Return False
            If Tokens.Length = 2 AndAlso Array.IndexOf(Direcciones, Tokens(1).ToUpperInvariant) < 0 Then Return False
            Dim Nombre As String = Tokens(0)
            ' Square brackets are stripped only when both are present, so "[DateTime]" is checked
            ' as DateTime while "[DateTime" fails the lookup.
            If Nombre.Length >= 2 AndAlso Nombre.StartsWith("[") AndAlso Nombre.EndsWith("]") Then Nombre = Nombre.Substring(1, Nombre.Length - 2)
            Dim Encontrada As Boolean = False
            For Each Columna As String In Columnas
                ' Names match ordinally and ignore case, so "idbodega" is accepted.
                If String.Equals(Columna, Nombre, StringComparison.OrdinalIgnoreCase) Then Encontrada = True
            Next
            If Not Encontrada Then Return False
        Next
        Return True
    End Function

    Private Sub _Agrega()
        ' Every method here obtains its connection with the same "strConnInterfaz" key.
        Dim nConn = TipoDB("strConnInterfaz")
        Dim strSQL As String

        ' DateTime is a column name here, bracket-free, and its value comes from FechaHora.
        strSQL = "INSERT INTO DocumentoSalidaExportacion (IDDocumentoSalida,IDBodega,IDCompania,IDTipoSalida,"
        strSQL &= " IDDestino,IDOrigen,IDProducto,IDPrioridad,IDTipoBackOrder,"
        strSQL &= " DocumentoReferencia,DocumentoAlternativo,"
        strSQL &= " FechaDocumento,FechaInicio,FechaFin,Cantidad,"
        strSQL &= " FechaCaducidad,Observacion,Nota1,Nota2,IDOpcionExportacion,IDEstatusPedido,IDEstadoInterfaz,DateTime)"

        strSQL &= " VALUES ('"
        ' IDDocumentoSalida and IDDestino are always quoted, so an empty value is stored as ''
        ' rather than NULL.
        strSQL &= _EscapaTexto(IDDocumentoSalida) & "',"
        strSQL &= IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & ","
        strSQL &= IDTipoSalida.ToString & ",'"
        strSQL &= _EscapaTexto(IDDestino) & "',"
        ' For strings, "= Nothing" is True for both Nothing and "", so an empty string is also
        ' stored as NULL. IIf evaluates both branches, so the escaping runs even when NULL is
        ' chosen.
        strSQL += IIf(IDOrigen = Nothing, "NULL", "'" & _EscapaTexto(IDOrigen) & "'") + ","
        strSQL += IIf(IDProducto = Nothing, "NULL", "'" & _EscapaTexto(IDProducto) & "'") + ","
        ' Numeric options use zero as "absent": IDPrioridad 0 is written as NULL, so a genuine
        ' zero cannot be stored.
        strSQL += IIf(IDPrioridad = 0, "NULL", IDPrioridad.ToString) + ","
        strSQL += IIf(IDTipoBackOrder = 0, "NULL", IDTipoBackOrder.ToString) + ","
        strSQL += IIf(DocumentoReferencia = Nothing, "NULL", "'" & _EscapaTexto(DocumentoReferencia) & "'") + ","
        strSQL += IIf(DocumentoAlternativo = Nothing, "NULL", "'" & _EscapaTexto(DocumentoAlternativo) & "'") + ","
        ' The three document dates are always formatted, with no NULL option, even when left at
        ' the default Date.
        strSQL &= FormateaFecha(FechaDocumento) & ","
        strSQL &= FormateaFecha(FechaInicio) & ","
        strSQL &= FormateaFecha(FechaFin) & ","
        ' Zero quantity becomes NULL. Invariant formatting writes 12.5 with a dot, because a comma
        ' decimal separator would be read as a second value.
        strSQL += IIf(Cantidad = 0, "NULL", Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        ' "= Nothing" on a Date compares with the default Date value, so an unset expiry becomes
        ' NULL.
        strSQL += IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) + ","
        strSQL += IIf(Observacion = Nothing, "NULL", "'" & _EscapaTexto(Observacion) & "'") + ","
        strSQL += IIf(Nota1 = Nothing, "NULL", "'" & _EscapaTexto(Nota1) & "'") + ","
        strSQL += IIf(Nota2 = Nothing, "NULL", "'" & _EscapaTexto(Nota2) & "'") + ","
        strSQL += IIf(IDOpcionExportacion = 0, "NULL", IDOpcionExportacion.ToString) + ","
        strSQL += IIf(IDEstatusPedido = 0, "NULL", IDEstatusPedido.ToString) + ","
        ' IDEstadoInterfaz is always written, 0 included.
        strSQL &= IDEstadoInterfaz.ToString & ","
        ' FechaHora goes through FormateaFechaHora, unlike the date-only columns above.
        strSQL &= FormateaFechaHora(FechaHora) & ")"


        ' Passing Comando lets the insert run inside the caller's transaction.
        If _EsTransaccion Then
            nConn.EjecutaDB(strSQL, Comando)
        Else
            nConn.EjecutaDB(strSQL)
        End If

        ' The Sub returns nothing, so callers learn the outcome only from _Err and _ErrorStr.
        _Err = nConn.Err
        _ErrorStr = nConn.ErrorStr
    End Sub

    Private Sub _AgregaDocumentoRemision(ByVal IDEmbarque As String)
        Dim nConn = TipoDB("strConnInterfaz")
        Dim strSQL As String

        strSQL = "INSERT INTO DocumentoSalidaRemisionExportacion (IDDocumentoSalida,IDBodega,IDCompania,IDEstadoInterfaz,"
        strSQL &= " IDEmbarque,DateTime)"
        strSQL &= " VALUES ('"
        strSQL &= _EscapaTexto(IDDocumentoSalida) & "',"
        strSQL &= IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & ","
        strSQL &= IDEstadoInterfaz.ToString & ",'"
        ' IDEmbarque is always quoted, so an empty value is stored as ''.
        strSQL &= _EscapaTexto(IDEmbarque) & "',"
        ' getDate() is evaluated on the server, so the remission row's DateTime ignores the
        ' FechaHora property.
        strSQL &= " getDate())"

        If _EsTransaccion Then
            nConn.EjecutaDB(strSQL, Comando)
        Else
            nConn.EjecutaDB(strSQL)
        End If

        _Err = nConn.Err
        _ErrorStr = nConn.ErrorStr
    End Sub


    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As DocumentoSalidaExportacion_Class.TipoEliminacion) As String
        Dim strCondicion As String

        _CreaCadenaEliminacion = "DELETE FROM DocumentoSalidaExportacion"

        Select Case TipoEliminacion
            ' Value 0 is CondicionPorDocumentoEstado. Example: IDDocumentoSalida "D1",
            ' IDEstadoInterfazCondicion 3, IDOpcionExportacion 0 and default FechaHora give
            ' "DELETE FROM DocumentoSalidaExportacion WHERE IDDocumentoSalida = 'D1' AND
            ' IDEstadoInterfaz = 3".
            Case 0
                strCondicion = " WHERE IDDocumentoSalida = '" & _EscapaTexto(IDDocumentoSalida) & "'"
                strCondicion &= " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' For an Integer, "<> Nothing" means non-zero, so option 0 leaves this filter out.
                If IDOpcionExportacion <> Nothing Then strCondicion &= " AND IDOpcionExportacion = " & IDOpcionExportacion.ToString
                ' When FechaHora is set, the DateTime match is exact, to the formatted date and
                ' time.
                If FechaHora <> Nothing Then strCondicion &= " AND DateTime = " & FormateaFechaHora(FechaHora)

                _CreaCadenaEliminacion &= strCondicion

            ' Value 1 is CondicionFecha: it removes every row older than FechaHora across all
            ' documents, compared through FormateaFecha rather than FormateaFechaHora.
            ' strCondicion starts as Nothing, which & treats as empty.
            Case 1
                strCondicion &= " WHERE DateTime < " & FormateaFecha(FechaHora)
                _CreaCadenaEliminacion &= strCondicion

        End Select
    End Function

    Private Sub _Elimina(ByVal TipoEliminacion As DocumentoSalidaExportacion_Class.TipoEliminacion)
        Dim nConn = TipoDB("strConnInterfaz")
        Dim strSQL As String


        ' Whichever enum value is passed, the DELETE text comes entirely from
        ' _CreaCadenaEliminacion.
        strSQL = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion Then
            nConn.EjecutaDB(strSQL, Comando)
        Else
            nConn.EjecutaDB(strSQL)
        End If

        _Err = nConn.Err
        _ErrorStr = nConn.ErrorStr
    End Sub


    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As DocumentoSalidaExportacion_Class.TipoModificacion) As String
        Dim strCondicion As String

        _CreaCadenaModificacion = "UPDATE DocumentoSalidaExportacion SET "

        Select Case TipoModificacion
            ' Value 0 moves every row in one state to another, whatever the document. With
            ' IDEstadoInterfazCondicion 1 and IDEstadoInterfaz 2, all rows in state 1 become state
            ' 2; a set FechaHora limits this to rows dated on or after it.
            Case 0
                _CreaCadenaModificacion &= " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString

                strCondicion = " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                If FechaHora <> Nothing Then strCondicion &= " AND DateTime >= " & FormateaFecha(FechaHora)

                _CreaCadenaModificacion &= strCondicion
            ' Value 1 limits the change to one IDDocumentoSalida and uses the full date and time
            ' as its lower bound.
            Case 1
                _CreaCadenaModificacion &= " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strCondicion = " WHERE IDDocumentoSalida = '" & _EscapaTexto(IDDocumentoSalida) & "'"
                strCondicion &= " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

                ' This bound is added even when FechaHora is the default Date, unlike case 0.
                strCondicion &= " AND DateTime >= " & FormateaFechaHora(FechaHora)

                _CreaCadenaModificacion &= strCondicion

        End Select
    End Function

    Private Sub _Modifica(ByVal OpcionModifica As DocumentoSalidaExportacion_Class.TipoModificacion)
        Dim nConn = TipoDB("strConnInterfaz")
        Dim strSQL As String

        ' The UPDATE text comes entirely from _CreaCadenaModificacion; Modifica passes its enum
        ' straight through.
        strSQL = _CreaCadenaModificacion(OpcionModifica)


        If _EsTransaccion Then
            nConn.EjecutaDB(strSQL, Comando)
        Else
            nConn.EjecutaDB(strSQL)
        End If

        _Err = nConn.Err
        _ErrorStr = nConn.ErrorStr
    End Sub


    Private Function _Selecciona() As DataSet
        Dim nConn = TipoDB("strConnInterfaz")
        Dim strSQL As String


        strSQL = "SELECT IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDOrigen, IDProducto, IDPrioridad,"
        strSQL &= " IDTipoBackOrder,  DocumentoReferencia, DocumentoAlternativo, FechaDocumento, FechaInicio, FechaFin, "
        strSQL &= " Cantidad, FechaCaducidad, Observacion, Nota1, Nota2, IDOpcionExportacion, IDEstatusPedido, IDEstadoInterfaz, DateTime"
        strSQL &= " FROM DocumentoSalidaExportacion"
        ' "1=1" lets each optional filter below begin with AND, whichever filters apply.
        strSQL &= " WHERE 1=1"


        ' Only a non-default FechaHora filters, and only by the date part through FormateaFecha.
        If FechaHora <> Nothing Then
            strSQL &= " AND DateTime >= " & FormateaFecha(FechaHora)
        End If

        If IDDocumentoSalida <> Nothing Then strSQL &= " AND IDDocumentoSalida = '" & _EscapaTexto(IDDocumentoSalida) & "'"
        ' A Long "<> Nothing" means non-zero, so IDBodega 0 and IDCompania 0 return rows from all
        ' warehouses and companies.
        If IDBodega <> Nothing Then strSQL &= " AND IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then strSQL &= " AND IDCompania = " & IDCompania.ToString


        ' The state filter reads IDEstadoInterfazCondicion, not IDEstadoInterfaz.
        If IDEstadoInterfazCondicion <> Nothing Then strSQL &= " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

        ' OrElse skips _EsOrdenValido when either value is Nothing or empty. A rejected ordering
        ' falls back silently to the default order.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _EsOrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL &= " ORDER BY IDDocumentoSalida, DateTime"
        Else
            ' Both values are appended exactly as validated: "IDBodega DESC, Cantidad" with "ASC"
            ' gives "ORDER BY IDBodega DESC, Cantidad ASC".
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If


        If _EsTransaccion Then
            ' The returned DataSet's table is named "DocumentoSalidaExportacion", the name used
            ' when reading the result.
            _Selecciona = nConn.SeleccionaDB(strSQL, "DocumentoSalidaExportacion", Comando)
        Else
            _Selecciona = nConn.SeleccionaDB(strSQL, "DocumentoSalidaExportacion")
        End If

        _Err = nConn.Err
        _ErrorStr = nConn.ErrorStr
    End Function

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Select Case OpcionCuenta
            Case 0

                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM DocumentoSalidaExportacion"
                ' Value 0 counts the rows for one document in the state held by IDEstadoInterfaz,
                ' unlike deletes and Selecciona, which filter by IDEstadoInterfazCondicion.
                _CreaCuentaCondicion &= " WHERE IDDocumentoSalida = '" & _EscapaTexto(IDDocumentoSalida) & "'"
                _CreaCuentaCondicion &= " AND IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                ' With FechaHora set, only rows whose DateTime equals it to the formatted date and
                ' time are counted.
                If FechaHora <> Nothing Then _CreaCuentaCondicion &= " AND DateTime = " & FormateaFechaHora(FechaHora)

        End Select

    End Function

    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nConn
        Dim strSQL As String
        Dim oDs As DataSet
        Dim oDt As DataTable
        Dim vReg As Integer

        vReg = 0

        nConn = TipoDB("strConnInterfaz")
        ' strSQL starts as Nothing, which += treats as an empty string here.
        strSQL += _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion Then
            oDs = nConn.SeleccionaDB(strSQL, "DocumentoSalidaExportacion", Comando)
        Else
            oDs = nConn.SeleccionaDB(strSQL, "DocumentoSalidaExportacion")
        End If

        ' _Err and _ErrorStr are copied after every count, whether it succeeds or fails.
        _Err = nConn.Err
        _ErrorStr = nConn.ErrorStr
        ' After a failed query oDs is not read and the count stays 0, so callers must check _Err
        ' to tell failure from an empty result.
        If Not nConn.err Then
            oDt = oDs.Tables(0)
            If oDt.Rows.Count > 0 Then
                ' IIf evaluates both branches. A NULL count yields Nothing, which becomes 0 when
                ' assigned to the Integer vReg.
                vReg = IIf(oDt.Rows(0).IsNull("nRegistros"), Nothing, oDt.Rows(0).Item("nRegistros"))
            End If
        End If

        ' Both the DataSet and its table are disposed before returning, so no caller keeps a
        ' reference to them.
        If Not (oDs Is Nothing) Then
            oDs.Dispose()
            oDs = Nothing
        End If

        If Not (oDt Is Nothing) Then
            oDt.Dispose()
            oDt = Nothing
        End If

        ' The Integer count is widened to the Double return type.
        _CuentaPorCondicion = vReg
    End Function

    ''' <summary>
    ''' Inserts one row from the current properties; any outcome is read afterwards from _Err and
    ''' _ErrorStr.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Uses IDDocumentoSalida, IDBodega, IDCompania and IDEstadoInterfaz from this object together
    ''' with the given shipment id.
    ''' </summary>
    Public Sub AgregaDoctoRemision(ByVal IdEmbarque As String)
        _AgregaDocumentoRemision(IdEmbarque)
    End Sub

    ''' <summary>
    ''' Set IDEstadoInterfazCondicion before calling with CondicionPorDocumentoEstado, and FechaHora
    ''' before calling with CondicionFecha.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As DocumentoSalidaExportacion_Class.TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    ''' <summary>
    ''' Both update kinds write IDEstadoInterfaz to rows whose current state equals
    ''' IDEstadoInterfazCondicion.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As DocumentoSalidaExportacion_Class.TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    ''' <summary>
    ''' Every filter comes from properties left at non-default values; ordering comes from
    ''' CampoOrdena and TipoOrdena when both pass the whitelist.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    ''' <summary>
    ''' Returns 0 both when nothing matches and when the query fails.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As DocumentoSalidaExportacion_Class.OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
