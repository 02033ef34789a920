''' <summary>
''' Reads and writes rows of the DoctoMovtoInternoExportacion table by building SQL text from the
''' property values and handing it to the object returned by TipoDB("strConnInterfaz"). Callers fill
''' the properties, then call Agrega, Elimina, Modifica, Selecciona or CuentaPorCondicion. Each
''' public method forwards to a private twin, which builds the statement, runs it, and copies Db.Err
''' and Db.ErrorStr into the inherited _Err and _ErrorStr. Zero, Nothing and DateTime.MinValue act
''' as "not given": they become NULL on insert and drop filters on select.
''' </summary>
Public Class DoctoMovtoInternoExportacion_Class
    Inherits EntidadGenerica_Class

    Private _Comando As Object
    Private _EsTransaccion As Boolean = False
    Private _IDDocumentoMovimientoInterno As String
    Private _IDBodega As Int64
    Private _IDCompania As Int64
    Private _DocumentoReferencia As String
    Private _FechaDocumento As Date
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    ''' <summary>
    ''' New interface state. Agrega writes it, both Modifica cases assign it, and the
    ''' CuentaPorDocumentoEstado count matches on it.
    ''' </summary>
    Private _IDEstadoInterfaz As Int32
    ''' <summary>
    ''' State that rows must already have. It filters Elimina by document and both Modifica cases,
    ''' and it filters Selecciona only when it is non-zero.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Int32
    ''' <summary>
    ''' Maps to the DateTime column. Agrega inserts it, and Elimina, Modifica and Selecciona use it
    ''' as a date cut-off.
    ''' </summary>
    Private _FechaHora As Date
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date

    ''' <summary>
    ''' Setting Comando also turns on _EsTransaccion, and it stays on. From then on, Agrega,
    ''' Modifica, Elimina, Selecciona and CuentaPorCondicion all run on that command.
    ''' </summary>
    Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property
    Property IDDocumentoMovimientoInterno() As String
        Get
            Return _IDDocumentoMovimientoInterno
        End Get
        Set(ByVal Value As String)
            _IDDocumentoMovimientoInterno = Value
        End Set
    End Property
    Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Int64)
            _IDBodega = Value
        End Set
    End Property
    Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Int64)
            _IDCompania = Value
        End Set
    End Property
    Property DocumentoReferencia() As String
        Get
            Return _DocumentoReferencia
        End Get
        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property

    Property FechaDocumento() As Date
        Get
            Return _FechaDocumento
        End Get
        Set(ByVal Value As Date)
            _FechaDocumento = Value
        End Set
    End Property
    Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property
    Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property
    Property IDEstadoInterfaz() As Int32
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Int32)
            _IDEstadoInterfaz = Value
        End Set
    End Property
    Property IDEstadoInterfazCondicion() As Int32
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Value As Int32)
            _IDEstadoInterfazCondicion = Value
        End Set
    End Property
    Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property
    Property FechaHoraInicial() As Date
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Value As Date)
            _FechaHoraInicial = Value
        End Set
    End Property
    Property FechaHoraFinal() As Date
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Value As Date)
            _FechaHoraFinal = Value
        End Set
    End Property

    '***********************************************************************
    '*******************LAS FUNCIONES PRIVADAS COMIENZAN AQUI***************
    '***********************************************************************
    Private Function _Escapa(ByVal Valor As String) As String
        ' Doubles each single quote so text can sit inside a quoted SQL literal, so O'Brien
        ' becomes O''Brien. Every string this class places between quotes goes through here.
        Return Replace(Valor, "'", "''")
    End Function
    ''' <summary>
    ''' Checks caller-supplied ordering before it is pasted into ORDER BY. After trimming, Tipo must
    ''' be ASC or DESC in any letter case. Each comma-separated field, trimmed and with its
    ''' surrounding brackets stripped, must match a listed column ignoring case. For example
    ''' "[FechaDocumento], idbodega" with " desc" passes, while "FechaHora" fails because the column
    ''' is named DateTime.
    ''' </summary>
    Private Function _OrdenValido(ByVal Campos As String, ByVal Tipo As String) As Boolean
        Dim Columnas() As String = {"IDDocumentoMovimientoInterno", "IDBodega", "IDCompania", "DocumentoReferencia", _
                                    "FechaDocumento", "Observacion", "Nota1", "Nota2", "IDEstadoInterfaz", "DateTime"}
        Dim TipoLimpio As String = Tipo.Trim()
        If Not (String.Equals(TipoLimpio, "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
                String.Equals(TipoLimpio, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        For Each Campo As String In Campos.Split(","c)
            Dim Nombre As String = Campo.Trim().TrimStart("["c).TrimEnd("]"c)
            If Not Array.Exists(Columnas, Function(c As String) String.Equals(c, Nombre, StringComparison.OrdinalIgnoreCase)) Then
                Return False
            End If
        Next
        Return True
    End Function
    Private Sub _Agrega()
        Dim Db As Object = TipoDB("strConnInterfaz")
        Dim SQL As String
        SQL = "INSERT INTO DoctoMovtoInternoExportacion (IDDocumentoMovimientoInterno,IDBodega,IDCompania,"
        SQL &= " DocumentoReferencia,FechaDocumento,Observacion,Nota1,Nota2,IDEstadoInterfaz,DateTime)"
        SQL &= " VALUES ('"
        SQL &= _Escapa(IDDocumentoMovimientoInterno.ToString) & "',"
        SQL &= IDBodega.ToString & ","
        SQL &= IDCompania.ToString & ","
        ' In Visual Basic a string equals Nothing when it is Nothing or empty, so both become SQL
        ' NULL. IIf evaluates both branches, so _Escapa runs even when NULL is chosen.
        SQL &= IIf(DocumentoReferencia = Nothing, "NULL", "'" & _Escapa(DocumentoReferencia) & "'") & ","
        ' DateTime.MinValue, the default of an unset Date, is stored as NULL. FechaHora below has
        ' no such check and always goes through FormateaFechaHora.
        SQL &= IIf(FechaDocumento = System.DateTime.MinValue, "NULL", FormateaFecha(FechaDocumento)) & ","
        SQL &= IIf(Observacion = Nothing, "NULL", "'" & _Escapa(Observacion) & "'") & ","
        SQL &= IIf(Nota1 = Nothing, "NULL", "'" & _Escapa(Nota1) & "'") & ","
        SQL &= IIf(Nota2 = Nothing, "NULL", "'" & _Escapa(Nota2) & "'") & ","
        ' The numeric IDs go in unquoted with no NULL check, so zero is stored as 0.
        SQL &= IDEstadoInterfaz.ToString & ","
        SQL &= FormateaFechaHora(FechaHora) & ")"

        If _EsTransaccion = True Then
            Db.EjecutaDB(SQL, Me.Comando)
        Else
            Db.EjecutaDB(SQL)
        End If
        ' The status is copied right after the call, so _Err and _ErrorStr describe only the last
        ' statement this instance ran.
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr
    End Sub
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim SQL As String
        SQL = "DELETE FROM DoctoMovtoInternoExportacion"
        Select Case TipoEliminacion
            ' Removes one document's rows only while they still have the state in
            ' IDEstadoInterfazCondicion, not IDEstadoInterfaz.
            Case TipoEliminacion.CondicionPorDocumentoEstado
                SQL &= " WHERE IDDocumentoMovimientoInterno = '" & _Escapa(Me.IDDocumentoMovimientoInterno) & "'"
                SQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
            Case TipoEliminacion.CondicionFecha
                ' Purges rows of every document whose DateTime is earlier than FechaHora as
                ' formatted by FormateaFecha.
                SQL &= " WHERE DateTime < " & FormateaFecha(FechaHora)
        End Select
        Return SQL
    End Function
    ''' <summary>
    ''' Deletion runs on Comando when it has been set, so it is part of that transaction;
    ''' otherwise it runs on its own connection through EjecutaDB(SQL).
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim Db As Object = TipoDB("strConnInterfaz")
        Dim SQL As String = _CreaCadenaEliminacion(TipoEliminacion)
        If _EsTransaccion = True Then
            Db.EjecutaDB(SQL, Me.Comando)
        Else
            Db.EjecutaDB(SQL)
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr
    End Sub
    ''' <summary>
    ''' Both cases move rows from state IDEstadoInterfazCondicion to state IDEstadoInterfaz. For
    ''' example, Condicion 0 with IDEstadoInterfaz 1 yields SET IDEstadoInterfaz = 1 WHERE
    ''' IDEstadoInterfaz = 0.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim SQL As String
        SQL = "UPDATE DoctoMovtoInternoExportacion SET "

        Select Case TipoModificacion
            Case TipoModificacion.CondicionEstadoInterfaz
                SQL &= " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
                SQL &= " WHERE IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
                ' The date lower bound is optional here, so an unset FechaHora updates matching
                ' rows of every date.
                If Not Me.FechaHora = System.DateTime.MinValue Then
                    SQL &= " AND DateTime >= " & FormateaFecha(FechaHora)
                End If

            Case TipoModificacion.CondicionDoctoEdoIntFecha
                SQL &= " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
                SQL &= " WHERE IDDocumentoMovimientoInterno = '" & _Escapa(Me.IDDocumentoMovimientoInterno) & "'"
                SQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
                ' Here the lower bound is always added, and it uses FormateaFechaHora rather than
                ' the FormateaFecha of the first case.
                SQL &= " AND DateTime >= " & FormateaFechaHora(FechaHora)

        End Select

        Return SQL
    End Function
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim Db As Object = TipoDB("strConnInterfaz")
        Dim SQL As String = _CreaCadenaModificacion(OpcionModifica)
        If _EsTransaccion = True Then
            Db.EjecutaDB(SQL, Me.Comando)
        Else
            Db.EjecutaDB(SQL)
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr
    End Sub
    Private Function _Selecciona() As DataSet
        Dim Ds As DataSet
        Dim Db As Object = TipoDB("strConnInterfaz")
        Dim SQL As String = "SELECT IDDocumentoMovimientoInterno,IDBodega,IDCompania,"
        SQL &= " DocumentoReferencia,FechaDocumento,Observacion,Nota1,Nota2,IDEstadoInterfaz,DateTime"
        SQL &= " FROM DoctoMovtoInternoExportacion"
        ' WHERE 1=1 lets each optional filter below start with AND, whether or not an earlier
        ' filter was added.
        SQL &= " WHERE 1=1"
        If Not Me.FechaHora = System.DateTime.MinValue Then
            SQL &= " AND DateTime >= " & FormateaFecha(FechaHora)
        End If
        ' Nothing and empty both skip this filter, as zero does for the numeric IDs below.
        If Me.IDDocumentoMovimientoInterno <> Nothing Then
            SQL &= " AND IDDocumentoMovimientoInterno = '" & _Escapa(Me.IDDocumentoMovimientoInterno) & "'"
        End If
        If Not Me.IDBodega = 0 Then
            SQL &= " AND IDBodega = " & Me.IDBodega.ToString
        End If
        If Not Me.IDCompania = 0 Then
            SQL &= " AND IDCompania = " & Me.IDCompania.ToString
        End If
        ' The Int32 is converted to Boolean, so any non-zero state filters. State 0 cannot be
        ' selected on its own; it returns rows of all states instead.
        If Me.IDEstadoInterfazCondicion Then
            SQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
        End If
        ' CampoOrdena and TipoOrdena come from the base class. When either is missing or fails
        ' _OrdenValido, rows come back ordered by document, then DateTime.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            SQL &= " ORDER BY IDDocumentoMovimientoInterno, DateTime"

        ElseIf _OrdenValido(CStr(Me.CampoOrdena), CStr(Me.TipoOrdena)) Then
            ' Both values reach this point only after _OrdenValido accepted them.
            SQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        Else
            SQL &= " ORDER BY IDDocumentoMovimientoInterno, DateTime"
        End If

        If _EsTransaccion = True Then
            ' The result table inside the DataSet is named DoctoMovtoInternoExportacion.
            Ds = Db.SeleccionaDB(SQL, "DoctoMovtoInternoExportacion", Me.Comando)
        Else
            Ds = Db.SeleccionaDB(SQL, "DoctoMovtoInternoExportacion")
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr
        Return Ds
    End Function
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim SQL As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorDocumentoEstado
                SQL = "SELECT Count(*) AS nRegistros"
                SQL &= " FROM DoctoMovtoInternoExportacion"
                SQL &= " WHERE IDDocumentoMovimientoInterno = '" & _Escapa(Me.IDDocumentoMovimientoInterno) & "'"
                ' Unlike Elimina and Modifica, this count matches IDEstadoInterfaz, not
                ' IDEstadoInterfazCondicion.
                SQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
        End Select
        Return SQL
    End Function
    ''' <summary>
    ''' Runs the count statement and returns nRegistros from the first row. It returns 0 when the
    ''' query reports an error or returns no row.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim Ds As DataSet
        Dim Dt As DataTable
        Dim nRegistros As Integer = 0
        Dim Db As Object = TipoDB("strConnInterfaz")
        Dim SQL As String
        SQL &= _CreaCuentaCondicion(OpcionCuenta)
        If _EsTransaccion = True Then
            Ds = Db.SeleccionaDB(SQL, "DocumentoIngresoExportacion", Me.Comando)
        Else
            Ds = Db.SeleccionaDB(SQL, "DocumentoIngresoExportacion")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        If Not Db.err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                ' IIf evaluates both arguments. A NULL count takes the Nothing branch, which the
                ' Integer assignment turns into 0.
                nRegistros = IIf(Dt.Rows(0).IsNull("nRegistros"), Nothing, Dt.Rows(0).Item("nRegistros"))
            End If
        End If

        'LIMPIA VARIABLES
        If Not Ds Is Nothing Then
            ' The count is already copied into nRegistros, so the DataSet and its table can be
            ' disposed before returning.
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If

        ' The Integer widens to the Double return type, so a count of 5 returns 5.0.
        Return nRegistros
    End Function

    '***********************************************************************
    '*******************LAS FUNCIONES PUBLICAS COMIENZAN AQUI***************
    '***********************************************************************
    Public Sub Agrega()
        ' The public methods only forward, so the choice of Comando and the error copying live in
        ' the private methods above.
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

    ''' <summary>
    ''' Each value selects one statement in _CreaCuentaCondicion, and the two enums below do the
    ''' same for _CreaCadenaModificacion and _CreaCadenaEliminacion.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorDocumentoEstado = 0
    End Enum
    Public Enum TipoModificacion
        CondicionEstadoInterfaz = 0
        CondicionDoctoEdoIntFecha = 1
    End Enum
    Public Enum TipoEliminacion
        CondicionPorDocumentoEstado = 0
        CondicionFecha = 1
    End Enum

End Class
