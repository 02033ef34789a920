' Stores and queries rows of table RecepcionDoctoIngreso, each of which pairs an
' IDRecepcionTransporte with an IDDocumentoIngreso. It builds on the connection, error, sort and
' search state inherited from EntidadGenerica_Class. Callers set the key or filter properties
' first, plus CampoOrdena/TipoOrdena or CampoBusca/ValorBusca where a query uses them, then call a
' public method. That method forwards to a private one, which builds a SQL string with quotes
' doubled by _TextoSql and sort names bracketed by _OrdenSql. Option-driven reads and counts
' dispatch on the enum value through _CreaCondicion, _CreaCondicionBusca and _CreaCuentaCondicion.
' Except for _CargaComboDB, every database call goes to the object returned by
' TipoDB("strConnSQL") and passes Comando once it has been assigned.
Option Explicit On
Imports Microsoft.VisualBasic


''' <summary>
''' Instances are stateful: key, filter, sort and search values set for one call stay in place for
''' the next call, and only the two keys and the error state are cleared by Reinicia.
''' </summary>
Public Class RecepcionDoctoIngreso_Class
    Inherits EntidadGenerica_Class

#Region " Constructor "
    ''' <summary>
    ''' A new instance runs each statement on its own; only assigning the Comando property switches
    ''' it to using a shared command.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _EsTransaccion = False
    End Sub

#End Region

#Region " Variables "

    ''' <summary>
    ''' This command object is passed as the extra argument to EjecutaDB and SeleccionaDB while
    ''' _EsTransaccion is True; it is typed Object and used late-bound.
    ''' </summary>
    Dim _Comando As Object      'Comando para la ejecución de la transacción
    ''' <summary>
    ''' This flag becomes True the first time Comando is assigned. Nothing in this class sets it
    ''' back to False, including Reinicia, so later calls keep going through the same Comando.
    ''' </summary>
    Dim _EsTransaccion As Boolean

    ''' <summary>
    ''' This is the first half of the link key. Every query that filters by reception, the
    ''' per-reception delete, and the history copy read it.
    ''' </summary>
    Dim _IDRecepcionTransporte As String   'Underlying property storage para la recepción
    ''' <summary>
    ''' This is the second half of the link key. It also serves alone as the filter for the
    ''' per-document list, count and combo queries.
    ''' </summary>
    Dim _IDDocumentoIngreso As String   'Underlying property storage para el documento de ingreso
    'Para el manejo de consultas
    Dim _IDBodega As Long
    ''' <summary>
    ''' Only the SeleccionaXAnden query reads this, together with IDBodega. Both are numbers written
    ''' into the SQL without quotes, so if they are never set the query searches for 0.
    ''' </summary>
    Dim _IDAnden As Int32
    ''' <summary>
    ''' Only SeleccionaXRecepcionXProducto uses this product filter, and Reinicia does not clear it.
    ''' </summary>
    Dim _IDProducto As String               'Underlying property storage para el producto

#End Region

#Region " Enumeraciones "

    ''' <summary>
    ''' This chooses which field list ComboBusqueda fills and how ComboSeleccion turns an index back
    ''' into a field name. RecepcionTransporte has a Case branch in neither, so it fills nothing and
    ''' maps to Nothing.
    ''' </summary>
    Enum TipoComboBusqueda
        RecepcionDoctoIngreso = 0
        DocumentoIngreso = 1
        RecepcionTransporte = 2
    End Enum
    ''' <summary>
    ''' These numbers index the two-field list that ComboBusqueda passes for RecepcionDoctoIngreso,
    ''' so they must keep the same order as that comma-separated list.
    ''' </summary>
    Private Enum TipoBusquedaRDI
        IDRecepcionTransporte = 0
        IDDocumentoIngreso = 1
    End Enum
    ''' <summary>
    ''' Values 0 to 7 follow the order of the eight field names ComboBusqueda passes for
    ''' DocumentoIngreso. Reordering either side breaks the index-to-name mapping done in
    ''' _ComboSeleccion.
    ''' </summary>
    Private Enum TipoBusquedaDI
        IDDocumentoIngreso = 0
        IDTipoIngreso = 1
        TipoIngreso = 2
        IDEstadoIngreso = 3
        EstadoIngreso = 4
        IDOrigen = 5
        Origen = 6
        DocumentoReferencia = 7
    End Enum
    ''' <summary>
    ''' _CreaCondicion has no branch for SeleccionaLlave; that option is served by _SeleccionaLlave
    ''' through SeleccionaProceso. SeleccionaBusca(OpcionConsulta) builds SQL only for
    ''' SeleccionaXRecepcionPendientes.
    ''' </summary>
    Enum OpcionConsulta
        SeleccionaLlave                         'Para seleccionar un objeto (Pk)
        SeleccionaXDoctoIngreso
        SeleccionaXRecepcion
        SeleccionaXAnden
        SeleccionaXRecepcionPendientes
        SeleccionaXRecepcionFactura
        SeleccionaXRecepcionXProducto
        SeleccionaXRecepcionTerminadaDoctoIngreso
    End Enum
    ''' <summary>
    ''' Each option counts rows in RecepcionDoctoIngreso alone, with no joins: by the full key, by
    ''' reception only, or by document only.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorRecepcion
        CuentaPorDoctoIngreso
    End Enum
    ''' <summary>
    ''' This is the only value. _CreaCadenaElimina turns it into a WHERE on IDRecepcionTransporte,
    ''' so it removes every document link of one reception.
    ''' </summary>
    Enum TipoElimina
        PorRecepcion
    End Enum

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Assigning any value here, even Nothing, turns on transactional mode for the rest of the
    ''' instance's life; reading the property never changes the mode.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' The setter raises the flag itself, so callers only need to assign the command before
            ' calling the write or read methods.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDRecepcionTransporte() As String   'Para guardar el ID del transporte o la carga
        Get
            Return _IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property
    Public Property IDDocumentoIngreso() As String   'Para guardar el ID del documento de ingreso
        Get
            Return _IDDocumentoIngreso
        End Get

        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property
    Public Property IDBodega() As Long   'Para guardar el ID de la bodega
        Get
            Return _IDBodega
        End Get

        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDAnden() As Int32   'Para guardar el ID del anden
        Get
            Return _IDAnden
        End Get

        Set(ByVal Value As Int32)
            _IDAnden = Value
        End Set
    End Property
    Public Property IDProducto() As String   'Para guardar el ID del producto
        Get
            Return _IDProducto
        End Get

        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

#End Region

#Region " Utilerías "

    ''' <summary>
    ''' Doubling single quotes keeps a value inside its SQL string literal; for example AB'C becomes
    ''' AB''C, which the server reads back as AB'C. A Nothing or empty value ends up as the empty
    ''' literal ''. The LIKE wildcards % and _ are left as they are, so a search value containing
    ''' them still acts as a pattern.
    ''' </summary>
    Private Function _TextoSql(ByVal Valor As String) As String
        'Duplica las comillas simples para usar el valor dentro de una cadena SQL
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' This builds the ORDER BY list from CampoOrdena and TipoOrdena. For example, CampoOrdena
    ''' "RDI.IDDocumentoIngreso, FechaInicio" with TipoOrdena "desc" gives
    ''' [RDI].[IDDocumentoIngreso], [FechaInicio] DESC.
    ''' </summary>
    Private Function _OrdenSql() As String
        'Arma el ordenamiento delimitando cada nombre de campo y validando la dirección
        Dim Campos() As String = Split(CampoOrdena, ",")
        For i As Integer = 0 To UBound(Campos)
            ' Each dot-separated part is bracketed separately, so an alias.column pair stays two
            ' identifiers and the join aliases such as RDI or DI keep working.
            Dim Partes() As String = Split(Trim(Campos(i)), ".")
            For j As Integer = 0 To UBound(Partes)
                ' Existing brackets are stripped first, so [B] stays [B] instead of becoming
                ' [[B]]]. A closing bracket inside a name is doubled, so a]b becomes [a]]b],
                ' keeping the whole part one quoted identifier.
                Partes(j) = "[" & Replace(Trim(Partes(j)).TrimStart("["c).TrimEnd("]"c), "]", "]]") & "]"
            Next
            Campos(i) = Join(Partes, ".")
        Next
        ' The direction is trimmed and upper-cased, so " asc " is accepted. Anything other than
        ' ASC or DESC is dropped, leaving the server's default ascending order.
        Select Case UCase(Trim(TipoOrdena))
            Case "ASC", "DESC"
                ' The direction is appended once, after the last field, so in "A, B" with DESC
                ' only B sorts descending and A stays ascending.
                Return Join(Campos, ", ") & " " & UCase(Trim(TipoOrdena))
            Case Else
                Return Join(Campos, ", ")
        End Select
    End Function

