' Maps one PasilloSurtido row to the properties of this object and builds the SQL that reads and
' writes that table. A row ties a product of a Compania to an Ubicacion in a Bodega and carries
' Minimo, Reordenar, Prioridad and a DisponibleSurtido flag. Callers fill the key properties
' (IDBodega, IDUbicacion, IDCompania, IDProducto) and call a public wrapper. The wrapper forwards
' to a private method that concatenates SQL, runs it through the object returned by
' TipoDB("strConnSQL"), and copies that object's Err and ErrorStr into the inherited error fields.
' Setting Comando or Conexion changes how those statements run: reads prefer Comando, then
' Conexion, then the plain call, while writes use only Comando. SeleccionaProceso loads a full row
' plus its joined names into the object, and Reinicia clears the editable values for reuse.
Imports System.Data.SqlClient
Public Class PasilloSurtido_Class : Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Read only by _CreaCadenaProductoSustituto, where it selects the EstacionUbicacion rows whose
    ''' locations are listed.
    ''' </summary>
    Private _IDEstacion As Integer
#Region " Propiedades Requeridas "
#Region " Propiedades de Acceso "
    ''' <summary>
    ''' Passed as an extra argument to EjecutaDB and SeleccionaDB while _EsTransaccion is True; it
    ''' is typed Object and used late-bound.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Turns True the first time Comando is assigned, even when the value is Nothing, and no code
    ''' in this class sets it back to False. While it is True, the TipoDB-based reads and writes
    ''' hand Comando to the DB object.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Given to SeleccionaDB by the read methods only when no Comando has been set. Agrega,
    ''' Elimina, Modifica and DisponeParaSurtido do not consult it.
    ''' </summary>
    Private _Conexion As Object
    ''' <summary>
    ''' Turns True once Conexion is assigned and stays True for the life of the object, just as
    ''' _EsTransaccion does.
    ''' </summary>
    Private _ConConexion As Boolean = False
#End Region

#End Region

#Region " Propiedades de la tabla "

    Private _IDBodega As Integer
    Private _IDUbicacion As Long
    Private _IDCompania As Integer
    Private _IDProducto As String
    Private _IDTipoReposicion As Integer
    Private _Minimo As Double
    Private _Reordenar As Double
    Private _Prioridad As Integer
    Private _DisponibleSurtido As String

    Public Property IDEstacion() As Integer
        Get
            Return _IDEstacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a value also raises _EsTransaccion, so every later statement from this instance
    ''' runs on this command instead of the one-argument call.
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

    ''' <summary>
    ''' Assigning a value raises _ConConexion, but reads still prefer Comando when one has been set.
    ''' </summary>
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal Value As Object)
            _Conexion = Value
            _ConConexion = True
        End Set
    End Property

    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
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

    Public Property IDTipoReposicion() As Integer
        Get
            Return _IDTipoReposicion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoReposicion = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounds to nDECIMALES places on both set and get, so the field and the SQL text built from it
    ''' never carry more decimals. For example, with nDECIMALES 2, setting 1.236 stores 1.24.
    ''' </summary>
    Public Property Minimo() As Double
        Get
            Return Math.Round(_Minimo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Minimo = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Rounds to nDECIMALES like Minimo does. _PickingDinamico fills it with the Ubicacion capacity
    ''' minus one.
    ''' </summary>
    Public Property Reordenar() As Double
        Get
            Return Math.Round(_Reordenar, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Reordenar = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Prioridad() As Integer
        Get
            Return _Prioridad
        End Get
        Set(ByVal Value As Integer)
            _Prioridad = Value
        End Set
    End Property

    ''' <summary>
    ''' Code in this class writes the text "SI" here, and _SeleccionaBuscaGeneral compares it as
    ''' quoted text.
    ''' </summary>
    Public Property DisponibleSurtido() As String
        Get
            Return _DisponibleSurtido
        End Get
        Set(ByVal Value As String)
            _DisponibleSurtido = Value
        End Set
    End Property
#End Region
#Region " Propiedades Elaboradas "

    ''' <summary>
    ''' Most of these fields are filled by SeleccionaProceso from the joined Bodega, Ubicacion,
    ''' Compania, Producto and TipoReposicion columns. They are exposed read-only, so only a load
    ''' changes them.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreUbicacion As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreTipoReposicion As String
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer
    Private _Capacidad As Integer

    ''' <summary>
    ''' Read only by _SeleccionaBuscaGeneral. There the exact text "NO" adds the IDBloqueo and
    ''' IDEstadoUbicacion filter, and any other value adds nothing.
    ''' </summary>
    Private _NoBloqueo As String

    Public Property NoBloqueo() As String
        Get
            Return _NoBloqueo
        End Get
        Set(ByVal Value As String)
            _NoBloqueo = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreUbicacion() As String
        Get
            Return _NombreUbicacion
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    Public ReadOnly Property NombreTipoReposicion() As String
        Get
            Return _NombreTipoReposicion
        End Get
    End Property

    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property

    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property

    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property

    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property

    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property

    Public ReadOnly Property PosX() As Integer
        Get
            Return _PosX
        End Get
    End Property

    Public ReadOnly Property PosY() As Integer
        Get
            Return _PosY
        End Get
    End Property

    Public ReadOnly Property Capacidad() As Integer
        Get
            Return _Capacidad
        End Get
    End Property


    ''' <summary>
    ''' Restricts the ConPermisoUsuario and SeleccionaPorUbicacion queries to companies that
    ''' UsuarioBodegaCompania lists for this user in the same IDBodega.
    ''' </summary>
    Dim _IDUsuario As String
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the lower bound on DocumentoSalida.FechaInicio in the ProductosDeDocumentoPorFecha
    ''' query, after passing through FormateaFecha.
    ''' </summary>
    Dim _FechaDocumento As Date
    Public Property FechaDocumento() As Date
        Get
            Return _FechaDocumento
        End Get
        Set(ByVal Value As Date)
            _FechaDocumento = Value
        End Set
    End Property
#End Region
#Region " Procedimientos Generador "

    ''' <summary>
    ''' Inserts the current field values as one new row. Numbers are written through ToString, and
    ''' the two text columns are quoted after _CadenaSQL doubles their single quotes. Minimo and
    ''' Reordenar go in already rounded because their setters round. Success or failure is reported
    ''' only through _Err and _ErrorStr, copied from the DB object.
    ''' </summary>
    Private Sub _Agrega()
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")

        strSQL = "INSERT INTO PasilloSurtido(IDBodega, IDUbicacion, IDCompania, IDProducto, IDTipoReposicion,"
        strSQL = strSQL & " Minimo, Reordenar, Prioridad, DisponibleSurtido)"
        strSQL = strSQL & " VALUES (" & _IDBodega.ToString & "," & _IDUbicacion.ToString & "," & _IDCompania.ToString & ",'" & _
                                        _CadenaSQL(_IDProducto) & "'," & _IDTipoReposicion.ToString & "," & _Minimo.ToString & "," & _Reordenar.ToString & "," & _
                                        _Prioridad.ToString & ",'" & _CadenaSQL(_DisponibleSurtido) & "')"

        ' With Comando set, the insert runs on it; otherwise EjecutaDB receives the SQL alone, and
        ' Conexion plays no part in writes.
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

    End Sub
    ''' <summary>
    ''' Deletes by the four key columns IDBodega, IDUbicacion, IDCompania and IDProducto. The other
    ''' columns do not affect which rows are removed.
    ''' </summary>
    Private Sub _Elimina()
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")


        strSQL = "DELETE FROM PasilloSurtido"
        strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & _IDUbicacion.ToString
        strSQL = strSQL & " AND IDCompania = " & _IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & _CadenaSQL(_IDProducto) & "'"

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If


        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

    End Sub
    ''' <summary>
    ''' Rewrites the five non-key columns of the row matched by the four key columns. The key values
    ''' appear only in the WHERE clause, so this method cannot move a row to another key.
    ''' </summary>
    Private Sub _Modifica()
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")

        strSQL = "UPDATE PasilloSurtido"
        strSQL = strSQL & " SET IDTipoReposicion = " & _IDTipoReposicion.ToString & ","
        strSQL = strSQL & " Minimo               = " & _Minimo.ToString & ","
        strSQL = strSQL & " Reordenar            = " & _Reordenar.ToString & ","
        strSQL = strSQL & " Prioridad            = " & _Prioridad.ToString & ","
        strSQL = strSQL & " DisponibleSurtido    = '" & _CadenaSQL(_DisponibleSurtido) & "'"
        strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & _IDUbicacion.ToString
        strSQL = strSQL & " AND IDCompania = " & _IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & _CadenaSQL(_IDProducto) & "'"

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

    End Sub
    ''' <summary>
    ''' Lists rows with their joined names. IDCompania is the only optional filter, and 0 means all
    ''' companies. WHERE 1=1 lets the optional condition start with AND. Because of the inner joins,
    ''' a row without a matching Bodega, Ubicacion, Compania, Producto or TipoReposicion does not
    ''' appear.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim strSQL As String
        Dim DB As Object
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT  PS.IDBodega, B.Nombre AS NombreBodega, PS.IDUbicacion, U.IDNave, U.IDArea,"
        strSQL = strSQL & " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, PS.IDCompania, "
        strSQL = strSQL & " C.Nombre AS NombreCompania, PS.IDProducto, P.Nombre AS NombreProducto, PS.IDTipoReposicion,"
        strSQL = strSQL & " TR.Nombre AS NombreTipoReposicion, PS.Minimo, PS.Reordenar, PS.Prioridad, PS.DisponibleSurtido"
        strSQL = strSQL & " FROM PasilloSurtido AS PS INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON PS.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion INNER JOIN"
        strSQL = strSQL & " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON PS.IDCompania = P.IDCompania AND PS.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoReposicion AS TR ON PS.IDTipoReposicion = TR.IDTipoReposicion"
        strSQL = strSQL & " WHERE 1=1"


        If _IDCompania <> 0 Then
            strSQL = strSQL & " AND PS.IDCompania = " & _IDCompania.ToString
        End If

        ' CampoOrdena and TipoOrdena are inserted as they are, so CampoOrdena must name a column
        ' or alias this select can sort by.
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        ' Picks the connection in this order: Comando, then Conexion, then SeleccionaDB with only
        ' the SQL and the table name "PasilloSurtido".
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Comando)
        ElseIf _ConConexion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Conexion)
        Else
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

        Return DS

    End Function

    ''' <summary>
    ''' Builds the ConPermisoUsuario query: the rows of one Ubicacion in IDBodega whose company
    ''' appears in UsuarioBodegaCompania for the same Bodega and _IDUsuario. The Producto column
    ''' joins the trimmed IDProducto and the name with a space, so ' A1 ' and 'Tornillo' give 'A1
    ''' Tornillo'. The vbCrLf pieces only break the text into lines, which SQL Server reads as
    ''' whitespace.
    ''' </summary>
    Private Function _CreaCadenaConsultaConPermisoUsuario() As String
        Dim strSQL As String

        strSQL = "SELECT  RTRIM(LTRIM(PS.IDProducto)) + ' ' + P.Nombre AS Producto, P.Nombre AS NombreProducto," & vbCrLf
        strSQL = strSQL & " PS.IDProducto, PS.IDBodega, PS.IDUbicacion, PS.IDCompania, " & vbCrLf
        strSQL = strSQL & " C.Nombre AS NombreCompania, PS.IDTipoReposicion, TR.Nombre AS NombreTipoReposicion, PS.Minimo," & vbCrLf
        strSQL = strSQL & " PS.Reordenar, PS.Prioridad, PS.DisponibleSurtido" & vbCrLf
        strSQL = strSQL & " FROM PasilloSurtido AS PS INNER JOIN" & vbCrLf
        strSQL = strSQL & " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN" & vbCrLf
        strSQL = strSQL & " Producto AS P ON PS.IDCompania = P.IDCompania AND PS.IDProducto = P.IDProducto INNER JOIN" & vbCrLf
        strSQL = strSQL & " TipoReposicion AS TR ON PS.IDTipoReposicion = TR.IDTipoReposicion" & vbCrLf
        strSQL = strSQL & " WHERE PS.IDBodega = " & _IDBodega.ToString & vbCrLf
        strSQL = strSQL & " AND PS.IDUbicacion = " & _IDUbicacion.ToString & vbCrLf
        strSQL = strSQL & " AND PS.IDCompania IN " & vbCrLf
        strSQL = strSQL & " (SELECT IDCompania FROM UsuarioBodegaCompania" & vbCrLf
        strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString & vbCrLf
        strSQL = strSQL & " AND IDUsuario = '" & _CadenaSQL(_IDUsuario) & "')" & vbCrLf

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds the SeleccionaPorUbicacion query with the same user-permission subquery, plus an
    ''' IDCompania filter when it is non-zero. The Producto label here is built without trimming, so
    ''' any padding in IDProducto stays in the label.
    ''' </summary>
    Private Function _CreaCadenaConsultaSeleccionaPorUbicacion() As String
        Dim strSQL As String

        strSQL = "SELECT  PS.IDProducto + ' ' + P.Nombre AS Producto, PS.IDProducto, P.Nombre AS NombreProducto," & _
                        " PS.IDTipoReposicion, TR.Nombre AS NombreTipoReposicion, PS.Minimo, " & _
                        " PS.Reordenar, PS.Prioridad, PS.DisponibleSurtido" & _
                    " FROM PasilloSurtido AS PS INNER JOIN" & _
                        " Producto AS P ON PS.IDCompania = P.IDCompania AND PS.IDProducto = P.IDProducto INNER JOIN" & _
                         " TipoReposicion AS TR ON PS.IDTipoReposicion = TR.IDTipoReposicion"

        strSQL = strSQL & " WHERE PS.IDBodega = " & _IDBodega.ToString
        strSQL = strSQL & " AND PS.IDUbicacion = " & _IDUbicacion.ToString
        If _IDCompania <> 0 Then
            strSQL = strSQL & " AND PS.IDCompania= " & _IDCompania.ToString
        End If

        strSQL = strSQL & " AND PS.IDCompania IN "
        strSQL = strSQL & " (SELECT IDCompania FROM UsuarioBodegaCompania"
        strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString
        strSQL = strSQL & " AND IDUsuario = '" & _CadenaSQL(_IDUsuario) & "')"

        Return strSQL

    End Function
    'Cadena para obtener los productos en Pasillos por surtir que tengan salida, porque es lo que se requiere surtir no todo el pasillo
    Private Function _CreaCadenaConsultaPickingParaSurtido() As String
        ' Builds the PickingParaSurtido query. It returns one row per matching DetalleTareaSurtido
        ' row whose IDEstadoTarea is 4 or less, so a product with several tasks appears several
        ' times. Tasks are joined on Compania, Bodega and Producto, not on Ubicacion. Locations
        ' must have IDBloqueo 1 and IDEstadoUbicacion below 3, and the NOLOCK hints read without
        ' waiting on locks. IDCompania and IDBodega are appended unconditionally, so both must be
        ' set.
        Dim strSQL As String
        strSQL = "SELECT PS.IDBodega,PS.IDCompania,PS.IDUbicacion,PS.IDProducto, U.IDPasillo,U.IDLado,U.Posx,U.PosY,DTS.IDEstadoCalidad" & _
                 " FROM pasilloSurtido PS(NOLOCK)" & _
                 " " & vbTab & "Inner Join Ubicacion U(NOLOCK)On PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion" & _
                 " " & vbTab & "Inner Join DetalleTareaSurtido DTS(NOLOCK)On DTS.IDCompania=PS.IDCompania And DTS.IDBodega=PS.IDBodega And DTS.IDProducto=PS.IDProducto" & _
                 " WHERE PS.idCompania = " & _IDCompania.ToString & _
                 "       And PS.idBodega = " & _IDBodega.ToString & _
                 "       And U.IDBloqueo = 1 " & _
                 "       And U.IDEstadoUbicacion < 3 " & _
                 "       And DTS.IDEstadoTarea <= 4"

        Return strSQL
    End Function
    'Cadena para Seleccionar los productos que tengan detalle de salidas no canceladas y que no esten completamente surtidas(Requeridas =<Surtidas)
    Private Function _CreaCadenaConsultaProductosDeDocumentoPorFecha() As String
        ' Builds the ProductosDeDocumentoPorFecha query. A location's product qualifies when at
        ' least one DetalleSalida line meets all of these: it belongs to a DocumentoSalida of the
        ' same Bodega and Compania that starts on or after _FechaDocumento, has IDEstadoCalidad
        ' 'A', has no IDMotivoCancelacion, and has CantidadSurtida null or below
        ' CantidadRequerida. For example, required 10 and supplied 10 excludes the line, while
        ' supplied 7 keeps it. The GROUP BY only removes repeats inside the IN list.
        Dim strSQL As String
        strSQL = " SELECT PS.IDBodega,PS.IDCompania,PS.IDUbicacion,PS.IDProducto," & _
                 " U.IDPasillo,U.IDLado,U.Posx,U.PosY" & _
                 " FROM PasilloSurtido AS PS INNER JOIN" & _
                 " Ubicacion AS U ON PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion" & _
                 " WHERE PS.idCompania = " & _IDCompania.ToString & _
                 " AND PS.idBodega = " & _IDBodega.ToString & _
                 " AND U.IDBloqueo = 1" & _
                 " and U.IDEstadoUbicacion < 3" & _
                 " AND PS.idproducto in (SELECT DetS.IDProducto " & _
                 " FROM DetalleSalida AS DetS INNER JOIN" & _
                 " DocumentoSalida AS DocS ON DetS.IDDocumentoSalida = DocS.IDDocumentoSalida" & _
                 " WHERE DocS.IDBodega = " & _IDBodega.ToString & _
                 " AND DocS.IDCompania= " & _IDCompania.ToString & _
                 " AND DetS.IDEstadoCalidad = 'A'" & _
                 " AND DocS.FechaInicio >= " & FormateaFecha(_FechaDocumento) & _
                 " AND DetS.IDMotivoCancelacion is null" & _
                 " AND (DetS.CantidadSurtida is null or (CantidadSurtida < CantidadRequerida))" & _
                 " group by DetS.IDProducto )"

        Return strSQL
    End Function
    ''' <summary>
    ''' Builds the ProductoTipoReposicion query: every location of one product in IDBodega with the
    ''' given IDTipoReposicion whose Ubicacion passes the IDBloqueo 1 and IDEstadoUbicacion below 3
    ''' filters. Append with an Integer writes its ToString text.
    ''' </summary>
    Private Function _CreaCadenaConsultaProductoTipoReposicion() As String
        Dim strSQL As New System.Text.StringBuilder
        strSQL.Append(" SELECT PS.IDBodega, PS.IDCompania, PS.IDUbicacion, PS.IDProducto, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.NombreUbicacion")
        strSQL.Append(" FROM .PasilloSurtido AS PS INNER JOIN Ubicacion AS U ON PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion")
        strSQL.Append(" WHERE PS.IDCompania = ")
        strSQL.Append(_IDCompania)
        strSQL.Append(" AND PS.IDProducto = '")
        strSQL.Append(_CadenaSQL(_IDProducto))
        strSQL.Append("'")
        strSQL.Append(" AND PS.IDBodega = ")
        strSQL.Append(_IDBodega)
        strSQL.Append(" AND PS.IDTipoReposicion = ")
        strSQL.Append(_IDTipoReposicion)
        strSQL.Append(" AND U.IDBloqueo = 1")
        strSQL.Append(" AND U.IDEstadoUbicacion < 3")
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Builds the PorMenorInventario query. Conjunto is joined on Bodega, Compania and Producto,
    ''' the Cantidad values are summed per product and PS.IDUbicacion, and ISNULL turns a null sum
    ''' into 0. Ascending order with TOP 1 keeps the first row with the smallest sum. This builder
    ''' reads the public properties, and the &amp; operator converts IDCompania and IDBodega to
    ''' text.
    ''' </summary>
    Private Function _CreaCadenaConsultaPorMenorInventario() As String
        Dim strSQL As String
        strSQL = "SELECT Top 1 ISNULL(SUM(Cantidad),0) Cantidad,PS.IDUbicacion" & _
                 " FROM PasilloSurtido PS" & _
                 " INNER JOIN Conjunto C ON C.IDBodega=PS.IDBodega and C.IDCompania=PS.IDCompania AND PS.IDProducto=C.IDProducto" & _
                 " WHERE PS.IDCompania=" & IDCompania & _
                 " AND PS.IDBOdega=" & IDBodega & _
                 " AND PS.IDProducto='" & _CadenaSQL(IDProducto) & "'" & _
                 " GROUP BY C.IDProducto,PS.IDUbicacion" & _
                 " ORDER BY Cantidad ASC"
        Return strSQL
    End Function


    ''' <summary>
    ''' Maps a TipoConsulta to its SQL builder, and a value outside these cases returns Nothing.
    ''' ProductoSustituo reads IDEstacion, while the other builders read the key fields, IDUsuario
    ''' or FechaDocumento.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Select Case OpcionConsulta
            Case TipoConsulta.ProductoSustituo
                Return _CreaCadenaProductoSustituto()
            Case TipoConsulta.ConPermisoUsuario
                Return _CreaCadenaConsultaConPermisoUsuario()
            Case TipoConsulta.SeleccionaPorUbicacion
                Return _CreaCadenaConsultaSeleccionaPorUbicacion()
            Case TipoConsulta.PickingParaSurtido
                Return _CreaCadenaConsultaPickingParaSurtido()
            Case TipoConsulta.ProductosDeDocumentoPorFecha
                Return _CreaCadenaConsultaProductosDeDocumentoPorFecha()
            Case TipoConsulta.ProductoTipoReposicion
                Return _CreaCadenaConsultaProductoTipoReposicion()
            Case TipoConsulta.PorMenorInventario
                Return _CreaCadenaConsultaPorMenorInventario()
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Runs the SQL of the chosen builder with the same Comando, then Conexion, then default order.
    ''' Whatever fields that builder reads must be set before the call.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim strSQL As String
        Dim DB As Object
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")

        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Comando)
        ElseIf _ConConexion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Conexion)
        Else
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

        Return DS

    End Function

    ''' <summary>
    ''' Fetches the row matching all four key columns, with the same joins as _Selecciona plus
    ''' U.NombreUbicacion. SeleccionaProceso reads its first row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim strSQL As String
        Dim DB As Object
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")
        strSQL = "SELECT  PS.IDBodega, B.Nombre AS NombreBodega, PS.IDUbicacion, U.IDNave, U.IDArea, U.IDSector," & _
                        " U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, PS.IDCompania, " & _
                        " C.Nombre AS NombreCompania, PS.IDProducto, P.Nombre AS NombreProducto, PS.IDTipoReposicion," & _
                        " TR.Nombre AS NombreTipoReposicion, PS.Minimo, " & _
                        " PS.Reordenar, PS.Prioridad, PS.DisponibleSurtido, U.NombreUbicacion" & _
                 " FROM PasilloSurtido AS PS INNER JOIN" & _
                      " Bodega AS B ON PS.IDBodega = B.IDBodega INNER JOIN" & _
                      " Ubicacion AS U ON PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion INNER JOIN" & _
                      " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN" & _
                      " Producto AS P ON PS.IDCompania = P.IDCompania AND PS.IDProducto = P.IDProducto INNER JOIN" & _
                      " TipoReposicion AS TR ON PS.IDTipoReposicion = TR.IDTipoReposicion"

        strSQL = strSQL & " WHERE PS.IDBodega = " & _IDBodega.ToString
        strSQL = strSQL & " AND PS.IDUbicacion = " & _IDUbicacion.ToString
        strSQL = strSQL & " AND PS.IDCompania = " & _IDCompania.ToString
        strSQL = strSQL & " AND PS.IDProducto = '" & _CadenaSQL(_IDProducto) & "'"

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Comando)
        ElseIf _ConConexion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Conexion)
        Else
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

        Return DS
    End Function

    ''' <summary>
    ''' Searches on the inherited CampoBusca and ValorBusca. ValorBusca is converted with CStr, run
    ''' through _CadenaSQL and quoted for every field. Name fields, IDPasillo and IDProducto use
    ''' LIKE with a trailing %, so a ValorBusca of "Tor" on "Producto" matches 'Tornillo'. A
    ''' CampoBusca outside the cases adds no filter, and IDCompania 0 means all companies.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim strSQL As String
        Dim DB As Object
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")
        strSQL = "SELECT PS.IDBodega, B.Nombre AS NombreBodega, PS.IDUbicacion, U.IDNave, U.IDArea," & _
                        " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, PS.IDCompania, " & _
                        " C.Nombre AS NombreCompania, PS.IDProducto, P.Nombre AS NombreProducto, PS.IDTipoReposicion," & _
                        " TR.Nombre AS NombreTipoReposicion, PS.Minimo, " & _
                        " PS.Reordenar, PS.Prioridad, PS.DisponibleSurtido" & _
                 " FROM PasilloSurtido AS PS INNER JOIN" & _
                      " Bodega AS B ON PS.IDBodega = B.IDBodega INNER JOIN" & _
                      " Ubicacion AS U ON PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion INNER JOIN" & _
                      " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN" & _
                      " Producto AS P ON PS.IDCompania = P.IDCompania AND PS.IDProducto = P.IDProducto INNER JOIN" & _
                      " TipoReposicion AS TR ON PS.IDTipoReposicion = TR.IDTipoReposicion" & _
                 " WHERE 1=1"

        If _IDCompania <> 0 Then
            strSQL = strSQL & " AND PS.IDCompania = " & _IDCompania.ToString
        End If

        ' These names match the strings that ComboSeleccion returns. "IDCompania" and "Compania"
        ' are also accepted here, though ComboSeleccion does not produce them.
        Select Case CampoBusca
            Case "IDBodega"
                strSQL = strSQL & " AND PS.IDBodega = '" & _CadenaSQL(CStr(ValorBusca)) & "'"

            Case "Bodega"
                strSQL = strSQL & " AND B.Nombre LIKE '" & _CadenaSQL(CStr(ValorBusca)) & "%'"

            Case "IDUbicacion"
                strSQL = strSQL & " AND PS.IDUbicacion = '" & _CadenaSQL(CStr(ValorBusca)) & "'"


            Case "IDNave"
                strSQL = strSQL & " AND U.IDNave = '" & _CadenaSQL(CStr(ValorBusca)) & "'"

            Case "IDArea"
                strSQL = strSQL & " AND U.IDArea = '" & _CadenaSQL(CStr(ValorBusca)) & "'"

            Case "IDSector"
                strSQL = strSQL & " AND U.IDSector = '" & _CadenaSQL(CStr(ValorBusca)) & "'"

            Case "IDPasillo"
                strSQL = strSQL & " AND U.IDPasillo LIKE '" & _CadenaSQL(CStr(ValorBusca)) & "%'"

            Case "IDLado"
                strSQL = strSQL & " AND U.IDLado = '" & _CadenaSQL(CStr(ValorBusca)) & "'"

            Case "PosX"
                strSQL = strSQL & " AND U.PosX = '" & _CadenaSQL(CStr(ValorBusca)) & "'"

            ' Both spellings select the same filter.
            Case "PosY", "Posy"
                strSQL = strSQL & " AND U.Posy = '" & _CadenaSQL(CStr(ValorBusca)) & "'"

            Case "IDCompania"
                strSQL = strSQL & " AND PS.IDCompania = '" & _CadenaSQL(CStr(ValorBusca)) & "'"

            Case "Compania"
                strSQL = strSQL & " AND C.Nombre LIKE '" & _CadenaSQL(CStr(ValorBusca)) & "%'"

            Case "IDProducto"
                strSQL = strSQL & " AND PS.IDProducto LIKE '" & _CadenaSQL(CStr(ValorBusca)) & "%'"

            Case "Producto"
                strSQL = strSQL & " AND P.Nombre LIKE '" & _CadenaSQL(CStr(ValorBusca)) & "%'"
        End Select

        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Comando)
        ElseIf _ConConexion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Conexion)
        Else
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido")
        End If


        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

        Return DS

    End Function

    ''' <summary>
    ''' Loads the first row from _SeleccionaLlave into this object. Key and editable columns go
    ''' through the property setters, so Minimo and Reordenar are rounded again. The joined names
    ''' and location columns go into private fields behind read-only properties. When the query
    ''' succeeds but finds no row, _Err becomes True with a message naming the key, and the fields
    ''' keep their earlier values. _PickingDinamico uses that _Err to detect a missing row.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DS As DataSet
        Dim DT As DataTable

        DS = _SeleccionaLlave()

        If Not _Err Then

            DT = DS.Tables(0)

            ' A DBNull in any of the columns read below makes its CInt, CLng, CDbl or CType
            ' conversion throw, and the exception leaves this method.
            If DT.Rows.Count > 0 Then

                IDBodega = CInt(DT.Rows(0).Item("IDBodega"))
                _NombreBodega = CType(DT.Rows(0).Item("NombreBodega"), String)
                IDUbicacion = CLng(DT.Rows(0).Item("IDUbicacion"))
                _IDNave = CInt(DT.Rows(0).Item("IDNave"))
                _IDArea = CInt(DT.Rows(0).Item("IDArea"))
                _IDSector = CInt(DT.Rows(0).Item("IDSector"))
                _IDPasillo = CType(DT.Rows(0).Item("IDPasillo"), String)
                _IDLado = CInt(DT.Rows(0).Item("IDLado"))
                _PosX = CInt(DT.Rows(0).Item("PosX"))
                _PosY = CInt(DT.Rows(0).Item("PosY"))
                _Capacidad = CInt(DT.Rows(0).Item("Capacidad"))
                IDCompania = CInt(DT.Rows(0).Item("IDCompania"))
                _NombreCompania = CType(DT.Rows(0).Item("NombreCompania"), String)
                IDProducto = CType(DT.Rows(0).Item("IDProducto"), String)
                _NombreProducto = CType(DT.Rows(0).Item("NombreProducto"), String)
                IDTipoReposicion = CInt(DT.Rows(0).Item("IDTipoReposicion"))
                _NombreTipoReposicion = CType(DT.Rows(0).Item("NombreTipoReposicion"), String)
                Minimo = CDbl(DT.Rows(0).Item("Minimo"))
                Reordenar = CDbl(DT.Rows(0).Item("Reordenar"))
                Prioridad = CInt(DT.Rows(0).Item("Prioridad"))
                DisponibleSurtido = CType(DT.Rows(0).Item("DisponibleSurtido"), String)

            Else

                _Err = True
                _ErrorStr = "Falta información en la entidad PasilloSurtido" & _
                  " para el IDBodega " & _IDBodega.ToString & _
                  " IDUbicacion " & _IDUbicacion.ToString & _
                  " IDCompania " & _IDCompania.ToString & _
                  " IDProducto " & _IDProducto.ToString

            End If

        End If

        ' Runs whether or not the load succeeded. DT is assigned only in the success branch, so
        ' after a failed query it is still Nothing and is skipped here.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

    End Sub

#End Region

#Region " Procedimientos no Generador "

    'Cuenta los productos asignados a una ubicacion
    Public Function cuentaProductosUbicacion() As Integer
        ' Counts through the same inner joins as the selects, so a row whose Bodega, Ubicacion,
        ' Compania or Producto has no match is not counted. IDBodega and IDUbicacion are quoted,
        ' and the first value returned is converted with CInt. The query goes through a new
        ' DBNew_Class rather than TipoDB, so Comando and Conexion are not applied.
        Dim strSQL As String = Nothing
        Dim db As New DBNew_Class

        strSQL = "SELECT count(*) Conteo"
        strSQL &= " FROM PasilloSurtido AS PS "
        strSQL &= " INNER JOIN Bodega AS B ON PS.IDBodega = B.IDBodega "
        strSQL &= " INNER JOIN Ubicacion AS U ON PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion "
        strSQL &= " INNER JOIN Compania AS C ON PS.IDCompania = C.IDCompania "
        strSQL &= " INNER JOIN Producto AS P ON PS.IDCompania = P.IDCompania AND PS.IDProducto = P.IDProducto "
        strSQL &= " WHERE 1=1 And PS.IDBodega = '" & IDBodega & "' And PS.IDUbicacion = '" & IDUbicacion & "'"

        Return CInt(db.ObtienePrimerDato(strSQL))
    End Function
    'Si hay un solo producto en la ubicacion entrega ese producto
    Public Function ProductoSustitutoUbicacion() As String
        ' Returns the IDProducto of whichever row the query yields first. The query has no ORDER
        ' BY and does not check how many rows matched, so when a location holds several products
        ' the result is not fixed. cuentaProductosUbicacion counts under the same filter. Like
        ' that method, this one ignores Comando and Conexion.
        Dim strSQL As String = Nothing
        Dim db As New DBNew_Class

        strSQL = "SELECT PS.IDProducto"
        strSQL &= " FROM PasilloSurtido AS PS "
        strSQL &= " INNER JOIN Bodega AS B ON PS.IDBodega = B.IDBodega "
        strSQL &= " INNER JOIN Ubicacion AS U ON PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion "
        strSQL &= " INNER JOIN Compania AS C ON PS.IDCompania = C.IDCompania "
        strSQL &= " INNER JOIN Producto AS P ON PS.IDCompania = P.IDCompania AND PS.IDProducto = P.IDProducto "
        strSQL &= " WHERE 1=1 And PS.IDBodega = '" & IDBodega & "' And PS.IDUbicacion = '" & IDUbicacion & "'"

        Return db.ObtienePrimerDato(strSQL)
    End Function
    ''' <summary>
    ''' Works as a query by example. Each field holding a non-default value adds an equality filter,
    ''' so 0 and Nothing mean "any", and 0 itself cannot be searched for. For example, IDBodega 3
    ''' and IDProducto "A1", with everything else cleared, gives WHERE 1=1 AND PS.IDBodega = 3 AND
    ''' PS.IDProducto = 'A1'. Values left over from earlier use still filter, which is why Reinicia
    ''' exists.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim strSQL As String
        Dim DB As Object
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")
        strSQL = "SELECT PS.IDBodega, B.Nombre AS NombreBodega, PS.IDUbicacion, U.IDNave, U.IDArea, U.IDSector," & _
                        " U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, PS.IDCompania, " & _
                        " C.Nombre AS NombreCompania, PS.IDProducto, P.Nombre AS NombreProducto, " & _
                        " PS.IDTipoReposicion, TR.Nombre AS NombreTipoReposicion, PS.Minimo, " & _
                        " PS.Reordenar, PS.Prioridad, PS.DisponibleSurtido" & _
                 " FROM PasilloSurtido AS PS INNER JOIN" & _
                      " Bodega AS B ON PS.IDBodega = B.IDBodega INNER JOIN" & _
                      " Ubicacion AS U ON PS.IDBodega = U.IDBodega AND PS.IDUbicacion = U.IDUbicacion INNER JOIN" & _
                      " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN" & _
                      " Producto AS P ON PS.IDCompania = P.IDCompania AND PS.IDProducto = P.IDProducto INNER JOIN" & _
                      " TipoReposicion AS TR ON PS.IDTipoReposicion = TR.IDTipoReposicion" & _
                 " WHERE 1=1"

        If _IDBodega <> 0 Then
            strSQL = strSQL & " AND PS.IDBodega = " & _IDBodega.ToString
        End If

        If _IDCompania <> 0 Then
            strSQL = strSQL & " AND PS.IDCompania = " & _IDCompania.ToString
        End If

        If _IDUbicacion <> 0 Then
            strSQL = strSQL & " AND PS.IDUbicacion = " & _IDUbicacion.ToString
        End If

        ' VB compares Nothing and an empty string as equal here, so an empty IDProducto adds no
        ' filter either.
        If _IDProducto <> Nothing Then
            strSQL = strSQL & " AND PS.IDProducto = '" & _CadenaSQL(_IDProducto) & "'"
        End If

        If _IDTipoReposicion <> 0 Then
            strSQL = strSQL & " AND PS.IDTipoReposicion = " & _IDTipoReposicion.ToString
        End If

        If _Minimo <> 0 Then
            strSQL = strSQL & " AND Minimo = " & _Minimo.ToString
        End If

        If _Reordenar <> 0 Then
            strSQL = strSQL & " AND PS.Reordenar = " & _Reordenar.ToString
        End If

        If _Prioridad <> 0 Then
            strSQL = strSQL & " AND PS.Prioridad = " & _Prioridad.ToString
        End If

        ' Same Nothing-or-empty rule as IDProducto. _ExistenDisponibles relies on this filter to
        ' limit the search to rows marked "SI".
        If _DisponibleSurtido <> Nothing Then
            strSQL = strSQL & " AND PS.DisponibleSurtido = '" & _CadenaSQL(_DisponibleSurtido) & "'"
        End If

        ' Only the exact text "NO" adds the location condition, which keeps IDBloqueo 1 and
        ' IDEstadoUbicacion 1 or 2.
        If _NoBloqueo <> Nothing Then
            If _NoBloqueo = "NO" Then
                strSQL = strSQL & " AND U.IDBloqueo = 1 and U.IDEstadoUbicacion in (1,2)"
            End If
        End If


        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Comando)
        ElseIf _ConConexion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Conexion)
        Else
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

        Return DS

    End Function

    ''' <summary>
    ''' Turns a combo index into a CampoBusca name. TipoBusqueda ordinals follow the order of the
    ''' names passed in ComboBusqueda, so 6 gives "IDPasillo" and 11 gives "Producto". Any other
    ''' value returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case CInt(TipoBusqueda.IDBodega)
                Return "IDBodega"
            Case CInt(TipoBusqueda.Bodega)
                Return "Bodega"
            Case CInt(TipoBusqueda.IDUbicacion)
                Return "IDUbicacion"
            Case CInt(TipoBusqueda.IDNave)
                Return "IDNave"
            Case CInt(TipoBusqueda.IDArea)
                Return "IDArea"
            Case CInt(TipoBusqueda.IDSector)
                Return "IDSector"
            Case CInt(TipoBusqueda.IDPasillo)
                Return "IDPasillo"
            Case CInt(TipoBusqueda.IDLado)
                Return "IDLado"
            Case CInt(TipoBusqueda.PosX)
                Return "PosX"
            Case CInt(TipoBusqueda.PosY)
                Return "PosY"
            Case CInt(TipoBusqueda.IDProducto)
                Return "IDProducto"
            Case CInt(TipoBusqueda.Producto)
                Return "Producto"
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Assigning Nothing through the setters gives 0 to numbers and Nothing to strings, and Minimo
    ''' and Reordenar pass through rounding as 0. IDEstacion, IDUsuario, FechaDocumento, NoBloqueo,
    ''' Comando, Conexion, the read-only names and both connection flags keep their values.
    ''' </summary>
    Private Sub _Reinicia()

        IDBodega = Nothing
        IDUbicacion = Nothing
        IDCompania = Nothing
        IDProducto = Nothing
        IDTipoReposicion = Nothing
        Minimo = Nothing
        Reordenar = Nothing
        Prioridad = Nothing
        DisponibleSurtido = Nothing

        _Err = Nothing
        _ErrorStr = Nothing

    End Sub

    ''' <summary>
    ''' Returns True when _SeleccionaBuscaGeneral finds at least one row under the current field
    ''' filters. A failed query returns False. The check reads the inherited Err rather than _Err.
    ''' </summary>
    Private Function _TienePasSurtido() As Boolean
        Dim DS As DataSet
        Dim DT As DataTable
        Dim lTiene As Boolean = False

        DS = _SeleccionaBuscaGeneral()

        If Not Err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                lTiene = True
            End If
        End If


        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return lTiene

    End Function

    ''' <summary>
    ''' Sets DisponibleSurtido to "SI" before the general search and leaves it set afterward. A
    ''' later Agrega, Modifica or search on the same object will carry "SI" unless it is reset.
    ''' </summary>
    Private Function _ExistenDisponibles() As Boolean
        Dim DS As DataSet
        Dim DT As DataTable
        Dim lExiste As Boolean = False

        DisponibleSurtido = "SI"
        DS = _SeleccionaBuscaGeneral()

        If Not Err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                lExiste = True
            End If
        End If


        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return lExiste

    End Function

    ''' <summary>
    ''' Sets DisponibleSurtido to 'SI' on every row of the product within the IDBodega and
    ''' IDCompania. IDUbicacion is not part of the filter, so all of the product's locations change
    ''' at once.
    ''' </summary>
    Private Sub _DisponeParaSurtido()

        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")

        strSQL = "UPDATE PasilloSurtido"
        strSQL = strSQL & " SET DisponibleSurtido = 'SI'"
        strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & _IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & _CadenaSQL(_IDProducto) & "'"

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

    End Sub

    ''' <summary>
    ''' The member order must stay aligned with the name list in ComboBusqueda, because
    ''' ComboSeleccion converts these ordinals back to names.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDUbicacion
        IDNave
        IDArea
        IDSector
        IDPasillo
        IDLado
        PosX
        PosY
        IDProducto
        Producto
    End Enum
    ''' <summary>
    ''' Each value selects one SQL builder in _CreaCadenaConsulta, which Selecciona(OpcionConsulta)
    ''' then runs.
    ''' </summary>
    Public Enum TipoConsulta
        ProductoSustituo
        ConPermisoUsuario
        SeleccionaPorUbicacion
        PickingParaSurtido
        ProductosDeDocumentoPorFecha
        ProductoTipoReposicion
        PorMenorInventario
    End Enum
    ''' <summary>
    ''' Selects which columns _CreaCuentaCondicion filters on. MaxPrioridad returns the highest
    ''' Prioridad in the Bodega instead of a count.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorUbicacion
        CuentaPorProducto
        CuentaPorLlaveTipoReposicion
        CuentaPorProductoTipoReposicion
        CuentaPorBodegaProducto
        MaxPrioridad
    End Enum
    ''' <summary>
    ''' Every case returns its value under the alias nRegistros, so _CuentaPorCondicion reads a
    ''' single column. For example, CuentaPorProducto counts across all Bodegas and Ubicaciones for
    ''' the IDCompania and IDProducto. A value outside the cases leaves strSQL as Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String
        Dim PrefijoTabla As String
        ' Reads the first value of the appSetting "strDB". GetValues returns Nothing for a missing
        ' key, and the GetValue call then throws before any SQL is built.
        PrefijoTabla = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        Select Case OpcionCuenta

            Case PasilloSurtido_Class.OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM PasilloSurtido"
                strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString
                strSQL = strSQL & " AND IDUbicacion = " & _IDUbicacion.ToString
                strSQL = strSQL & " AND IDCompania = " & _IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & _CadenaSQL(_IDProducto) & "'"

            Case PasilloSurtido_Class.OpcionCuenta.CuentaPorUbicacion
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM PasilloSurtido"
                strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString
                strSQL = strSQL & " AND IDUbicacion = " & _IDUbicacion.ToString

            Case PasilloSurtido_Class.OpcionCuenta.CuentaPorProducto
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM PasilloSurtido"
                strSQL = strSQL & " WHERE IDCompania = " & _IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & _CadenaSQL(_IDProducto) & "'"

            Case PasilloSurtido_Class.OpcionCuenta.CuentaPorLlaveTipoReposicion
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM PasilloSurtido"
                strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString
                strSQL = strSQL & " AND IDUbicacion = " & _IDUbicacion.ToString
                strSQL = strSQL & " AND IDCompania = " & _IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & _CadenaSQL(_IDProducto) & "'"
                strSQL = strSQL & " AND IDTipoReposicion = " & _IDTipoReposicion.ToString

            Case PasilloSurtido_Class.OpcionCuenta.CuentaPorProductoTipoReposicion
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM PasilloSurtido"
                strSQL = strSQL & " WHERE IDCompania = " & _IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & _CadenaSQL(_IDProducto) & "'"
                strSQL = strSQL & " AND IDTipoReposicion = " & _IDTipoReposicion.ToString

            Case PasilloSurtido_Class.OpcionCuenta.CuentaPorBodegaProducto
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM PasilloSurtido"
                strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString
                strSQL = strSQL & " AND IDCompania = " & _IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & _CadenaSQL(_IDProducto) & "'"

            ' MAX over no rows yields NULL, which _CuentaPorCondicion turns into 0.
            Case PasilloSurtido_Class.OpcionCuenta.MaxPrioridad
                strSQL = "SELECT Max(Prioridad) AS nRegistros"
                strSQL = strSQL & " FROM PasilloSurtido"
                strSQL = strSQL & " WHERE IDBodega = " & _IDBodega.ToString

        End Select

        Return strSQL

    End Function
    ''' <summary>
    ''' Runs the counting SQL with the usual Comando, then Conexion, then default choice. It returns
    ''' nRegistros from the first row as an Integer widened to Double. The result is 0 on query
    ''' failure, an empty result or NULL, and the error state is copied to _Err and _ErrorStr.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim strSQL As String
        Dim DB As Object
        Dim DS As DataSet
        Dim cuenta As Integer = 0
        Dim DT As DataTable
        Dim cadOuter As String

        DB = TipoDB("strConnSQL")

        cadOuter = CadenaOuter()

        ' strSQL starts as Nothing, and & treats Nothing as empty, so this yields exactly the
        ' builder's text.
        strSQL &= _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Comando)
        ElseIf _ConConexion Then
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido", Conexion)
        Else
            DS = DB.SeleccionaDB(strSQL, "PasilloSurtido")
        End If

        ' Valida si existio algun problema en la lectura de datos
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        If Not DB.err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' IIf evaluates both arms before choosing. A NULL picks Nothing, and CInt(Nothing)
                ' is 0, so MaxPrioridad on a Bodega with no rows returns 0.
                cuenta = CInt(IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0).Item("nRegistros")))
            End If
        Else
            'Asigna valores de error para que se vea el mensaje del error
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        End If

        DB = Nothing

        If DS Is Nothing = False Then
            DS.Dispose()
            DS = Nothing
        End If
        If DT Is Nothing = False Then
            DT.Dispose()
            DT = Nothing
        End If

        Return cuenta

    End Function

#End Region

    ''' <summary>
    ''' Makes sure a PasilloSurtido row exists for this object's key. A second instance loads the
    ''' key. If its SeleccionaProceso reports an error, the Ubicacion is loaded, its IDUsoUbicacion
    ''' is set to 2 and saved, and a row is inserted with IDTipoReposicion 2, Minimo 1,
    ''' DisponibleSurtido "SI", Prioridad from PrioridadPS and Reordenar equal to Capacidad minus 1.
    ''' For example, Capacidad 10 gives Reordenar 9. The method returns True when the row already
    ''' existed or the insert worked; otherwise it sets only _ErrorStr and returns False. Neither
    ''' helper receives Comando or Conexion.
    ''' </summary>
    Private Function _PickingDinamico() As Boolean
        Dim pasillo As New PasilloSurtido_Class
        Dim variables As New VariablesRF_Class
        Dim ubicacion As New Ubicacion_Class
        Dim cnj As New Conjunto_Class
        Dim exito As Boolean = False
        Try
            pasillo.IDBodega = Me.IDBodega
            pasillo.IDCompania = Me.IDCompania
            pasillo.IDProducto = Me.IDProducto
            pasillo.IDUbicacion = Me.IDUbicacion
            ' When no row is found, SeleccionaProceso leaves pasillo's key values as set above, so
            ' the later Agrega inserts under that same key.
            pasillo.SeleccionaProceso()
            If pasillo.Err = True Then
                ubicacion.IDBodega = IDBodega
                ubicacion.IDUbicacion = IDUbicacion
                ubicacion.SeleccionaProceso()
                If Not ubicacion.Err Then
                    ubicacion.IDUsoUbicacion = 2
                    ubicacion.Modifica()
                    If Not ubicacion.Err Then
                        pasillo.IDTipoReposicion = 2
                        pasillo.Minimo = 1
                        pasillo.DisponibleSurtido = "SI"
                        ' A PrioridadPS of 0 becomes 1, and any other value is used as is.
                        pasillo.Prioridad = CInt(IIf(ubicacion.PrioridadPS = 0, 1, ubicacion.PrioridadPS))
                        pasillo.Reordenar = ubicacion.Capacidad - 1
                        ' Agrega overwrites pasillo's _Err with the insert's outcome, so the check
                        ' below reads that result rather than the earlier miss.
                        pasillo.Agrega()
                        If pasillo.Err = False Then
                            exito = True
                        Else
                            _ErrorStr = pasillo.ErrorStr
                        End If
                    Else
                        _ErrorStr = ubicacion.ErrorStr
                    End If
                Else
                    _ErrorStr = ubicacion.ErrorStr
                End If
            Else
                exito = True
            End If
        Catch ex As Exception
            ' Any exception's message goes to _ErrorStr, and exito stays False.
            _ErrorStr = ex.Message
        End Try

        pasillo = Nothing
        Return exito
    End Function
    'Crea la cadena para seleccionar los productos que fueron sustituidos
    Private Function _CreaCadenaProductoSustituto() As String
        ' Builds the ProductoSustituo query for IDEstacion. It lists the products at that
        ' station's EstacionUbicacion locations whose Minimo is at least the summed
        ' Conjunto.Cantidad there, with no Conjunto rows counting as 0. For example, Minimo 5 with
        ' quantities 2 and 2 sums to 4 and is listed, while a sum of 6 is not. Rows are ordered by
        ' how many DetalleTareaSurtido rows name the location as IDUbicacionOrigen, most first.
        ' Each label reads like 'Ubicación: 12 | Producto: A1 | ' followed by the product name.
        Return "select ('Ubicación: ' + CONVERT(varchar(12),U.IDUbicacion) + ' | Producto: ' + PS.IDProducto + ' | ' + P.Nombre) Producto,P.Nombre 'NombreProducto'," & _
               " PS.IDProducto,PS.IDBodega,U.IDUbicacion,PS.IDCompania from EstacionUbicacion E" & _
               vbTab & " inner join Ubicacion U on E.IDBodega = U.IDBodega and E.IDUbicacion = U.IDUbicacion" & _
               vbTab & " inner join PasilloSurtido PS on PS.IDBodega = U.IDBodega and PS.IDUbicacion = U.IDUbicacion " & _
               vbTab & " inner join Producto P on PS.IDCompania = P.IDCompania and P.IDProducto = PS.IDProducto" & _
               vbTab & " left join Conjunto C on PS.IDUbicacion = C.IDUbicacion and PS.IDBodega = C.IDBodega and PS.IDProducto = C.IDProducto and PS.IDCompania = C.IDCompania " & _
               "        Where E.IDEstacion = '" & IDEstacion & "'" & _
               " group by U.IDUbicacion,PS.Minimo,Ps.IDProducto,P.Nombre,PS.IDCompania,PS.IDBodega,PS.IDUbicacion" & _
               "        having(PS.Minimo >= ISNULL(sum(C.Cantidad), 0))" & _
               " order by (" & _
               " " & vbTab & "select count(*) from DetalleTareaSurtido DTS where DTS.IDCompania = PS.IDCompania and DTS.IDBodega = PS.IDBodega and PS.IDProducto = DTS.IDProducto" & _
               " " & vbTab & "and DTS.IDUbicacionOrigen = PS.IDUbicacion" & _
               " ) Desc"
    End Function

    'Duplica las comillas simples para usar el valor dentro de una literal de texto SQL
    Private Shared Function _CadenaSQL(ByVal Valor As String) As String
        ' Nothing passes through unchanged. Otherwise each quote is doubled, so a'b becomes a''b.
        ' Being Shared, it reads no instance state.
        If Valor Is Nothing Then
            Return Valor
        End If
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Public entry to _PickingDinamico. Read the result together with ErrorStr, since failures set
    ''' only the message.
    ''' </summary>
    Public Function PickingDinamico() As Boolean
        Return _PickingDinamico()
    End Function
    Public Sub Agrega()

        _Agrega()

    End Sub

    Public Sub Elimina()

        _Elimina()

    End Sub

    Public Sub Modifica()

        _Modifica()

    End Sub

    ''' <summary>
    ''' Lists rows for every Bodega, filtered by IDCompania when it is non-zero and sorted by
    ''' CampoOrdena and TipoOrdena.
    ''' </summary>
    Public Function Selecciona() As DataSet

        Return _Selecciona()

    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        Return _Selecciona(OpcionConsulta)

    End Function

    Public Function SeleccionaLlave() As DataSet

        Return _SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca() As DataSet

        Return _SeleccionaBusca()

    End Function

    ''' <summary>
    ''' After this call, check Err: it is True both when the query fails and when no row matches the
    ''' key.
    ''' </summary>
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet

        Return _SeleccionaBuscaGeneral()

    End Function

    ''' <summary>
    ''' Lists the search fields in the same order as TipoBusqueda, so a selected index maps back
    ''' through ComboSeleccion to the matching CampoBusca name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        _ComboBusqueda("IDBodega, Bodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosX, PosY, IDProducto, Producto", ddlBusqueda)

    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        Return _ComboSeleccion(Seleccion)

    End Function

    Public Sub Reinicia()

        _Reinicia()

    End Sub

    Public Function TienePasSurtido() As Boolean

        Return _TienePasSurtido()

    End Function

    Public Function ExistenDisponibles() As Boolean

        Return _ExistenDisponibles()

    End Function

    Public Sub DisponeParaSurtido()

        _DisponeParaSurtido()

    End Sub

    ''' <summary>
    ''' Returns a count, or the maximum Prioridad for MaxPrioridad, as a Double. It is 0 when the
    ''' query fails or finds nothing.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        Return _CuentaPorCondicion(OpcionCuenta)

    End Function


End Class
