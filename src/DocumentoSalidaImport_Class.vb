''' <summary>
''' Carries one outbound-document header, with an optional list of detail rows, and reads and writes
''' it in the DocumentoSalida table through DBNew_ClassWS by building SQL text from the property
''' values. Agrega runs _Agrega, which sends a single INSERT, then reads the shared _Err/_ErrorStr
''' pair to choose a status string. Elimina and CuentaRegistros call their private counterparts,
''' which key every statement on IDDocumentoSalida plus IDCompania. Each operation opens its own
''' DBNew_ClassWS and overwrites the error pair, so Err and ErrorStr describe only the most recent
''' call.
''' </summary>
Public Class DocumentoSalidaImport_Class
    Private _IDDocumentoSalida As String
    Private _IDBodega As String
    Private _IDCompania As String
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
    Private _IDEstadoInterfaz As Integer
    Private _FechaHora As DateTime
    Private _DetalleSalidaImportacion As List(Of DetalleSalidaImport_Class)
    ''' <summary>
    ''' Set by _Agrega, _Elimina and _CuentaRegistros from the database object's result, and by
    ''' _Agrega's catch block, then read back through Err and ErrorStr.
    ''' </summary>
    Protected _Err As Boolean
    Protected _ErrorStr As String

    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property

    Public Property IDBodega() As String
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As String)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As String
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As String)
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
            ' Rounds on both read and write, so the stored and returned value keep two decimals,
            ' e.g. setting 3.14159 stores and returns 3.14.
            Return Math.Round(_Cantidad, 2)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, 2)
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

    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal value As Integer)
            _IDEstadoInterfaz = value
        End Set
    End Property

    Public Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
        Set(ByVal value As DateTime)
            _FechaHora = value
        End Set
    End Property

    Public Property DetalleSalidaImportacion() As List(Of DetalleSalidaImport_Class)
        Get
            Return _DetalleSalidaImportacion
        End Get
        Set(ByVal value As List(Of DetalleSalidaImport_Class))
            _DetalleSalidaImportacion = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each apostrophe so a value can sit inside a single-quoted SQL literal, e.g. a'b
    ''' becomes a''b; Nothing passes through as Nothing.
    ''' </summary>
    Private Shared Function Comillas(ByVal valor As String) As String
        If valor Is Nothing Then
            Return Nothing
        End If
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Writes the 19 listed columns in one INSERT and sends no other statement; on any failure it
    ''' records the problem in _Err/_ErrorStr rather than raising it.
    ''' </summary>
    Private Sub _Agrega()
        Dim dbLocal As DBNew_ClassWS
        dbLocal = New DBNew_ClassWS
        Dim query As String

        Try
            query = "INSERT INTO DocumentoSalida (IDDocumentoSalida,IDBodega,IDCompania,IDTipoSalida,"
            query &= " IDDestino,IDOrigen,IDProducto,IDPrioridad,IDTipoBackOrder,"
            query &= " DocumentoReferencia,DocumentoAlternativo,"
            query &= " FechaDocumento,FechaInicio,FechaFin,Cantidad,"
            query &= " FechaCaducidad,Observacion,Nota1,Nota2)"
            query &= " VALUES ('"
            ' IDDocumentoSalida, IDBodega, IDCompania and IDDestino are called on directly, so
            ' each must be set; a Nothing value throws here and ends in the catch block with the
            ' exception message.
            query &= Comillas(IDDocumentoSalida.Trim()) & "',"
            query &= "'" & Comillas(IDBodega.ToString) & "',"
            query &= "'" & Comillas(IDCompania.ToString()) & "',"
            query &= IDTipoSalida.ToString() & ",'"
            query &= Comillas(IDDestino.Trim()) & "',"
            ' In VB a String compared with Nothing is also equal when empty, so both Nothing and
            ' "" produce SQL NULL for the optional text columns.
            query &= IIf(Me.IDOrigen = Nothing, "NULL", "'" & Comillas(Me.IDOrigen) & "'") & ","
            query &= IIf(Me.IDProducto = Nothing, "NULL", "'" & Comillas(Me.IDProducto) & "'") & ","
            ' An Integer equals Nothing when it is 0, so a priority of 0 is written as NULL rather
            ' than 0.
            query &= IIf(Me.IDPrioridad = Nothing, "NULL", Me.IDPrioridad.ToString()) & ","
            ' A back-order type of 0 is replaced by modIDTipoBackOrder instead of NULL.
            query &= IIf(Me.IDTipoBackOrder = Nothing, modIDTipoBackOrder.ToString(), Me.IDTipoBackOrder.ToString()) & ","
            query &= IIf(Me.DocumentoReferencia = Nothing, "NULL", "'" & Comillas(Me.DocumentoReferencia) & "'") & ","
            query &= IIf(Me.DocumentoAlternativo = Nothing, "NULL", "'" & Comillas(Me.DocumentoAlternativo) & "'") & ","
            query &= FormateaFecha(Me.FechaDocumento) & ","
            query &= FormateaFecha(Me.FechaInicio) & ","
            ' FechaFin is always shifted by modSumaDiasFechaFinS days; when it was never set, i.e.
            ' still the default Date, the shift starts from the current time instead.
            query &= IIf(Me.FechaFin = Nothing, FormateaFecha(Now.AddDays(modSumaDiasFechaFinS)), FormateaFecha(Me.FechaFin.AddDays(modSumaDiasFechaFinS))) & ","
            ' A quantity of 0 is written as NULL; other values use the invariant culture so the
            ' decimal separator is a period, e.g. 12.5 becomes 12.5 whatever the machine's locale.
            query &= IIf(Me.Cantidad = Nothing, "NULL", Me.Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
            query &= IIf(Me.FechaCaducidad = Nothing, "NULL", FormateaFecha(Me.FechaCaducidad)) & ","
            query &= IIf(Me.Observacion = Nothing, "NULL", "'" & Comillas(Me.Observacion) & "'") & ","
            query &= IIf(Me.Nota1 = Nothing, "NULL", "'" & Comillas(Me.Nota1) & "'") & ","
            query &= IIf(Me.Nota2 = Nothing, "NULL", "'" & Comillas(Me.Nota2) & "'") & ")"

            dbLocal.EjecutaQuery(query)
            _Err = dbLocal.Err
            _ErrorStr = dbLocal.ErrorStr
            If dbLocal.Err = True Then
                ' Appending the SQL text lets the logged error show exactly what was sent.
                _ErrorStr &= " QUERY: " & query
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try

        dbLocal = Nothing
    End Sub


    ''' <summary>
    ''' Sends two statements in one batch: first it removes the document's detail rows that have
    ''' neither IDEmbarque nor IDEstadoAsignacion, then it removes the header only if no detail row
    ''' for it remains. This order matters: a header whose details include a shipped or assigned
    ''' line is kept, along with those lines.
    ''' </summary>
    Private Sub _Elimina()
        Dim dbLocal As DBNew_ClassWS
        dbLocal = New DBNew_ClassWS
        Dim query As String

        query = "  DELETE FROM DetalleSalida"
        query &= " WHERE IDDocumentoSalida = '" & Comillas(IDDocumentoSalida) & "'"
        query &= "   AND IDCompania = '" & Comillas(IDCompania.ToString()) & "' AND IDEmbarque IS NULL AND IDEstadoAsignacion IS NULL;"
        query &= " DELETE FROM DocumentoSalida"
        query &= " WHERE IDDocumentoSalida = '" & Comillas(IDDocumentoSalida) & "'"
        query &= "   AND IDCompania = '" & Comillas(IDCompania.ToString()) & "' AND IDDocumentoSalida NOT IN ( "
        query &= "  SELECT IDDocumentoSalida FROM DetalleSalida"
        query &= " WHERE IDDocumentoSalida = '" & Comillas(IDDocumentoSalida) & "'"
        query &= "   AND IDCompania = '" & Comillas(IDCompania.ToString()) & "') ;"

        dbLocal.EjecutaQuery(query)
        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr

        dbLocal = Nothing
    End Sub


    ''' <summary>
    ''' Returns COUNT(*) for this document and company as text taken from the first value of the
    ''' result, read with a NOLOCK hint.
    ''' </summary>
    Private Function _CuentaRegistros() As String
        Dim dbLocal As DBNew_ClassWS
        dbLocal = New DBNew_ClassWS
        Dim query As String
        Dim rtn As String

        query = "  SELECT COUNT(*) FROM DocumentoSalida(NOLOCK)"
        query &= " WHERE IDDocumentoSalida = '" & Comillas(IDDocumentoSalida) & "'"
        query &= "   AND IDCompania = '" & Comillas(IDCompania.ToString()) & "'"

        dbLocal.ObtienePrimerUltimoDato(query)
        rtn = dbLocal.PrimerValorConsulta
        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr

        dbLocal = Nothing

        Return rtn
    End Function


    ''' <summary>
    ''' Returns "1" when the insert succeeds. On failure it logs through ErrorInterfaz with code 3,
    ''' then looks the key up again: if the row is found it returns "2 : Ya Existe", otherwise "3 :
    ''' " followed by the error text, which already includes the query.
    ''' </summary>
    Public Function Agrega() As String
        Dim rtn As String = Nothing
        Dim query As String = ""
        Dim db As DBNew_ClassWS

        Me._Agrega()
        If Me.Err = True Then
            ErrorInterfaz(3, Me.ErrorStr, True)
            db = New DBNew_ClassWS

            query = "SELECT IDDocumentoSalida FROM DocumentoSalida(NOLOCK)" & _
            "WHERE IDCompania='" & Comillas(Me.IDCompania.ToString()) & "' AND IDDocumentoSalida='" & Comillas(Me.IDDocumentoSalida) & "';"
            db.ObtienePrimerUltimoDato(query)
            ' Matching the stored key tells an insert refused because the document already exists
            ' apart from any other database error.
            If Me.IDDocumentoSalida = db.PrimerValorConsulta Then
                rtn = "2 : Ya Existe"
            Else
                rtn = "3 : " & Me.ErrorStr
            End If
        Else
            rtn = "1"
        End If
        db = Nothing
        Return rtn
    End Function

    Public Sub Elimina()
        Me._Elimina()
    End Sub

    Public Function CuentaRegistros() As String
        Return Me._CuentaRegistros()
    End Function

    ''' <summary>
    ''' Reflects only the last of _Agrega, _Elimina or _CuentaRegistros; Agrega's follow-up lookup
    ''' does not change it.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Return Me._Err
        End Get
    End Property

    Public ReadOnly Property ErrorStr() As String
        Get
            Return Me._ErrorStr
        End Get
    End Property
End Class