#End Region

#Region " Agrega "

    ''' <summary>
    ''' This inserts one link built from the two key properties. Existence is not checked here;
    ''' CuentaPorCondicion(CuentaPorLlave) counts the same pair beforehand when a caller needs to
    ''' know.
    ''' </summary>
    Private Sub _Agrega()
        'Función que guarda una instancia de la clase RecepcionDoctoIngreso en la base de datos
        'Requerimientos:    Propiedades de la clase

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim CadenaSql As String
        'Initialise values.

        CadenaODBC = TipoDB("strConnSQL")

        'Format SQL Statement
        CadenaSql = "INSERT INTO RecepcionDoctoIngreso(IDRecepcionTransporte, IDDocumentoIngreso)"
        ' Both keys are written as quoted string literals, so unset properties are stored as empty
        ' strings '' rather than NULL.
        CadenaSql += " VALUES ('" & _TextoSql(IDRecepcionTransporte) & "','" & _TextoSql(IDDocumentoIngreso) & "')"

        'Ejecuta el Sql
        If _EsTransaccion Then
            ' With Comando assigned, the statement is sent through the caller's command object
            ' instead of on its own.
            CadenaODBC.EjecutaDB(CadenaSql, Comando)
        Else
            CadenaODBC.EjecutaDB(CadenaSql)
        End If

        ' The error state is read from the connection object right after the call and overwrites
        ' whatever _Err held before, so callers check _Err after each call.
        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr

    End Sub

#End Region

#Region " Elimina "

    ''' <summary>
    ''' This deletes only rows that match both key properties; if no row has that pair, nothing is
    ''' deleted.
    ''' </summary>
    Private Sub _Elimina()
        'Función que elimina el registro de la instancia de la clase en la base de datos
        'Requerimientos: Datos válidos de la llave primaria

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim CadenaSql As String
        'Initialise values.

        CadenaODBC = TipoDB("strConnSQL")

        'Format SQL Statement
        CadenaSql = "DELETE FROM RecepcionDoctoIngreso"
        CadenaSql += " WHERE IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
        ' Both conditions are joined with AND, so an empty IDDocumentoIngreso matches only links
        ' stored with an empty document ID, never all documents of the reception.
        CadenaSql += " AND IDDocumentoIngreso = '" & _TextoSql(IDDocumentoIngreso) & "'"

        'Ejecuta el Sql
        If _EsTransaccion Then
            CadenaODBC.EjecutaDB(CadenaSql, Comando)
        Else
            CadenaODBC.EjecutaDB(CadenaSql)
        End If

        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr

    End Sub
    ''' <summary>
    ''' This returns the DELETE text for a criterion. Any new TipoElimina value needs its own Case
    ''' here; without one the statement has no WHERE clause and applies to the whole table.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
        Dim CadenaSql As String

        'Format SQL Statement
        CadenaSql = "DELETE FROM RecepcionDoctoIngreso"
        Select Case TipoEliminacion
            Case TipoElimina.PorRecepcion
                CadenaSql += " WHERE IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
        End Select
        Return CadenaSql
    End Function
    ''' <summary>
    ''' This is the criterion-based delete. With PorRecepcion and IDRecepcionTransporte set to R1,
    ''' it removes every document link of R1, whatever IDDocumentoIngreso holds.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        'Función que elimina los registros especificados por el criterio
        'Requerimientos: Datos válidos del criterio

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim CadenaSql As String
        'Initialise values.

        CadenaODBC = TipoDB("strConnSQL")

        'Format SQL Statement
        CadenaSql = _CreaCadenaElimina(TipoEliminacion)

        'Ejecuta el Sql
        If _EsTransaccion Then
            CadenaODBC.EjecutaDB(CadenaSql, Comando)
        Else
            CadenaODBC.EjecutaDB(CadenaSql)
        End If

        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr

    End Sub

#End Region

#Region " Selecciona "

    ''' <summary>
    ''' This returns every link in the table with no WHERE clause, joined to its document and
    ''' catalog names. It ignores the key properties and always sorts through _OrdenSql, with no
    ''' fixed default sort field to fall back on.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        'Función que regresa una colección de RecepcionDoctoIngreso

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim CadenaSql As String
        Dim Resultado As Object
        Dim Cadena As String = CadenaOuter()

        'Initialise values.
        CadenaODBC = TipoDB("strConnSQL")

        'Format SQL Statement
        CadenaSql = "SELECT RDI.IDRecepcionTransporte,RDI.IDDocumentoIngreso,DI.IDBodega,B.Nombre NombreBodega,DI.IDCompania,C.Nombre NombreCompania,"
        CadenaSql &= " DI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,DI.IDEstadoIngreso,EI.Nombre NombreEstadoIngreso,DI.IDProcedencia,"
        CadenaSql &= " P.Nombre NombreProcedencia,DI.IDOrigen,O.Nombre NombreOrigen,DI.IDCondicionIngreso,CI.Nombre NombreCondicionIngreso,"
        CadenaSql &= " DI.IDDestino,D.Nombre NombreDestino,DocumentoReferencia,FechaDocumento,FechaInicio,FechaFin,DI.Observacion,DI.Nota1,DI.Nota2"
        CadenaSql &= " FROM RecepcionDoctoIngreso AS RDI INNER JOIN"
        ' Because these are inner joins, a link appears only when its document and that document's
        ' Bodega, Compania, TipoIngreso, EstadoIngreso, Procedencia, Origen and CondicionIngreso
        ' rows all exist.
        CadenaSql &= " DocumentoIngreso AS DI ON RDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        CadenaSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        CadenaSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        CadenaSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        CadenaSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        CadenaSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        ' Destino is the only left join, so a document without a destination still appears, with
        ' NULL in IDDestino and NombreDestino.
        CadenaSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        CadenaSql &= " Destino AS D ON DI.IDDestino = D.IDDestino"

        'Ordenado
        CadenaSql &= " ORDER BY " & _OrdenSql()

        'Ejecuta el Sql
        If _EsTransaccion Then
            Resultado = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso", Comando)
        Else
            Resultado = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso")
        End If

        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr
        ' CType returns Nothing when SeleccionaDB returned Nothing, so callers should check _Err
        ' before touching the DataSet.
        Return CType(Resultado, DataSet)

    End Function

    ''' <summary>
    ''' This lists the links of one document from the link table alone, without joins, so each row
    ''' carries only the two key columns.
    ''' </summary>
    Private Function _CreaSeleccionaXDoctoIngreso() As String

        Dim CadenaSql As String

        CadenaSql = "SELECT IDRecepcionTransporte, IDDocumentoIngreso" & _
        " FROM RecepcionDoctoIngreso" & _
        " WHERE IDDocumentoIngreso = '" & _TextoSql(IDDocumentoIngreso) & "'" & _
        " ORDER BY IDDocumentoIngreso"

        Return CadenaSql
    End Function
    ''' <summary>
    ''' This reads HistRecepcionDetIngreso instead of the link table and returns, once each
    ''' (DISTINCT), every document ID that has history detail rows for the reception in
    ''' IDRecepcionTransporte. The vbCrLf breaks are only whitespace to the server.
    ''' </summary>
    Private Function _CreaSeleccionaXRecepcionTerminadaDoctoIngreso(ByVal cadOuter As String) As String

        Dim CadenaSql As String

        CadenaSql = "SELECT DISTINCT IDDocumentoIngreso " & vbCrLf & _
        "FROM HistRecepcionDetIngreso " & vbCrLf & _
        "WHERE IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'" & vbCrLf & _
        "ORDER BY IDDocumentoIngreso"

        Return CadenaSql
    End Function
    ''' <summary>
    ''' This returns the links of one reception with their document data plus
    ''' ConfI.AplicaModuloPatios and R.IDEstadoRecepcion. The two extra inner joins drop a document
    ''' with no ConfiguracionIngreso row for its bodega, compania and tipo, and drop a link whose
    ''' RecepcionTransporte row is missing.
    ''' </summary>
    Private Function _CreaSeleccionaXRecepcion(ByVal cadOuter As String) As String

        Dim CadenaSql As String

        CadenaSql = "SELECT RDI.IDRecepcionTransporte,RDI.IDDocumentoIngreso,DI.IDBodega,B.Nombre NombreBodega,DI.IDCompania,C.Nombre NombreCompania,"
        CadenaSql &= " DI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,DI.IDEstadoIngreso,EI.Nombre NombreEstadoIngreso,DI.IDProcedencia,"
        CadenaSql &= " P.Nombre NombreProcedencia,DI.IDOrigen,O.Nombre NombreOrigen,DI.IDCondicionIngreso,CI.Nombre NombreCondicionIngreso,"
        CadenaSql &= " DI.IDDestino,D.Nombre NombreDestino,DocumentoReferencia,FechaDocumento,FechaInicio,FechaFin,DI.Observacion,DI.Nota1,DI.Nota2,"
        CadenaSql &= " ConfI.AplicaModuloPatios, R.IDEstadoRecepcion"
        CadenaSql &= " FROM RecepcionDoctoIngreso AS RDI INNER JOIN"
        CadenaSql &= " DocumentoIngreso AS DI ON RDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        CadenaSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        CadenaSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        CadenaSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        CadenaSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        CadenaSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        CadenaSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        CadenaSql &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        CadenaSql &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte"
        CadenaSql &= " WHERE RDI.IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
        ' Or evaluates both sides, and an empty string compares equal to Nothing. So if either
        ' CampoOrdena or TipoOrdena is empty, for example CampoOrdena "FechaInicio" with
        ' TipoOrdena "", the fixed order by document is used instead of _OrdenSql.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            CadenaSql &= " ORDER BY RDI.IDDocumentoIngreso"
        Else
            CadenaSql &= " ORDER BY " & _OrdenSql()
        End If

        Return CadenaSql
    End Function
    ''' <summary>
    ''' This returns one row per matching DetalleIngreso line of one product within the documents of
    ''' a reception, with ordered, received and pending quantities and ConfI.DistribucionIngreso
    ''' added to the usual document columns.
    ''' </summary>
    Private Function _CreaSeleccionaXRecepcionXProducto(ByVal cadOuter As String) As String

        Dim CadenaSql As String

        CadenaSql = "SELECT RDI.IDRecepcionTransporte,RDI.IDDocumentoIngreso,DI.IDBodega,B.Nombre NombreBodega,DI.IDCompania,C.Nombre NombreCompania,"
        CadenaSql &= " DI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,DI.IDEstadoIngreso,EI.Nombre NombreEstadoIngreso,DI.IDProcedencia,"
        CadenaSql &= " P.Nombre NombreProcedencia,DI.IDOrigen,O.Nombre NombreOrigen,DI.IDCondicionIngreso,CI.Nombre NombreCondicionIngreso,"
        CadenaSql &= " DI.IDDestino,D.Nombre NombreDestino,DocumentoReferencia,FechaDocumento,FechaInicio,FechaFin,DI.Observacion,DI.Nota1,DI.Nota2,"
        CadenaSql &= " ConfI.AplicaModuloPatios, R.IDEstadoRecepcion, DetI.IDDetalleIngreso, DetI.IDProducto, "
        ' A missing received quantity counts as 0 both in CantidadRecibida and in the subtraction,
        ' so 10 ordered with NULL received gives 0 received and 10 pending, and 10 ordered with 4
        ' received gives 6 pending.
        CadenaSql &= " DetI.CantidadPedida,ISNULL(DetI.CantidadRecibida,0)CantidadRecibida, DetI.CantidadPedida-ISNULL(DetI.CantidadRecibida,0)CantidadPendiente,"
        CadenaSql &= " ConfI.DistribucionIngreso"
        CadenaSql &= " FROM RecepcionDoctoIngreso AS RDI INNER JOIN"
        CadenaSql &= " DocumentoIngreso AS DI ON RDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        CadenaSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        CadenaSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        CadenaSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        CadenaSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        CadenaSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        CadenaSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        CadenaSql &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        CadenaSql &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte INNER JOIN"
        ' Detail lines are matched on both compania and document, so lines of a document ID that
        ' belongs to another compania are not pulled in.
        CadenaSql &= " DetalleIngreso AS DetI ON DI.IDCompania = DetI.IDCompania AND DI.IDDocumentoIngreso = DetI.IDDocumentoIngreso"
        ' The state filter here is on the detail line's own IDEstadoIngreso, not the document's,
        ' so lines in other states are left out even when the document itself would qualify.
        CadenaSql &= " WHERE DetI.IDEstadoIngreso IN (1,2)"
        CadenaSql &= " AND RDI.IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
        ' Comparing with Nothing treats an empty string as Nothing, so both an unset and an empty
        ' IDDocumentoIngreso widen the search to every document of the reception.
        If IDDocumentoIngreso <> Nothing Then
            CadenaSql &= " AND RDI.IDDocumentoIngreso = '" & _TextoSql(IDDocumentoIngreso) & "'"
        End If
        ' The product filter is always added. With IDProducto unset it compares against '' and
        ' matches only lines whose IDProducto is empty.
        CadenaSql &= " AND DetI.IDProducto = '" & _TextoSql(IDProducto) & "'"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            CadenaSql &= " ORDER BY RDI.IDDocumentoIngreso"
        Else
            CadenaSql &= " ORDER BY " & _OrdenSql()
        End If

        Return CadenaSql
    End Function
    ''' <summary>
    ''' This returns the documents in state 1 or 2 that are linked to any reception at the given
    ''' bodega and anden. The columns are renamed Documento, TipoIngreso and Origen, and the fixed
    ''' order ignores CampoOrdena.
    ''' </summary>
    Private Function _CreaSeleccionaXAnden() As String

        Dim CadenaSql As String

        CadenaSql = "SELECT RDI.IDRecepcionTransporte,RDI.IDDocumentoIngreso Documento," & _
        " DI.IDTipoIngreso TipoIngreso, TI.Nombre Descripcion," & _
        " DI.IDOrigen Origen, O.Nombre Descripcion" & _
        " FROM RecepcionDoctoIngreso AS RDI INNER JOIN" & _
        " DocumentoIngreso AS DI ON RDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN" & _
        " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN" & _
        " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN" & _
        " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte" & _
        " WHERE DI.IDEstadoIngreso IN (1,2)" & _
        " AND R.IDBodega = " & IDBodega.ToString & " " & _
        " AND R.IDAnden = " & IDAnden.ToString & " " & _
        " ORDER BY RDI.IDDocumentoIngreso"

        Return CadenaSql
    End Function
    ''' <summary>
    ''' This has the same row shape and joins as the SeleccionaXRecepcion query, narrowed to
    ''' documents whose own IDEstadoIngreso is 1 or 2.
    ''' </summary>
    Private Function _CreaSeleccionaXRecepcionPendientes(ByVal cadOuter As String) As String

        Dim CadenaSql As String

        CadenaSql = "SELECT RDI.IDRecepcionTransporte,RDI.IDDocumentoIngreso,DI.IDBodega,B.Nombre NombreBodega,DI.IDCompania,C.Nombre NombreCompania,"
        CadenaSql &= " DI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,DI.IDEstadoIngreso,EI.Nombre NombreEstadoIngreso,DI.IDProcedencia,"
        CadenaSql &= " P.Nombre NombreProcedencia,DI.IDOrigen,O.Nombre NombreOrigen,DI.IDCondicionIngreso,CI.Nombre NombreCondicionIngreso,"
        CadenaSql &= " DI.IDDestino,D.Nombre NombreDestino,DocumentoReferencia,FechaDocumento,FechaInicio,FechaFin,DI.Observacion,DI.Nota1,DI.Nota2,"
        CadenaSql &= " ConfI.AplicaModuloPatios, R.IDEstadoRecepcion"
        CadenaSql &= " FROM RecepcionDoctoIngreso AS RDI INNER JOIN"
        CadenaSql &= " DocumentoIngreso AS DI ON RDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        CadenaSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        CadenaSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        CadenaSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        CadenaSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        CadenaSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        CadenaSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        CadenaSql &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        CadenaSql &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte"
        CadenaSql &= " WHERE DI.IDEstadoIngreso IN (1,2)"
        CadenaSql &= " AND RDI.IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            CadenaSql &= " ORDER BY RDI.IDDocumentoIngreso"
        Else
            CadenaSql &= " ORDER BY " & _OrdenSql()
        End If
        Return CadenaSql
    End Function

    ''' <summary>
    ''' This reads desgloseingresofactura for the reception in IDRecepcionTransporte, filtered on a
    ''' fixed document ID written into the SQL rather than on the IDDocumentoIngreso property. Every
    ''' row carries the constant 1 as IdTipoIngreso.
    ''' </summary>
    Private Function _CreaSeleccionaXRecepcionFactura(ByVal CadOuter As String) As String

        Dim CadenaSql As New Text.StringBuilder()


        CadenaSql.Append("SELECT IDRecepcionTransporte,IDDocumentoIngreso,IDDetalleIngreso,FacturaOriginal,1 IdTipoIngreso ")
        CadenaSql.Append("FROM desgloseingresofactura WHERE IDDocumentoIngreso = 'DoctoMale' ")
        CadenaSql.Append(" AND IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'")


        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            ' The default order is document, then detail line, then original invoice, so the lines
            ' of one document stay together.
            CadenaSql.Append(" ORDER BY IDDocumentoIngreso, IDDetalleIngreso,FacturaOriginal ")
        Else
            CadenaSql.Append(" ORDER BY ")
            CadenaSql.Append(_OrdenSql())
        End If

        Return CadenaSql.ToString

    End Function

    ''' <summary>
    ''' This maps an option to its SQL builder. SeleccionaLlave has no Case here, so
    ''' Selecciona(SeleccionaLlave) sends an empty string to SeleccionaDB.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim CadenaSql As New Text.StringBuilder()



        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaXDoctoIngreso
                CadenaSql.Append(_CreaSeleccionaXDoctoIngreso)
            Case OpcionConsulta.SeleccionaXRecepcion
                CadenaSql.Append(_CreaSeleccionaXRecepcion(cadOuter))
            Case OpcionConsulta.SeleccionaXAnden
                CadenaSql.Append(_CreaSeleccionaXAnden)
            Case OpcionConsulta.SeleccionaXRecepcionPendientes
                CadenaSql.Append(_CreaSeleccionaXRecepcionPendientes(cadOuter))
            Case OpcionConsulta.SeleccionaXRecepcionFactura
                CadenaSql.Append(_CreaSeleccionaXRecepcionFactura(cadOuter))
            Case OpcionConsulta.SeleccionaXRecepcionXProducto
                CadenaSql.Append(_CreaSeleccionaXRecepcionXProducto(cadOuter))
            Case OpcionConsulta.SeleccionaXRecepcionTerminadaDoctoIngreso
                CadenaSql.Append(_CreaSeleccionaXRecepcionTerminadaDoctoIngreso(cadOuter))

        End Select

        Return CadenaSql.ToString
    End Function
    ''' <summary>
    ''' This takes an Integer while the public overload passes the enum; the value is converted back
    ''' when handed to _CreaCondicion. The resulting text is run with or without Comando like the
    ''' other reads.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        'Función que regresa una colección de RecepcionDoctoIngreso según la opción de consulta

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim Cadena As String                    'Cadena a ejecutar
        Dim Resultado As Object
        Dim cadOuter As String
        'Initialise values.
        CadenaODBC = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()
        'Define la cadena de selección
        Cadena = _CreaCondicion(OpcionConsulta, cadOuter)
        'Ejecuta el Sql
        If _EsTransaccion Then
            Resultado = CadenaODBC.SeleccionaDB(Cadena, "RecepcionDoctoIngreso", Comando)
        Else
            Resultado = CadenaODBC.SeleccionaDB(Cadena, "RecepcionDoctoIngreso")
        End If

        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr
        Return CType(Resultado, DataSet)

    End Function
    ''' <summary>
    ''' This returns one link by both keys, with the same joined columns as Selecciona(). Because of
    ''' the inner joins, a link whose document lacks a required catalog row comes back as an empty
    ''' table, which _SeleccionaProceso reports as an error.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        'Función que regresa el registro de la llave primaria

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim CadenaSql As String
        Dim Resultado As Object
        Dim Cadena As String = CadenaOuter()

        'Initialise values.
        CadenaODBC = TipoDB("strConnSQL")

        'Format SQL Statement
        CadenaSql = "SELECT RDI.IDRecepcionTransporte,RDI.IDDocumentoIngreso,DI.IDBodega,B.Nombre NombreBodega,DI.IDCompania,C.Nombre NombreCompania,"
        CadenaSql &= " DI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,DI.IDEstadoIngreso,EI.Nombre NombreEstadoIngreso,DI.IDProcedencia,"
        CadenaSql &= " P.Nombre NombreProcedencia,DI.IDOrigen,O.Nombre NombreOrigen,DI.IDCondicionIngreso,CI.Nombre NombreCondicionIngreso,"
        CadenaSql &= " DI.IDDestino,D.Nombre NombreDestino,DocumentoReferencia,FechaDocumento,FechaInicio,FechaFin,DI.Observacion,DI.Nota1,DI.Nota2"
        CadenaSql &= " FROM RecepcionDoctoIngreso AS RDI INNER JOIN"
        CadenaSql &= " DocumentoIngreso AS DI ON RDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        CadenaSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        CadenaSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        CadenaSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        CadenaSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        CadenaSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        CadenaSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        CadenaSql &= " Destino AS D ON DI.IDDestino = D.IDDestino"

        'Defino la condición para seleccionar un sólo objeto
        CadenaSql &= " WHERE RDI.IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
        ' Both keys are required. An unset key compares against '' rather than being skipped, so
        ' it normally returns no rows.
        CadenaSql &= " AND RDI.IDDocumentoIngreso = '" & _TextoSql(IDDocumentoIngreso) & "'"

        'Ejecuta el Sql
        If _EsTransaccion Then
            Resultado = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso", Comando)
        Else
            Resultado = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso")
        End If

        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr
        Return CType(Resultado, DataSet)

    End Function
    ''' <summary>
    ''' This is a prefix search over all links: CampoBusca picks the column, and ValorBusca is
    ''' matched with a trailing %. For example, ValorBusca R1 finds R1, R10 and R1-A.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        'Función que regresa los registros que coinciden con la búsqueda

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim CadenaSql As String
        Dim Resultado As Object
        Dim Cadena As String = CadenaOuter()

        'Initialise values.
        CadenaODBC = TipoDB("strConnSQL")

        'Format SQL Statement
        CadenaSql = "SELECT RDI.IDRecepcionTransporte,RDI.IDDocumentoIngreso,DI.IDBodega,B.Nombre NombreBodega,DI.IDCompania,C.Nombre NombreCompania,"
        CadenaSql &= " DI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,DI.IDEstadoIngreso,EI.Nombre NombreEstadoIngreso,DI.IDProcedencia,"
        CadenaSql &= " P.Nombre NombreProcedencia,DI.IDOrigen,O.Nombre NombreOrigen,DI.IDCondicionIngreso,CI.Nombre NombreCondicionIngreso,"
        CadenaSql &= " DI.IDDestino,D.Nombre NombreDestino,DocumentoReferencia,FechaDocumento,FechaInicio,FechaFin,DI.Observacion,DI.Nota1,DI.Nota2"
        CadenaSql &= " FROM RecepcionDoctoIngreso AS RDI INNER JOIN"
        CadenaSql &= " DocumentoIngreso AS DI ON RDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        CadenaSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        CadenaSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        CadenaSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        CadenaSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        CadenaSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        CadenaSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        CadenaSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        CadenaSql &= " Destino AS D ON DI.IDDestino = D.IDDestino"
        ' The always-true condition lets each search branch start with AND. When CampoBusca
        ' matches neither case, no condition is added and every link is returned.
        CadenaSql &= " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDRecepcionTransporte"
                CadenaSql &= " AND RDI.IDRecepcionTransporte LIKE '" & _TextoSql(ValorBusca) & "%'"
            Case "IDDocumentoIngreso"
                CadenaSql &= " AND RDI.IDDocumentoIngreso LIKE '" & _TextoSql(ValorBusca) & "%'"
        End Select

        'Ordenado
        CadenaSql &= " ORDER BY " & _OrdenSql()

        'Ejecuta el Sql
        If _EsTransaccion Then
            Resultado = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso", Comando)
        Else
            Resultado = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso")
        End If

        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr
        Return CType(Resultado, DataSet)

    End Function
    ''' <summary>
    ''' This lists the links of one document from the link table only, with no joins and no ORDER
    ''' BY.
    ''' </summary>
    Private Function _SeleccionaBuscaDocIngreso() As DataSet
        'Función que regresa las recepciones del documento de ingreso

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim CadenaSql As String
        Dim Resultado As Object
        Dim Cadena As String = CadenaOuter()

        'Initialise values.
        CadenaODBC = TipoDB("strConnSQL")

        'Format SQL Statement
        CadenaSql = "SELECT RDI.IDRecepcionTransporte,RDI.IDDocumentoIngreso"
        ' The nolock table hint reads without waiting for locks, so rows written by a transaction
        ' that has not committed can appear in the result.
        CadenaSql &= " FROM RecepcionDoctoIngreso RDI (nolock)"
        CadenaSql &= " WHERE RDI.IDDocumentoIngreso = '" & _TextoSql(IDDocumentoIngreso) & "'"

        'Ejecuta el Sql
        If _EsTransaccion Then
            Resultado = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso", Comando)
        Else
            Resultado = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso")
        End If

        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr
        Return CType(Resultado, DataSet)

    End Function
    ''' <summary>
    ''' Only SeleccionaXRecepcionPendientes yields SQL; any other option returns Nothing. The search
    ''' narrows the pending documents, states 1 and 2, of the reception in IDRecepcionTransporte.
    ''' </summary>
    Private Function _CreaCondicionBusca(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim CadenaSQL As String


        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaXRecepcionPendientes
                CadenaSql = "SELECT  RDI.IDRecepcionTransporte, RDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, "
                CadenaSql &= " RDI.IDRecepcionTransporte, DI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, "
                CadenaSql &= " DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, "
                CadenaSql &= " DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, "
                CadenaSql &= " ConfI.AplicaModuloPatios, R.IDEstadoRecepcion"
                CadenaSql &= " FROM RecepcionDoctoIngreso AS RDI INNER JOIN"
                CadenaSql &= " DocumentoIngreso AS DI ON RDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                CadenaSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
                CadenaSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
                CadenaSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                CadenaSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
                CadenaSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
                CadenaSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
                CadenaSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
                CadenaSql &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
                CadenaSql &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
                CadenaSql &= " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte"
                CadenaSql &= " WHERE DI.IDEstadoIngreso IN (1,2)"
                CadenaSql &= " AND RDI.IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"

                ' These names match the ones _ComboSeleccion returns for the DocumentoIngreso
                ' list, plus IDBodega and Bodega. IDOrigen is compared as text with LIKE, while
                ' the other ID fields are compared as numbers.
                Select Case CampoBusca
                    Case "IDDocumentoIngreso"
                        CadenaSql &= " AND RDI.IDDocumentoIngreso LIKE '" & _TextoSql(ValorBusca) & "%'"
                    Case "IDBodega"
                        ' Val reads leading digits and stops at the first invalid character, so
                        ' 12abc gives 12 and abc gives 0. Formatting with InvariantCulture keeps a
                        ' decimal point, as in 3.5, whatever culture the running thread uses.
                        CadenaSql &= " AND DI.IDBodega= " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
                    Case "Bodega"
                        CadenaSql &= " AND B.Nombre LIKE '" & _TextoSql(ValorBusca) & "%'"
                    Case "IDTipoIngreso"
                        CadenaSql &= " AND DI.IDTipoIngreso= " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
                    Case "TipoIngreso"
                        CadenaSql &= " AND TI.Nombre LIKE '" & _TextoSql(ValorBusca) & "%'"
                    Case "IDEstadoIngreso"
                        CadenaSql &= " AND DI.IDEstadoIngreso= " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
                    Case "EstadoIngreso"
                        CadenaSql &= " AND EI.Nombre LIKE '" & _TextoSql(ValorBusca) & "%'"
                    Case "IDOrigen"
                        CadenaSql &= " AND DI.IDOrigen LIKE '" & _TextoSql(ValorBusca) & "%'"
                    Case "Origen"
                        CadenaSql &= " AND O.Nombre LIKE '" & _TextoSql(ValorBusca) & "%'"
                    Case "DocumentoReferencia"
                        CadenaSql &= " AND DocumentoReferencia LIKE '" & _TextoSql(ValorBusca) & "%'"
                End Select
                ' The same fallback applies here: if either sort property is empty, the order is
                ' by document.
                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                    CadenaSql &= " ORDER BY RDI.IDDocumentoIngreso"
                Else
                    CadenaSql &= " ORDER BY " & _OrdenSql()
                End If
        End Select

        Return CadenaSql
    End Function
    ''' <summary>
    ''' This runs the text from _CreaCondicionBusca; for any option other than
    ''' SeleccionaXRecepcionPendientes that text is Nothing.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal OpcionConsulta As Integer) As DataSet
        'Función que regresa los registros que coinciden con la búsqueda según la opción de consulta

        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto sql)
        Dim Cadena As String                    'Cadena a ejecutar
        Dim Resultado As Object
        Dim cadOuter As String
        'Initialise values.
        CadenaODBC = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()
        'Define la cadena de selección
        Cadena = _CreaCondicionBusca(OpcionConsulta, cadOuter)
        'Ejecuta el Sql
        If _EsTransaccion Then
            Resultado = CadenaODBC.SeleccionaDB(Cadena, "RecepcionDoctoIngreso", Comando)
        Else
            Resultado = CadenaODBC.SeleccionaDB(Cadena, "RecepcionDoctoIngreso")
        End If

        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr
        Return CType(Resultado, DataSet)

    End Function
    ''' <summary>
    ''' This loads the keys of the first returned row into IDRecepcionTransporte and
    ''' IDDocumentoIngreso. SeleccionaLlave needs both keys set beforehand. SeleccionaXDoctoIngreso
    ''' needs only IDDocumentoIngreso, and the first row returned decides which reception is loaded.
    ''' Only these two options are handled.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        'Procedimiento que carga en la instancia el registro seleccionado

        Dim Ds As DataSet
        Dim Dt As DataTable

        'Selecciono
        Select Case OpcionConsulta
            Case LORSANIX.RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaLlave
                Ds = _SeleccionaLlave()
            Case LORSANIX.RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso
                Ds = _Selecciona(OpcionConsulta)
        End Select

        ' _Err was just set by the select, so a failed query skips loading and leaves both
        ' properties as they were.
        If Not _Err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                'Asigno variables
                IDRecepcionTransporte = CType(Dt.Rows(0)("IDRecepcionTransporte"), String)
                IDDocumentoIngreso = CType(Dt.Rows(0)("IDDocumentoIngreso"), String)
            Else
                ' An empty result becomes an error whose message names both keys, so callers can
                ' rely on _Err alone to know nothing was loaded.
                _Err = True
                _ErrorStr = "Falta información en la entidad RecepcionDoctoIngreso para el IDRecepcionTransporte " & IDRecepcionTransporte & " y IDDocumentoIngreso " & IDDocumentoIngreso
            End If
        End If
        ' The DataSet and its first table are both disposed once the key values have been copied
        ' out, so none of the query result outlives this call.
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Dt IsNot Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If

    End Sub
    ''' <summary>
    ''' This turns a combo index into a field name. For example, (DocumentoIngreso, 5) returns
    ''' IDOrigen, the sixth name in the list ComboBusqueda passes. The strings are the same ones the
    ''' search methods test CampoBusca against. An index with no match, or the RecepcionTransporte
    ''' type, returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal iTipoComboBusqueda As TipoComboBusqueda, ByVal Seleccion As Integer) As String
        Dim Cadena As String

        Select Case iTipoComboBusqueda
            Case TipoComboBusqueda.RecepcionDoctoIngreso
                Select Case Seleccion
                    Case TipoBusquedaRDI.IDRecepcionTransporte
                        Cadena = "IDRecepcionTransporte"
                    Case TipoBusquedaRDI.IDDocumentoIngreso
                        Cadena = "IDDocumentoIngreso"
                End Select

            Case TipoComboBusqueda.DocumentoIngreso
                Select Case Seleccion
                    Case TipoBusquedaDI.IDDocumentoIngreso
                        Cadena = "IDDocumentoIngreso"
                    Case TipoBusquedaDI.IDTipoIngreso
                        Cadena = "IDTipoIngreso"
                    Case TipoBusquedaDI.TipoIngreso
                        Cadena = "TipoIngreso"
                    Case TipoBusquedaDI.IDEstadoIngreso
                        Cadena = "IDEstadoIngreso"
                    Case TipoBusquedaDI.EstadoIngreso
                        Cadena = "EstadoIngreso"
                    Case TipoBusquedaDI.IDOrigen
                        Cadena = "IDOrigen"
                    Case TipoBusquedaDI.Origen
                        Cadena = "Origen"
                    Case TipoBusquedaDI.DocumentoReferencia
                        Cadena = "DocumentoReferencia"
                End Select
        End Select

        Return Cadena
    End Function

