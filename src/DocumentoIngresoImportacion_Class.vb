''' <summary>
''' Reads and writes the DocumentoIngresoImportacion table over the "strConnInterfaz" connection by
''' building SQL text from this object's properties. Agrega inserts one row. Elimina and Modifica
''' run set-based DELETE and UPDATE statements chosen by an enum, and Selecciona returns a filtered,
''' ordered DataSet; each public method only calls its private counterpart. Some properties are row
''' values, while IDEstadoInterfazCondicion, FechaHora and FechaHoraInicial also serve as WHERE
''' filters, so callers set whichever ones a case reads before calling. Each operation copies DB.Err
''' and DB.ErrorStr into _Err and _ErrorStr instead of throwing.
''' </summary>
Public Class DocumentoIngresoImportacion_Class
    Inherits EntidadGenerica_Class
#Region "   Variables"
    Private _Comando As Object
    Private _EsTransaccion As Boolean = False
    Private _IDDocumentoIngreso As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoIngreso As Integer
    Private _IDEstadoIngreso As Integer
    Private _IDProcedencia As Integer
    Private _IDOrigen As String
    Private _IDOrigenAux As Long
    Private _IDCondicionIngreso As Integer
    Private _IDDestino As String
    Private _IDDestinoAux As Long
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _FechaDocumento As DateTime
    Private _FechaInicio As DateTime
    Private _FechaFin As DateTime
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Filter value, not a written value: deletes, updates and Selecciona match rows whose
    ''' IDEstadoInterfaz equals this, while _IDEstadoInterfaz is what gets written.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    ''' <summary>
    ''' Written into the DateTime column by the insert and by CondicionDoctoEdoIntFecha. Every other
    ''' statement uses it as the date cutoff.
    ''' </summary>
    Private _FechaHora As DateTime
    ''' <summary>
    ''' Read only by CondicionDoctoEdoIntFecha, as the lower DateTime bound when matching the single
    ''' document.
    ''' </summary>
    Private _FechaHoraInicial As DateTime
    Private _FechaHoraFinal As DateTime

