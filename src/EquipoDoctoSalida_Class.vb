' Maps rows of the EquipoDoctoSalida table, which links an equipment ID to an outgoing document
' ID, to insert, delete, count and query operations. Every operation builds a SQL string from the
' two key fields and the ordering or search properties inherited from EntidadGenerica_Class, gets
' a database object from TipoDB("strConnSQL"), and runs it either alone or on the shared command
' set through Comando. After each call the database object's Err and ErrorStr are copied into _Err
' and _ErrorStr, so callers check those after every operation. Public members only forward to
' private underscore counterparts. SeleccionaProceso reloads the key fields from the database, and
' Reinicia clears them for reuse.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class EquipoDoctoSalida_Class
    Inherits EntidadGenerica_Class
#Region "Propiedades"
    ''' <summary>
    ''' Command object shared with other entities; once assigned, every statement of this instance
    ''' is sent through it instead of running on its own.
    ''' </summary>
    Private _Comando As Object
    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning a command is the only place the transactional flag is set; nothing shown
            ' clears it, and _Reinicia leaves it untouched.
            _EsTransaccion = True
        End Set
    End Property
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' First half of the composite key; it is put into SQL as a plain number, so it needs no
    ''' quoting.
    ''' </summary>
    Private _IDEquipo As Integer
    ''' <summary>
    ''' Second half of the composite key; a text value that every statement wraps in single quotes
    ''' after passing it through _Comillas.
    ''' </summary>
    Private _IDDocumentoSalida As String

    Public Property IDEquipo() As Integer
        Get
            IDEquipo = _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
        End Set
    End Property
    Public Property IDDocumentoSalida() As String
        Get
            IDDocumentoSalida = _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property
