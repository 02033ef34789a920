' Reads and writes CitaDoctoIngreso rows, which pair an IDCitaTransporte with an
' IDDocumentoIngreso, and returns joined views of those pairs as DataSets. Callers first set the
' key properties, plus IDBodega or IDAnden for some queries. They may assign Comando so that
' statements run through a command the caller already holds, and then call a public method. Each
' public method forwards to a private twin that builds SQL text and sends it through the object
' from TipoDB("strConnSQL"). Afterwards that object's Err and ErrorStr are copied into _Err and
' _ErrorStr. String values are quoted through _EscapaSQL, and caller-chosen ordering is validated
' by _ClausulaOrden before it is appended. ComboBusqueda and ComboSeleccion supply the field names
' that the search queries recognise in CampoBusca.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Text.RegularExpressions

Public Class CitaDoctoIngreso_Class
    Inherits EntidadGenerica_Class
#Region " Variables Locales "
    ''' <summary>
    ''' Command object passed through as an extra argument to EjecutaDB and SeleccionaDB when
    ''' _EsTransaccion is set; this class never reads its members.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and becomes True only in the Comando setter; nothing here sets it back, so
    ''' after a command is assigned every later call on the instance goes through it, even after
    ''' Reinicia.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDCitaTransporte As String
    Private _IDDocumentoIngreso As String
    ''' <summary>
    ''' IDBodega and IDAnden are read only by the SeleccionaXAnden option and by the cita PDF query.
    ''' They are written into the SQL as bare numbers, so their default of 0 acts as a real filter
    ''' value, not as "no filter".
    ''' </summary>
    Private _IDBodega As Long
    Private _IDAnden As Integer
#End Region
#Region " Propiedades "

    ''' <summary>
    ''' Assigning any value, Nothing included, switches the instance to transactional mode; assign
    ''' it before the Agrega, Elimina or query call that must use the caller's command.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    ''' <summary>
    ''' Key half used by inserts, deletes, counts and most queries; SeleccionaProceso overwrites it
    ''' from the first returned row and Reinicia sets it back to Nothing.
    ''' </summary>
    Public Property IDCitaTransporte() As String
        Get
            Return _IDCitaTransporte
        End Get
        Set(ByVal value As String)
            _IDCitaTransporte = value
        End Set
    End Property

    ''' <summary>
    ''' Other key half; SeleccionaXDoctoIngreso and the document PDF query filter on it alone, and
    ''' SeleccionaProceso overwrites it from the row it reads.
    ''' </summary>
    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal value As String)
            _IDDocumentoIngreso = value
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
    Public Property IDAnden() As Integer
        Get
            Return _IDAnden
        End Get
        Set(ByVal value As Integer)
            _IDAnden = value
        End Set
    End Property
#End Region
#Region "Enumeraciones"
    ''' <summary>
    ''' Selecciona(OpcionConsulta) builds SQL for SeleccionaXDoctoIngreso, SeleccionaXCita,
    ''' SeleccionaXAnden and SeleccionaXCitaPendientes. SeleccionaProceso handles SeleccionaLlave
    ''' and SeleccionaXDoctoIngreso. SeleccionaBusca(OpcionConsulta) builds SQL only for
    ''' SeleccionaXCitaPendientes.
    ''' </summary>
    Enum OpcionConsulta
        SeleccionaLlave
        SeleccionaXDoctoIngreso
        SeleccionaXCita
        SeleccionaXAnden
        SeleccionaXCitaPendientes
    End Enum
    ''' <summary>
    ''' CuentaPorLlave counts rows matching both keys; CuentaPorCita counts every document linked to
    ''' IDCitaTransporte.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorCita
    End Enum

    ''' <summary>
    ''' Every member needs a matching Case in _CreaCadenaElimina; a member without one leaves the
    ''' DELETE without any WHERE clause.
    ''' </summary>
    Enum TipoElimina
        PorCita
    End Enum

