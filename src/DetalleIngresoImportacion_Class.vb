' Builds SQL text for the DetalleIngresoImportacion table from this object's properties and runs
' it through the object returned by TipoDB("strConnInterfaz"). It covers inserts, conditional
' deletes, several bulk updates, a filtered select and a row count. Each public method calls a
' private counterpart that composes the statement, sends it through EjecutaDB or SeleccionaDB, and
' copies the connection's Err and ErrorStr into the inherited _Err and _ErrorStr. Once Comando has
' been assigned, every later statement also receives that object, so it must be set before the
' first call that should share it. Filter properties such as FechaHora and
' IDEstadoInterfazCondicion must also be set before the call that reads them.
Imports System.Web

Public Class DetalleIngresoImportacion_Class
    Inherits DetalleIngresoGenerica_Class
    '************************************************************************
    ' DetalleIngresoImportacion_Class v1.0.003
    ' Fecha de escritura:   20 - Agosto - 2008
    ' Ultima actualización: 28 - Responsable - 2010
    ' Descripcion:
    '-----------------------------------------------------------------------
    'Hereda de la clase DetalleIngresoGenerica_Class en donde se definen
    'la mayor parte de las propiedades

    '************************************************************************
    Private _Comando As Object
    ''' <summary>
    ''' Only the Comando setter turns this on, and nothing shown turns it off again, so it stays
    ''' True for the rest of the instance's life. Assigning Nothing to Comando also turns it on.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _DocumentoReferencia As String          '[DocumentoReferencia] [varchar](20) NULL
    Private _IDEstadoInterfaz As Integer            '[IDEstadoInterfaz] [int] NULL
    ''' <summary>
    ''' Used only as a filter value in WHERE clauses, never as a value to write. It is kept apart
    ''' from IDEstadoInterfaz so that an update can move rows from one state (this one) to another.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer   '[IDEstadoInterfaz] [int] NULL
    ''' <summary>
    ''' Has several roles. In an insert it is the value of the DateTime column. In most updates,
    ''' selects and counts it is the lower bound on DateTime. In CancelaDoctoAntiguo and in the date
    ''' delete it is an upper bound. In CondicionDoctoEdoIntFecha it is the new DateTime value.
    ''' </summary>
    Private _FechaHora As Date                      '[FechaHora] [datetime] NULL,
    ''' <summary>
    ''' Read only by the CondicionDoctoEdoIntFecha update, where it is the lower bound on DateTime.
    ''' There FechaHora is the new value being written.
    ''' </summary>
    Private _FechaHoraInicial As Date               '[FechaHora] [datetime] NULL,
    Private _FechaHoraFinal As Date                 '[FechaHora] [datetime] NULL,
    Private _FechaFabricacion As Date               '[FechaFabricacion] [datetime] NULL,

    ''' <summary>
    ''' Written as NULL on insert when it is zero, because zero equals Nothing for a Double.
    ''' </summary>
    Private _CantidadAux As Double
    ''' <summary>
    ''' Always written as a number on insert, so an unset value is stored as 0, not NULL.
    ''' </summary>
    Private _IDBodega As Long                       '[IDBodega] [bigint] NULL,

    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Setting the command also switches _Agrega, _Elimina, _Modifica, _Selecciona and
            ' _CuentaPorCondicion to the overloads that take it.
            _EsTransaccion = True
        End Set
    End Property

    Public Property DocumentoReferencia() As String
        Get
            DocumentoReferencia = _DocumentoReferencia
        End Get
        Set(ByVal value As String)
            _DocumentoReferencia = value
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

    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal value As Integer)
            _IDEstadoInterfazCondicion = value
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

    Public Property FechaHoraInicial() As DateTime
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal value As DateTime)
            _FechaHoraInicial = value
        End Set
    End Property

    Public Property FechaHoraFinal() As DateTime
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal value As DateTime)
            _FechaHoraFinal = value
        End Set
    End Property

    Public Property FechaFabricacion() As DateTime
        Get
            Return _FechaFabricacion
        End Get
        Set(ByVal value As DateTime)
            _FechaFabricacion = value
        End Set
    End Property

    Public Property CantidadAux() As Double
        Get
            Return _CantidadAux
        End Get
        Set(ByVal value As Double)
            _CantidadAux = value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    'Duplica las comillas simples para usar el texto dentro de una cadena SQL
    Private Function _Comillas(ByVal Valor As String) As String
        ' For example, it's becomes it''s, which SQL reads back as a single apostrophe inside a
        ' quoted literal.
        Return Replace(Valor, "'", "''")
    End Function

    'Verifica que el orden sea una lista de nombres de columna y ASC o DESC
    Private Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
        ' Trims and uppercases the direction first, so " desc " is accepted as DESC.
        Dim strTipo As String = Trim(Tipo).ToUpperInvariant()
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then Return False
        ' Each comma-separated part must be one identifier, optionally wrapped in brackets. For
        ' example, "IDProducto, [DateTime]" with "ASC" passes. "Fecha DESC" as a column part fails
        ' on the space, and "a,,b" fails on the empty middle part.
        For Each strParte As String In Campo.Split(","c)
            Dim strNombre As String = Trim(strParte)
            ' Brackets are stripped only when something lies between them, so "[]" stays as
            ' written and then fails on its bracket characters.
            If strNombre.Length > 2 AndAlso strNombre.StartsWith("[") AndAlso strNombre.EndsWith("]") Then
                strNombre = strNombre.Substring(1, strNombre.Length - 2)
            End If
            If strNombre.Length = 0 Then Return False
            For Each c As Char In strNombre
                If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
            Next
        Next
        Return True
    End Function

    Private Sub _Agrega()
        ' The connection is declared as Object, so EjecutaDB, Err and ErrorStr are resolved by
        ' late binding at run time.
        Dim objConn As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String

        ' Any value equal to Nothing becomes NULL. That covers empty or unset strings, zero
        ' numbers and the default Date. So a real quantity, price or tax of 0 is stored as NULL.
        ' IDDetalleIngreso, IDCompania, IDEstadoIngreso, IDBodega, CantidadPedida and
        ' IDEstadoInterfaz are always written as numbers. Text is quoted through _Comillas, and
        ' decimals use invariant culture so the separator is always a dot. The DateTime column
        ' gets the full date and time from FormateaFechaHora, while the other dates use
        ' FormateaFecha. IIf evaluates both branches, so every formatting call runs even when NULL
        ' is chosen.
        strSQL = "INSERT INTO DetalleIngresoImportacion " & _
                "(IDDocumentoIngreso," & _
                "IDDetalleIngreso," & _
                "IDCompania," & _
                "IDProducto," & _
                "IDEstadoIngreso," & _
                "IDBodega," & _
                " DocumentoReferencia," & _
                " DocumentoAlternativo," & _
                " LoteFabricante," & _
                " LoteProveedor," & _
                " FacturaOriginal," & _
                " NumeroPartidaOriginal," & _
                " FechaFactura," & _
                " FechaCaducidad," & _
                " CantidadImportada," & _
                " CantidadPedida," & _
                " CantidadRecibida," & _
                " CantidadAduana," & _
                " Precio," & _
                " Costo," & _
                " Importe," & _
                " IVA," & _
                " IEPS," & _
                " Observacion," & _
                " Nota1," & _
                " Nota2," & _
                " IDEstadoInterfaz," & _
                " DateTime," & _
                " CantidadAux," & _
                " FechaFabricacion," & _
                " IDEstadoCalidad)" & _
                      " VALUES (" & _
                      "'" & _Comillas(IDDocumentoIngreso) & "'," & _
                        IDDetalleIngreso.ToString & "," & _
                        IDCompania.ToString & "," & _
                      "'" & _Comillas(IDProducto) & "'," & _
                        IDEstadoIngreso.ToString & "," & _
                        IDBodega.ToString & "," & _
                        IIf(Me.DocumentoReferencia = Nothing, "NULL", "'" & _Comillas(DocumentoReferencia) & "'") & "," & _
                        IIf(Me.DocumentoAlternativo = Nothing, "NULL", "'" & _Comillas(DocumentoAlternativo) & "'") & "," & _
                        IIf(Me.LoteFabricante = Nothing, "NULL", "'" & _Comillas(LoteFabricante) & "'") & "," & _
                        IIf(Me.LoteProveedor = Nothing, "NULL", "'" & _Comillas(LoteProveedor) & "'") & "," & _
                        IIf(Me.FacturaOriginal = Nothing, "NULL", "'" & _Comillas(FacturaOriginal) & "'") & "," & _
                        IIf(Me.NumeroPartidaOriginal = Nothing, "NULL", NumeroPartidaOriginal.ToString) & "," & _
                        IIf(Me.FechaFactura = Nothing, "NULL", FormateaFecha(FechaFactura)) & "," & _
                        IIf(Me.FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) & "," & _
                        IIf(Me.CantidadImportada = Nothing, "NULL", CantidadImportada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                        CantidadPedida.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                        IIf(Me.CantidadRecibida = Nothing, "NULL", CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                        IIf(Me.CantidadAduana = Nothing, "NULL", CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                        IIf(Me.Precio = Nothing, "NULL", Precio.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                        IIf(Me.Costo = Nothing, "NULL", Costo.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                        IIf(Me.Importe = Nothing, "NULL", Importe.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                        IIf(Me.IVA = Nothing, "NULL", IVA.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                        IIf(Me.IEPS = Nothing, "NULL", IEPS.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                        IIf(Me.Observacion = Nothing, "NULL", "'" & _Comillas(Observacion) & "'") & "," & _
                        IIf(Me.Nota1 = Nothing, "NULL", "'" & _Comillas(Nota1) & "'") & "," & _
                        IIf(Me.Nota2 = Nothing, "NULL", "'" & _Comillas(Nota2) & "'") & "," & _
                        IDEstadoInterfaz.ToString & "," & _
                            FormateaFechaHora(FechaHora) & "," & _
                        IIf(Me.CantidadAux = Nothing, "NULL", CantidadAux.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                          IIf(Me.FechaFabricacion = Nothing, "NULL", FormateaFecha(FechaFabricacion)) & "," & _
                        IIf(Me.IDEstadoCalidad = Nothing, "NULL", "'" & _Comillas(IDEstadoCalidad) & "'") & ")"


        ' With a command, the statement goes through the same command object as the other calls
        ' made after Comando was assigned; without one, the connection runs it on its own.
        If _EsTransaccion Then
            objConn.EjecutaDB(strSQL, Comando)
        Else
            objConn.EjecutaDB(strSQL)
        End If
        ' The connection reports failures through these fields rather than by raising an error, so
        ' callers must check _Err after each call.
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
    End Sub
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim strSQL As String
        ' Only the two enum members add a WHERE clause. Any other value passed in leaves the
        ' DELETE without a filter, so it affects every row in the table.
        strSQL = "DELETE FROM DetalleIngresoImportacion"

        Select Case TipoEliminacion
            Case TipoEliminacion.CondicionEstadoInterfaz
                ' Deletes every row whose interface state equals IDEstadoInterfazCondicion,
                ' regardless of date.
                strSQL = strSQL & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
            Case TipoEliminacion.CondicionFecha
                ' Uses the date-only form of FechaHora, so only rows whose DateTime is earlier
                ' than that formatted date are removed.
                strSQL = strSQL & " WHERE DateTime < " & FormateaFecha(FechaHora)
        End Select

        Return strSQL
    End Function
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim objConn As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String

        strSQL = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion Then
            objConn.EjecutaDB(strSQL, Comando)
        Else
            objConn.EjecutaDB(strSQL)
        End If

        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
    End Sub
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim strSQL As String
        strSQL = "UPDATE DetalleIngresoImportacion SET "
        Select Case TipoModificacion
            Case TipoModificacion.InicializaDocumentoDetalle
                ' Fills the document key from DocumentoReferencia and the line number from
                ' NumeroPartidaOriginal, but only for rows that have no document yet. Rows must
                ' also be in state 1 or 4 and dated on or after FechaHora's date.
                strSQL = strSQL & " IDDocumentoIngreso = DocumentoReferencia,"
                strSQL = strSQL & " IDDetalleIngreso = NumeroPartidaOriginal"
                strSQL = strSQL & " WHERE IDDocumentoIngreso IS NULL"
                strSQL = strSQL & " AND IDEstadoInterfaz IN (1,4)"
                strSQL = strSQL & " AND DateTime >= " & FormateaFecha(FechaHora)
            Case TipoModificacion.InicializaEstadoIngreso
                ' Gives state 1 to rows with no IDEstadoIngreso, limited to the same interface
                ' states and date range as the case above.
                strSQL = strSQL & " IDEstadoIngreso = 1"
                strSQL = strSQL & " WHERE IDEstadoIngreso IS NULL"
                strSQL = strSQL & " AND IDEstadoInterfaz IN (1,4)"
                strSQL = strSQL & " AND DateTime >= " & FormateaFecha(FechaHora)
            Case TipoModificacion.InicializaCantidadImportada
                ' Also covers rows where the quantity is already set but differs from
                ' CantidadPedida. For example, an imported 5 against an ordered 8 becomes 8.
                strSQL = strSQL & " CantidadImportada =  CantidadPedida"
                strSQL = strSQL & " WHERE (CantidadImportada IS NULL"
                strSQL = strSQL & " OR CantidadImportada <> CantidadPedida)"
                strSQL = strSQL & " AND IDEstadoInterfaz IN (1,4)"
                strSQL = strSQL & " AND DateTime >= " & FormateaFecha(FechaHora)
            Case TipoModificacion.CancelaDoctoAntiguo
                ' Moves every row in state 1 or 4 dated strictly before the full FechaHora to the
                ' state held in IDEstadoInterfaz.
                strSQL = strSQL & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strSQL = strSQL & " WHERE IDEstadoInterfaz IN (1,4)"
                strSQL = strSQL & " AND DateTime < " & FormateaFechaHora(FechaHora)
            Case TipoModificacion.CondicionEstadoInterfaz
                strSQL = strSQL & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strSQL = strSQL & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' The literal equals the default Date value, so the date filter is added only when
                ' FechaHora has been set. Otherwise every row in the condition state is changed.
                If FechaHora <> #12:00:00 AM# Then
                    strSQL = strSQL & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If
            Case TipoModificacion.CondicionDoctoEdoIntFecha
                strSQL = strSQL & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString & ","
                ' Besides changing the state, this also restamps DateTime with FechaHora. The date
                ' bound comes from FechaHoraInicial instead.
                strSQL = strSQL & " DateTime = " & FormateaFechaHora(FechaHora)

                ' Trimming the stored key lets rows saved with padding spaces still match the
                ' value given.
                strSQL = strSQL & " WHERE LTRIM(RTRIM(IDDocumentoIngreso)) = " & "'" & _Comillas(IDDocumentoIngreso) & "'"
                strSQL = strSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                strSQL = strSQL & " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)
        End Select
        Return strSQL
    End Function
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim objConn As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String

        strSQL = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            objConn.EjecutaDB(strSQL, Comando)
        Else
            objConn.EjecutaDB(strSQL)
        End If

        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns the rows of one document dated at or after the full FechaHora.
    ''' IDEstadoInterfazCondicion adds a state filter unless it is 0. The DataSet table is named
    ''' DetalleIngresoImportacion.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objConn As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String
        Dim objDatos As DataSet

        strSQL = "SELECT IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, IDEstadoIngreso,"
        strSQL = strSQL & " LoteFabricante,LoteProveedor,FacturaOriginal,NumeroPartidaOriginal,FechaFactura,FechaCaducidad,"
        strSQL = strSQL & " CantidadImportada, CantidadPedida, CantidadRecibida, CantidadAduana, Precio, Costo,"
        strSQL = strSQL & " Importe, IVA, IEPS, Observacion, Nota1, Nota2, IDEstadoInterfaz, DateTime, FechaFabricacion, IDEstadoCalidad, UnidadXCaja, CajaXConjunto"
        ' NOLOCK is the SQL Server table hint that reads without taking shared locks, so rows
        ' still being written by other transactions can appear.
        strSQL = strSQL & " FROM DetalleIngresoImportacion(NOLOCK)"
        strSQL = strSQL & " WHERE LTRIM(RTRIM(IDDocumentoIngreso)) = " & "'" & _Comillas(IDDocumentoIngreso) & "'"
        strSQL = strSQL & " AND DateTime >= " & FormateaFechaHora(FechaHora)
        If IDEstadoInterfazCondicion <> Nothing Then
            strSQL = strSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        End If
        ' Falls back to the default order when either inherited sort property is empty.
        ' CampoOrdena and TipoOrdena are pasted into the SQL only after _OrdenValido accepts them,
        ' since they cannot be quoted like values.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso, DateTime"
        ElseIf Not _OrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL = strSQL & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso, DateTime"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            objDatos = objConn.SeleccionaDB(strSQL, "DetalleIngresoImportacion", Comando)
        Else
            objDatos = objConn.SeleccionaDB(strSQL, "DetalleIngresoImportacion")
        End If
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
        Return objDatos

    End Function
    '==================================================================================
    '   CANTIDADES
    '==================================================================================
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        ' The only option counts a document's rows in the state IDEstadoInterfaz, not
        ' IDEstadoInterfazCondicion, dated at or after the full FechaHora. Any other value leaves
        ' the result as Nothing.
        Dim strSQL As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorDocumentoEstado
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM DetalleIngresoImportacion"
                strSQL = strSQL & " WHERE LTRIM(RTRIM(IDDocumentoIngreso)) = " & "'" & _Comillas(IDDocumentoIngreso) & "'"
                strSQL = strSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strSQL = strSQL & " AND DateTime >= " & FormateaFechaHora(FechaHora)
        End Select
        Return strSQL
    End Function

    ''' <summary>
    ''' Counts into an Integer and returns it widened to Double. The result is 0 when the query
    ''' fails, returns no row, or returns a NULL count.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegistros As Integer = 0
        Dim objConn As Object = TipoDB("strConnInterfaz")
        Dim strSQL As String
        Dim objDatos As DataSet
        Dim objTabla As DataTable
        'strSQL - Cuenta por condicion
        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta)
        ' strSQL starts as Nothing, and VB concatenation treats Nothing as an empty string, so the
        ' statement is just the text from _CreaCuentaCondicion.
        If _EsTransaccion Then
            objDatos = objConn.SeleccionaDB(strSQL, "DetalleIngresoImportacion", Comando)
        Else
            objDatos = objConn.SeleccionaDB(strSQL, "DetalleIngresoImportacion")
        End If
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
        ' When the query fails, objTabla is never assigned and stays Nothing, so the second
        ' cleanup block below is skipped.
        If Not objConn.err Then
            objTabla = objDatos.Tables(0)
            If objTabla.Rows.Count > 0 Then
                nRegistros = IIf((objTabla.Rows(0).IsNull("nRegistros")), Nothing, objTabla.Rows(0)("nRegistros"))
            End If
        End If
        ' Both objects are released before returning, because only the scalar count leaves this
        ' method.
        If objDatos IsNot Nothing Then
            objDatos.Dispose()
            objDatos = Nothing
        End If

        If objTabla IsNot Nothing Then
            objTabla.Dispose()
            objTabla = Nothing
        End If
        'regresamos el numero de registros encontrados
        Return nRegistros
    End Function

    ''' <summary>
    ''' Each public member only forwards to its private counterpart, so callers set the needed
    ''' properties first and check _Err afterwards.
    ''' </summary>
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
        Return _Selecciona()
    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
    ''' <summary>
    ''' Chooses the query built by _CreaCuentaCondicion.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorDocumentoEstado
    End Enum
    ''' <summary>
    ''' Chooses the WHERE clause of the DELETE built by _CreaCadenaEliminacion.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionEstadoInterfaz
        CondicionFecha
    End Enum
    ''' <summary>
    ''' Chooses which single UPDATE _CreaCadenaModificacion builds. Each member touches different
    ''' columns and reads a different mix of FechaHora, FechaHoraInicial, IDEstadoInterfaz and
    ''' IDEstadoInterfazCondicion.
    ''' </summary>
    Public Enum TipoModificacion
        InicializaDocumentoDetalle
        InicializaEstadoIngreso
        InicializaCantidadImportada
        CancelaDoctoAntiguo
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum
End Class