#End Region
#Region "Metodos Generador"
    Private Function _Comillas(ByVal Valor As String) As String
        ' Doubles each apostrophe so the value stays inside its SQL string literal; for example
        ' O'Hara becomes O''Hara.
        Return Replace(Valor, "'", "''")
    End Function
    ''' <summary>
    ''' Quotes each part of a user-supplied ORDER BY list in brackets; for example "EDS.IDEquipo,
    ''' Nombre" becomes "[EDS].[IDEquipo], [Nombre]".
    ''' </summary>
    Private Function _CampoOrden(ByVal Campo As String) As String
        ' Nothing or empty is returned unchanged, so the caller's ORDER BY clause gets no field.
        If String.IsNullOrEmpty(Campo) Then Return Campo
        Dim Campos As String() = Campo.Split(","c)
        For i As Integer = 0 To Campos.Length - 1
            Dim Partes As String() = Campos(i).Trim().Split("."c)
            For j As Integer = 0 To Partes.Length - 1
                Dim Parte As String = Partes(j).Trim()
                ' A part already in brackets, such as [Nombre], is unwrapped first so it is not
                ' bracketed twice.
                If Parte.Length > 1 AndAlso Parte.StartsWith("[") AndAlso Parte.EndsWith("]") Then
                    Parte = Parte.Substring(1, Parte.Length - 2)
                End If
                ' A closing bracket inside a name is doubled, so x]y becomes [x]]y].
                Partes(j) = "[" & Parte.Replace("]", "]]") & "]"
            Next
            Campos(i) = String.Join(".", Partes)
        Next
        Return String.Join(", ", Campos)
    End Function
    ''' <summary>
    ''' Limits the sort direction to ASC or DESC. For example " desc " gives "DESC", any other word
    ''' gives an empty string so the server default applies, and Nothing is passed through, which
    ''' concatenates as empty.
    ''' </summary>
    Private Function _TipoOrden(ByVal Tipo As String) As String
        If Tipo Is Nothing Then Return Tipo
        Select Case Tipo.Trim().ToUpperInvariant()
            Case "ASC"
                Return "ASC"
            Case "DESC"
                Return "DESC"
            Case Else
                Return ""
        End Select
    End Function
    Private Sub _Agrega()
        ' TipoDB is inherited; the object it returns is used late-bound for EjecutaDB,
        ' SeleccionaDB, Err and ErrorStr.
        Dim Comm As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "INSERT INTO EquipoDoctoSalida(IDEquipo, IDDocumentoSalida)"
        strSQL += " VALUES (" & _IDEquipo.ToString & ",'" & _Comillas(_IDDocumentoSalida) & "')"
        ' With a shared command the insert joins that command's work; otherwise it runs on its
        ' own.
        If _EsTransaccion Then
            Comm.EjecutaDB(strSQL, Comando)
        Else
            Comm.EjecutaDB(strSQL)
        End If
        ' Errors are copied back so callers can test Err right after Agrega.
        _Err = Comm.Err
        _ErrorStr = Comm.ErrorStr
    End Sub
    Private Sub _Elimina()
        Dim Comm As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        ' Deletes only the single row matching both key fields.
        strSQL = "DELETE FROM EquipoDoctoSalida"
        strSQL += " WHERE IDEquipo = " & _IDEquipo.ToString
        strSQL += " AND IDDocumentoSalida = '" & _Comillas(_IDDocumentoSalida) & "'"
        If _EsTransaccion Then
            Comm.EjecutaDB(strSQL, Comando)
        Else
            Comm.EjecutaDB(strSQL)
        End If
        _Err = Comm.Err
        _ErrorStr = Comm.ErrorStr
    End Sub
    ''' <summary>
    ''' Builds the bulk delete statement. TipoElimina.PorEquipo (0) removes every row of the current
    ''' _IDEquipo, and any other value returns the DELETE with no WHERE clause.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As EquipoDoctoSalida_Class.TipoElimina)
        Dim strSQL As String = "DELETE FROM EquipoDoctoSalida"

        Select Case TipoEliminacion
            Case 0
                strSQL += " WHERE IDEquipo = " & _IDEquipo.ToString
            Case Else
        End Select
        Return strSQL
    End Function
    Private Sub _Elimina(ByVal TipoEliminacion As EquipoDoctoSalida_Class.TipoElimina)
        Dim Comm As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = _CreaCadenaElimina(TipoEliminacion)
        If _EsTransaccion Then
            Comm.EjecutaDB(strSQL, Comando)
        Else
            Comm.EjecutaDB(strSQL)
        End If
        _Err = Comm.Err
        _ErrorStr = Comm.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns every linked row with its outgoing document and catalog names. Origen is a LEFT
    ''' OUTER JOIN, so a document without an origin still appears with a null NombreOrigen, while
    ''' the INNER JOINs drop rows with no matching warehouse, company, exit type, back-order type or
    ''' destination.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        ' Regresa un DataSet que contiene todos los datos de la tabla
        Dim strSQL As String
        Dim Data As DataSet
        Dim Comm As Object = TipoDB("strConnSQL")
        ' cadOuter is taken from the base class but is not used in the query.
        Dim cadOuter As String = CadenaOuter()
        strSQL = "SELECT EDS.IDEquipo, EDS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        strSQL += " TS.Nombre AS NombreTipoSalida, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDDestino, "
        strSQL += " D.Nombre AS NombreDestino, DS.DocumentoReferencia, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Observacion, DS.Nota1, DS.Nota2"
        strSQL += " FROM EquipoDoctoSalida AS EDS INNER JOIN"
        strSQL += " DocumentoSalida AS DS ON EDS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        strSQL += " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder LEFT OUTER JOIN"
        strSQL += " Origen AS O ON DS.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL += " Destino AS D ON DS.IDDestino = D.IDDestino"
        ' Ordering comes from the inherited CampoOrdena and TipoOrdena, cleaned by _CampoOrden and
        ' _TipoOrden.
        strSQL += " ORDER BY " & _CampoOrden(CampoOrdena) & " " & _TipoOrden(TipoOrdena)
        If _EsTransaccion Then
            Data = Comm.SeleccionaDB(strSQL, "EquipoDoctoSalida", Comando)
        Else
            Data = Comm.SeleccionaDB(strSQL, "EquipoDoctoSalida")
        End If
        _Err = Comm.Err
        _ErrorStr = Comm.ErrorStr
        Return Data
    End Function
    ''' <summary>
    ''' Lists only the two key columns of every row linked to the current _IDDocumentoSalida.
    ''' </summary>
    Private Function _CreaSeleccionaXDoctoSalida() As String
        Return "SELECT IDEquipo, IDDocumentoSalida" & _
                " FROM EquipoDoctoSalida" & _
                " WHERE IDDocumentoSalida = '" & _Comillas(_IDDocumentoSalida) & "'" & _
                " ORDER BY IDDocumentoSalida"
    End Function
    ''' <summary>
    ''' Same joined projection as _Selecciona, filtered to the current _IDEquipo.
    ''' </summary>
    Private Function _CreaSeleccionaXEquipo(ByVal cadOuter As String) As String
        Dim strSQL As String
        strSQL = "SELECT EDS.IDEquipo, EDS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        strSQL += " TS.Nombre AS NombreTipoSalida, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDDestino, "
        strSQL += " D.Nombre AS NombreDestino, DS.DocumentoReferencia, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Observacion, DS.Nota1, DS.Nota2"
        strSQL += " FROM EquipoDoctoSalida AS EDS INNER JOIN"
        strSQL += " DocumentoSalida AS DS ON EDS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        strSQL += " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder LEFT OUTER JOIN"
        strSQL += " Origen AS O ON DS.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL += " Destino AS D ON DS.IDDestino = D.IDDestino"
        strSQL += " WHERE EDS.IDEquipo = " & _IDEquipo.ToString
        ' When either ordering property is unset, results fall back to document ID order instead
        ' of using the caller's ordering.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY EDS.IDDocumentoSalida"
        Else
            strSQL += " ORDER BY " & _CampoOrden(CampoOrdena) & " " & _TipoOrden(TipoOrdena)
        End If
        Return strSQL
    End Function
    ''' <summary>
    ''' Picks the query text by the numeric value of OpcionConsulta: 1 (SeleccionaXDoctoSalida)
    ''' gives the key-only list for one document, and 2 (SeleccionaXEquipo) gives the joined list
    ''' for one equipment.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As EquipoDoctoSalida_Class.OpcionConsulta, ByVal cadOuter As String) As String
        Dim Condicion As String
        Select Case OpcionConsulta
            Case 1
                Condicion = _CreaSeleccionaXDoctoSalida()
            Case 2
                Condicion = _CreaSeleccionaXEquipo(cadOuter)
        End Select
        Return Condicion
    End Function
    ''' <summary>
    ''' Runs whichever query _CreaCondicion built, under the same table name as the other selects.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim Data As DataSet
        Dim Comm As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim Condicion As String = _CreaCondicion(OpcionConsulta, cadOuter)
        If _EsTransaccion Then
            Data = Comm.SeleccionaDB(Condicion, "EquipoDoctoSalida", Comando)
        Else
            Data = Comm.SeleccionaDB(Condicion, "EquipoDoctoSalida")
        End If
        _Err = Comm.Err
        _ErrorStr = Comm.ErrorStr
        Return Data
    End Function
    ''' <summary>
    ''' Fetches the joined row for exactly one key pair, so the DataSet holds at most the rows
    ''' matching both _IDEquipo and _IDDocumentoSalida.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        ' Regresa un DataSet que contiene los datos de una tabla por la llave
        Dim strSQL As String
        Dim Data As DataSet
        Dim Comm As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        strSQL = "SELECT EDS.IDEquipo, EDS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        strSQL += " TS.Nombre AS NombreTipoSalida, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDDestino, "
        strSQL += " D.Nombre AS NombreDestino, DS.DocumentoReferencia, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Observacion, DS.Nota1, DS.Nota2"
        strSQL += " FROM EquipoDoctoSalida AS EDS INNER JOIN"
        strSQL += " DocumentoSalida AS DS ON EDS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        strSQL += " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder LEFT OUTER JOIN"
        strSQL += " Origen AS O ON DS.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL += " Destino AS D ON DS.IDDestino = D.IDDestino"
        strSQL += " WHERE EDS.IDEquipo = " & _IDEquipo.ToString
        strSQL += " AND EDS.IDDocumentoSalida = '" & _Comillas(_IDDocumentoSalida) & "'"
        If _EsTransaccion Then
            Data = Comm.SeleccionaDB(strSQL, "EquipoDoctoSalida", Comando)
        Else
            Data = Comm.SeleccionaDB(strSQL, "EquipoDoctoSalida")
        End If
        _Err = Comm.Err
        _ErrorStr = Comm.ErrorStr
        Return Data
    End Function
    ''' <summary>
    ''' Search driven by the inherited CampoBusca and ValorBusca; "WHERE 1 = 1" lets each filter be
    ''' added with a leading AND.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim strSQL As String
        Dim Data As DataSet
        Dim Comm As Object = TipoDB("strConnSQL")

        strSQL = "SELECT EDS.IDEquipo, EDS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        strSQL += " TS.Nombre AS NombreTipoSalida, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDDestino, "
        strSQL += " D.Nombre AS NombreDestino, DS.DocumentoReferencia, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Observacion, DS.Nota1, DS.Nota2"
        strSQL += " FROM EquipoDoctoSalida AS EDS INNER JOIN"
        strSQL += " DocumentoSalida AS DS ON EDS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        strSQL += " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder LEFT OUTER JOIN"
        strSQL += " Origen AS O ON DS.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL += " Destino AS D ON DS.IDDestino = D.IDDestino"
        strSQL += " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDEquipo"
                ' Val reads the leading number of the text, so "12abc" searches for 12 and an
                ' empty value searches for 0; the invariant culture keeps a decimal point whatever
                ' the server locale.
                strSQL += " AND EDS.IDEquipo = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "IDDocumentoSalida"
                ' Prefix match on the document ID; for example ValorBusca "DS-1" becomes LIKE
                ' 'DS-1%'.
                strSQL += " AND EDS.IDDocumentoSalida LIKE '" & _Comillas(ValorBusca) & "%'"
            ' Any other field name adds no filter, so every joined row is returned.
            Case Else
                ' No puede buscarse por descripción porque es numerico
        End Select
        strSQL += " ORDER BY " & _CampoOrden(CampoOrdena) & " " & _TipoOrden(TipoOrdena)
        If _EsTransaccion Then
            Data = Comm.SeleccionaDB(strSQL, "EquipoDoctoSalida", Comando)
        Else
            Data = Comm.SeleccionaDB(strSQL, "EquipoDoctoSalida")
        End If
        _Err = Comm.Err
        _ErrorStr = Comm.ErrorStr
        Return Data
    End Function
    Private Function _CreaCondicionBusca(ByVal OpcionConsulta As EquipoDoctoSalida_Class.OpcionConsulta, ByVal cadOuter As String) As String
        Dim Condicion As String
        Select Case OpcionConsulta
            Case Else
        End Select
        Return Condicion
    End Function
    Private Function _SeleccionaBusca(ByVal OpcionConsulta As Integer) As DataSet
        Dim Data As DataSet
        Dim Comm As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim Busca As String = _CreaCondicionBusca(OpcionConsulta, cadOuter)
        If _EsTransaccion Then
            Data = Comm.SeleccionaDB(Busca, "EquipoDoctoSalida", Comando)
        Else
            Data = Comm.SeleccionaDB(Busca, "EquipoDoctoSalida")
        End If
        _Err = Comm.Err
        _ErrorStr = Comm.ErrorStr
        Return Data
    End Function
    ''' <summary>
    ''' Reloads the key properties from the database. Option 0 looks up the exact key pair, and
    ''' option 1 runs the by-document query through _Selecciona.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As EquipoDoctoSalida_Class.OpcionConsulta)
        Dim Data As DataSet
        Dim Tabla As DataTable
        Select Case OpcionConsulta
            Case 0
                Data = _SeleccionaLlave()
            Case 1
                Data = _Selecciona(OpcionConsulta)
        End Select
        ' Only the first returned row is used; its values overwrite both key fields.
        If Not _Err Then
            Tabla = Data.Tables(0)
            If Tabla.Rows.Count > 0 Then
                _IDEquipo = Tabla.Rows(0)("IDEquipo")
                _IDDocumentoSalida = Tabla.Rows(0)("IDDocumentoSalida")
            Else
                ' SI ENTRA AQUI ES ERROR GRAVE PORQUE YA EXISTE EN LA TABLA DE EquipoDoctoSalida
                _Err = True
                ' No row for the requested keys is reported through _Err with a message naming
                ' both keys.
                _ErrorStr = "Falta información en la entidad EquipoDoctoSalida para el IDEquipo " & _IDEquipo & " y IDDocumentoSalida " & _IDDocumentoSalida
            End If
        End If
        ' The DataSet and table are disposed here, so callers get only the loaded property values.
        If Not Data Is Nothing Then
            Data.Dispose()
            Data = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Turns a combo index into a column name: 0 gives "IDEquipo", 1 gives "IDDocumentoSalida", and
    ''' any other value returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim campo As String
        Select Case Seleccion
            Case TipoBusqueda.IDEquipo
                campo = "IDEquipo"
            Case TipoBusqueda.IDDocumentoSalida
                campo = "IDDocumentoSalida"
        End Select
        Return campo
    End Function
    ''' <summary>
    ''' Clears the key and error state so the instance can be reused; the shared command and
    ''' transactional flag stay as they were.
    ''' </summary>
    Private Sub _Reinicia()
        ' REINICIA LOS VALORES DE LAS PROPIEDADES
        _IDEquipo = 0
        _IDDocumentoSalida = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub
    ''' <summary>
    ''' Builds a COUNT(*) query aliased nRegistros, filtered by both keys, by equipment only, or by
    ''' document only, depending on OpcionCuenta.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As EquipoDoctoSalida_Class.OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String
        Select Case OpcionCuenta
            Case EquipoDoctoSalida_Class.OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL += " FROM EquipoDoctoSalida"
                strSQL += " WHERE IDEquipo = " & _IDEquipo.ToString
                strSQL += " AND IDDocumentoSalida = '" & _Comillas(_IDDocumentoSalida) & "'"
            Case EquipoDoctoSalida_Class.OpcionCuenta.CuentaPorEquipo
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL += " FROM EquipoDoctoSalida"
                strSQL += " WHERE IDEquipo = " & _IDEquipo.ToString
            Case EquipoDoctoSalida_Class.OpcionCuenta.CuentaPorDoctoSalida
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL += " FROM EquipoDoctoSalida"
                strSQL += " WHERE IDDocumentoSalida = '" & _Comillas(_IDDocumentoSalida) & "'"
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Returns how many rows match the chosen filter. For example, CuentaPorEquipo with _IDEquipo 7
    ''' counts every document linked to equipment 7.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As EquipoDoctoSalida_Class.OpcionCuenta) As Double
        Dim Condicion As String
        Dim Data As DataSet
        Dim ComandoDB As Object
        Dim Tabla As DataTable
        Dim Cantidad As Integer = 0
        ComandoDB = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        ' Condicion starts as Nothing, which concatenates as empty, so it ends up equal to the
        ' built query.
        Condicion += _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        If _EsTransaccion Then
            Data = ComandoDB.SeleccionaDB(Condicion, "EquipoDoctoSalida", Comando)
        Else
            Data = ComandoDB.SeleccionaDB(Condicion, "EquipoDoctoSalida")
        End If
        ' Only a failed query writes _Err and _ErrorStr here; on success they keep whatever value
        ' they held before.
        If Not ComandoDB.err Then
            Tabla = Data.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' A null count becomes Nothing, which converts to 0 in the Integer, so no count
                ' and a zero count both return 0.
                Cantidad = IIf(Tabla.Rows(0).IsNull("nRegistros"), Nothing, Tabla.Rows(0)("nRegistros"))
            End If
        Else
            _Err = ComandoDB.Err
            _ErrorStr = ComandoDB.ErrorStr
        End If
        If Not Data Is Nothing Then
            Data.Dispose()
            Data = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        Return Cantidad
    End Function
#End Region

#Region "Enumeraciones"
    ''' <summary>
    ''' Values 0 and 1 match the order of the names passed to the search combo in ComboBusqueda,
    ''' which _ComboSeleccion relies on.
    ''' </summary>
    Private Enum TipoBusqueda
        IDEquipo
        IDDocumentoSalida
    End Enum
    Enum TipoComboBusqueda
        EquipoDoctoSalida
        DocumentoSalida
    End Enum
    ''' <summary>
    ''' Only PorEquipo (0) has a WHERE clause in _CreaCadenaElimina.
    ''' </summary>
    Enum TipoElimina
        PorEquipo
    End Enum
    ''' <summary>
    ''' The numbers are compared directly in _CreaCondicion and _SeleccionaProceso, so changing them
    ''' changes which query runs.
    ''' </summary>
    Enum OpcionConsulta
        SeleccionaLlave = 0
        SeleccionaXDoctoSalida = 1
        SeleccionaXEquipo = 2
    End Enum
    ''' <summary>
    ''' Each value selects one WHERE clause in _CreaCuentaCondicion.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave = 0
        CuentaPorEquipo = 1
        CuentaPorDoctoSalida = 2
    End Enum