#Region " Metodos Generador "
    ''' <summary>
    ''' Example: A'B becomes A''B, so the value stays a single SQL literal, and Nothing becomes an
    ''' empty string. Only quotes are doubled, so % and _ typed into a search value keep their LIKE
    ''' wildcard meaning.
    ''' </summary>
    Private Function _EscapaSQL(ByVal valor As String) As String
        ' Duplica las comillas simples para usar el valor dentro de una cadena SQL
        Return If(valor, "").Replace("'", "''")
    End Function
    ''' <summary>
    ''' Each comma-separated item in CampoOrdena must be a word identifier, optionally in brackets
    ''' and optionally prefixed by one alias such as CDI.IDBodega, and may end in ASC or DESC.
    ''' TipoOrdena must be blank, ASC or DESC. Example: CampoOrdena "CDI.IDBodega DESC, B.Nombre"
    ''' with TipoOrdena "asc" gives " ORDER BY CDI.IDBodega DESC, B.Nombre asc", where the trailing
    ''' direction applies only to the last column. A blank CampoOrdena, or one containing characters
    ''' such as parentheses or semicolons, falls back to ordenDefecto.
    ''' </summary>
    Private Function _ClausulaOrden(ByVal ordenDefecto As String) As String
        ' Arma la clausula ORDER BY con CampoOrdena y TipoOrdena si son nombres de columna y direccion validos
        Dim campo As String = If(Convert.ToString(CampoOrdena), "")
        Dim tipo As String = If(Convert.ToString(TipoOrdena), "")
        Dim ident As String = "\[?\w+\]?"
        Dim elemento As String = ident & "(\." & ident & ")?(\s+(ASC|DESC))?"
        Dim patronCampo As String = "^\s*" & elemento & "(\s*,\s*" & elemento & ")*\s*$"
        ' Both checks must pass before either value is used; an invalid TipoOrdena discards even a
        ' valid CampoOrdena. \w accepts letters, digits and underscore.
        If Regex.IsMatch(campo, patronCampo, RegexOptions.IgnoreCase) AndAlso _
            Regex.IsMatch(tipo, "^\s*(ASC|DESC)?\s*$", RegexOptions.IgnoreCase) Then
            Return " ORDER BY " & campo & " " & tipo
        End If
        Return " ORDER BY " & ordenDefecto
    End Function
    ''' <summary>
    ''' Writes only the two key columns. Any failure reported by EjecutaDB reaches the caller only
    ''' through _Err and _ErrorStr, and both are overwritten on every call, successes included.
    ''' </summary>
    Private Sub _Agrega()
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object

        dbConn = TipoDB("strConnSQL")
        lsSQL = "INSERT INTO CitaDoctoIngreso(IDCitaTransporte, IDDocumentoIngreso)"
        lsSQL = lsSQL & " VALUES ('" & _EscapaSQL(IDCitaTransporte) & "','" & _EscapaSQL(IDDocumentoIngreso) & "')"
        ' The same branch appears in every data method here: with Comando assigned, the statement
        ' goes through the caller's command; otherwise the SQL text is passed on its own.
        If _EsTransaccion Then
            dbConn.EjecutaDB(lsSQL, Comando)
        Else
            dbConn.EjecutaDB(lsSQL)
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Sub
    ''' <summary>
    ''' Removes the single pair identified by both keys. A DELETE that matches no row is not an SQL
    ''' error, so a caller that needs to know whether a row existed should check
    ''' CuentaPorCondicion(CuentaPorLlave) first.
    ''' </summary>
    Private Sub _Elimina()
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object

        dbConn = TipoDB("strConnSQL")
        lsSQL = "DELETE FROM CitaDoctoIngreso"
        lsSQL = lsSQL & " WHERE IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"
        lsSQL = lsSQL & " AND IDDocumentoIngreso = '" & _EscapaSQL(IDDocumentoIngreso) & "'"
        If _EsTransaccion Then
            dbConn.EjecutaDB(lsSQL, Comando)
        Else
            dbConn.EjecutaDB(lsSQL)
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Sub
    ''' <summary>
    ''' Example: with IDCitaTransporte C1, PorCita yields DELETE FROM CitaDoctoIngreso WHERE
    ''' IDCitaTransporte = 'C1', which removes every document link of that cita; IDDocumentoIngreso
    ''' is not consulted.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
        Dim strSQL As String
        strSQL = "DELETE FROM CitaDoctoIngreso"
        Select Case TipoEliminacion
            Case TipoElimina.PorCita
                strSQL = strSQL & " WHERE IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"
        End Select
        Return strSQL

    End Function
    ''' <summary>
    ''' Same flow as the key delete, but the statement and therefore its scope come from
    ''' _CreaCadenaElimina according to TipoEliminacion.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object

        dbConn = TipoDB("strConnSQL")
        lsSQL = _CreaCadenaElimina(TipoEliminacion)
        If _EsTransaccion Then
            dbConn.EjecutaDB(lsSQL, Comando)
        Else
            dbConn.EjecutaDB(lsSQL)
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Sub
    ''' <summary>
    ''' Unfiltered listing: every pair joined to its document and lookup names. The INNER JOINs drop
    ''' a pair whose document lacks a matching Bodega, Compania, TipoIngreso, EstadoIngreso,
    ''' Procedencia, Origen or CondicionIngreso row. The LEFT JOIN keeps pairs with no Destino and
    ''' returns NombreDestino as NULL for them.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object

        dbConn = TipoDB("strConnSQL")
        lsSQL = "SELECT CDI.IDCitaTransporte, CDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        lsSQL = lsSQL & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        lsSQL = lsSQL & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        lsSQL = lsSQL & " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"
        lsSQL = lsSQL & " FROM CitaDoctoIngreso AS CDI INNER JOIN"
        lsSQL = lsSQL & " DocumentoIngreso AS DI ON CDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        lsSQL = lsSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        lsSQL = lsSQL & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        lsSQL = lsSQL & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        lsSQL = lsSQL & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        lsSQL = lsSQL & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        lsSQL = lsSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        lsSQL = lsSQL & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        lsSQL = lsSQL & " Destino AS D ON DI.IDDestino = D.IDDestino"
        ' Uses CampoOrdena and TipoOrdena when they pass validation; otherwise orders by
        ' CDI.IDDocumentoIngreso.
        lsSQL = lsSQL & _ClausulaOrden("CDI.IDDocumentoIngreso")
        If _EsTransaccion Then
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso", Comando)
        Else
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso")
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
        Return dtsLocal
    End Function
    ''' <summary>
    ''' Positions 0 and 1 are the Seleccion numbers _ComboSeleccion decodes for
    ''' TipoComboBusqueda.CitaDoctoIngreso, in the same order as the field list ComboBusqueda passes
    ''' for that type.
    ''' </summary>
    Private Enum TipoBusquedaRDI
        IDCitaTransporte
        IDDocumentoIngreso
    End Enum
    ''' <summary>
    ''' Positions 0 to 7 match, name for name and in order, the list ComboBusqueda passes for
    ''' TipoComboBusqueda.DocumentoIngreso. Reordering one without the other changes which field a
    ''' Seleccion index stands for.
    ''' </summary>
    Private Enum TipoBusquedaDI
        IDDocumentoIngreso
        IDTipoIngreso
        TipoIngreso
        IDEstadoIngreso
        EstadoIngreso
        IDOrigen
        Origen
        DocumentoReferencia
    End Enum
    ''' <summary>
    ''' Returns the complete SELECT text for the chosen option; each branch carries its own columns,
    ''' filter and order.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim lscondicion As String
        
        Select Case OpcionConsulta
            Case CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso
                ' Raw pair rows for one IDDocumentoIngreso with no joins, so a document linked to
                ' several citas yields one row per cita.
                lscondicion = "SELECT IDCitaTransporte, IDDocumentoIngreso"
                lscondicion = lscondicion & " FROM CitaDoctoIngreso"
                lscondicion = lscondicion & " WHERE IDDocumentoIngreso = '" & _EscapaSQL(IDDocumentoIngreso) & "'"
                lscondicion = lscondicion & " ORDER BY IDDocumentoIngreso"

            Case CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXCita
                ' Same columns as the unfiltered listing plus AplicaModuloPatios and IDEstadoCita.
                ' The INNER JOIN to ConfiguracionIngreso on bodega, compania and tipo ingreso
                ' leaves out any document that has no configuration row for that combination.
                lscondicion = "SELECT CDI.IDCitaTransporte, CDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
                lscondicion = lscondicion & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
                lscondicion = lscondicion & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
                lscondicion = lscondicion & " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, CT.IDEstadoCita"
                lscondicion = lscondicion & " FROM CitaDoctoIngreso AS CDI INNER JOIN"
                lscondicion = lscondicion & " DocumentoIngreso AS DI ON CDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                lscondicion = lscondicion & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
                lscondicion = lscondicion & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
                lscondicion = lscondicion & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                lscondicion = lscondicion & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
                lscondicion = lscondicion & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
                lscondicion = lscondicion & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
                lscondicion = lscondicion & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
                lscondicion = lscondicion & " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
                lscondicion = lscondicion & " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
                lscondicion = lscondicion & " CitaTransporte AS CT ON CDI.IDCitaTransporte = CT.IDCitaTransporte"

                lscondicion = lscondicion & " WHERE CDI.IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"
                ' Falls back to the fixed order when either ordering value equals Nothing, and
                ' only otherwise validates through _ClausulaOrden. A TipoOrdena of Nothing
                ' therefore makes this branch ignore CampoOrdena, which _Selecciona() would still
                ' use.
                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                    lscondicion = lscondicion & " ORDER BY CDI.IDDocumentoIngreso"
                Else
                    lscondicion = lscondicion & _ClausulaOrden("CDI.IDDocumentoIngreso")
                End If
            Case CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXAnden
                ' Returns a narrower shape with renamed columns (Documento, TipoIngreso,
                ' Descripcion, Origen, NombreOrigen), so consumers of this option read different
                ' names from the other options. Here C aliases CitaTransporte, not Compania.
                lscondicion = "SELECT  CDI.IDCitaTransporte, CDI.IDDocumentoIngreso AS Documento, DI.IDTipoIngreso AS TipoIngreso, TI.Nombre AS Descripcion, DI.IDOrigen AS Origen, "
                lscondicion = lscondicion & " O.Nombre AS NombreOrigen"
                lscondicion = lscondicion & " FROM CitaDoctoIngreso AS CDI INNER JOIN"
                lscondicion = lscondicion & " DocumentoIngreso AS DI ON CDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                lscondicion = lscondicion & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                lscondicion = lscondicion & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
                lscondicion = lscondicion & " CitaTransporte AS C ON CDI.IDCitaTransporte = C.IDCitaTransporte"
                ' Keeps documents whose IDEstadoIngreso is 1 or 2 and whose cita has the given
                ' IDBodega and IDAnden. Example: IDBodega 7 and IDAnden 3 append AND C.IDBodega =
                ' 7 AND C.IDAnden = 3.
                lscondicion = lscondicion & " WHERE DI.IDEstadoIngreso IN (1,2)"
                lscondicion = lscondicion & " AND C.IDBodega = " & IDBodega.ToString & " "
                lscondicion = lscondicion & " AND C.IDAnden = " & IDAnden.ToString & " "
                lscondicion = lscondicion & " ORDER BY CDI.IDDocumentoIngreso"
            Case CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXCitaPendientes
                ' Identical to SeleccionaXCita except for the added IDEstadoIngreso IN (1,2)
                ' condition ahead of the cita filter.
                lscondicion = "SELECT  CDI.IDCitaTransporte, CDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
                lscondicion = lscondicion & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
                lscondicion = lscondicion & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
                lscondicion = lscondicion & " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, CT.IDEstadoCita"
                lscondicion = lscondicion & " FROM CitaDoctoIngreso AS CDI INNER JOIN"
                lscondicion = lscondicion & " DocumentoIngreso AS DI ON CDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                lscondicion = lscondicion & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
                lscondicion = lscondicion & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
                lscondicion = lscondicion & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                lscondicion = lscondicion & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
                lscondicion = lscondicion & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
                lscondicion = lscondicion & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
                lscondicion = lscondicion & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
                lscondicion = lscondicion & " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
                lscondicion = lscondicion & " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
                lscondicion = lscondicion & " CitaTransporte AS CT ON CDI.IDCitaTransporte = CT.IDCitaTransporte"
                lscondicion = lscondicion & " WHERE DI.IDEstadoIngreso IN (1,2)"
                lscondicion = lscondicion & " AND CDI.IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"
                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                    lscondicion = lscondicion & " ORDER BY CDI.IDDocumentoIngreso"
                Else
                    lscondicion = lscondicion & _ClausulaOrden("CDI.IDDocumentoIngreso")
                End If
        End Select
        Return lscondicion
    End Function
    ''' <summary>
    ''' Takes the option as an Integer. The public overload passes an OpcionConsulta, which converts
    ''' to its underlying value, and _CreaCondicion turns it back into the enum.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object
        Dim cadOuter As String

        dbConn = TipoDB("strConnSQL")
        ' 1. Crear condicion
        cadOuter = CadenaOuter()
        lsSQL = _CreaCondicion(OpcionConsulta, cadOuter)
        ' 2. Obtiene datos
        If _EsTransaccion Then
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso", Comando)
        Else
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso")
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
        Return dtsLocal
    End Function
    ''' <summary>
    ''' Same joined columns as the unfiltered listing, limited to rows matching both keys and
    ''' without an ORDER BY; SeleccionaProceso reads only its first row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object

        dbConn = TipoDB("strConnSQL")
        ' 1. Crear condicion
        lsSQL = "SELECT CDI.IDCitaTransporte, CDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        lsSQL = lsSQL & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        lsSQL = lsSQL & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        lsSQL = lsSQL & " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"

        lsSQL = lsSQL & " FROM CitaDoctoIngreso AS CDI INNER JOIN"
        lsSQL = lsSQL & " DocumentoIngreso AS DI ON CDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        lsSQL = lsSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        lsSQL = lsSQL & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        lsSQL = lsSQL & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        lsSQL = lsSQL & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        lsSQL = lsSQL & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        lsSQL = lsSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        lsSQL = lsSQL & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        lsSQL = lsSQL & " Destino AS D ON DI.IDDestino = D.IDDestino"

        lsSQL = lsSQL & " WHERE CDI.IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"
        lsSQL = lsSQL & " AND CDI.IDDocumentoIngreso = '" & _EscapaSQL(IDDocumentoIngreso) & "'"
        ' 2. Obtiene datos
        If _EsTransaccion Then
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso", Comando)
        Else
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso")
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
        Return dtsLocal
    End Function
    ''' <summary>
    ''' Prefix search over the joined listing, driven by CampoBusca and ValorBusca; ordering follows
    ''' the same validation as the unfiltered listing.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object
        Dim cadOuter As String

        dbConn = TipoDB("strConnSQL")
        ' 1. Crear condicion
        lsSQL = "SELECT   CDI.IDCitaTransporte, CDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        lsSQL = lsSQL & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        lsSQL = lsSQL & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        lsSQL = lsSQL & " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"
        lsSQL = lsSQL & " FROM CitaDoctoIngreso AS CDI INNER JOIN"
        lsSQL = lsSQL & " DocumentoIngreso AS DI ON CDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        lsSQL = lsSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        lsSQL = lsSQL & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        lsSQL = lsSQL & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        lsSQL = lsSQL & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        lsSQL = lsSQL & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        lsSQL = lsSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        lsSQL = lsSQL & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        lsSQL = lsSQL & " Destino AS D ON DI.IDDestino = D.IDDestino"
        ' WHERE 1 = 1 lets the optional filter below always start with AND. When CampoBusca is
        ' neither recognised name, no filter is added and every pair is returned.
        lsSQL = lsSQL & " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDCitaTransporte"
                ' Example: ValorBusca CT-1 becomes LIKE 'CT-1%', which matches CT-1, CT-10, CT-1A
                ' and so on.
                lsSQL = lsSQL & " AND CDI.IDCitaTransporte LIKE '" & _EscapaSQL(ValorBusca) & "%'"
            Case "IDDocumentoIngreso"
                lsSQL = lsSQL & " AND CDI.IDDocumentoIngreso LIKE '" & _EscapaSQL(ValorBusca) & "%'"
        End Select

        lsSQL = lsSQL & _ClausulaOrden("CDI.IDDocumentoIngreso")
        ' 2. Obtiene datos
        If _EsTransaccion Then
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso", Comando)
        Else
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso")
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
        Return dtsLocal
    End Function

    ''' <summary>
    ''' Produces one row per IDDocumentoIngreso linked to the cita, carrying company, bodega, origin
    ''' and cita header fields for a report. DI here aliases DetalleIngreso, not DocumentoIngreso.
    ''' Variedad therefore counts the detail lines of each document, while CantidadPza sums their
    ''' CantidadPedida through a correlated subquery.
    ''' </summary>
    Private Function _SeleccionaCitaReportePDF() As DataSet
        ' Purpose   : consulta para el documento reporte pdf
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object
        Dim cadOuter As String

        dbConn = TipoDB("strConnSQL")
        ' 1. Crear condicion
        cadOuter = CadenaOuter()
        lsSQL = "SELECT C.IDCompania,UPPER(C.RazonSocial) RazonSocialC,UPPER(C.CalleNumero) CalleNumeroC,C.CodigoPostal CodigoPostalC"
        lsSQL = lsSQL & " 		,C.Telefono1 Telefono1C,C.Fax FaxC,C.CorreoElectronico CorreoElectronicoC,ISNULL(UPPER(C.Observacion),'') ObservacionC"
        lsSQL = lsSQL & "		,B.IDBodega,UPPER(B.RazonSocial) RazonSocialB,UPPER(B.CalleNumero) CalleNumeroB,B.CodigoPostal CodigoPostalB"
        lsSQL = lsSQL & "		,B.Telefono1 Telefono1B,B.Fax FaxB,B.CorreoElectronico CorreoElectronicoB"
        lsSQL = lsSQL & "		,CT.IDCitaTransporte,CT.FechaHoraInicio"
        lsSQL = lsSQL & "		,O.IDOrigen,UPPER(O.Nombre) NombreOrigen,O.CorreoElectronico CorreoElectronicoO "
        'Agrega IDDocumentoIngreso
        lsSQL = lsSQL & "		,UPPER(CDI.IDDocumentoIngreso)IDDocumentoIngreso"
        ' Example: a document with three detail lines of 10, 5 and 5 pieces gives Variedad 3 and
        ' CantidadPza 20. Because the detail join is LEFT, a document with no lines still appears,
        ' with Variedad 0 and CantidadPza NULL.
        lsSQL = lsSQL & "		,Count(DI.IDDocumentoIngreso)Variedad"
        lsSQL = lsSQL & "		,(Select Sum(CantidadPedida)From DetalleIngreso z(NOLOCK)"
        lsSQL = lsSQL & "			Where z.IDDocumentoIngreso=CDI.IDDocumentoIngreso)CantidadPza"
        ' NOLOCK table hints make these reads take no shared locks, so they can see uncommitted
        ' changes from other transactions.
        lsSQL = lsSQL & "	FROM CitaTransporte CT(NOLOCK)"
        lsSQL = lsSQL & "		INNER JOIN Bodega B(NOLOCK)On CT.IDBodega=B.IDBodega"
        lsSQL = lsSQL & "		INNER JOIN Origen O(NOLOCK)On O.IDOrigen=CT.IDOrigen"
        lsSQL = lsSQL & "		INNER JOIN CitaDoctoIngreso CDI(NOLOCK)On CDI.IDCitaTransporte=CT.IDCitaTransporte"
        lsSQL = lsSQL & "		LEFT JOIN DetalleIngreso DI(NOLOCK)On CDI.IDDocumentoIngreso=DI.IDDocumentoIngreso"
        ' Company and origin come from the cita (CT.IDCompania, CT.IDOrigen), not from the linked
        ' documents.
        lsSQL = lsSQL & "		INNER JOIN Compania C(NOLOCK)On C.IDCompania=CT.IDCompania"
        ' Both bodega and cita must match. IDBodega is concatenated as a bare number, so leaving
        ' it at 0 finds only citas whose IDBodega is 0.
        lsSQL = lsSQL & "	WHERE CT.IDBodega=" & IDBodega & " AND CT.IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"
        ' Every column selected outside an aggregate, including C.Observacion used inside ISNULL,
        ' must be listed here; adding a selected column means adding it to this GROUP BY as well.
        lsSQL = lsSQL & "	GROUP BY C.IDCompania,C.RazonSocial,C.CalleNumero,C.CodigoPostal"
        lsSQL = lsSQL & "		,C.Telefono1,C.Fax,C.CorreoElectronico"
        lsSQL = lsSQL & "		,B.IDBodega,B.RazonSocial,B.CalleNumero,B.CodigoPostal"
        lsSQL = lsSQL & "		,B.Telefono1,B.Fax,B.CorreoElectronico"
        lsSQL = lsSQL & "		,CT.IDCitaTransporte,CT.FechaHoraInicio"
        lsSQL = lsSQL & "		,O.IDOrigen,O.Nombre,O.CorreoElectronico"
        lsSQL = lsSQL & "		,CDI.IDDocumentoIngreso,C.Observacion"

        ' 2. Obtiene datos
        If _EsTransaccion Then
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso", Comando)
        Else
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso")
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
        Return dtsLocal
    End Function
    ''' <summary>
    ''' Produces one row per detail line of IDDocumentoIngreso, with product name, requested
    ''' quantity and tipo ingreso plus company, bodega and origin headers. DetalleIngreso is INNER
    ''' joined, so unlike the cita report a document without detail lines returns no rows.
    ''' </summary>
    Private Function _SeleccionaDocumentoIngresoReportePDF() As DataSet
        ' Purpose   : consulta para el documento reporte pdf
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object
        Dim cadOuter As String

        dbConn = TipoDB("strConnSQL")
        ' 1. Crear condicion
        cadOuter = CadenaOuter()

        lsSQL = "SELECT C.IDCompania,UPPER(C.RazonSocial) RazonSocialC,UPPER(C.CalleNumero) CalleNumeroC,C.CodigoPostal CodigoPostalC"
        lsSQL = lsSQL & " 		,C.Telefono1 Telefono1C,C.Fax FaxC,C.CorreoElectronico CorreoElectronicoC,ISNULL(UPPER(C.Observacion),'') ObservacionC"
        lsSQL = lsSQL & "		,B.IDBodega,UPPER(B.RazonSocial) RazonSocialB,UPPER(B.CalleNumero) CalleNumeroB,B.CodigoPostal CodigoPostalB"
        lsSQL = lsSQL & "		,B.Telefono1 Telefono1B,B.Fax FaxB,B.CorreoElectronico CorreoElectronicoB"
        lsSQL = lsSQL & "		,O.IDOrigen,UPPER(O.Nombre) NombreOrigen,O.CorreoElectronico CorreoElectronicoO "
        'Agrega IDDocumentoIngreso
        lsSQL = lsSQL & "		,UPPER(DI.IDDocumentoIngreso)IDDocumentoIngreso"
        lsSQL = lsSQL & "		,DTI.IDDetalleIngreso, P.IDProducto,P.Nombre NombreProducto,DTI.CantidadPedida"
        lsSQL = lsSQL & "		,TI.IDTipoIngreso, UPPER(TI.Nombre)NombreIngreso"
        lsSQL = lsSQL & "		,ISNULL(UPPER(DI.Observacion),'')Observacion"
        lsSQL = lsSQL & "	FROM DocumentoIngreso DI(NOLOCK)"
        lsSQL = lsSQL & "		INNER JOIN TipoIngreso TI(NOLOCK)On TI.IDTipoIngreso=DI.IDTipoIngreso"
        lsSQL = lsSQL & "		INNER JOIN DetalleIngreso DTI(NOLOCK)On DTI.IDDocumentoIngreso=DI.IDDocumentoIngreso"
        lsSQL = lsSQL & "		INNER JOIN Bodega B(NOLOCK)On DI.IDBodega=B.IDBodega"
        lsSQL = lsSQL & "		INNER JOIN Origen O(NOLOCK)On O.IDOrigen=DI.IDOrigen"
        lsSQL = lsSQL & "		INNER JOIN Compania C(NOLOCK)On C.IDCompania=DI.IDCompania"
        ' Products are matched on both the IDCompania and the IDProducto of the detail line, so
        ' the same IDProducto under another company does not match.
        lsSQL = lsSQL & "		INNER JOIN Producto P(NOLOCK)On DTI.IDCompania=P.IDCompania AND P.IDProducto=DTI.IDProducto"
        lsSQL = lsSQL & "	WHERE DI.IDDocumentoIngreso = '" & _EscapaSQL(IDDocumentoIngreso) & "'"

        ' 2. Obtiene datos
        If _EsTransaccion Then
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso", Comando)
        Else
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso")
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
        Return dtsLocal
    End Function
    ''' <summary>
    ''' Builds the pending-document search for one cita: the SeleccionaXCitaPendientes query plus at
    ''' most one extra filter chosen by CampoBusca, then the same ordering rule as _CreaCondicion.
    ''' </summary>
    Private Function _CreaCondicionBusca(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim lscondicion As String
        Select Case OpcionConsulta
            Case CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXCitaPendientes
                lscondicion = "SELECT  CDI.IDCitaTransporte, CDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, "
                lscondicion = lscondicion & " CDI.IDCitaTransporte, DI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, "
                lscondicion = lscondicion & " P.Nombre AS NombreProcedencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, "
                lscondicion = lscondicion & " D.Nombre AS NombreDestino, DI.DocumentoReferencia, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, "
                lscondicion = lscondicion & " ConfI.AplicaModuloPatios, CT.IDEstadoCita"
                lscondicion = lscondicion & " FROM CitaDoctoIngreso AS CDI INNER JOIN"
                lscondicion = lscondicion & " DocumentoIngreso AS DI ON CDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                lscondicion = lscondicion & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
                lscondicion = lscondicion & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
                lscondicion = lscondicion & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                lscondicion = lscondicion & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
                lscondicion = lscondicion & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
                lscondicion = lscondicion & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
                lscondicion = lscondicion & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
                lscondicion = lscondicion & " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
                lscondicion = lscondicion & " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
                lscondicion = lscondicion & " CitaTransporte AS CT ON CDI.IDCitaTransporte = CT.IDCitaTransporte"
                lscondicion = lscondicion & " WHERE DI.IDEstadoIngreso IN (1,2)"
                lscondicion = lscondicion & " AND CDI.IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"

                ' IDBodega, IDTipoIngreso and IDEstadoIngreso compare with =, while names,
                ' IDDocumentoIngreso, IDOrigen and DocumentoReferencia use a prefix LIKE. These
                ' names cover all eight that _ComboSeleccion returns for DocumentoIngreso, plus
                ' IDBodega and Bodega. Any other CampoBusca, IDCitaTransporte included, adds no
                ' filter.
                Select Case CampoBusca

                    Case "IDDocumentoIngreso"
                        lscondicion = lscondicion & " AND CDI.IDDocumentoIngreso LIKE '" & _EscapaSQL(ValorBusca) & "%'"

                    Case "IDBodega"
                        lscondicion = lscondicion & " AND DI.IDBodega= '" & _EscapaSQL(ValorBusca) & "'"

                    Case "Bodega"
                        lscondicion = lscondicion & " AND B.Nombre LIKE '" & _EscapaSQL(ValorBusca) & "%'"

                    Case "IDTipoIngreso"
                        lscondicion = lscondicion & " AND DI.IDTipoIngreso= '" & _EscapaSQL(ValorBusca) & "'"

                    Case "TipoIngreso"
                        lscondicion = lscondicion & " AND TI.Nombre LIKE '" & _EscapaSQL(ValorBusca) & "%'"

                    Case "IDEstadoIngreso"
                        lscondicion = lscondicion & " AND DI.IDEstadoIngreso= '" & _EscapaSQL(ValorBusca) & "'"

                    Case "EstadoIngreso"
                        lscondicion = lscondicion & " AND EI.Nombre LIKE '" & _EscapaSQL(ValorBusca) & "%'"

                    Case "IDOrigen"
                        lscondicion = lscondicion & " AND DI.IDOrigen LIKE '" & _EscapaSQL(ValorBusca) & "%'"

                    Case "Origen"
                        lscondicion = lscondicion & " AND O.Nombre LIKE '" & _EscapaSQL(ValorBusca) & "%'"

                    Case "DocumentoReferencia"
                        lscondicion = lscondicion & " AND DocumentoReferencia LIKE '" & _EscapaSQL(ValorBusca) & "%'"

                End Select

                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                    lscondicion = lscondicion & " ORDER BY CDI.IDDocumentoIngreso"
                Else
                    lscondicion = lscondicion & _ClausulaOrden("CDI.IDDocumentoIngreso")
                End If

        End Select
        Return lscondicion
    End Function
    ''' <summary>
    ''' Same flow as _Selecciona(Integer), but the SQL comes from _CreaCondicionBusca.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal OpcionConsulta As Integer) As DataSet
        Dim dtsLocal As DataSet
        Dim lsSQL As String
        Dim dbConn As Object
        Dim cadOuter As String

        dbConn = TipoDB("strConnSQL")
        ' 1. Crear condicion
        cadOuter = CadenaOuter()
        lsSQL = _CreaCondicionBusca(OpcionConsulta, cadOuter)
        ' 2. Obtiene datos
        If _EsTransaccion Then
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso", Comando)
        Else
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso")
        End If
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
        Return dtsLocal
    End Function
    ''' <summary>
    ''' Loads the key properties from the first matching row instead of returning data. Example: if
    ''' D5 is linked to citas C1 and C2, SeleccionaXDoctoIngreso returns two rows with equal ORDER
    ''' BY values, and IDCitaTransporte becomes whichever the database lists first. Zero rows sets
    ''' _Err, with a message quoting both keys.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim dtsLocal As DataSet
        Dim dtb As DataTable
        Select Case OpcionConsulta
            Case CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaLlave
                dtsLocal = _SeleccionaLlave()
            Case CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso
                dtsLocal = _Selecciona(OpcionConsulta)
        End Select
        ' 3. Si no hubo error y obtuvo un registro
        ' lo asigna a las propiedades
        If Not _Err Then
            ' _Err reflects the query just run, because both selectors overwrite it before
            ' returning.
            dtb = dtsLocal.Tables(0)
            If dtb.Rows.Count > 0 Then
                IDCitaTransporte = dtb.Rows(0)("IDCitaTransporte")
                IDDocumentoIngreso = dtb.Rows(0)("IDDocumentoIngreso")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CitaDoctoIngreso" & _
                    " para el IDCitaTransporte " & IDCitaTransporte & " y IDDocumentoIngreso " & _
                    IDDocumentoIngreso
            End If
        End If

        ' The DataSet and its table are disposed once the keys are copied; the caller gets only
        ' the property values and the error state.
        If Not dtsLocal Is Nothing Then
            dtsLocal.Dispose()
            dtsLocal = Nothing
        End If
        If Not dtb Is Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Turns a dropdown position into the CampoBusca name the search queries recognise. Example:
    ''' TipoComboBusqueda.DocumentoIngreso with Seleccion 2 gives TipoIngreso. A position outside
    ''' the matching enum, or TipoComboBusqueda.CitaTransporte, returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal iTipoComboBusqueda As TipoComboBusqueda, ByVal Seleccion As Integer) As String
        Dim lsBusca As String

        Select Case iTipoComboBusqueda
            Case CitaDoctoIngreso_Class.TipoComboBusqueda.CitaDoctoIngreso
                Select Case Seleccion
                    Case TipoBusquedaRDI.IDCitaTransporte
                        lsBusca = "IDCitaTransporte"
                    Case TipoBusquedaRDI.IDDocumentoIngreso
                        lsBusca = "IDDocumentoIngreso"
                End Select
            Case CitaDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso
                Select Case Seleccion
                    Case TipoBusquedaDI.IDDocumentoIngreso
                        lsBusca = "IDDocumentoIngreso"
                    Case TipoBusquedaDI.IDTipoIngreso
                        lsBusca = "IDTipoIngreso"
                    Case TipoBusquedaDI.TipoIngreso
                        lsBusca = "TipoIngreso"
                    Case TipoBusquedaDI.IDEstadoIngreso
                        lsBusca = "IDEstadoIngreso"
                    Case TipoBusquedaDI.EstadoIngreso
                        lsBusca = "EstadoIngreso"
                    Case TipoBusquedaDI.IDOrigen
                        lsBusca = "IDOrigen"
                    Case TipoBusquedaDI.Origen
                        lsBusca = "Origen"
                    Case TipoBusquedaDI.DocumentoReferencia
                        lsBusca = "DocumentoReferencia"
                End Select
        End Select

        Return lsBusca
    End Function
    ''' <summary>
    ''' Clears only the two keys and the error state; IDBodega, IDAnden, Comando and transactional
    ''' mode keep their values.
    ''' </summary>
    Private Sub _Reinicia()
        ' Reinicia los campos
        IDCitaTransporte = Nothing
        IDDocumentoIngreso = Nothing

        _Err = False
        _ErrorStr = Nothing
    End Sub
    ''' <summary>
    ''' Both options count CitaDoctoIngreso rows alone, with no joins, so pairs whose document lacks
    ''' lookup rows are counted here even though the joined listings omit them.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim lscondicion As String

        Select Case OpcionCuenta
            Case CitaDoctoIngreso_Class.OpcionCuenta.CuentaPorLlave
                lscondicion = "SELECT Count(*) AS nRegistros"
                lscondicion = lscondicion & " FROM CitaDoctoIngreso"
                lscondicion = lscondicion & " WHERE IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"
                lscondicion = lscondicion & " AND IDDocumentoIngreso = '" & _EscapaSQL(IDDocumentoIngreso) & "'"
            Case CitaDoctoIngreso_Class.OpcionCuenta.CuentaPorCita
                lscondicion = "SELECT Count(*) AS nRegistros"
                lscondicion = lscondicion & " FROM CitaDoctoIngreso"
                lscondicion = lscondicion & " WHERE IDCitaTransporte = '" & _EscapaSQL(IDCitaTransporte) & "'"
        End Select
        Return lscondicion
    End Function
    ''' <summary>
    ''' Returns the count as a Double widened from an Integer. Example: three links for cita C1
    ''' under CuentaPorCita return 3. A failed query leaves the count at 0 and copies the error. A
    ''' successful one leaves _Err and _ErrorStr untouched, so an error from an earlier call
    ''' survives unless Reinicia runs first.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim dtsLocal As DataSet
        Dim dtb As DataTable
        Dim nReg As Integer = 0
        Dim dbConn As Object
        Dim lsSQL As String
       
        Dim cadOuter As String

        dbConn = TipoDB("strConnSQL")
        ' 1. Crear condicion
        cadOuter = CadenaOuter()
        lsSQL = _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        ' 2. Obtener la cuenta
        If _EsTransaccion Then
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso", Comando)
        Else
            dtsLocal = dbConn.SeleccionaDB(lsSQL, "CitaDoctoIngreso")
        End If
        ' 3. Si ejecuto sin error, regresa la cuenta
        If Not dbConn.err Then
            dtb = dtsLocal.Tables(0)
            If dtb.Rows.Count > 0 Then
                ' A NULL nRegistros yields Nothing, which stores 0 in the Integer.
                nReg = IIf(dtb.Rows(0).IsNull("nRegistros"), Nothing, dtb.Rows(0)("nRegistros"))
            End If
        Else
            _Err = dbConn.Err
            _ErrorStr = dbConn.ErrorStr
        End If
        If Not dtsLocal Is Nothing Then
            dtsLocal.Dispose()
            dtsLocal = Nothing
        End If
        If Not dtb Is Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If
        Return nReg
    End Function