#End Region

#Region " Reinicia "

    ''' <summary>
    ''' This clears only the two keys and the error state. IDBodega, IDAnden, IDProducto, Comando
    ''' and the transactional flag keep their values.
    ''' </summary>
    Private Sub _Reinicia()
        IDRecepcionTransporte = Nothing
        IDDocumentoIngreso = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub

#End Region

#Region " CuentaPorCondicion "
    ''' <summary>
    ''' COUNT(*) without GROUP BY returns exactly one row, holding 0 when nothing matches. An option
    ''' with no Case leaves the text as Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Dim CadenaSql As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                CadenaSql = "SELECT Count(*) AS nRegistros"
                CadenaSql += " FROM RecepcionDoctoIngreso"
                'Defino la condición para seleccionar un sólo registro
                CadenaSql += " WHERE IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
                CadenaSql += " AND IDDocumentoIngreso = '" & _TextoSql(IDDocumentoIngreso) & "'"
            Case OpcionCuenta.CuentaPorRecepcion
                CadenaSql = "SELECT Count(*) AS nRegistros"
                CadenaSql += " FROM RecepcionDoctoIngreso"
                CadenaSql += " WHERE IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
            Case OpcionCuenta.CuentaPorDoctoIngreso
                CadenaSql = "SELECT Count(*) AS nRegistros"
                CadenaSql += " FROM RecepcionDoctoIngreso"
                CadenaSql += " WHERE IDDocumentoIngreso = '" & _TextoSql(IDDocumentoIngreso) & "'"
        End Select

        Return CadenaSql
    End Function

    ''' <summary>
    ''' This returns the count from the first row, or 0 on a failed query. Only a failed query
    ''' writes _Err and _ErrorStr; on success they keep their earlier values, so call Reinicia first
    ''' if _Err should reflect this call alone.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        'Función que regresa el número de registros que cumplen la condición

        Dim CadenaSql As String             'Cadena a ejecutar
        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto SQL)
        Dim DS As DataSet
        Dim DT As DataTable
        Dim nRegistros As Integer = 0
        Dim cadOuter As String
        'Crea la instancia
        CadenaODBC = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        'Format SQL Statement
        CadenaSql += _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            DS = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso", Comando)
        Else
            DS = CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso")
        End If

        ' This tests the connection object's own error flag instead of _Err, because _Err has not
        ' been refreshed by this call.
        If Not CadenaODBC.err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' IIf evaluates both branches. A NULL count becomes Nothing, which CInt turns into
                ' 0; for example, a reception with three links gives 3.
                nRegistros = CInt(IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0)("nRegistros")))
            End If
        Else
            _Err = CadenaODBC.Err
            _ErrorStr = CadenaODBC.ErrorStr
        End If

        ' The DataSet and its first table are both disposed before returning, on the success and
        ' failure paths alike.
        If DS IsNot Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If DT IsNot Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return nRegistros
    End Function
    ''' <summary>
    ''' This copies every link of the reception into HistRecepcionDoctoIngreso with a single INSERT
    ''' ... SELECT and leaves the source rows in place. Elimina(TipoElimina.PorRecepcion) filters on
    ''' the same single column, so it removes exactly the rows copied here if nothing changes in
    ''' between.
    ''' </summary>
    Private Sub _CopiaAHistorico()
        'Se copia la recepcionDocto a historico
        Dim CadenaSql As String             'Cadena a ejecutar
        Dim CadenaODBC As Object            'Cadena de conexión (ODBC u objeto SQL)
        'Crea la instancia
        CadenaODBC = TipoDB("strConnSQL")

        'Inserta en historico
        CadenaSql = "INSERT INTO HistRecepcionDoctoIngreso(IDRecepcionTransporte, IDDocumentoIngreso)"
        CadenaSql += " SELECT IDRecepcionTransporte, IDDocumentoIngreso"
        CadenaSql += " FROM RecepcionDoctoIngreso"
        ' Running the copy twice inserts the same pairs again unless the history table's
        ' constraints refuse them.
        CadenaSql += " WHERE IDRecepcionTransporte = '" & _TextoSql(IDRecepcionTransporte) & "'"
        'Ejecuta el sql
        If _EsTransaccion Then
            CadenaODBC.EjecutaDB(CadenaSql, Comando)
        Else
            CadenaODBC.EjecutaDB(CadenaSql)
        End If
        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr
    End Sub
#End Region

#Region " CargaComboDB "
    ''' <summary>
    ''' This fills a DropDownList with the reception IDs linked to IDDocumentoIngreso. The query
    ''' always runs without Comando, even after one has been assigned.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        'Función que carga el combo de las recepciones del documento de ingreso
        Dim CadenaSql As String
        Dim CadenaODBC As Object
        Dim Resultado As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        'Initialise values.
        CadenaODBC = TipoDB("strConnSQL")

        'Format SQL Statement
        CadenaSql = "SELECT IDRecepcionTransporte FROM RecepcionDoctoIngreso"
        'Limites los registros a seleccionar
        CadenaSql &= " WHERE IDDocumentoIngreso = '" & _TextoSql(IDDocumentoIngreso) & "'"
        CadenaSql &= " ORDER BY IDRecepcionTransporte"

        'Run Query
        Resultado = CType(CadenaODBC.SeleccionaDB(CadenaSql, "RecepcionDoctoIngreso"), DataSet)

        'Error Handling
        _Err = CadenaODBC.Err
        _ErrorStr = CadenaODBC.ErrorStr
        ' The list is cleared only after a successful query; on error, its previous items stay in
        ' place.
        If Not _Err Then
            DT = Resultado.Tables(0)
            ComboBox.Items.Clear()
            If DT.Rows.Count > 0 Then
                For Each DR In DT.Rows
                    ' The raw field value is added as the item's text.
                    ComboBox.Items.Add(DR("IDRecepcionTransporte"))                 'Ligada
                    ' The next line sets the Value of the last item, the one just added, to the
                    ' same ID as a String, so each item's text and value match.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CType(DR("IDRecepcionTransporte"), String)  'No Ligada
                Next
            End If
        End If

        If Resultado IsNot Nothing Then
            Resultado.Dispose()
            Resultado = Nothing
        End If
        If DT IsNot Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

    End Sub