#End Region

#Region "Metodos Publicos Generador"
    Sub Agrega()
        _Agrega()
    End Sub
    Sub Elimina()
        _Elimina()
    End Sub
    Sub Elimina(ByVal TipoEliminacion As EquipoDoctoSalida_Class.TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub
    Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function
    Function Selecciona(ByVal OpcionConsulta As EquipoDoctoSalida_Class.OpcionConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function
    Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function
    Function SeleccionaBusca() As DataSet
        ' Regresa un DataSet que contiene los datos de una tabla por Busqueda
        SeleccionaBusca = _SeleccionaBusca()
    End Function
    Function SeleccionaBusca(ByVal OpcionConsulta As EquipoDoctoSalida_Class.OpcionConsulta) As DataSet
        ' Regresa un DataSet que contiene los datos de una tabla por Busqueda
        SeleccionaBusca = _SeleccionaBusca(OpcionConsulta)
    End Function
    Sub SeleccionaProceso(ByVal OpcionConsulta As EquipoDoctoSalida_Class.OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub
    ''' <summary>
    ''' Fills the given drop-down through the base class with the two searchable field names, in the
    ''' order TipoBusqueda and _ComboSeleccion expect.
    ''' </summary>
    Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Dim TipoBusqueda As String = "IDEquipo, IDDocumentoSalida"
        _ComboBusqueda(TipoBusqueda, ddlBusqueda)
    End Sub
    Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function
    Sub Reinicia()
        _Reinicia()
    End Sub
    ''' <summary>
    ''' Forwards to _CuentaPorCondicion; the count is widened from Integer to Double on return.
    ''' </summary>
    Function CuentaPorCondicion(ByVal OpcionCuenta As EquipoDoctoSalida_Class.OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region

End Class