#End Region
#End Region
#Region "Procedimientos Públicos"
    ''' <summary>
    ''' The public members forward directly to the private implementations above, which hold the
    ''' filtering, ordering and error rules.
    ''' </summary>
    Public Sub Agrega()
        ' Purpose   : Agrega la entidad
        _Agrega()
    End Sub
    Public Sub Elimina()
        ' Purpose   : Elimina la entidad
        _Elimina()
    End Sub
    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        ' Purpose   : Elimina la entidad
        _Elimina(TipoEliminacion)
    End Sub

    ''' <summary>
    ''' Returns every pair with its document details, ordered by CampoOrdena and TipoOrdena when
    ''' valid.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    Public Function SeleccionaCitaReportePDF() As DataSet
        Return _SeleccionaCitaReportePDF()
    End Function
    Public Function SeleccionaDocumentoIngresoReportePDF() As DataSet
        Return _SeleccionaDocumentoIngresoReportePDF()
    End Function
    ''' <summary>
    ''' Only SeleccionaXCitaPendientes builds SQL through this overload, and it also reads
    ''' CampoBusca and ValorBusca.
    ''' </summary>
    Public Function SeleccionaBusca(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _SeleccionaBusca(OpcionConsulta)
    End Function
    ''' <summary>
    ''' The keys must be set beforehand: both for SeleccionaLlave, and IDDocumentoIngreso for
    ''' SeleccionaXDoctoIngreso. Check the error state afterwards, because a missing row is reported
    ''' there rather than as an empty result.
    ''' </summary>
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub
    ''' <summary>
    ''' CitaTransporte has no case in ComboBusqueda or _ComboSeleccion, so it fills nothing and maps
    ''' to Nothing.
    ''' </summary>
    Public Enum TipoComboBusqueda
        CitaDoctoIngreso
        DocumentoIngreso
        CitaTransporte
    End Enum

    ''' <summary>
    ''' Hands _ComboBusqueda a comma-separated field list along with the caller's control. The lists
    ''' repeat the names and order of TipoBusquedaRDI and TipoBusquedaDI, whose positions
    ''' ComboSeleccion decodes.
    ''' </summary>
    Public Sub ComboBusqueda(ByVal iTipoComboBusqueda As TipoComboBusqueda, ByRef ddlBusqueda As Object)
        Select Case iTipoComboBusqueda
            Case CitaDoctoIngreso_Class.TipoComboBusqueda.CitaDoctoIngreso
                _ComboBusqueda("IDCitaTransporte, IDDocumentoIngreso", ddlBusqueda)
            Case CitaDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso
                _ComboBusqueda("IDDocumentoIngreso, IDTipoIngreso, TipoIngreso, IDEstadoIngreso, EstadoIngreso, IDOrigen, Origen, DocumentoReferencia", ddlBusqueda)
        End Select

    End Sub
    Public Function ComboSeleccion(ByVal iTipoComboBusqueda As TipoComboBusqueda, ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(iTipoComboBusqueda, Seleccion)
    End Function
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    ''' <summary>
    ''' See _CuentaPorCondicion for how errors and NULL counts are handled.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region
End Class