#End Region

#Region " Funciones Públicas "
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Agrega()
        'Procedimiento que agrega un RecepcionDoctoIngreso a la base de datos
        _Agrega()
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Elimina()
        'Procedimiento que elimina el RecepcionDoctoIngreso especificado por la llave primaria
        _Elimina()
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        'Procedimiento que elimina los RecepcionDoctoIngreso especificados por el Criterio
        _Elimina(TipoEliminacion)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Function Selecciona() As DataSet
        'Función que regresa una colección de RecepcionDoctoIngreso
        Return _Selecciona()
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        'Función que regresa una colección de RecepcionDoctoIngreso según la opción de consulta
        Return _Selecciona(OpcionConsulta)
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Function SeleccionaLlave() As DataSet
        'Función que regresa un objeto 
        'Requerimientos:    Llave Primaria de la clase
        Return _SeleccionaLlave()
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Function SeleccionaBusca() As DataSet
        'Función que regresa los registros que coinciden con la búsqueda
        Return _SeleccionaBusca()
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Function SeleccionaBuscaDocIngreso() As DataSet
        'Función que regresa las recepciones del documento de ingreso
        Return _SeleccionaBuscaDocIngreso()
    End Function
    Public Function SeleccionaBusca(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        'Función que regresa los registros que coinciden con la búsqueda según la opción de consulta
        Return _SeleccionaBusca(OpcionConsulta)
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Overloads Sub ComboBusqueda(ByVal iTipoComboBusqueda As TipoComboBusqueda, _
                                       ByRef ddlBusqueda As Object)
        ' This passes _ComboBusqueda a comma-separated list of field names whose order defines the
        ' indexes that ComboSeleccion decodes. RecepcionTransporte has no branch, so nothing is
        ' passed on.
        Select Case iTipoComboBusqueda
            Case TipoComboBusqueda.RecepcionDoctoIngreso
                _ComboBusqueda("IDRecepcionTransporte, IDDocumentoIngreso", ddlBusqueda)
            Case TipoComboBusqueda.DocumentoIngreso
                _ComboBusqueda("IDDocumentoIngreso, IDTipoIngreso, TipoIngreso, " & _
                               "IDEstadoIngreso, EstadoIngreso, IDOrigen, Origen, " & _
                               "DocumentoReferencia", ddlBusqueda)
        End Select
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Function ComboSeleccion(ByVal iTipoComboBusqueda As TipoComboBusqueda, ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(iTipoComboBusqueda, Seleccion)
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        ' The count is computed as a whole number and returned as a Double. Because 0 can also
        ' mean the query failed, check _Err.
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Sub CopiaAHistorico()
        'Procedimiento que copia a histórico los registros de la recepción
        _CopiaAHistorico()
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------
    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

#End Region

End Class
