''' <summary>
''' Holds one incoming stock document header plus its detail lines, and inserts, deletes or reads
''' the matching DocumentoIngreso row by building SQL text from its properties and passing it to
''' DBNew_ClassWS. Callers fill the properties first, then call Agrega, Elimina or Selecciona, which
''' delegate to private workers. Each worker copies the database object's Err and ErrorStr into _Err
''' and _ErrorStr, so those properties describe only the most recent call. Every string placed
''' between quotes goes through SqlTexto first. ValidaDocumentoIngreso checks a whole list of these
''' objects for IDs that already exist, before any inserts.
''' </summary>
Public Class DocumentoIngresoImport_Class
    Private _IDDocumentoIngreso As String
    Private _IDBodega As String
    Private _IDCompania As String
    Private _IDTipoIngreso As Integer
    Private _IDEstadoIngreso As Integer
    Private _IDProcedencia As Integer
    Private _IDOrigen As String
    Private _IDCondicionIngreso As Integer
    Private _IDDestino As String
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _FechaDocumento As DateTime
    Private _FechaInicio As DateTime
    Private _FechaFin As DateTime
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _IDEstadoInterfaz As Integer
    Private _FechaHora As DateTime
    ''' <summary>
    ''' Detail lines belong to this header, but nothing in this class reads or writes them to the
    ''' database.
    ''' </summary>
    Private _DetalleIngresoImportacion As List(Of DetalleIngresoImport_Class)

    Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property
    Property IDBodega() As String
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As String)
            _IDBodega = Value
        End Set
    End Property
    Property IDCompania() As String
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property
    Property IDTipoIngreso() As Integer
        Get
            IDTipoIngreso = _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property
    Property IDEstadoIngreso() As Integer
        Get
            IDEstadoIngreso = _IDEstadoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoIngreso = Value
        End Set
    End Property
    Property IDProcedencia() As Integer
        Get
            IDProcedencia = _IDProcedencia
        End Get
        Set(ByVal Value As Integer)
            _IDProcedencia = Value
        End Set
    End Property
    Property IDOrigen() As String
        Get
            IDOrigen = _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property
    Property IDCondicionIngreso() As Integer
        Get
            IDCondicionIngreso = _IDCondicionIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDCondicionIngreso = Value
        End Set
    End Property
    Property IDDestino() As String
        Get
            IDDestino = _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property
    Property DocumentoReferencia() As String
        Get
            DocumentoReferencia = _DocumentoReferencia
        End Get
        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property
    Property DocumentoAlternativo() As String
        Get
            DocumentoAlternativo = _DocumentoAlternativo
        End Get
        Set(ByVal Value As String)
            _DocumentoAlternativo = Value
        End Set
    End Property
    Property FechaDocumento() As DateTime
        Get
            FechaDocumento = _FechaDocumento
        End Get
        Set(ByVal Value As DateTime)
            _FechaDocumento = Value
        End Set
    End Property
    Property FechaInicio() As DateTime
        Get
            FechaInicio = _FechaInicio
        End Get
        Set(ByVal Value As DateTime)
            _FechaInicio = Value
        End Set
    End Property
    Property FechaFin() As DateTime
        Get
            FechaFin = _FechaFin
        End Get
        Set(ByVal Value As DateTime)
            _FechaFin = Value
        End Set
    End Property
    Property Observacion() As String
        Get
            Observacion = _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Property Nota1() As String
        Get
            Nota1 = _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property
    Property Nota2() As String
        Get
            Nota2 = _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property
    Property IDEstadoInterfaz() As Integer
        Get
            IDEstadoInterfaz = _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property
    Property FechaHora() As DateTime
        Get
            FechaHora = _FechaHora
        End Get
        Set(ByVal Value As DateTime)
            _FechaHora = Value
        End Set
    End Property

    Property DetalleIngresoImportacion() As List(Of DetalleIngresoImport_Class)
        Get
            DetalleIngresoImportacion = _DetalleIngresoImportacion
        End Get
        Set(ByVal Value As List(Of DetalleIngresoImport_Class))
            _DetalleIngresoImportacion = Value
        End Set
    End Property


    '========================
    '  FUNCIONES PRIVADAS
    '========================
    Private Shared Function SqlTexto(ByVal valor As String) As String
        ' Doubles each single quote so the value stays inside its SQL string literal, e.g. O'Hara
        ' becomes O''Hara.
        Return Replace(valor, "'", "''")
    End Function
    ''' <summary>
    ''' Builds one INSERT for the header row from the current properties and runs it, then logs
    ''' either the failed statement or a success line through ErrorInterfaz.
    ''' </summary>
    Private Sub _Agrega()
        Dim DataWs As DBNew_ClassWS = New DBNew_ClassWS
        Dim narchivo As String
        Try

            narchivo = "INSERT INTO DocumentoIngreso(IDDocumentoIngreso,IDBodega,IDCompania,IDTipoIngreso,"
            narchivo = narchivo & " IDEstadoIngreso,IDProcedencia,IDOrigen,IDCondicionIngreso,IDDestino,"
            narchivo = narchivo & " DocumentoReferencia,DocumentoAlternativo,FechaDocumento,FechaInicio,"
            narchivo = narchivo & " FechaFin,Observacion,Nota1,Nota2)"
            ' Zero integer codes fall back to the module defaults, and empty optional strings
            ' become SQL NULL. Because VB treats Nothing as "" in a String comparison, an empty
            ' string also becomes NULL. An unset DateTime equals MinValue and becomes Now, or Now
            ' plus modSumaDiasFechaFinI days for FechaFin. IIf evaluates both branches, so
            ' SqlTexto and FormateaFecha run even on the branch that is not used.
            narchivo = narchivo & " VALUES ('" & _
               SqlTexto(IDDocumentoIngreso) & "'," & _
               "'" & SqlTexto(IDBodega) & "'," & _
               "'" & SqlTexto(IDCompania) & "'," & _
               IDTipoIngreso.ToString & "," & _
            IIf(IDEstadoIngreso = 0, modIDEstadoIngreso.ToString, IDEstadoIngreso.ToString) & "," & _
            IIf(IDProcedencia = 0, modIDProcedencia.ToString, IDProcedencia.ToString) & "," & _
               "'" & SqlTexto(IDOrigen) & "'," & _
            IIf(IDCondicionIngreso = 0, modIDCondicionIngreso.ToString, IDCondicionIngreso.ToString) & "," & _
                IIf(IDDestino = Nothing, "NULL", "'" & SqlTexto(IDDestino) & "'") & "," & _
               IIf(DocumentoReferencia = Nothing, "NULL", "'" & SqlTexto(DocumentoReferencia) & "'") & "," & _
               IIf(DocumentoAlternativo = Nothing, "NULL", "'" & SqlTexto(DocumentoAlternativo) & "'") & "," & _
               IIf(FechaDocumento = Nothing, FormateaFecha(Now), FormateaFecha(FechaDocumento)) & "," & _
               IIf(FechaInicio = Nothing, FormateaFecha(Now), FormateaFecha(FechaInicio)) & "," & _
               IIf(FechaFin = Nothing, FormateaFecha(Now.AddDays(modSumaDiasFechaFinI)), FormateaFecha(FechaFin)) & "," & _
               IIf(Observacion = Nothing, "NULL", "'" & SqlTexto(Observacion) & "'") & "," & _
               IIf(Nota1 = Nothing, "NULL", "'" & SqlTexto(Nota1) & "'") & "," & _
               IIf(Nota2 = Nothing, "NULL", "'" & SqlTexto(Nota2) & "'") & ")"

            ' The error state is copied right after execution, so Agrega can inspect Err once this
            ' method returns.
            DataWs.EjecutaQuery(narchivo)
            _Err = DataWs.Err
            _ErrorStr = DataWs.ErrorStr

            ' Quotes in the failed statement are swapped for asterisks before logging.
            If DataWs.Err Then
                ErrorInterfaz(3, narchivo.Replace("'", "*"), False)
            Else
                ErrorInterfaz(3, IDDocumentoIngreso.ToString & " Importado...", False)
            End If
        Catch ex As Exception
            ' An exception while building or running the query is reported through the same fields
            ' as a database error, so callers see one failure path.
            _Err = True
            _ErrorStr = ex.Message

        End Try
        DataWs = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the document's distribution rows, then its detail rows, then the header row, all
    ''' sent as one batch in a single call.
    ''' </summary>
    Private Sub _Elimina()
        Dim DataWs As DBNew_ClassWS = New DBNew_ClassWS
        Dim narchivo As String

        narchivo = " DELETE FROM DistribucionIngreso"
        narchivo = narchivo & " WHERE IDDocumentoIngreso = '" & SqlTexto(IDDocumentoIngreso) & "'"
        ' Only the distribution delete is narrowed by IDBodega; the detail and header deletes are
        ' narrowed by IDCompania.
        If Not (IDBodega = Nothing) Then narchivo = narchivo & "   AND IDBodega = '" & SqlTexto(IDBodega) & "'; "

        narchivo = narchivo & " DELETE FROM DetalleIngreso"
        narchivo = narchivo & " WHERE IDDocumentoIngreso = '" & SqlTexto(IDDocumentoIngreso) & "'"
        narchivo = narchivo & "   AND IDCompania = '" & SqlTexto(IDCompania) & "'; "

        narchivo = narchivo & "  DELETE FROM DocumentoIngreso"
        narchivo = narchivo & " WHERE IDDocumentoIngreso = '" & SqlTexto(IDDocumentoIngreso) & "'"
        narchivo = narchivo & "   AND IDCompania = '" & SqlTexto(IDCompania) & "'; "

        ' Only the outcome of this one call is kept; there is no exception handler here, unlike
        ' _Agrega.
        DataWs.EjecutaQuery(narchivo)
        _Err = DataWs.Err
        _ErrorStr = DataWs.ErrorStr
        DataWs = Nothing

    End Sub
    ''' <summary>
    ''' Returns header rows matching whichever of document ID, warehouse and company are set; each
    ''' unset key drops its filter.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DataWs As DBNew_ClassWS = New DBNew_ClassWS
        Dim narchivo As String
        Dim Rows As DataSet

        narchivo = "SELECT IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia,"
        narchivo = narchivo & " IDOrigen, IDCondicionIngreso, IDDestino, DocumentoReferencia, DocumentoAlternativo, FechaDocumento,"
        narchivo = narchivo & " FechaInicio, FechaFin, Observacion, Nota1, Nota2"
        narchivo = narchivo & " FROM DocumentoIngreso(NOLOCK)"
        ' The always-true condition lets every optional filter start with AND. With no keys set,
        ' the query returns every row in the table.
        narchivo = narchivo & " WHERE 1=1"
        If Not (IDDocumentoIngreso = Nothing) Then narchivo = narchivo & " AND IDDocumentoIngreso = '" & SqlTexto(IDDocumentoIngreso) & "'"
        If Not (IDBodega = Nothing) Then narchivo = narchivo & " AND IDBodega = '" & SqlTexto(IDBodega) & "'"
        If Not (IDCompania = Nothing) Then narchivo = narchivo & " AND IDCompania = '" & SqlTexto(IDCompania) & "'"

        ' Rows is whatever ObtienConsulta returns, and Err/ErrorStr tell the caller whether to
        ' trust it.
        Rows = DataWs.ObtienConsulta(narchivo)
        _Err = DataWs.Err
        _ErrorStr = DataWs.ErrorStr
        DataWs = Nothing

        Return Rows

    End Function

    ''' <summary>
    ''' Returns "" when no ID in the list exists yet. Otherwise it returns a prefix and the existing
    ''' IDs, each followed by a comma. For example, with IDs A, B and C where A and C exist, the
    ''' result is " El Documento ya existe A,C,".
    ''' </summary>
    Public Function ValidaDocumentoIngreso(ByVal lista As List(Of DocumentoIngresoImport_Class)) As String

        Dim narchivo As String
        Dim DataW As DBNew_ClassWS = New DBNew_ClassWS
        Dim cont As Integer
        ' Initialised so that an empty list, or a list with no matches, yields "" rather than
        ' Nothing.
        ValidaDocumentoIngreso = ""

        ' Runs one lookup per list entry on the same DataW instance, so each PrimerValorConsulta
        ' read reflects only the query just run.
        For cont = 0 To lista.Count - 1
            narchivo = "SELECT IDDocumentoIngreso FROM DocumentoIngreso where IDDocumentoIngreso='" & SqlTexto(lista(cont).IDDocumentoIngreso) & "'"
            DataW.ObtienePrimerUltimoDato(narchivo)
            ' A missing document adds nothing and keeps the IDs already collected.
            If DataW.PrimerValorConsulta <> Nothing Then
                ' The prefix is added only before the first match, so it appears once however many
                ' IDs repeat.
                If ValidaDocumentoIngreso = "" Then ValidaDocumentoIngreso = " El Documento ya existe "

                ValidaDocumentoIngreso = ValidaDocumentoIngreso & lista(cont).IDDocumentoIngreso & ","
            End If

        Next


    End Function
    '======================
    ' FUNCIONES PUBLICAS
    ' =====================
    Public Function Agrega() As String

        ' retorno is reused to hold the lookup query text, not a return value.
        Dim retorno As String = ""
        Dim DW As DBNew_ClassWS
        Dim narchivoD As String
        Dim existe As Boolean

        ' Runs the insert first; the return value is a status code built from the result.
        _Agrega()
        ' On failure, the code logs the error, then checks whether a row with this ID already
        ' exists for the company to tell a duplicate from other failures.
        If Me.Err Then

            ErrorInterfaz(1, Me.ErrorStr, True)
            DW = New DBNew_ClassWS
            retorno = "SELECT IDDocumentoIngreso FROM DocumentoIngreso(NOLOCK)" & _
            "WHERE IDCompania='" & SqlTexto(IDCompania) & "' AND IDDocumentoIngreso='" & SqlTexto(IDDocumentoIngreso) & "';"
            DW.ObtienePrimerUltimoDato(retorno)
            ' existe is true only when the lookup's first value equals this document's ID, e.g. a
            ' duplicate-key failure on ID 1001 finds 1001 and yields "2 : Ya Existe".
            existe = (Me.IDDocumentoIngreso = DW.PrimerValorConsulta)
            If existe Then
                narchivoD = "2 : Ya Existe"
            Else
                ' Any other failure returns "3 : " followed by the message stored by _Agrega.
                narchivoD = "3 : " & Me.ErrorStr
            End If
        Else
            ' "1" means the insert ran without error.
            narchivoD = "1"
        End If
        DW = Nothing
        Return narchivoD
    End Function
    ''' <summary>
    ''' Public entry point for _Elimina; check Err afterwards, since nothing is returned.
    ''' </summary>
    Public Sub Elimina()
        _Elimina()
    End Sub
    ''' <summary>
    ''' Returns the DataSet from _Selecciona and leaves the matching error state in Err and
    ''' ErrorStr.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    ''' <summary>
    ''' Reflects only the last insert, delete or select on this instance; a later call overwrites
    ''' it.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property
    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property
    ''' <summary>
    ''' Shared by every worker method and exposed read-only through Err and ErrorStr.
    ''' </summary>
    Protected _Err As Boolean
    Protected _ErrorStr As String
End Class
