' Builds and runs SQL statements against the DocumentoSalidaImportacion table on the
' "strConnInterfaz" connection, using this object's properties both as values to write and as
' filter conditions. Callers set properties first, then call Elimina, Modifica or Selecciona. Each
' delegates to a private routine that assembles statement text for the chosen enum case and hands
' it to the database object returned by TipoDB. After every call that object's Err and ErrorStr
' are copied into _Err and _ErrorStr, so the outcome is read from those. Assigning Comando makes
' later modify and select calls run through that command object.
Imports LORSANIX.General_Module

Public Class DocumentoSalidaImportacion_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Chooses the WHERE clause of the DELETE built in _CreaCadenaEliminacion; there is no case
    ''' that deletes without a condition.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionEstadoInterfaz
        CondicionFecha
    End Enum
    ''' <summary>
    ''' Each member selects one UPDATE shape in _CreaCadenaModificacion, differing in which column
    ''' is set and which rows are matched.
    ''' </summary>
    Public Enum TipoModificacion
        InicializaDocumento
        InicializaEstadoIngreso
        InicializaProcedencia
        CancelaDoctoAntiguo
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum
    ' Variables a utilizar
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and is only ever set to True, by the Comando setter; from then on _Modifica and
    ''' _Selecciona pass Comando along with the statement.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    'Campos de la Tabla 
    Private _IDDocumentoSalida As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoSalida As Integer
    Private _IDDestino As String
    Private _IDDestinoAux As Long
    Private _IDOrigen As String
    Private _IDOrigenAux As Long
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
    ''' <summary>
    ''' Value written by the CancelaDoctoAntiguo, CondicionEstadoInterfaz and
    ''' CondicionDoctoEdoIntFecha updates, as opposed to _IDEstadoInterfazCondicion, which those
    ''' statements match on.
    ''' </summary>
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' State used in WHERE clauses; in _Selecciona a value of 0 means no state filter at all.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    ''' <summary>
    ''' Threshold date for most statements: rows with DateTime before it are deleted or cancelled,
    ''' rows on or after it are initialised, selected or updated.
    ''' </summary>
    Private _FechaHora As Date
    ''' <summary>
    ''' Lower bound used only by the CondicionDoctoEdoIntFecha update.
    ''' </summary>
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date
    Private _IDRuta As Integer

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Assigning the command also switches the object into transactional mode; no setter
            ' turns that mode back off.
            _Comando = Value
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
    Public Property IDDestinoAux() As Long
        Get
            Return _IDDestinoAux
        End Get
        Set(ByVal Value As Long)
            _IDDestinoAux = Value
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
            ' Rounds to nDECIMALES places on both read and write, so with nDECIMALES at 2 a value
            ' set as 3.14159 is stored and returned as 3.14.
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
    Public Property IDRuta() As Integer
        Get
            Return _IDRuta
        End Get
        Set(ByVal Value As Integer)
            _IDRuta = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the DELETE text for the requested condition; the value is formatted straight into
    ''' the SQL, so IDEstadoInterfazCondicion = 3 gives "DELETE FROM DocumentoSalidaImportacion
    ''' WHERE IDEstadoInterfaz = 3".
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim strComando As String
        strComando = "DELETE FROM DocumentoSalidaImportacion"
        Select Case TipoEliminacion
            Case TipoEliminacion.CondicionEstadoInterfaz
                strComando = strComando & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
            Case TipoEliminacion.CondicionFecha
                strComando = strComando & " WHERE DateTime < " & FormateaFecha(FechaHora)
        End Select
        Return strComando
    End Function

    ''' <summary>
    ''' Deletion always calls EjecutaDB with the statement alone, so unlike _Modifica and
    ''' _Selecciona it does not run through Comando even when one has been assigned.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim ObjDB As Object = TipoDB("strConnInterfaz")
        Dim strComando As String
        strComando = _CreaCadenaEliminacion(TipoEliminacion)
        ObjDB.EjecutaDB(strComando)
        _Err = ObjDB.Err
        _ErrorStr = ObjDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Starts from "UPDATE ... SET " and appends the SET assignment and WHERE clause for one case;
    ''' the first three cases fill a NULL column only in rows whose IDEstadoInterfaz is 1 or 4 and
    ''' whose DateTime is on or after FechaHora.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim strComando As String
        strComando = "UPDATE DocumentoSalidaImportacion SET "
        Select Case TipoModificacion
            Case TipoModificacion.InicializaDocumento
                ' Copies each row's own DocumentoReferencia into the empty key, so rows need this
                ' step before CondicionDoctoEdoIntFecha, whose equality test on IDDocumentoSalida
                ' cannot match a NULL.
                strComando = strComando & " IDDocumentoSalida = DocumentoReferencia"
                strComando = strComando & " WHERE IDDocumentoSalida IS NULL"
                strComando = strComando & " AND IDEstadoInterfaz IN (1,4)"
                strComando = strComando & " AND DateTime >= " & FormateaFecha(FechaHora)
            Case TipoModificacion.InicializaEstadoIngreso
                strComando = strComando & " IDEstadoIngreso = 1"
                strComando = strComando & " WHERE IDEstadoIngreso IS NULL"
                strComando = strComando & " AND IDEstadoInterfaz IN (1,4)"
                strComando = strComando & " AND DateTime >= " & FormateaFecha(FechaHora)
            Case TipoModificacion.InicializaProcedencia
                strComando = strComando & " IDProcedencia = 1"
                strComando = strComando & " WHERE IDProcedencia IS NULL"
                strComando = strComando & " AND IDEstadoInterfaz IN (1,4)"
                strComando = strComando & " AND DateTime >= " & FormateaFecha(FechaHora)
            ' Mirror image of the initialise cases: rows in state 1 or 4 dated before FechaHora
            ' are moved to IDEstadoInterfaz.
            Case TipoModificacion.CancelaDoctoAntiguo
                strComando = strComando & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strComando = strComando & " WHERE IDEstadoInterfaz IN (1,4)"
                strComando = strComando & " AND DateTime < " & FormateaFecha(FechaHora)
            Case TipoModificacion.CondicionEstadoInterfaz
                strComando = strComando & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strComando = strComando & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' A Date left unset equals DateTime.MinValue, so leaving FechaHora untouched
                ' updates every row in the condition state regardless of date.
                If Not FechaHora = System.DateTime.MinValue Then
                    strComando = strComando & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If
            ' Targets a single document: sets its new state and stamps DateTime with FechaHora,
            ' but only if it is currently in IDEstadoInterfazCondicion and dated on or after
            ' FechaHoraInicial; both dates use FormateaFechaHora rather than FormateaFecha.
            Case TipoModificacion.CondicionDoctoEdoIntFecha
                strComando = strComando & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString & ","
                strComando = strComando & " DateTime = " & FormateaFechaHora(FechaHora)
                ' Doubling single quotes keeps a key such as O'Neil inside the literal as
                ' 'O''Neil'; the stored column is trimmed before comparison, the supplied key is
                ' not.
                strComando = strComando & " WHERE LTRIM(RTRIM(IDDocumentoSalida)) = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
                strComando = strComando & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                strComando = strComando & " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)
        End Select
        Return strComando
    End Function

    ''' <summary>
    ''' Chooses the two-argument EjecutaDB overload when a Comando has been assigned so the update
    ''' joins that command's work; error details are copied back in both branches.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim ObjDB As Object = TipoDB("strConnInterfaz")
        Dim strComando As String
        strComando = _CreaCadenaModificacion(OpcionModifica)
        If _EsTransaccion Then
            ObjDB.EjecutaDB(strComando, Me.Comando)
        Else
            ObjDB.EjecutaDB(strComando)
        End If
        _Err = ObjDB.Err
        _ErrorStr = ObjDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Always filters on DateTime &gt;= FechaHora, then adds each optional filter only when its
    ''' property is non-zero. For example IDBodega = 5, IDCompania = 0 and IDEstadoInterfazCondicion
    ''' = 1 yield "... WHERE DateTime &gt;= &lt;date&gt; AND IDBodega = 5 AND IDEstadoInterfaz = 1
    ''' ORDER BY IDDocumentoSalida, DateTime".
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim ObjDB As Object = TipoDB("strConnInterfaz")
        Dim strComando As String
        Dim rst As DataSet
        strComando = "SELECT IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDOrigen, IDProducto, IDPrioridad,"
        strComando = strComando & " IDTipoBackOrder,  DocumentoReferencia, DocumentoAlternativo, FechaDocumento, FechaInicio, FechaFin, "
        strComando = strComando & " Cantidad, FechaCaducidad, Observacion, Nota1, Nota2, IDEstadoInterfaz, DateTime, IDRuta"
        strComando = strComando & " FROM DocumentoSalidaImportacion"
        strComando = strComando & " WHERE DateTime >= " & FormateaFecha(FechaHora)
        If Not IDBodega = 0 Then
            strComando = strComando & " AND IDBodega = " & IDBodega.ToString
        End If
        If Not IDCompania = 0 Then
            strComando = strComando & " AND IDCompania = " & IDCompania.ToString
        End If
        If Not IDEstadoInterfazCondicion = 0 Then
            strComando = strComando & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        End If
        ' Falls back to ordering by document then DateTime unless both CampoOrdena and TipoOrdena
        ' are supplied; if only one is set the default ordering is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strComando = strComando & " ORDER BY IDDocumentoSalida, DateTime"
        Else
            strComando = strComando & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        ' The result DataSet is returned whatever Err reports, so callers should check _Err before
        ' trusting its contents.
        If _EsTransaccion Then
            rst = ObjDB.SeleccionaDB(strComando, "DocumentoSalidaImportacion", Me.Comando)
        Else
            rst = ObjDB.SeleccionaDB(strComando, "DocumentoSalidaImportacion")
        End If
        _Err = ObjDB.Err
        _ErrorStr = ObjDB.ErrorStr
        Return rst
    End Function

    ''' <summary>
    ''' Shadows hides every base member named Elimina, so a call through an EntidadGenerica_Class
    ''' reference reaches the base version, not this one.
    ''' </summary>
    Public Shadows Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    Public Overloads Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    ''' <summary>
    ''' Like Elimina, shadows the base Selecciona; the returned DataSet holds one table named
    ''' DocumentoSalidaImportacion as passed to SeleccionaDB.
    ''' </summary>
    Public Shadows Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

End Class