#End Region
#Region "   Propiedades"
    ''' <summary>
    ''' Assigning any value, even Nothing, sets _EsTransaccion for the rest of this object's life.
    ''' From then on every insert, update, delete and select passes Comando to DB.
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
    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get

        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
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
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get

        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property
    Public Property IDEstadoIngreso() As Integer
        Get
            Return _IDEstadoIngreso
        End Get

        Set(ByVal Value As Integer)
            _IDEstadoIngreso = Value
        End Set
    End Property
    Public Property IDProcedencia() As Integer
        Get
            Return _IDProcedencia
        End Get

        Set(ByVal Value As Integer)
            _IDProcedencia = Value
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
    Public Property IDOrigenAux() As Long
        Get
            Return _IDOrigenAux
        End Get

        Set(ByVal Value As Long)
            _IDOrigenAux = Value
        End Set
    End Property
    Public Property IDCondicionIngreso() As Integer
        Get
            Return _IDCondicionIngreso
        End Get

        Set(ByVal Value As Integer)
            _IDCondicionIngreso = Value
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
    Public Property IDDestinoAux() As Long
        Get
            Return _IDDestinoAux
        End Get

        Set(ByVal Value As Long)
            _IDDestinoAux = Value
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
    Public Property FechaDocumento() As DateTime
        Get
            Return _FechaDocumento
        End Get

        Set(ByVal Value As DateTime)
            _FechaDocumento = Value
        End Set
    End Property
    Public Property FechaInicio() As DateTime
        Get
            Return _FechaInicio
        End Get

        Set(ByVal Value As DateTime)
            _FechaInicio = Value
        End Set
    End Property
    Public Property FechaFin() As DateTime
        Get
            Return _FechaFin
        End Get

        Set(ByVal Value As DateTime)
            _FechaFin = Value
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
    Public Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As DateTime)
            _FechaHora = Value
        End Set
    End Property
    Public Property FechaHoraInicial() As DateTime
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraInicial = Value
        End Set
    End Property
    Public Property FechaHoraFinal() As DateTime
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraFinal = Value
        End Set
    End Property
#End Region

#Region "   Metodos"
    ''' <summary>
    ''' Builds a single INSERT by concatenation. Text values have each ' doubled, so "it's" is sent
    ''' as 'it''s'. The optional strings and dates are written as NULL when they equal Nothing.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As Object = TipoDB("strConnInterfaz")
        Dim StrSQL As String
        StrSQL = "INSERT INTO DocumentoIngresoImportacion (IDDocumentoIngreso,IDBodega,IDCompania,IDTipoIngreso,"
        StrSQL = StrSQL & " IDEstadoIngreso,IDProcedencia,IDOrigen,IDCondicionIngreso,IDDestino,"
        StrSQL = StrSQL & " DocumentoReferencia,DocumentoAlternativo,FechaDocumento,FechaInicio,"
        StrSQL = StrSQL & " FechaFin,Observacion,Nota1,Nota2,IDEstadoInterfaz,DateTime)"
        StrSQL = StrSQL & " VALUES ('"
        ' IDDocumentoIngreso, IDOrigen and DocumentoReferencia are always written quoted, never as
        ' NULL, unlike the optional text columns.
        StrSQL = StrSQL & Replace(IDDocumentoIngreso, "'", "''") & "',"
        StrSQL = StrSQL & IDBodega.ToString & ","
        StrSQL = StrSQL & IDCompania.ToString & ","
        StrSQL = StrSQL & IDTipoIngreso.ToString & ","
        StrSQL = StrSQL & IDEstadoIngreso.ToString & ","
        StrSQL = StrSQL & IDProcedencia.ToString & ",'"
        StrSQL = StrSQL & Replace(IDOrigen, "'", "''") & "',"
        StrSQL = StrSQL & IDCondicionIngreso.ToString & ","
        ' In VB a String compared to Nothing is also equal when empty, so both Nothing and ""
        ' produce NULL here and in the other optional text columns.
        StrSQL = StrSQL & IIf(IDDestino = Nothing, "NULL", "'" & Replace(IDDestino, "'", "''") & "'") + ",'"
        StrSQL = StrSQL & Replace(DocumentoReferencia, "'", "''") & "',"
        StrSQL = StrSQL & IIf(DocumentoAlternativo = Nothing, "NULL", "'" & Replace(DocumentoAlternativo, "'", "''") & "'") + ","
        ' A DateTime equals Nothing only at DateTime.MinValue, so an unassigned date becomes NULL
        ' while any assigned date goes through FormateaFecha.
        StrSQL = StrSQL & IIf(FechaDocumento = Nothing, "NULL", FormateaFecha(FechaDocumento)) + ","
        StrSQL = StrSQL & IIf(FechaInicio = Nothing, "NULL", FormateaFecha(FechaInicio)) + ","
        StrSQL = StrSQL & IIf(FechaFin = Nothing, "NULL", FormateaFecha(FechaFin)) + ","
        StrSQL = StrSQL & IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") + ","
        StrSQL = StrSQL & IIf(Nota1 = Nothing, "NULL", "'" & Replace(Nota1, "'", "''") & "'") + ","
        StrSQL = StrSQL & IIf(Nota2 = Nothing, "NULL", "'" & Replace(Nota2, "'", "''") & "'") + ","
        StrSQL = StrSQL & IDEstadoInterfaz.ToString & ","
        ' FechaHora is not tested for Nothing and always goes through FormateaFechaHora, the
        ' time-bearing formatter, unlike the three date columns above.
        StrSQL = StrSQL & FormateaFechaHora(FechaHora) + ")"

        If _EsTransaccion Then
            DB.EjecutaDB(StrSQL, Comando)
        Else
            DB.EjecutaDB(StrSQL)
        End If

        ' Failures are reported through these fields rather than exceptions, so callers must check
        ' _Err after each call.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    ''' <summary>
    ''' Example: CondicionEstadoInterfaz with IDEstadoInterfazCondicion = 3 yields "DELETE FROM
    ''' DocumentoIngresoImportacion WHERE IDEstadoInterfaz = 3". A value outside the two enum
    ''' members adds no WHERE clause, so the statement removes every row.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim StrSQL As String
        StrSQL = "DELETE FROM DocumentoIngresoImportacion"

        Select Case TipoEliminacion
            Case DocumentoIngresoImportacion_Class.TipoEliminacion.CondicionEstadoInterfaz
                StrSQL = StrSQL + " WHERE IDEstadoInterfaz = " & _
                    IDEstadoInterfazCondicion.ToString
            ' Removes rows dated before FechaHora, formatted with FormateaFecha rather than the
            ' FormateaFechaHora used when inserting.
            Case DocumentoIngresoImportacion_Class.TipoEliminacion.CondicionFecha
                StrSQL = StrSQL + " WHERE DateTime < " & _
                    FormateaFecha(FechaHora)
            Case Else
        End Select
        Return StrSQL
    End Function
    ''' <summary>
    ''' Builds the DELETE text and then runs it, inside Comando when a transaction command was
    ''' assigned.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As DocumentoIngresoImportacion_Class.TipoEliminacion)
        Dim DB As Object = TipoDB("strConnInterfaz")
        Dim StrSQL As String = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion Then
            DB.EjecutaDB(StrSQL, Comando)
        Else
            DB.EjecutaDB(StrSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Five of the cases are bulk updates over many rows. Only CondicionDoctoEdoIntFecha narrows to
    ''' one document ID. The first three cases fill NULL columns only on rows whose IDEstadoInterfaz
    ''' is 1 or 4 and whose DateTime is at or after FechaHora.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim StrSQL As String
        StrSQL = "UPDATE DocumentoIngresoImportacion SET "

        Select Case TipoModificacion
            ' Fills a missing IDDocumentoIngreso by copying that row's own DocumentoReferencia.
            Case DocumentoIngresoImportacion_Class.TipoModificacion.InicializaDocumento
                StrSQL = StrSQL + " IDDocumentoIngreso = DocumentoReferencia"
                StrSQL = StrSQL + " WHERE IDDocumentoIngreso IS NULL"
                StrSQL = StrSQL + " AND IDEstadoInterfaz IN (1,4)"
                StrSQL = StrSQL + " AND DateTime >= " & FormateaFecha(FechaHora)

            ' Defaults a missing IDEstadoIngreso to 1. InicializaProcedencia below does the same
            ' for IDProcedencia.
            Case DocumentoIngresoImportacion_Class.TipoModificacion.InicializaEstadoIngreso
                StrSQL = StrSQL + " IDEstadoIngreso = 1"
                StrSQL = StrSQL + " WHERE IDEstadoIngreso IS NULL"
                StrSQL = StrSQL + " AND IDEstadoInterfaz IN (1,4)"
                StrSQL = StrSQL + " AND DateTime >= " & FormateaFecha(FechaHora)

            Case DocumentoIngresoImportacion_Class.TipoModificacion.InicializaProcedencia
                StrSQL = StrSQL + " IDProcedencia = 1"
                StrSQL = StrSQL + " WHERE IDProcedencia IS NULL"
                StrSQL = StrSQL + " AND IDEstadoInterfaz IN (1,4)"
                StrSQL = StrSQL + " AND DateTime >= " & FormateaFecha(FechaHora)

            ' Sets every row still in state 1 or 4 and dated before FechaHora to the
            ' IDEstadoInterfaz property value. This is the complement of the date range the
            ' initialising cases touch.
            Case DocumentoIngresoImportacion_Class.TipoModificacion.CancelaDoctoAntiguo
                StrSQL = StrSQL + " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                StrSQL = StrSQL + " WHERE IDEstadoInterfaz IN (1,4)"
                StrSQL = StrSQL + " AND DateTime < " & FormateaFecha(FechaHora)

            ' Moves rows from state IDEstadoInterfazCondicion to state IDEstadoInterfaz. Example:
            ' condition 1, target 2, FechaHora unset gives "SET IDEstadoInterfaz = 2 WHERE
            ' IDEstadoInterfaz = 1" with no date limit. Setting FechaHora adds "AND DateTime >=
            ' …".
            Case DocumentoIngresoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz
                StrSQL = StrSQL + " IDEstadoInterfaz = " & _
                    IDEstadoInterfaz.ToString
                StrSQL = StrSQL + " WHERE IDEstadoInterfaz = " & _
                    IDEstadoInterfazCondicion.ToString
                If FechaHora <> Nothing Then
                    StrSQL = StrSQL + " AND DateTime >= " & FormateaFecha(FechaHora)
                End If

            ' Stamps one document with a new state and a new DateTime. Here FechaHora is the value
            ' written and FechaHoraInicial is the lower bound.
            Case DocumentoIngresoImportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha
                StrSQL = StrSQL + " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString + ","
                StrSQL = StrSQL + " DateTime = " & FormateaFechaHora(FechaHora)

                ' The stored ID is trimmed with LTRIM/RTRIM but the property value is not, so the
                ' caller must pass the ID without surrounding spaces for it to match.
                StrSQL = StrSQL + " WHERE LTRIM(RTRIM(IDDocumentoIngreso)) = '" & _
                    Replace(IDDocumentoIngreso, "'", "''") & "'"
                StrSQL = StrSQL + " AND IDEstadoInterfaz = " & _
                    IDEstadoInterfazCondicion.ToString
                StrSQL = StrSQL + " AND DateTime >= " & _
                    FormateaFechaHora(FechaHoraInicial)
            Case Else

        End Select

        Return StrSQL
    End Function
    ''' <summary>
    ''' Same build-then-execute pattern as _Elimina, with the statement text chosen by
    ''' _CreaCadenaModificacion.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim DB As Object = TipoDB("strConnInterfaz")
        Dim StrSQL As String = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            DB.EjecutaDB(StrSQL, Comando)
        Else
            DB.EjecutaDB(StrSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Always limits rows to DateTime at or after FechaHora. Zero-valued IDBodega, IDCompania and
    ''' IDEstadoInterfazCondicion mean no filter, since a numeric compared to Nothing equals zero.
    ''' The SELECT list leaves out DocumentoAlternativo even though Agrega writes it.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB As Object = TipoDB("strConnInterfaz")
        Dim StrSQL As String
        Dim Resultado As DataSet
        StrSQL = "SELECT IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia,"
        StrSQL = StrSQL + " IDOrigen, IDCondicionIngreso, IDDestino, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin, "
        StrSQL = StrSQL + " Observacion, Nota1, Nota2, IDEstadoInterfaz, DateTime "
        StrSQL = StrSQL + " FROM DocumentoIngresoImportacion"
        StrSQL = StrSQL + " WHERE DateTime >= " & FormateaFecha(FechaHora)

        ' Example: IDBodega = 5 and IDCompania = 0 add only " AND IDBodega = 5". A warehouse or
        ' state whose ID is 0 therefore cannot be filtered on.
        If IDBodega <> Nothing Then
            StrSQL = StrSQL + " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> Nothing Then
            StrSQL = StrSQL + " AND IDCompania = " & IDCompania.ToString
        End If

        If IDEstadoInterfazCondicion <> Nothing Then
            StrSQL = StrSQL + " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        End If

        ' Any missing or rejected CampoOrdena/TipoOrdena pair falls back silently to
        ' IDDocumentoIngreso, DateTime. Only a pair accepted by _OrdenValido is pasted into the
        ' SQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            StrSQL = StrSQL + " ORDER BY IDDocumentoIngreso, DateTime"
        ElseIf Not _OrdenValido(CStr(CampoOrdena), CStr(TipoOrdena)) Then
            StrSQL = StrSQL + " ORDER BY IDDocumentoIngreso, DateTime"
        Else
            ' Example: CampoOrdena "FechaDocumento, [IDBodega]" with TipoOrdena "desc" passes and
            ' yields "ORDER BY FechaDocumento, [IDBodega] desc". In SQL the direction applies only
            ' to the last column.
            StrSQL = StrSQL + " ORDER BY " & CampoOrdena + " " + TipoOrdena
        End If

        If _EsTransaccion Then
            ' The DataSet table is named DocumentoIngresoImportacion in both branches, so callers
            ' can index the result by that name.
            Resultado = DB.SeleccionaDB(StrSQL, "DocumentoIngresoImportacion", Comando)
        Else
            Resultado = DB.SeleccionaDB(StrSQL, "DocumentoIngresoImportacion")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Resultado
    End Function

    ''' <summary>
    ''' Whitelist check for the ORDER BY text, since both values are concatenated into SQL. The list
    ''' holds exactly the 18 columns the SELECT returns. Callers reach this only after ruling out
    ''' Nothing, because Tipo.Trim would fail on it.
    ''' </summary>
    Private Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
        Dim Columnas() As String = {"IDDocumentoIngreso", "IDBodega", "IDCompania", "IDTipoIngreso", _
            "IDEstadoIngreso", "IDProcedencia", "IDOrigen", "IDCondicionIngreso", "IDDestino", _
            "DocumentoReferencia", "FechaDocumento", "FechaInicio", "FechaFin", "Observacion", _
            "Nota1", "Nota2", "IDEstadoInterfaz", "DateTime"}
        Dim TipoNormalizado As String = Tipo.Trim()
        ' Direction must be exactly ASC or DESC, ignoring case and surrounding spaces. Combined
        ' forms such as "ASC, DESC" are rejected.
        If Not (String.Equals(TipoNormalizado, "ASC", StringComparison.OrdinalIgnoreCase) Or _
                String.Equals(TipoNormalizado, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        ' Every comma-separated part must name a listed column after trimming spaces and square
        ' brackets. A trailing comma yields an empty part and rejects the whole ordering.
        For Each Parte As String In Campo.Split(","c)
            Dim Nombre As String = Parte.Trim().TrimStart("["c).TrimEnd("]"c)
            If Not Array.Exists(Columnas, Function(c) String.Equals(c, Nombre, StringComparison.OrdinalIgnoreCase)) Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub
    ''' <summary>
    ''' Reads IDEstadoInterfazCondicion or FechaHora depending on the chosen kind, so set the
    ''' matching one first.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub
    ''' <summary>
    ''' Reads IDEstadoInterfaz, IDEstadoInterfazCondicion, FechaHora, FechaHoraInicial or
    ''' IDDocumentoIngreso depending on the case.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub
    ''' <summary>
    ''' Check _Err before using the returned DataSet.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
#End Region

    ''' <summary>
    ''' Each member selects one UPDATE shape in _CreaCadenaModificacion. All six values are handled
    ''' there.
    ''' </summary>
    Public Enum TipoModificacion
        InicializaDocumento = 0
        InicializaEstadoIngreso = 1
        InicializaProcedencia = 2
        CancelaDoctoAntiguo = 3
        CondicionEstadoInterfaz = 4
        CondicionDoctoEdoIntFecha = 5
    End Enum
    ''' <summary>
    ''' Each member selects the WHERE clause in _CreaCadenaEliminacion. Values outside these two
    ''' produce an unfiltered DELETE.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionEstadoInterfaz = 0
        CondicionFecha = 1
    End Enum
End Class
