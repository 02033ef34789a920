''' <summary>
''' Keeps one row of the RecepcionDetIngreso table, which links a transport reception to an entry
''' document's detail line, and holds its key plus three quantities: ordered, received and customs.
''' Callers fill the properties, then call a public method that forwards to a private twin; that
''' twin builds a SQL string from the current property values and runs it through the object
''' returned by TipoDB("strConnSQL"). After each call the data layer's Err and ErrorStr are copied
''' into the inherited _Err and _ErrorStr, which callers must check. Setting Comando once switches
''' every later statement to run on that command, so several entity calls can share one transaction.
''' History copies, detail-row deletes and DesgloseIngresoFactura deletes all key on
''' IDRecepcionTransporte, so copy methods must run before the matching Elimina.
''' </summary>
Public Class RecepcionDetIngreso_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Command object handed to the data layer with each statement once a transaction is in use; it
    ''' is untyped, so any object EjecutaDB and SeleccionaDB accept can be assigned.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Chooses between the command-bound and standalone overloads in every data method; only the
    ''' Comando setter turns it on, and nothing here turns it back off.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDRecepcionTransporte As String
    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Integer
    Private _CantidadPedida As Double
    Private _CantidadRecibida As Double
    Private _CantidadAduana As Double

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' Assigning any value, Nothing included, marks the entity as transactional, so later
            ' calls pass Comando to the data layer.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDRecepcionTransporte() As String
        Get
            Return _IDRecepcionTransporte
        End Get
        Set(ByVal value As String)
            _IDRecepcionTransporte = value
        End Set
    End Property
    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal value As String)
            _IDDocumentoIngreso = value
        End Set
    End Property
    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal value As Integer)
            _IDDetalleIngreso = value
        End Set
    End Property
    Public Property CantidadPedida() As Double
        Get
            ' Rounding to nDECIMALES on both get and set means SQL text and loaded values always
            ' carry the same precision as stored ones.
            Return Math.Round(_CantidadPedida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadPedida = Math.Round(value, nDECIMALES)
        End Set
    End Property
    Public Property CantidadRecibida() As Double
        Get
            Return Math.Round(_CantidadRecibida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadRecibida = Math.Round(value, nDECIMALES)
        End Set
    End Property
    Public Property CantidadAduana() As Double
        Get
            Return Math.Round(_CantidadAduana, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadAduana = Math.Round(value, nDECIMALES)
        End Set
    End Property

#Region "Metodos Generador"
    ''' <summary>
    ''' General* options overwrite one column with the property value; Pedida, Recibida and Aduana
    ''' add the property value to what is stored; RecibidaAduana adds to both received and customs
    ''' in one statement.
    ''' </summary>
    Public Enum TipoModificacion
        GeneralPedida
        GeneralRecibida
        GeneralAduana
        Pedida
        Recibida
        Aduana
        RecibidaAduana
    End Enum
    ''' <summary>
    ''' PorRecepcion affects every row of a reception; PorDoctoRecepcion narrows that to a single
    ''' entry document within it.
    ''' </summary>
    Public Enum TipoElimina
        PorRecepcion
        PorDoctoRecepcion
    End Enum
    ''' <summary>
    ''' Inserts a row from the six properties; the key fields must be set first, since a duplicate
    ''' key or missing parent shows up only as _Err after the call.
    ''' </summary>
    Private Sub _Agrega()
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String


        sSQL = "INSERT INTO RecepcionDetIngreso(IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso,"
        sSQL &= " CantidadPedida, CantidadRecibida, CantidadAduana)"
        ' Single quotes in text keys are doubled so the value stays inside its SQL string literal,
        ' e.g. AB'1 becomes 'AB''1'.
        sSQL &= " VALUES ('" & Replace(IDRecepcionTransporte, "'", "''") & "','" & Replace(IDDocumentoIngreso, "'", "''") & "',"
        sSQL &= IDDetalleIngreso.ToString & ","
        sSQL &= CantidadPedida.ToString & ","
        sSQL &= CantidadRecibida.ToString & ","
        sSQL &= CantidadAduana.ToString & ")"

        ' The same branch appears in every data method: with a command set, the statement joins
        ' the caller's transaction; otherwise the data layer runs it on its own.
        If _EsTransaccion Then
            dbLocal.EjecutaDB(sSQL, Comando)
        Else
            dbLocal.EjecutaDB(sSQL)
        End If

        ' Error state is overwritten on every call, so a caller chaining calls must check _Err
        ' after each one.
        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes exactly one row, matched on the full three-part key.
    ''' </summary>
    Private Sub _Elimina()
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "DELETE FROM RecepcionDetIngreso"
        sSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        sSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        sSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

        If _EsTransaccion Then
            dbLocal.EjecutaDB(sSQL, Comando)
        Else
            dbLocal.EjecutaDB(sSQL)
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Sub
    ''' <summary>
    ''' Builds only the DELETE text; the WHERE scope depends on the option, and IDDetalleIngreso is
    ''' never used, so every detail line in the scope is removed.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina) As String
        _CreaCadenaElimina = "DELETE FROM RecepcionDetIngreso"

        Select Case TipoEliminacion
            Case TipoElimina.PorRecepcion
                _CreaCadenaElimina &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
            Case TipoElimina.PorDoctoRecepcion
                _CreaCadenaElimina &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
                _CreaCadenaElimina &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End Select
    End Function
    ''' <summary>
    ''' Runs the scoped delete built by _CreaCadenaElimina; it touches only RecepcionDetIngreso,
    ''' while the public Elimina overload also clears DesgloseIngresoFactura first.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion Then
            dbLocal.EjecutaDB(sSQL, Comando)
        Else
            dbLocal.EjecutaDB(sSQL)
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Sub
    ''' <summary>
    ''' Rewrites all three quantities of the keyed row at once, so any quantity left unset is
    ''' written as 0.
    ''' </summary>
    Private Sub _Modifica()
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "UPDATE RecepcionDetIngreso"
        sSQL &= " SET CantidadPedida = " & CantidadPedida.ToString & ","
        sSQL &= " CantidadRecibida = " & CantidadRecibida.ToString & ","
        sSQL &= " CantidadAduana = " & CantidadAduana.ToString
        sSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        sSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        sSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

        If _EsTransaccion Then
            dbLocal.EjecutaDB(sSQL, Comando)
        Else
            dbLocal.EjecutaDB(sSQL)
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns just the SET list for _Modifica(TipoModificacion); the string starts as Nothing and
    ''' the &amp;= appends onto it.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String

        Select Case TipoModificacion
            ' Absolute set: with CantidadPedida = 7, the column becomes 7 whatever it held before.
            Case TipoModificacion.GeneralPedida
                _CreaCadenaModificacion &= " CantidadPedida = " & CantidadPedida.ToString
            Case TipoModificacion.GeneralRecibida
                _CreaCadenaModificacion &= " CantidadRecibida = " & CantidadRecibida.ToString
            Case TipoModificacion.GeneralAduana
                _CreaCadenaModificacion &= " CantidadAduana = " & CantidadAduana.ToString
            ' Incremental set done by the database: stored 10 with CantidadPedida = 3 gives 13, so
            ' the property must hold the delta, not the new total.
            Case TipoModificacion.Pedida
                _CreaCadenaModificacion &= " CantidadPedida = CantidadPedida + " & CantidadPedida.ToString
            Case TipoModificacion.Recibida
                ' Received and customs increments wrap the current column in FtoCampoCantidad
                ' before adding the property value, unlike the Pedida case, which uses the bare
                ' column.
                _CreaCadenaModificacion &= " CantidadRecibida = " & FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString
            Case TipoModificacion.Aduana
                _CreaCadenaModificacion &= " CantidadAduana = " & FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString
            ' Both increments go in one UPDATE, so they apply to the same row together; the comma
            ' separates the two assignments.
            Case TipoModificacion.RecibidaAduana
                _CreaCadenaModificacion &= " CantidadRecibida = " & FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString & ","
                _CreaCadenaModificacion &= " CantidadAduana = " & FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString
        End Select
    End Function
    ''' <summary>
    ''' Combines the chosen SET list with the full key, so each call changes at most one row.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModificacion As TipoModificacion)
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "UPDATE RecepcionDetIngreso SET "
        sSQL &= _CreaCadenaModificacion(TipoModificacion)
        sSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        sSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        sSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

        If _EsTransaccion Then
            dbLocal.EjecutaDB(sSQL, Comando)
        Else
            dbLocal.EjecutaDB(sSQL)
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns every row of the table, ordered by the inherited CampoOrdena and TipoOrdena, which
    ''' must both be set for the ORDER BY to be valid.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "SELECT IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso,"
        sSQL &= " CantidadPedida, CantidadRecibida, CantidadAduana"
        sSQL &= " FROM RecepcionDetIngreso"
        sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            _Selecciona = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso", Comando)
        Else
            _Selecciona = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso")
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Function
    ''' <summary>
    ''' The ordinals 0 to 2 are what ComboSeleccion receives as Seleccion; each name matches a
    ''' CampoBusca value handled in _SeleccionaBusca.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRecepcionTransporte
        IDDocumentoIngreso
        IDDetalleIngreso
    End Enum
    ''' <summary>
    ''' Builds a full SELECT for the chosen option; SeleccionaLlave has no branch here, and its
    ''' query is built by _SeleccionaLlave instead.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaAcuseRecibo
                ' Acknowledgement listing: every detail of the reception with product, origin,
                ' document dates and entry configuration, sorted by document then line.
                _CreaCondicion &= "SELECT RDI.IDRecepcionTransporte, RDI.IDDocumentoIngreso, RDI.IDDetalleIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDProducto, "
                _CreaCondicion &= " P.Nombre AS NombreProducto, DTI.CantidadImportada, RDI.CantidadPedida, RDI.CantidadRecibida, RDI.CantidadAduana, ConfI.AplicaModuloPatios, DI.FechaInicio, "
                ' Weight and volume are scaled by the customs quantity with nulls as 0: product
                ' weight 2.5 and CantidadAduana 4 give Peso 10; a null weight gives 0.
                _CreaCondicion &= " DI.FechaFin, ISNULL(P.Peso, 0) * ISNULL(RDI.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) * ISNULL(RDI.CantidadAduana, 0) AS Volumen, P.Observacion, "
                _CreaCondicion &= " P.Nota1, P.Nota2"
                ' All joins are inner, so a reception line whose detail, product, document, origin
                ' or entry configuration row is missing does not appear in the result.
                _CreaCondicion &= " FROM RecepcionDetIngreso AS RDI INNER JOIN"
                _CreaCondicion &= " DetalleIngreso AS DTI ON RDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND RDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
                _CreaCondicion &= " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
                _CreaCondicion &= " DocumentoIngreso AS DI ON DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                _CreaCondicion &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
                _CreaCondicion &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
                _CreaCondicion &= " WHERE RDI.IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
                _CreaCondicion &= " ORDER BY RDI.IDDocumentoIngreso, RDI.IDDetalleIngreso"
            Case OpcionConsulta.SeleccionaRecepcionDoctoIngreso
                _CreaCondicion &= "SELECT  RDI.IDRecepcionTransporte, RDI.IDDocumentoIngreso, RDI.IDDetalleIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDProducto, "
                _CreaCondicion &= " P.Nombre AS NombreProducto, RDI.CantidadPedida, RDI.CantidadRecibida, RDI.CantidadAduana"
                _CreaCondicion &= " FROM RecepcionDetIngreso AS RDI INNER JOIN"
                _CreaCondicion &= " DetalleIngreso AS DTI ON RDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND RDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
                _CreaCondicion &= " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
                _CreaCondicion &= " DocumentoIngreso AS DI ON DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                _CreaCondicion &= " Origen AS O ON DI.IDOrigen = O.IDOrigen"
                _CreaCondicion &= " WHERE RDI.IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
                _CreaCondicion &= " AND RDI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
                ' For strings, = Nothing is also true for an empty string, so a blank sort field
                ' or direction falls back to ordering by document and line.
                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                    _CreaCondicion &= " ORDER BY RDI.IDDocumentoIngreso, RDI.IDDetalleIngreso"
                Else
                    _CreaCondicion &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If
        End Select
    End Function
    ''' <summary>
    ''' Takes the option as Integer and passes it on, so values of OpcionConsulta cast to Integer
    ''' select the matching branch.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String = _CreaCondicion(OpcionConsulta)

        If _EsTransaccion Then
            _Selecciona = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso", Comando)
        Else
            _Selecciona = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso")
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Function
    Public Enum OpcionConsulta
        SeleccionaLlave
        SeleccionaAcuseRecibo
        SeleccionaRecepcionDoctoIngreso
    End Enum
    ''' <summary>
    ''' Reads the single row matching the full key, joined to detail, product, document and origin
    ''' data; inner joins give no row if any of those is missing.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "SELECT RDI.IDRecepcionTransporte, RDI.IDDocumentoIngreso, RDI.IDDetalleIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDProducto, "
        sSQL &= " P.Nombre AS NombreProducto, RDI.CantidadPedida, RDI.CantidadRecibida, RDI.CantidadAduana"
        sSQL &= " FROM RecepcionDetIngreso AS RDI INNER JOIN"
        sSQL &= " DetalleIngreso AS DTI ON RDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND RDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
        sSQL &= " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " DocumentoIngreso AS DI ON DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        sSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen"
        sSQL &= " WHERE RDI.IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        sSQL &= " AND RDI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        sSQL &= " AND RDI.IDDetalleIngreso = " & IDDetalleIngreso.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso", Comando)
        Else
            _SeleccionaLlave = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso")
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Function
    ''' <summary>
    ''' Filters by the inherited CampoBusca and ValorBusca; a CampoBusca value not listed adds no
    ''' filter and returns every joined row.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "SELECT  RDI.IDRecepcionTransporte, RDI.IDDocumentoIngreso, RDI.IDDetalleIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDProducto, "
        sSQL &= " P.Nombre AS NombreProducto, RDI.CantidadPedida, RDI.CantidadRecibida, RDI.CantidadAduana"
        sSQL &= " FROM RecepcionDetIngreso AS RDI INNER JOIN"
        sSQL &= " DetalleIngreso AS DTI ON RDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND RDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
        sSQL &= " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " DocumentoIngreso AS DI ON DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        sSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen"
        ' The always-true condition lets each optional filter begin with AND.
        sSQL &= " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDRecepcionTransporte"
                ' Prefix match: ValorBusca RT matches RT001 and RT12.
                sSQL &= " AND RDI.IDRecepcionTransporte LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDocumentoIngreso"
                sSQL &= " AND RDI.IDDocumentoIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDetalleIngreso"
                ' Val turns the text into a number before it goes into the SQL: 12abc gives 12,
                ' and text with no leading digits gives 0.
                sSQL &= " AND RDI.IDDetalleIngreso = " & Val(ValorBusca).ToString
        End Select

        sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            _SeleccionaBusca = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso", Comando)
        Else
            _SeleccionaBusca = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso")
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Function
    ''' <summary>
    ''' Loads the row for the current key into the properties through their setters, so quantities
    ''' are rounded again; an empty result sets _Err with a message naming the reception and
    ''' document.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsTemp As DataSet = _SeleccionaLlave()
        Dim dtbTemp As DataTable

        If _Err = False Then

            dtbTemp = dtsTemp.Tables(0)
            If dtbTemp.Rows.Count > 0 Then
                ' The key fields are written back from the row, so they hold the stored values
                ' after a successful load.
                IDRecepcionTransporte = dtbTemp.Rows(0)("IDRecepcionTransporte")
                IDDocumentoIngreso = dtbTemp.Rows(0)("IDDocumentoIngreso")
                IDDetalleIngreso = dtbTemp.Rows(0)("IDDetalleIngreso")
                CantidadPedida = dtbTemp.Rows(0)("CantidadPedida")
                ' A null received or customs quantity becomes Nothing, which the Double setter
                ' stores as 0; CantidadPedida has no such check.
                CantidadRecibida = IIf(dtbTemp.Rows(0).IsNull("CantidadRecibida"), Nothing, dtbTemp.Rows(0)("CantidadRecibida"))
                CantidadAduana = IIf(dtbTemp.Rows(0).IsNull("CantidadAduana"), Nothing, dtbTemp.Rows(0)("CantidadAduana"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RecepcionDetIngreso para el IDRecepcionTransporte " & IDRecepcionTransporte & " y IDDocumentoIngreso " & IDDocumentoIngreso
            End If
        End If

        ' Both objects are disposed whether the lookup succeeded or failed; dtbTemp stays Nothing
        ' when _Err was already set.
        If Not (dtsTemp Is Nothing) Then
            dtsTemp.Dispose()
            dtsTemp = Nothing
        End If
        If Not (dtbTemp Is Nothing) Then
            dtbTemp.Dispose()
            dtbTemp = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Maps a TipoBusqueda ordinal to its column name; any other value returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDRecepcionTransporte
                _ComboSeleccion = "IDRecepcionTransporte"
            Case TipoBusqueda.IDDocumentoIngreso
                _ComboSeleccion = "IDDocumentoIngreso"
            Case TipoBusqueda.IDDetalleIngreso
                _ComboSeleccion = "IDDetalleIngreso"
        End Select
    End Function
    ''' <summary>
    ''' Clears key, quantities and error state for reuse; Comando and _EsTransaccion are not
    ''' touched, so a reset entity stays bound to the transaction.
    ''' </summary>
    Private Sub _Reinicia()
        IDRecepcionTransporte = Nothing
        IDDocumentoIngreso = Nothing
        ' Nothing assigned to numeric properties stores 0, so IDDetalleIngreso and the quantities
        ' end as 0.
        IDDetalleIngreso = Nothing
        CantidadPedida = Nothing
        CantidadRecibida = Nothing
        CantidadAduana = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub
    ''' <summary>
    ''' CuentaPorLlave tests whether the exact keyed row exists; CuentaPorRecepcion counts all
    ''' detail lines of a reception.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorRecepcion
    End Enum
    ''' <summary>
    ''' Returns a COUNT(*) query aliased nRegistros, which _CuentaPorCondicion reads by that name.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM RecepcionDetIngreso"
                _CreaCuentaCondicion &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
                _CreaCuentaCondicion &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
                _CreaCuentaCondicion &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case OpcionCuenta.CuentaPorRecepcion
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM RecepcionDetIngreso"
                _CreaCuentaCondicion &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        End Select
    End Function
    ''' <summary>
    ''' Returns the count as Double; it is 0 when the query fails, returns no row, or yields a null.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cadOuter As String
        Dim dbLocal As Object
        Dim nNumRegistros As Integer = 0
        Dim sSQL As String
        Dim dtsTemp As DataSet
        Dim dtbTemp As DataTable

        dbLocal = TipoDB("strConnSQL")

        ' The CadenaOuter result is handed to the condition builder with the option.
        cadOuter = CadenaOuter()
        sSQL &= _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        If _EsTransaccion Then
            dtsTemp = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso", Comando)
        Else
            dtsTemp = dbLocal.SeleccionaDB(sSQL, "RecepcionDetIngreso")
        End If

        ' On success the count is read from the first row; on failure the data layer's error is
        ' copied, and the count stays 0.
        If Not dbLocal.err Then

            dtbTemp = dtsTemp.Tables(0)
            If dtbTemp.Rows.Count > 0 Then
                nNumRegistros = IIf(dtbTemp.Rows(0).IsNull("nRegistros"), Nothing, dtbTemp.Rows(0)("nRegistros"))
            End If
        Else
            _Err = dbLocal.Err
            _ErrorStr = dbLocal.ErrorStr
        End If

        If Not (dtsTemp Is Nothing) Then
            dtsTemp.Dispose()
            dtsTemp = Nothing
        End If
        If Not (dtbTemp Is Nothing) Then
            dtbTemp.Dispose()
            dtbTemp = Nothing
        End If

        Return nNumRegistros
    End Function
    ''' <summary>
    ''' Copies every detail row of the reception into HistRecepcionDetIngreso with one
    ''' INSERT…SELECT; the source rows stay, so a later Elimina(PorRecepcion) is needed to move
    ''' them.
    ''' </summary>
    Private Sub _CopiaAHistorico()
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "INSERT INTO HistRecepcionDetIngreso(IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso,"
        sSQL &= " CantidadPedida, CantidadRecibida, CantidadAduana)"
        sSQL &= " SELECT IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso,"
        sSQL &= " CantidadPedida, CantidadRecibida, CantidadAduana"
        sSQL &= " FROM RecepcionDetIngreso"
        sSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"

        If _EsTransaccion Then
            dbLocal.EjecutaDB(sSQL, Comando)
        Else
            dbLocal.EjecutaDB(sSQL)
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Sub
    ''' <summary>
    ''' Copies the reception's DesgloseIngresoFactura rows into HistDesgloseIngresoFactura; it must
    ''' run before Elimina(TipoEliminacion), which deletes those rows.
    ''' </summary>
    Private Sub _CopiaAHistoricoDesglose()
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "Insert Into HistDesgloseIngresoFactura (IDDocumentoIngreso,IDDetalleIngreso,IDCompania,FacturaOriginal,"
        sSQL &= " IDRecepcionTransporte,DocumentoAlternativo,CantidadRecibida,CantidadAduana,Importe,IVA,IEPS,Nota1)"
        sSQL &= " Select IDDocumentoIngreso,IDDetalleIngreso,IDCompania,FacturaOriginal,IDRecepcionTransporte,"
        sSQL &= " DocumentoAlternativo,CantidadRecibida,CantidadAduana,Importe,IVA,IEPS,Nota1 From DesgloseIngresoFactura "
        sSQL &= " Where IDRecepcionTransporte ='" & Replace(IDRecepcionTransporte, "'", "''") & "'"

        If _EsTransaccion Then
            dbLocal.EjecutaDB(sSQL, Comando)
        Else
            dbLocal.EjecutaDB(sSQL)
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes DesgloseIngresoFactura rows of the reception, narrowed to one entry document only
    ''' for PorDoctoRecepcion.
    ''' </summary>
    Private Sub _EliminaDesglose(ByVal TipoEliminacion As TipoElimina)
        Dim dbLocal = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "DELETE FROM DesgloseIngresoFactura"
        sSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        If TipoEliminacion = TipoElimina.PorDoctoRecepcion Then
            sSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End If

        If _EsTransaccion Then
            dbLocal.EjecutaDB(sSQL, Comando)
        Else
            dbLocal.EjecutaDB(sSQL)
        End If

        _Err = dbLocal.Err
        _ErrorStr = dbLocal.ErrorStr
    End Sub
#End Region

#Region "Metodos Uso Web"
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    ''' <summary>
    ''' Removes breakdown rows first and then detail rows with the same scope; without a command set
    ''' they run as two separate statements.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        _EliminaDesglose(TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    ''' <summary>
    ''' The property values must match the chosen option: increments need deltas, general options
    ''' need final values.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub
    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Passes the three key columns in the same order as TipoBusqueda, so the selected index maps
    ''' back through ComboSeleccion.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    ''' <summary>
    ''' Counting before Agrega shows whether the key already exists: CuentaPorLlave returns 1 for an
    ''' existing row and 0 otherwise.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
    ''' <summary>
    ''' Moving a reception to history means calling CopiaAHistorico and CopiaAHistoricoDesglose,
    ''' then Elimina(TipoElimina.PorRecepcion), ideally with one shared Comando.
    ''' </summary>
    Public Sub CopiaAHistorico()
        _CopiaAHistorico()
    End Sub
    Public Sub CopiaAHistoricoDesglose()
        _CopiaAHistoricoDesglose()
    End Sub
#End Region

End Class
