''' <summary>
''' Records, removes, updates, lists and counts rows of the DocumentoSalidaExportacionHist table
''' over the "strConnInterfaz" connection. A caller fills the properties, then calls one public
''' method; each one builds SQL text from those properties, doubling apostrophes in quoted strings,
''' runs it on the object from TipoDB and copies that object's Err and ErrorStr into _Err and
''' _ErrorStr. Once Comando is set, every later statement runs on that command instead.
''' IDEstadoInterfazCondicion picks rows by state, while IDEstadoInterfaz is the state that is
''' written. FechaHora is both the timestamp stored on insert and the date used to filter rows.
''' </summary>
Public Class DocumentoSalidaExportacionHist_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Untyped command object, passed as an extra argument to EjecutaDB and SeleccionaDB whenever
    ''' _EsTransaccion is True.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Stays False until Comando is assigned, so by default each statement runs without a command
    ''' argument.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Holds the value already rounded by the Cantidad setter.
    ''' </summary>
    Private _Cantidad As Double

    ''' <summary>
    ''' Chooses the WHERE clause that _CreaCadenaEliminacion builds for Elimina.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionPorDocumentoEstado
        CondicionFecha
    End Enum

    ''' <summary>
    ''' Chooses the WHERE clause that _CreaCadenaModificacion builds; both cases set only
    ''' IDEstadoInterfaz.
    ''' </summary>
    Public Enum TipoModificacion
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum

    Public Property Comando() As Object     'ADO Command
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Setting a command makes inserts, updates, deletes, selects and counts run on it.
            ' _EsTransaccion is never cleared, so this object cannot go back to running on its own
            ' connection.
            Me._Comando = Value
            Me._EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Chooses the query that _CreaCuentaCondicion builds; it has one case.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorDocumentoEstado
    End Enum

    Public Property IDDocumentoSalida() As String
    Public Property IDBodega() As Long
    Public Property IDCompania() As Long
    Public Property IDTipoSalida() As Integer
    Public Property IDDestino() As String
    Public Property IDOrigen() As String
    Public Property IDProducto() As String
    Public Property IDPrioridad() As Integer
    Public Property IDTipoBackOrder() As Integer
    Public Property DocumentoReferencia() As String
    Public Property DocumentoAlternativo() As String
    Public Property FechaDocumento() As DateTime
    Public Property FechaInicio() As DateTime
    Public Property FechaFin() As DateTime
    ''' <summary>
    ''' Rounded to nDECIMALES places on both set and get; with nDECIMALES of 2, assigning 1.236
    ''' stores and returns 1.24.
    ''' </summary>
    Public Property Cantidad() As Double
        Set(ByVal Value As Double)
            Me._Cantidad = Math.Round(Value, nDECIMALES)
        End Set
        Get
            Return Math.Round(Me._Cantidad, nDECIMALES)
        End Get
    End Property
    Public Property FechaCaducidad() As DateTime
    Public Property Observacion() As String
    Public Property Nota1() As String
    Public Property Nota2() As String
    Public Property IDOpcionExportacion() As Integer
    Public Property IDEstatusPedido() As Integer
    Public Property IDEstadoInterfaz() As Integer

    ''' <summary>
    ''' State that rows must already have to be deleted, updated or selected. For example, with
    ''' IDEstadoInterfazCondicion 1 and IDEstadoInterfaz 2, Modifica moves rows from state 1 to
    ''' state 2.
    ''' </summary>
    Public Property IDEstadoInterfazCondicion() As Integer

    Public Property FechaHora() As DateTime
    Public Property FechaHoraInicial As DateTime
    Public Property FechaHoraFinal As DateTime

    ''' <summary>
    ''' Allowed names for custom ordering; "DateTime" is the column that FechaHora fills.
    ''' </summary>
    Private Shared ReadOnly _CamposOrdenables As String() = {"IDDocumentoSalida", "IDBodega", "IDCompania", "IDTipoSalida", _
        "IDDestino", "IDOrigen", "IDProducto", "IDPrioridad", "IDTipoBackOrder", "DocumentoReferencia", "DocumentoAlternativo", _
        "FechaDocumento", "FechaInicio", "FechaFin", "Cantidad", "FechaCaducidad", "Observacion", "Nota1", "Nota2", _
        "IDOpcionExportacion", "IDEstatusPedido", "IDEstadoInterfaz", "DateTime"}

    ''' <summary>
    ''' True only when Tipo, trimmed and case-insensitive, is ASC or DESC, and every comma-separated
    ''' name in Campos, trimmed, is in _CamposOrdenables. "cantidad, FechaFin" with "desc" passes,
    ''' but "Cantidad DESC" as a field fails, because the whole piece is compared.
    ''' </summary>
    Private Function _EsOrdenValido(ByVal Campos As String, ByVal Tipo As String) As Boolean
        Dim TipoNormalizado As String = Tipo.Trim().ToUpperInvariant()
        If TipoNormalizado <> "ASC" AndAlso TipoNormalizado <> "DESC" Then Return False
        For Each Campo As String In Campos.Split(","c)
            Dim Nombre As String = Campo.Trim()
            If Not Array.Exists(_CamposOrdenables, Function(c) String.Equals(c, Nombre, StringComparison.OrdinalIgnoreCase)) Then Return False
        Next
        Return True
    End Function


    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String = "INSERT INTO DocumentoSalidaExportacionHist (IDDocumentoSalida,IDBodega,IDCompania,IDTipoSalida,"
        strSQL = strSQL & " IDDestino,IDOrigen,IDProducto,IDPrioridad,IDTipoBackOrder,"
        strSQL = strSQL & " DocumentoReferencia,DocumentoAlternativo,"
        strSQL = strSQL & " FechaDocumento,FechaInicio,FechaFin,Cantidad,"
        strSQL = strSQL & " FechaCaducidad,Observacion,Nota1,Nota2,IDOpcionExportacion,IDEstatusPedido,IDEstadoInterfaz,DateTime)"
        ' Integer fields equal to 0 and strings equal to Nothing are written as NULL through IIf.
        ' For example, IDPrioridad 0 gives NULL and IDPrioridad 3 gives 3. IDBodega, IDCompania,
        ' IDTipoSalida and IDEstadoInterfaz are always written as numbers.
        strSQL = strSQL & " VALUES ('"
        strSQL = strSQL & Replace(Me.IDDocumentoSalida, "'", "''") & "',"
        strSQL = strSQL & Me.IDBodega.ToString & ","
        strSQL = strSQL & Me.IDCompania.ToString & ","
        strSQL = strSQL & Me.IDTipoSalida.ToString & ",'"
        strSQL = strSQL & Replace(Me.IDDestino, "'", "''") & "',"
        strSQL = strSQL & IIf(Me.IDOrigen = Nothing, "NULL", "'" & Replace(Me.IDOrigen, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.IDProducto = Nothing, "NULL", "'" & Replace(Me.IDProducto, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.IDPrioridad = Nothing, "NULL", Me.IDPrioridad.ToString) & ","
        strSQL = strSQL & IIf(Me.IDTipoBackOrder = Nothing, "NULL", Me.IDTipoBackOrder.ToString) & ","
        strSQL = strSQL & IIf(Me.DocumentoReferencia = Nothing, "NULL", "'" & Replace(Me.DocumentoReferencia, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.DocumentoAlternativo = Nothing, "NULL", "'" & Replace(Me.DocumentoAlternativo, "'", "''") & "'") & ","
        ' These three dates are formatted even when unset; FechaCaducidad becomes NULL when it
        ' equals Nothing, that is DateTime.MinValue.
        strSQL = strSQL & FormateaFecha(Me.FechaDocumento) & ","
        strSQL = strSQL & FormateaFecha(Me.FechaInicio) & ","
        strSQL = strSQL & FormateaFecha(Me.FechaFin) & ","
        ' InvariantCulture keeps a dot as the decimal separator whatever the thread culture is; a
        ' Cantidad of 0 is stored as NULL.
        strSQL = strSQL & IIf(Me.Cantidad = Nothing, "NULL", Me.Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQL = strSQL & IIf(Me.FechaCaducidad = Nothing, "NULL", FormateaFecha(Me.FechaCaducidad)) & ","
        strSQL = strSQL & IIf(Me.Observacion = Nothing, "NULL", "'" & Replace(Me.Observacion, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.Nota1 = Nothing, "NULL", "'" & Replace(Me.Nota1, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.Nota2 = Nothing, "NULL", "'" & Replace(Me.Nota2, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.IDOpcionExportacion = Nothing, "NULL", Me.IDOpcionExportacion.ToString) & ","
        strSQL = strSQL & IIf(Me.IDEstatusPedido = Nothing, "NULL", Me.IDEstatusPedido.ToString) & ","
        strSQL = strSQL & Me.IDEstadoInterfaz.ToString & ","
        ' The row's DateTime column takes FechaHora with FormateaFechaHora, the same formatting
        ' that the exact-match filters use in delete and count.
        strSQL = strSQL & FormateaFechaHora(Me.FechaHora) & ")"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim strSQL As String = "DELETE FROM DocumentoSalidaExportacionHist"
        Select Case TipoEliminacion
            Case TipoEliminacion.CondicionPorDocumentoEstado
                ' Document and condition state are always required; export option and exact
                ' timestamp narrow the delete only when they are non-zero or set.
                strSQL &= " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
                strSQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
                If Me.IDOpcionExportacion <> Nothing Then strSQL &= " AND IDOpcionExportacion = " & Me.IDOpcionExportacion.ToString
                If Me.FechaHora <> Nothing Then strSQL &= " AND DateTime = " & FormateaFechaHora(Me.FechaHora)
            Case TipoEliminacion.CondicionFecha
                ' Removes every row strictly older than FechaHora, formatted with FormateaFecha
                ' rather than the FormateaFechaHora used for exact matches.
                strSQL &= " WHERE DateTime < " & FormateaFecha(Me.FechaHora)
        End Select
        Return strSQL
    End Function

    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim objDB As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String = _CreaCadenaEliminacion(TipoEliminacion)
        ' Runs on Comando when one has been set.
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim strSQL As String = "UPDATE DocumentoSalidaExportacionHist SET "
        Select Case TipoModificacion
            ' Moves every row in the condition state, optionally only those on or after FechaHora.
            Case TipoModificacion.CondicionEstadoInterfaz
                strSQL &= " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
                strSQL &= " WHERE IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
                If Me.FechaHora <> Nothing Then strSQL &= " AND DateTime >= " & FormateaFecha(Me.FechaHora)
            ' Limited to one document; the DateTime >= FechaHora filter is always added here, so
            ' FechaHora should be set before calling.
            Case TipoModificacion.CondicionDoctoEdoIntFecha
                strSQL &= " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
                strSQL &= " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
                strSQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
                strSQL &= " AND DateTime >= " & FormateaFechaHora(Me.FechaHora)
        End Select
        Return strSQL
    End Function

    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim objDB As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String = _CreaCadenaModificacion(OpcionModifica)
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String

        strSQL = "SELECT IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDOrigen, IDProducto, IDPrioridad,"
        strSQL &= " IDTipoBackOrder,  DocumentoReferencia, DocumentoAlternativo, FechaDocumento, FechaInicio, FechaFin, "
        strSQL &= " Cantidad, FechaCaducidad, Observacion, Nota1, Nota2, IDOpcionExportacion, IDEstatusPedido, IDEstadoInterfaz, DateTime"
        strSQL &= " FROM DocumentoSalidaExportacionHist"
        ' The DateTime >= FechaHora filter is always applied; warehouse, company and condition
        ' state filters are added only when non-zero.
        strSQL &= " WHERE DateTime >= " & FormateaFecha(Me.FechaHora)
        If Me.IDBodega <> Nothing Then strSQL &= " AND IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> Nothing Then strSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        If Me.IDEstadoInterfazCondicion <> Nothing Then strSQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
        ' Custom ordering is used only when CampoOrdena and TipoOrdena are both set and pass
        ' _EsOrdenValido; otherwise rows come by document and then timestamp. The whitelist check
        ' is what makes appending the caller's text on the next branch acceptable.
        If (Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing) OrElse Not _EsOrdenValido(Me.CampoOrdena, Me.TipoOrdena) Then
            strSQL &= " ORDER BY IDDocumentoSalida, DateTime"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Dim Dataset As DataSet
        If _EsTransaccion Then
            ' The result table is named after the table itself; the caller gets the DataSet and
            ' must check _Err for failure.
            Dataset = objDB.SeleccionaDB(strSQL, "DocumentoSalidaExportacionHist", Comando)
        Else
            Dataset = objDB.SeleccionaDB(strSQL, "DocumentoSalidaExportacionHist")
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
        Return Dataset
    End Function

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Select Case OpcionCuenta
            ' Filters on IDEstadoInterfaz itself, not on IDEstadoInterfazCondicion as delete does;
            ' the timestamp must match exactly when FechaHora is set.
            Case OpcionCuenta.CuentaPorDocumentoEstado
                Dim strSQL As String
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL &= " FROM DocumentoSalidaExportacionHist"
                strSQL &= " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
                strSQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
                If Me.FechaHora <> Nothing Then strSQL &= " AND DateTime = " & FormateaFechaHora(Me.FechaHora)
                Return strSQL
        End Select
    End Function

    ''' <summary>
    ''' Returns 0 on error or when no row comes back. _Err and _ErrorStr take this call's outcome.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegistros As Integer = 0
        Dim objDB As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String
        ' Concatenating onto the unassigned strSQL yields just the built query.
        strSQL += _CreaCuentaCondicion(OpcionCuenta)
        Dim Dataset As DataSet
        Dim Tabla As DataTable = Nothing
        If _EsTransaccion Then
            Dataset = objDB.SeleccionaDB(strSQL, "DocumentoSalidaExportacionHist", Comando)
        Else
            Dataset = objDB.SeleccionaDB(strSQL, "DocumentoSalidaExportacionHist")
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        ' The DataSet is read only when the call did not fail. A NULL count becomes Nothing, which
        ' converts to 0.
        If Not objDB.err Then
            Tabla = Dataset.Tables(0)
            With Tabla
                If .Rows.Count > 0 Then
                    nRegistros = IIf(.Rows(0).IsNull("nRegistros"), Nothing, .Rows(0)("nRegistros"))
                End If
            End With
        End If
        ' The count has already been copied into nRegistros, so disposing the DataSet and table
        ' afterwards does not change the result.
        If Not Dataset Is Nothing Then
            Dataset.Dispose()
            Dataset = Nothing
        End If

        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        Return nRegistros
    End Function

    ''' <summary>
    ''' Inserts one row from the current properties; on return, _Err and _ErrorStr hold the outcome.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Deletes the rows matching the chosen condition; an unset optional filter widens the delete.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    ''' <summary>
    ''' Updates IDEstadoInterfaz on the rows matching the chosen condition.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    ''' <summary>
    ''' Returns the filtered, ordered rows; the DataSet belongs to the caller.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Returns the matching row count as a Double, or 0 on error.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
