''' <summary>
''' Maps one warehouse location row of the Ubicacion table onto properties and builds the SQL text
''' that inserts, updates, deletes, counts, searches and reserves such rows. Callers set keys,
''' filters and sort fields as properties first, then call a method; the SeleccionaProceso overloads
''' write a loaded row back into the same properties. Most calls get a helper from
''' TipoDB("strConnSQL"). They route through Comando if one was assigned, else through Conexion,
''' else through the helper's own connection, and copy the helper's Err and ErrorStr into _Err and
''' _ErrorStr. ProcesaBloque chains Agrega, Modifica and Elimina over several calls that share one
''' transaction object passed by reference.
''' </summary>
Public Class Ubicacion_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command of an open transaction. Assigning it through Comando also raises _EsTransaccion, and
    ''' from then on every EjecutaDB and SeleccionaDB call below passes this command along.
    ''' </summary>
    Private _Comando As Object
    Private _EsTransaccion As Boolean = False
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(value As Object)
            _Comando = value
            ' No member of this class sets the flag back to False. Once any command has been
            ' assigned, all later statements on this object go through whatever Comando holds at
            ' that moment.
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Only the select and count methods consult _Conexion, and only when no Comando has been
    ''' assigned. Insert, update and delete ignore it.
    ''' </summary>
    Private _Conexion As Object
    Private _ConConexion As Boolean = False
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(value As Object)
            _Conexion = value
            _ConConexion = True
        End Set
    End Property

    ''' <summary>
    ''' A location is identified by IDBodega plus IDUbicacion. Every update, delete and key lookup
    ''' below filters on both columns together.
    ''' </summary>
    Private _IDBodega As Integer
    Private _IDUbicacion As Long
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    ''' <summary>
    ''' Pasillo identifiers are text, so the SQL quotes them and escapes them through _Comillas. The
    ''' other hierarchy IDs are written as bare numbers.
    ''' </summary>
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _IDBloqueo As Integer
    Private _IDVolumen As Integer
    Private _IDGrupoUbicacion As Integer
    Private _IDUsoUbicacion As Integer
    Private _IDTipoUbicacion As Integer
    Private _IDEstadoUbicacion As Integer
    Private _PosX As Integer
    Private _PosY As Integer
    Private _Capacidad As Integer
    ''' <summary>
    ''' Zero means no priority. _Agrega and _Modifica write 0 as NULL, and _SeleccionaProceso turns
    ''' a NULL back into 0, so the value round-trips.
    ''' </summary>
    Private _PrioridadPS As Integer
    Private _NombreUbicacion As String
    ''' <summary>
    ''' IDCompania and IDProducto only act as query filters on Conjunto, Fila, PasilloSurtido and
    ''' UsuarioBodegaCompania. No insert or update of Ubicacion writes them.
    ''' </summary>
    Private _IDCompania As Integer
    Private _IDProducto As String
    ''' <summary>
    ''' PosXI..PosXF and PosYI..PosYF are inclusive bounds of the rectangle searched by the
    ''' AlmacenGeneral and RangoLocalidad queries.
    ''' </summary>
    Private _PosXI As Integer
    Private _PosYI As Integer
    Private _PosXF As Integer
    Private _PosYF As Integer
    ''' <summary>
    ''' This text is pasted verbatim inside IN (...). It must therefore be a non-empty
    ''' comma-separated list of numbers, such as "1,2", which yields IN (1,2).
    ''' </summary>
    Private _ListaUsoUbicacion As String

    ''' <summary>
    ''' The Nombre* fields are filled only by the SeleccionaProceso overloads from the joined
    ''' catalog tables, and callers can only read them.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreNave As String
    Private _NombreArea As String
    Private _NombreSector As String
    Private _NombrePasillo As String
    Private _NombreBloqueo As String
    Private _Volumen As Double
    Private _NombreGrupo As String
    Private _NombreUso As String
    Private _NombreTipo As String
    Private _NombreEstado As String
    Private _ListaEstadoInventario As String
    ''' <summary>
    ''' Used together with IDCompania by SeleccionaBuscaGeneral to limit results to the bodegas
    ''' listed for that user in UsuarioBodegaCompania.
    ''' </summary>
    Private _IDUsuario As String


    ''' <summary>
    ''' These hold the "SI"/"NO" flags received by ProcesaBloque. _ProcesaBloque compares them
    ''' against those exact uppercase strings.
    ''' </summary>
    Private _InicioTransaccion As String
    Private _FinTransaccion As String
    ''' <summary>
    ''' Transaction helper shared across chained ProcesaBloque calls. The code here uses its cmd,
    ''' commit, rollback, Err and ErrorStr members.
    ''' </summary>
    Private _TransaccionDB As Object

    ''' <summary>
    ''' _SeleccionaBusca compares CampoBusca against the member names, and _ComboSeleccion maps the
    ''' numeric values (IDBodega = 0 through NombreUbicacion = 17) back to those names.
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
        IDUsoUbicacion
        Uso
        IDTipoUbicacion
        Tipo
        IDEstadoUbicacion
        Estado
        PosX
        PosY
        Capacidad
        NombreUbicacion
    End Enum

    ''' <summary>
    ''' TipoModificacion and TipoModifica exist so that the enum type of the argument picks which
    ''' Modifica overload, and which _CreaCadenaModificacion, runs.
    ''' </summary>
    Public Enum TipoModificacion
        EstadoUbicacion
        Bloqueo
    End Enum

    Public Enum TipoModifica
        Bloqueo
    End Enum

    ''' <summary>
    ''' Agrega = 0, Modifica = 1 and Elimina = 2. ProcesaBloque receives these as a plain Integer
    ''' and converts it to this enum.
    ''' </summary>
    Private Enum TipoOperacion
        Agrega
        Modifica
        Elimina
    End Enum

    ''' <summary>
    ''' Nothing is initialised here, so numeric properties start at 0 and strings at Nothing. The "0
    ''' or Nothing means no filter" tests in the search and count methods depend on that.
    ''' </summary>
    Public Sub New()

    End Sub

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

    Public Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
        Set(ByVal Value As Integer)
            _IDNave = Value
        End Set
    End Property

    Public Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
        Set(ByVal Value As Integer)
            _IDArea = Value
        End Set
    End Property

    Public Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
        Set(ByVal Value As Integer)
            _IDSector = Value
        End Set
    End Property

    Public Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
        Set(ByVal Value As String)
            _IDPasillo = Value
        End Set
    End Property

    Public Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
        Set(ByVal Value As Integer)
            _IDLado = Value
        End Set
    End Property

    Public Property IDBloqueo() As Integer
        Get
            Return _IDBloqueo
        End Get
        Set(ByVal Value As Integer)
            _IDBloqueo = Value
        End Set
    End Property

    Public Property IDVolumen() As Integer
        Get
            Return _IDVolumen
        End Get
        Set(ByVal Value As Integer)
            _IDVolumen = Value
        End Set
    End Property

    Public Property IDGrupoUbicacion() As Integer
        Get
            Return _IDGrupoUbicacion
        End Get
        Set(ByVal Value As Integer)
            _IDGrupoUbicacion = Value
        End Set
    End Property

    Public Property IDUsoUbicacion() As Integer
        Get
            Return _IDUsoUbicacion
        End Get
        Set(ByVal Value As Integer)
            _IDUsoUbicacion = Value
        End Set
    End Property

    Public Property IDTipoUbicacion() As Integer
        Get
            Return _IDTipoUbicacion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoUbicacion = Value
        End Set
    End Property

    Public Property IDEstadoUbicacion() As Integer
        Get
            Return _IDEstadoUbicacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoUbicacion = Value
        End Set
    End Property

    Public Property PosX() As Integer
        Get
            Return _PosX
        End Get
        Set(ByVal Value As Integer)
            _PosX = Value
        End Set
    End Property

    Public Property PosY() As Integer
        Get
            Return _PosY
        End Get
        Set(ByVal Value As Integer)
            _PosY = Value
        End Set
    End Property

    Public Property Capacidad() As Integer
        Get
            Return _Capacidad
        End Get
        Set(ByVal Value As Integer)
            _Capacidad = Value
        End Set
    End Property

    Public Property PrioridadPS() As Integer
        Get
            Return _PrioridadPS
        End Get
        Set(ByVal Value As Integer)
            _PrioridadPS = Value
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

    Public Property PosXI() As Integer
        Get
            Return _PosXI
        End Get
        Set(ByVal Value As Integer)
            _PosXI = Value
        End Set
    End Property

    Public Property PosYI() As Integer
        Get
            Return _PosYI
        End Get
        Set(ByVal Value As Integer)
            _PosYI = Value
        End Set
    End Property

    Public Property PosXF() As Integer
        Get
            Return _PosXF
        End Get
        Set(ByVal Value As Integer)
            _PosXF = Value
        End Set
    End Property

    Public Property PosYF() As Integer
        Get
            Return _PosYF
        End Get
        Set(ByVal Value As Integer)
            _PosYF = Value
        End Set
    End Property

    Public Property ListaUsoUbicacion() As String
        Get
            Return _ListaUsoUbicacion
        End Get
        Set(ByVal Value As String)
            _ListaUsoUbicacion = Value
        End Set
    End Property

    Public Property Volumen() As Double
        Get
            Return _Volumen
        End Get
        Set(ByVal Value As Double)
            _Volumen = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreNave() As String
        Get
            Return _NombreNave
        End Get
    End Property

    Public ReadOnly Property NombreArea() As String
        Get
            Return _NombreArea
        End Get
    End Property

    Public ReadOnly Property NombreSector() As String
        Get
            Return _NombreSector
        End Get
    End Property

    Public ReadOnly Property NombrePasillo() As String
        Get
            Return _NombrePasillo
        End Get
    End Property

    Public ReadOnly Property NombreBloqueo() As String
        Get
            Return _NombreBloqueo
        End Get
    End Property

    Public ReadOnly Property NombreGrupo() As String
        Get
            Return _NombreGrupo
        End Get
    End Property

    Public ReadOnly Property NombreUso() As String
        Get
            Return _NombreUso
        End Get
    End Property

    Public ReadOnly Property NombreTipo() As String
        Get
            Return _NombreTipo
        End Get
    End Property

    Public ReadOnly Property NombreEstado() As String
        Get
            Return _NombreEstado
        End Get
    End Property

    Public Property ListaEstadoInventario() As String
        Get
            Return _ListaEstadoInventario
        End Get
        Set(ByVal Value As String)
            _ListaEstadoInventario = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property NombreUbicacion() As String
        Get
            Return _NombreUbicacion
        End Get
        Set(ByVal Value As String)
            _NombreUbicacion = Value
        End Set
    End Property

    Private Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property

    Private Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property

    Private Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so that a value can sit inside a SQL string literal; for example
    ''' A'1 becomes A''1, written as 'A''1'.
    ''' </summary>
    Private Function _Comillas(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Inserts one row built entirely from the current properties. IDUbicacion is not generated
    ''' here and must be set beforehand, together with IDBodega.
    ''' </summary>
    Private Sub _Agrega()
        Dim strConn As Object
        Dim cSQL As String

        strConn = TipoDB("strConnSQL")

        cSQL = "INSERT INTO Ubicacion(IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado,"
        cSQL = cSQL & " IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion,"
        cSQL = cSQL & " IDEstadoUbicacion, PosX, PosY, Capacidad, PrioridadPS, NombreUbicacion)"
        cSQL = cSQL & " VALUES (" & IDBodega.ToString & "," & IDUbicacion.ToString & ","
        cSQL = cSQL & IDNave.ToString & "," & IDArea.ToString & "," & IDSector.ToString & ",'"
        cSQL = cSQL & _Comillas(IDPasillo) & "'," & IDLado.ToString & "," & IDBloqueo.ToString & ","
        cSQL = cSQL & IDVolumen.ToString & "," & IDGrupoUbicacion.ToString & ","
        cSQL = cSQL & IDUsoUbicacion.ToString & "," & IDTipoUbicacion.ToString & ","
        cSQL = cSQL & IDEstadoUbicacion.ToString & "," & PosX.ToString & "," & PosY.ToString & ","
        ' A PrioridadPS of 0 goes in as NULL, while for example 3 goes in as 3.
        cSQL = cSQL & Capacidad.ToString & "," & IIf(PrioridadPS = 0, "NULL", PrioridadPS.ToString) & ","
        ' In VB, comparing a String with Nothing is also True for an empty string. Both Nothing
        ' and "" therefore store NULL rather than an empty name.
        cSQL = cSQL & IIf(NombreUbicacion = Nothing, "NULL", "'" & _Comillas(NombreUbicacion) & "'") & ")"


        ' With a command assigned, the insert joins that transaction; otherwise the helper runs it
        ' on its own.
        If _EsTransaccion Then
            strConn.EjecutaDB(cSQL, Comando)
        Else
            strConn.EjecutaDB(cSQL)
        End If

        ' The helper's error state is copied after every statement, so callers check Err and
        ' ErrorStr on this object rather than catching exceptions.
        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)

    End Sub

    ''' <summary>
    ''' Removes exactly the row keyed by IDBodega and IDUbicacion; no other property takes part.
    ''' </summary>
    Private Sub _Elimina()
        Dim strConn As Object
        Dim cSQL As String

        strConn = TipoDB("strConnSQL")

        cSQL = "DELETE FROM Ubicacion"
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString

        If _EsTransaccion Then
            strConn.EjecutaDB(cSQL, Comando)
        Else
            strConn.EjecutaDB(cSQL)
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)
    End Sub

    ''' <summary>
    ''' Builds a single-column UPDATE: either IDEstadoUbicacion or IDBloqueo, always restricted to
    ''' the current key.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModifica As TipoModificacion) As String
        Dim cSQL As String

        cSQL = "UPDATE Ubicacion SET"

        Select Case OpcionModifica
            Case TipoModificacion.EstadoUbicacion
                cSQL = cSQL & " IDEstadoUbicacion = " & IDEstadoUbicacion.ToString
                cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString
            Case TipoModificacion.Bloqueo
                cSQL = cSQL & " IDBloqueo = " & IDBloqueo.ToString
                cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        End Select

        Return cSQL
    End Function

    ''' <summary>
    ''' Runs the one-column update chosen by the TipoModificacion value, leaving every other column
    ''' of the row untouched.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim strConn As Object
        Dim cSQL As String

        strConn = TipoDB("strConnSQL")

        cSQL = _CreaCadenaModificacion(OpcionModifica)
        If _EsTransaccion Then
            strConn.EjecutaDB(cSQL, Comando)
        Else
            strConn.EjecutaDB(cSQL)
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)
    End Sub

    ''' <summary>
    ''' Rewrites every non-key column from the properties. Any property the caller has not loaded,
    ''' for instance through SeleccionaProceso, is written as 0 or NULL. The key columns appear only
    ''' in WHERE, so this cannot move a row to another key.
    ''' </summary>
    Private Sub _Modifica()
        Dim strConn As Object
        Dim cSQL As String

        strConn = TipoDB("strConnSQL")

        cSQL = "UPDATE Ubicacion"
        cSQL = cSQL & " SET IDNave         = " & IDNave.ToString & ","
        cSQL = cSQL & "  IDArea            = " & IDArea.ToString & ","
        cSQL = cSQL & "  IDSector          = " & IDSector.ToString & ","
        cSQL = cSQL & "  IDPasillo         = '" & _Comillas(IDPasillo) & "',"
        cSQL = cSQL & "  IDLado            = " & IDLado.ToString & ","
        cSQL = cSQL & "  IDBloqueo         = " & IDBloqueo.ToString & ","
        cSQL = cSQL & "  IDVolumen         = " & IDVolumen.ToString & ","
        cSQL = cSQL & "  IDGrupoUbicacion  = " & IDGrupoUbicacion.ToString & ","
        cSQL = cSQL & "  IDUsoUbicacion    = " & IDUsoUbicacion.ToString & ","
        cSQL = cSQL & "  IDTipoUbicacion   = " & IDTipoUbicacion.ToString & ","
        cSQL = cSQL & "  IDEstadoUbicacion = " & IDEstadoUbicacion.ToString & ","
        cSQL = cSQL & "  PosX              = " & PosX.ToString & ","
        cSQL = cSQL & "  PosY              = " & PosY.ToString & ","
        cSQL = cSQL & "  Capacidad         = " & Capacidad.ToString & ","
        cSQL = cSQL & "  PrioridadPS       = " & IIf(PrioridadPS = 0, "NULL", PrioridadPS.ToString) & ","
        cSQL = cSQL & "  NombreUbicacion   = " & IIf(NombreUbicacion = Nothing, "NULL", "'" & _Comillas(NombreUbicacion) & "'")
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString


        If _EsTransaccion Then
            strConn.EjecutaDB(cSQL, Comando)
        Else
            strConn.EjecutaDB(cSQL)
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)
    End Sub

    ''' <summary>
    ''' The TipoModifica variant knows only Bloqueo and produces the same statement as
    ''' TipoModificacion.Bloqueo.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModificacion As TipoModifica) As String
        Dim cSQL As String

        Select Case OpcionModificacion
            Case TipoModifica.Bloqueo
                cSQL = " UPDATE Ubicacion SET IDBloqueo = " & IDBloqueo.ToString
                cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        End Select
        Return cSQL
    End Function

    ''' <summary>
    ''' Executes the TipoModifica statement through the same command or default routing as the other
    ''' writes.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModificacion As TipoModifica)
        Dim strConn As Object
        Dim cSQL As String

        strConn = TipoDB("strConnSQL")

        cSQL = _CreaCadenaModificacion(OpcionModificacion)
        If _EsTransaccion Then
            strConn.EjecutaDB(cSQL, Comando)
        Else
            strConn.EjecutaDB(cSQL)
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)
    End Sub

    ''' <summary>
    ''' Resets every location of the bodega, not one row, to IDBloqueo = 1 and IDEstadoUbicacion =
    ''' 1. A value of 1 is what _Aparta accepts as free to reserve.
    ''' </summary>
    Private Sub _IniciaUbicacion()
        Dim strConn As Object
        Dim cSQL As String

        strConn = TipoDB("strConnSQL")

        cSQL = "UPDATE Ubicacion"
        cSQL = cSQL & " SET IDBloqueo      = 1,"
        cSQL = cSQL & "  IDEstadoUbicacion = 1"
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString


        If _EsTransaccion Then
            strConn.EjecutaDB(cSQL, Comando)
        Else
            strConn.EjecutaDB(cSQL)
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)
    End Sub

    ''' <summary>
    ''' Returns all locations of all bodegas with the names of every level and catalog, sorted by
    ''' CampoOrdena and TipoOrdena.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim strConn As Object
        Dim cSQL As String
        Dim dstTabla As DataSet

        strConn = TipoDB("strConnSQL")

        cSQL = "SELECT  U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea, A.Nombre AS NombreArea, U.IDSector, "
        cSQL = cSQL & " S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo, U.IDLado, U.IDBloqueo, BQ.Nombre AS NombreBloqueo, U.IDVolumen, V.Volumen, "
        cSQL = cSQL & " U.IDGrupoUbicacion, GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso, U.IDTipoUbicacion, TU.Nombre AS NombreTipo, "
        cSQL = cSQL & " U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad, U.NombreUbicacion"
        ' The join walks the hierarchy Nave, Bodega, Area, Sector, Pasillo, Lado, Ubicacion,
        ' matching every parent key column. A location with any missing parent row drops out of
        ' the result.
        cSQL = cSQL & " FROM Nave AS N INNER JOIN"
        cSQL = cSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        cSQL = cSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        cSQL = cSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        cSQL = cSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        cSQL = cSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        cSQL = cSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        cSQL = cSQL & " Ubicacion AS U ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND L.IDPasillo = U.IDPasillo AND "
        cSQL = cSQL & " L.IDLado = U.IDLado INNER JOIN"
        ' The catalog joins are also inner joins, so a location whose IDBloqueo, IDVolumen, group,
        ' use, type or state has no catalog row is left out.
        cSQL = cSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        cSQL = cSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        cSQL = cSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        cSQL = cSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        cSQL = cSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        cSQL = cSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion"
        ' CampoOrdena must name something that can follow ORDER BY in this SELECT, and TipoOrdena
        ' is appended after it as given. With an empty CampoOrdena, nothing follows ORDER BY.
        cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        ' Routing priority: a transaction command wins over an explicit connection, and only
        ' without either does the helper use its own connection.
        If _EsTransaccion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Comando)
        ElseIf _ConConexion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Conexion)
        Else
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion")
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)

        Return dstTabla
    End Function

    ''' <summary>
    ''' Builds the lookup of one location by its full hierarchy position plus PosX and PosY. This
    ''' query returns every column, including PrioridadPS, that _SeleccionaProceso(OpcionConsulta)
    ''' reads back.
    ''' </summary>
    Private Function _CreaCadenaPorCoordenadas() As String
        Dim cSQL As String

        cSQL = "SELECT  U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea, A.Nombre AS NombreArea, U.IDSector, "
        cSQL = cSQL & " S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo, U.IDLado, U.IDBloqueo, BQ.Nombre AS NombreBloqueo, U.IDVolumen, V.Volumen, "
        cSQL = cSQL & " U.IDGrupoUbicacion, GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso, U.IDTipoUbicacion, TU.Nombre AS NombreTipo, "
        cSQL = cSQL & " U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad, U.NombreUbicacion, U.PrioridadPS"
        cSQL = cSQL & " FROM Nave AS N INNER JOIN"
        cSQL = cSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        cSQL = cSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        cSQL = cSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        cSQL = cSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        cSQL = cSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        cSQL = cSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        cSQL = cSQL & " Ubicacion AS U ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND L.IDPasillo = U.IDPasillo AND "
        cSQL = cSQL & " L.IDLado = U.IDLado INNER JOIN"
        cSQL = cSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        cSQL = cSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        cSQL = cSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        cSQL = cSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        cSQL = cSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        cSQL = cSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion"
        cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND U.IDNave = " & IDNave.ToString
        cSQL = cSQL & " AND U.IDArea = " & IDArea.ToString
        cSQL = cSQL & " AND U.IDSector = " & IDSector.ToString
        cSQL = cSQL & " AND U.IDPasillo = '" & _Comillas(IDPasillo) & "'"
        cSQL = cSQL & " AND U.IDLado = " & IDLado.ToString
        cSQL = cSQL & " AND U.PosX = " & PosX.ToString
        cSQL = cSQL & " AND U.PosY = " & PosY.ToString

        Return cSQL
    End Function

    ''' <summary>
    ''' Turns an OpcionConsulta value into the full SELECT text for _Selecciona(OpcionConsulta),
    ''' using whichever properties that option filters on.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim cSQL As String

        Select Case OpcionConsulta

            ' EnFila: locations of the bodega matching the given lock, use, type and state whose
            ' IDUbicacion is listed in Fila for the same bodega, company and product.
            Case Ubicacion_Class.OpcionConsulta.EnFila  'Ubicaciones en fila
                cSQL = "SELECT DISTINCT U.IDBodega, U.IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo,"
                cSQL = cSQL & " U.IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion,"
                cSQL = cSQL & " PosX, PosY, Capacidad, U.NombreUbicacion, V.Volumen "
                cSQL = cSQL & " FROM Ubicacion AS U INNER JOIN"
                ' The CROSS JOIN repeats each location once for every Conjunto row of the company
                ' and product. DISTINCT collapses those repeats, and the join yields no rows at
                ' all when no such Conjunto row exists.
                cSQL = cSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen CROSS JOIN"
                cSQL = cSQL & " Conjunto AS C"
                cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDBloqueo = " & IDBloqueo.ToString
                cSQL = cSQL & " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString
                cSQL = cSQL & " AND IDTipoUbicacion = " & IDTipoUbicacion.ToString
                cSQL = cSQL & " AND IDEstadoUbicacion = " & IDEstadoUbicacion.ToString
                cSQL = cSQL & " AND C.IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND C.IDProducto = '" & _Comillas(IDProducto) & "'"
                ' Fila is filtered on bodega, company and product, so a location listed there for
                ' another product does not qualify.
                cSQL = cSQL & " AND U.IDUbicacion IN (SELECT IDUbicacion FROM Fila"
                cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND IDProducto = '" & _Comillas(IDProducto) & "')"
                cSQL = cSQL & " ORDER BY U.IDUbicacion"

            ' NoEnFila: locations that actually hold the product in Conjunto and match the
            ' filters, but are not listed in Fila for that bodega, company and product.
            Case Ubicacion_Class.OpcionConsulta.NoEnFila  'Ubicaciones no en fila
                cSQL = "SELECT DISTINCT U.IDBodega, U.IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo,"
                cSQL = cSQL & " U.IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion,"
                cSQL = cSQL & " PosX, PosY, Capacidad, U.NombreUbicacion, V.Volumen "
                cSQL = cSQL & " FROM Ubicacion AS U INNER JOIN"
                ' Here Conjunto is joined on the location itself, so only locations that hold the
                ' product appear. DISTINCT removes repeats when a location has several Conjunto
                ' rows.
                cSQL = cSQL & " Conjunto AS C ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion INNER JOIN"
                cSQL = cSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen"
                cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDBloqueo = " & IDBloqueo.ToString
                cSQL = cSQL & " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString
                cSQL = cSQL & " AND IDTipoUbicacion = " & IDTipoUbicacion.ToString
                cSQL = cSQL & " AND IDEstadoUbicacion = " & IDEstadoUbicacion.ToString
                cSQL = cSQL & " AND C.IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND C.IDProducto = '" & _Comillas(IDProducto) & "'"
                cSQL = cSQL & " AND U.IDUbicacion NOT IN (SELECT IDUbicacion FROM Fila"
                cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND IDProducto = '" & _Comillas(IDProducto) & "')"
                cSQL = cSQL & " ORDER BY U.IDUbicacion"

            ' AlmacenGeneral: candidate locations inside one bodega, nave, area, sector, pasillo
            ' and side, within the PosXI..PosXF and PosYI..PosYF rectangle. Lines are separated
            ' with vbCrLf.
            Case Ubicacion_Class.OpcionConsulta.AlmacenGeneral 'Busqueda de ubicaciones
                cSQL = "SELECT U.IDBodega, U.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.IDBloqueo,"
                cSQL = cSQL & vbCrLf
                cSQL = cSQL & " U.IDVolumen, U.IDGrupoUbicacion, U.IDUsoUbicacion, U.IDTipoUbicacion, U.IDEstadoUbicacion,"
                cSQL = cSQL & vbCrLf
                cSQL = cSQL & " U.PosX, U.PosY, U.Capacidad, U.NombreUbicacion, V.Volumen"
                cSQL = cSQL & vbCrLf
                cSQL = cSQL & " FROM Ubicacion U"
                cSQL = cSQL & vbCrLf
                cSQL = cSQL & " LEFT JOIN Volumen V ON U.IDVolumen = V.IDVolumen"
                cSQL = cSQL & vbCrLf
                ' The LEFT JOIN keeps every candidate location. C.IDUbicacion is non-NULL only
                ' where the location already holds the product, which the default ordering uses
                ' below.
                If Not IDProducto = Nothing Then
                    'se inserta para buscar las ubicaciones que almacena el producto primero
                    cSQL = cSQL & "   LEFT JOIN Conjunto C ON C.IDBodega=U.IDBodega"
                    cSQL = cSQL & " AND C.IDCompania=" & IDCompania.ToString
                    cSQL = cSQL & " AND C.IDProducto='" & _Comillas(IDProducto) & "'"
                    cSQL = cSQL & " AND C.IDUbicacion=U.IDUbicacion" & vbCrLf
                End If

                cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString & vbCrLf
                cSQL = cSQL & " AND U.IDNave = " & IDNave.ToString & vbCrLf
                cSQL = cSQL & " AND U.IDArea = " & IDArea.ToString & vbCrLf
                cSQL = cSQL & " AND U.IDSector = " & IDSector.ToString & vbCrLf
                cSQL = cSQL & " AND U.IDPasillo = '" & _Comillas(IDPasillo) & "'" & vbCrLf
                cSQL = cSQL & " AND U.IDLado = " & IDLado.ToString & vbCrLf
                cSQL = cSQL & " AND U.IDBloqueo = " & IDBloqueo.ToString & vbCrLf
                cSQL = cSQL & " AND U.IDUsoUbicacion = " & IDUsoUbicacion.ToString & vbCrLf

                ' A zero IDTipoUbicacion or IDUbicacion adds no condition, so the search covers
                ' every type and every location in the rectangle.
                If Not IDTipoUbicacion = 0 Then
                    cSQL = cSQL & " AND U.IDTipoUbicacion = " & IDTipoUbicacion.ToString & vbCrLf
                End If
                If Not IDUbicacion = 0 Then
                    cSQL = cSQL & " AND U.IDUbicacion = " & IDUbicacion.ToString & vbCrLf
                End If

                cSQL = cSQL & " AND U.IDEstadoUbicacion = " & IDEstadoUbicacion.ToString & vbCrLf
                ' Both bounds are inclusive. For example, PosXI = 2 and PosXF = 5 accept PosX
                ' values 2, 3, 4 and 5.
                cSQL = cSQL & " AND U.PosX >= " & PosXI.ToString & vbCrLf
                cSQL = cSQL & " AND U.PosX <= " & PosXF.ToString & vbCrLf
                cSQL = cSQL & " AND U.PosY >= " & PosYI.ToString & vbCrLf
                cSQL = cSQL & " AND U.PosY <= " & PosYF.ToString & vbCrLf

                ' With no CampoOrdena set, the results are ordered by the product rule and then by
                ' position; otherwise CampoOrdena alone decides, with no direction appended.
                If CampoOrdena = Nothing Then
                    cSQL = cSQL & " ORDER BY "
                    'se inserta para darle prioridad a las ubicaciones que almacena el producto primero
                    If Not IDProducto = Nothing Then
                        ' Locations already holding the product get 1 and the rest get 9999, so
                        ' for example a holding location at PosX 8 sorts before an empty one at
                        ' PosX 1.
                        cSQL = cSQL & " CASE WHEN ISNULL(C.IDUbicacion,0)=0 THEN 9999 ELSE 1 END ,"
                    End If
                    cSQL = cSQL & " U.PosX, U.PosY" & vbCrLf
                Else
                    cSQL = cSQL & " ORDER BY " & CampoOrdena & vbCrLf
                End If

            ' RangoLocalidad: every location in the rectangle of one side of a pasillo with the
            ' given lock and state, regardless of use or type, ordered by position.
            Case Ubicacion_Class.OpcionConsulta.RangoLocalidad ' Rango localidad (todas las ubicaciones)
                cSQL = "SELECT IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo,"
                cSQL = cSQL & " IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion,"
                cSQL = cSQL & " PosX, PosY, Capacidad, NombreUbicacion"
                cSQL = cSQL & " FROM Ubicacion"
                cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDNave = " & IDNave.ToString
                cSQL = cSQL & " AND IDArea = " & IDArea.ToString
                cSQL = cSQL & " AND IDSector = " & IDSector.ToString
                cSQL = cSQL & " AND IDPasillo = '" & _Comillas(IDPasillo) & "'"
                cSQL = cSQL & " AND IDLado = " & IDLado.ToString
                cSQL = cSQL & " AND IDBloqueo = " & IDBloqueo.ToString
                cSQL = cSQL & " AND IDEstadoUbicacion = " & IDEstadoUbicacion.ToString
                cSQL = cSQL & " AND PosX >= " & PosXI.ToString
                cSQL = cSQL & " AND PosX <= " & PosXF.ToString
                cSQL = cSQL & " AND PosY >= " & PosYI.ToString
                cSQL = cSQL & " AND PosY <= " & PosYF.ToString
                cSQL = cSQL & " ORDER BY PosX, PosY"

            ' PasilloSurtido: locations registered in PasilloSurtido for the company and product
            ' that also match the lock, use and state filters.
            Case Ubicacion_Class.OpcionConsulta.PasilloSurtido 'Despliegue de ubicaciones de los pasillos surtido
                cSQL = "SELECT U.IDBodega, U.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo,"
                cSQL = cSQL & " U.IDLado, U.IDBloqueo, U.IDVolumen, U.IDGrupoUbicacion, "
                cSQL = cSQL & " U.IDUsoUbicacion, U.IDTipoUbicacion, U.IDEstadoUbicacion, "
                cSQL = cSQL & " U.PosX, U.PosY, U.Capacidad, U.NombreUbicacion"
                cSQL = cSQL & " FROM Ubicacion AS U INNER JOIN PasilloSurtido AS PS ON U.IDBodega = PS.IDBodega AND U.IDUbicacion = PS.IDUbicacion"
                cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND IDBloqueo = " & IDBloqueo.ToString
                cSQL = cSQL & " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString
                cSQL = cSQL & " AND IDEstadoUbicacion = " & IDEstadoUbicacion.ToString
                cSQL = cSQL & " AND PS.IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND PS.IDProducto = '" & _Comillas(IDProducto) & "'"
                cSQL = cSQL & " ORDER BY PosX, PosY"

            ' RevisaCapacidad: for each location of the bodega that has at least one Conjunto row,
            ' the number of those rows next to Capacidad. Locations with no Conjunto rows do not
            ' appear.
            Case Ubicacion_Class.OpcionConsulta.RevisaCapacidad ' revisa capacidad de la ubicacion
                cSQL = "SELECT U.IDBodega, U.IDUbicacion, Count(*) AS Conjuntos, U.IDUsoUbicacion, Capacidad"
                cSQL = cSQL & " FROM Ubicacion AS U INNER JOIN Conjunto AS C ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion"
                cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " GROUP BY U.IDBodega, U.IDUbicacion, U.IDUsoUbicacion, Capacidad"
                cSQL = cSQL & " ORDER BY U.IDUbicacion"

            ' Count(*) counts combined join rows. For example, 2 Conjunto rows, 2 CuentaInventario
            ' rows and 1 UbicacionInventario row for one location give 2 × 2 × 1 = 4.
            Case Ubicacion_Class.OpcionConsulta.RevisaCapacidadInventarioInicial ' revisa capacidad de la ubicacion en inventario inicial
                cSQL = "SELECT U.IDBodega, U.IDUbicacion, Count(*) Conjuntos, U.IDUsoUbicacion, Capacidad"
                cSQL = cSQL & " FROM Ubicacion AS U INNER JOIN"
                cSQL = cSQL & " Conjunto AS C ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion INNER JOIN"
                cSQL = cSQL & " CuentaInventario AS II ON U.IDBodega = II.IDBodega AND U.IDUbicacion = II.IDUbicacion INNER JOIN"
                cSQL = cSQL & " UbicacionInventario AS UI ON U.IDBodega = UI.IDBodega AND U.IDUbicacion = UI.IDUbicacion"
                cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " GROUP BY U.IDBodega, U.IDUbicacion, U.IDUsoUbicacion, Capacidad"
                cSQL = cSQL & " ORDER BY U.IDUbicacion"

            ' cSQL starts as Nothing, and VB concatenation treats Nothing as an empty string, so
            ' appending to it here yields just the SELECT.
            Case Ubicacion_Class.OpcionConsulta.UbicacionPorProducto '8 Consulta ubicaciones por producto
                cSQL = cSQL & " SELECT U.IDBodega, U.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, U.NombreUbicacion,"
                cSQL = cSQL & "   IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, S.Nombre NombreSector ,"
                cSQL = cSQL & "   sum(C.Cantidad) Cantidad,"
                ' Builds a readable label per location from its use code. For example, use 1,
                ' location 15, pasillo A with 40 pieces gives AG- > Ubicacion: 15 ;Pasillo:
                ' A;Inventario:40.
                cSQL = cSQL & "        Case IDUsoUbicacion"
                cSQL = cSQL & "               WHEN 1 THEN 'AG'"
                ' Use 2 counts as PS only when the PasilloSurtido row matched for this location is
                ' for the same product; otherwise it is labelled AG.
                cSQL = cSQL & "               WHEN 2 THEN  CASE PS.IDProducto When P.IDProducto then 'PS' Else 'AG' END"
                cSQL = cSQL & "               WHEN 3 THEN 'AND'"
                cSQL = cSQL & "               WHEN 4 THEN 'PRE'"
                cSQL = cSQL & "               WHEN 5 THEN 'AP'"
                cSQL = cSQL & "               WHEN 6 THEN 'ST'"
                ' A use code outside 1–6 makes the CASE yield NULL, and adding a NULL to strings
                ' in SQL Server normally yields NULL, so General is NULL for those rows.
                cSQL = cSQL & "        END + '- > Ubicacion: ' +   convert(varchar(50), U.IDUbicacion ) + ' ;Pasillo: '  +   convert(varchar(50), IDPasillo ) + ';Inventario:' +  convert(varchar(50),Sum(C.Cantidad))   'General'"
                cSQL = cSQL & " FROM Ubicacion U "
                cSQL = cSQL & "   INNER JOIN Conjunto C ON C.IDBodega=U.IDBodega AND C.IDUbicacion=U.IDUbicacion"
                cSQL = cSQL & "   INNER JOIN Sector S ON  U.IDSector=S.IDSector   AND U.IDNave=S.IDNave   AND U.IDArea=S.IDArea  And U.IDBodega=S.IDBodega "
                cSQL = cSQL & "   INNER JOIN Producto P ON P.IDProducto=C.IDProducto"
                cSQL = cSQL & "   LEFT JOIN PasilloSurtido PS ON PS.IDUbicacion=U.IDUbicacion AND PS.IDBodega=U.IDBodega And ps.IDProducto=P.IDProducto "
                cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
                cSQL = cSQL & "   AND C.IDCompania = " & IDCompania.ToString
                ' IDProducto is tried as a product ID, an EAN13 code and a DUN14 code, so a
                ' scanned barcode finds the same locations as the product ID.
                cSQL = cSQL & "   AND (C.IDProducto = '" & _Comillas(IDProducto) & "' or P.EAN13='" & _Comillas(IDProducto) & "' or P.DUN14='" & _Comillas(IDProducto) & "')"
                ' Locations with use code 3 are excluded from both product lookups.
                cSQL = cSQL & "   AND IDUsoUbicacion <> 3"
                cSQL = cSQL & " GROUP BY U.IDBodega, U.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, U.NombreUbicacion,"
                cSQL = cSQL & " IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, S.Nombre ,PS.IDProducto ,P.IDProducto "
                cSQL = cSQL & " ORDER BY PosX, PosY"

            ' Same shape as UbicacionPorProducto, but taken from PasilloSurtido assignments.
            ' Cantidad and the inventory in the label are fixed at 0, and use 2 is always labelled
            ' PS.
            Case Ubicacion_Class.OpcionConsulta.UbicacionPorProductoEnPasilloSurtido '9 Consulta ubicaciones en pasillo surtido por producto

                cSQL = cSQL & " SELECT U.IDBodega, U.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, U.NombreUbicacion,"
                cSQL = cSQL & "    IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, S.Nombre NombreSector ,'0' as Cantidad,"
                cSQL = cSQL & "   Case IDUsoUbicacion"
                cSQL = cSQL & "        WHEN 1 THEN 'AG'"
                cSQL = cSQL & "        WHEN 2 THEN 'PS'"
                cSQL = cSQL & "        WHEN 3 THEN 'AND'"
                cSQL = cSQL & "        WHEN 4 THEN 'PRE'"
                cSQL = cSQL & "        WHEN 5 THEN 'AP'"
                cSQL = cSQL & "        WHEN 6 THEN 'ST'"
                cSQL = cSQL & "     END + '- > Ubicacion: ' +   convert(varchar(50), U.IDUbicacion ) + ' ;Pasillo: '  +   convert(varchar(50), IDPasillo ) + ';Inventario:'  +   convert(varchar(50),  0)   'General'"
                cSQL = cSQL & "    FROM Ubicacion U "
                cSQL = cSQL & "    INNER JOIN PasilloSurtido PS ON PS.IDBodega=U.IDBodega AND PS.IDUbicacion=U.IDUbicacion"
                cSQL = cSQL & "    INNER JOIN Sector S ON  U.IDSector=S.IDSector   AND U.IDNave=S.IDNave   AND U.IDArea=S.IDArea  And U.IDBodega=S.IDBodega "
                cSQL = cSQL & "    inner JOIN Producto P ON P.IDProducto=ps.IDProducto"
                cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
                cSQL = cSQL & " AND PS.IDCompania = " & IDCompania.ToString
                cSQL = cSQL & "   AND (PS.IDProducto = '" & _Comillas(IDProducto) & "' or P.EAN13='" & _Comillas(IDProducto) & "' or P.DUN14='" & _Comillas(IDProducto) & "')"
                cSQL = cSQL & "     AND IDUsoUbicacion <> 3"
                cSQL = cSQL & "     GROUP BY U.IDBodega, U.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen,"
                cSQL = cSQL & "      IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, S.Nombre, U.NombreUbicacion"
                cSQL = cSQL & "     ORDER BY PosX, PosY"


            ' Delegates to _CreaCadenaPorCoordenadas, so PorCoordenadas takes all its filters from
            ' the hierarchy IDs plus PosX and PosY.
            Case Ubicacion_Class.OpcionConsulta.PorCoordenadas
                cSQL = cSQL & _CreaCadenaPorCoordenadas()
        End Select

        Return cSQL
    End Function

    ''' <summary>
    ''' Runs the statement built by _CreaCondicion and returns the DataSet with the table named
    ''' Ubicacion, with the same routing and error copy as the other selects.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Dim strConn As Object
        Dim cSQL As String
        Dim dstTabla As DataSet

        strConn = TipoDB("strConnSQL")

        cSQL = _CreaCondicion(OpcionConsulta)

        If _EsTransaccion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Comando)
        ElseIf _ConConexion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Conexion)
        Else
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion")
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)

        Return dstTabla
    End Function

    ''' <summary>
    ''' Loads one location by IDBodega and IDUbicacion, with every joined name plus PrioridadPS.
    ''' This is the query behind _SeleccionaProceso().
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim strConn As Object
        Dim cSQL As String
        Dim dstTabla As DataSet

        strConn = TipoDB("strConnSQL")

        cSQL = "SELECT U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea,"
        cSQL = cSQL & " A.Nombre AS NombreArea, U.IDSector,S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo, U.IDLado, U.IDBloqueo, "
        cSQL = cSQL & " BQ.Nombre AS NombreBloqueo, U.IDVolumen, V.Volumen,U.IDGrupoUbicacion, GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso,"
        cSQL = cSQL & " U.IDTipoUbicacion, TU.Nombre AS NombreTipo,U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad,"
        cSQL = cSQL & " U.PrioridadPS, U.NombreUbicacion, V.Volumen AS V"
        cSQL = cSQL & " FROM Nave AS N INNER JOIN"
        cSQL = cSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        cSQL = cSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        cSQL = cSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        cSQL = cSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        cSQL = cSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        cSQL = cSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        ' WITH (NOLOCK) lets the read run without waiting on locks other transactions hold on
        ' Ubicacion rows, and it may return their uncommitted values.
        cSQL = cSQL & " Ubicacion AS U WITH (NOLOCK) ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND "
        cSQL = cSQL & " L.IDPasillo = U.IDPasillo AND L.IDLado = U.IDLado INNER JOIN"
        cSQL = cSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        cSQL = cSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        cSQL = cSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        cSQL = cSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        cSQL = cSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        cSQL = cSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion"
        cSQL = cSQL & " WHERE U.IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString

        If _EsTransaccion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Comando)
        ElseIf _ConConexion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Conexion)
        Else
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion")
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)

        Return dstTabla
    End Function

    ''' <summary>
    ''' Filters the joined location view on one field named by CampoBusca, using ValorBusca as the
    ''' value, and sorts by CampoOrdena and TipoOrdena.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim strConn As Object
        Dim cSQL As String
        Dim dstTabla As DataSet

        strConn = TipoDB("strConnSQL")

        cSQL = "SELECT  U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea, A.Nombre AS NombreArea,"
        cSQL = cSQL & " U.IDSector,S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo, U.IDLado, U.IDBloqueo, BQ.Nombre AS NombreBloqueo, "
        cSQL = cSQL & " U.IDVolumen, V.Volumen,U.IDGrupoUbicacion, GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso, U.IDTipoUbicacion, "
        cSQL = cSQL & " TU.Nombre AS NombreTipo, U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad, U.NombreUbicacion"
        cSQL = cSQL & " FROM Nave AS N INNER JOIN"
        cSQL = cSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        cSQL = cSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        cSQL = cSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        cSQL = cSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        cSQL = cSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        cSQL = cSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        cSQL = cSQL & " Ubicacion AS U ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND L.IDPasillo = U.IDPasillo AND "
        cSQL = cSQL & " L.IDLado = U.IDLado INNER JOIN"
        cSQL = cSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        cSQL = cSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        cSQL = cSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        cSQL = cSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        cSQL = cSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        cSQL = cSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion"
        ' The always-true start lets every branch below append AND without checking whether a
        ' condition came before it.
        cSQL = cSQL & " WHERE 1=1"
        ' The comparison is an exact, case-sensitive string match against the TipoBusqueda names.
        ' A CampoBusca that matches no Case adds no filter, and every joined location is returned.
        Select Case CampoBusca
            Case TipoBusqueda.IDBodega.ToString
                ' Values are sent as quoted strings even for numeric columns. SQL Server converts
                ' them for the comparison, so a non-numeric ValorBusca makes the statement fail
                ' and sets Err.
                cSQL = cSQL & " AND U.IDBodega = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.Bodega.ToString
                ' Name searches are prefix matches; for example, ValorBusca = Ra becomes LIKE
                ' 'Ra%'.
                cSQL = cSQL & " AND B.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"
            Case TipoBusqueda.IDUbicacion.ToString
                cSQL = cSQL & " AND U.IDUbicacion = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.IDNave.ToString
                cSQL = cSQL & " AND U.IDNave = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.IDArea.ToString
                cSQL = cSQL & " AND U.IDArea = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.IDSector.ToString
                cSQL = cSQL & " AND U.IDSector = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.IDPasillo.ToString
                cSQL = cSQL & " AND U.IDPasillo LIKE '" & _Comillas(ValorBusca) & "%'"
            Case TipoBusqueda.IDLado.ToString
                cSQL = cSQL & " AND U.IDLado = '" & _Comillas(ValorBusca) & "'"
            ' IDBloqueo and Bloqueo are matched as literal names, because TipoBusqueda has no such
            ' members.
            Case "IDBloqueo"
                cSQL = cSQL & " AND U.IDBloqueo = '" & _Comillas(ValorBusca) & "'"
            Case "Bloqueo"
                cSQL = cSQL & " AND BQ.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"
            Case TipoBusqueda.IDUsoUbicacion.ToString
                cSQL = cSQL & " AND U.IDUsoUbicacion = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.Uso.ToString
                cSQL = cSQL & " AND UU.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"
            Case TipoBusqueda.IDTipoUbicacion.ToString
                cSQL = cSQL & " AND U.IDTipoUbicacion = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.Tipo.ToString
                cSQL = cSQL & " AND TU.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"
            Case TipoBusqueda.IDEstadoUbicacion.ToString
                cSQL = cSQL & " AND U.IDEstadoUbicacion = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.Estado.ToString
                cSQL = cSQL & " AND EU.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"
            Case TipoBusqueda.Capacidad.ToString
                cSQL = cSQL & " AND Capacidad = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.PosX.ToString
                cSQL = cSQL & " AND PosX = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.PosY.ToString
                cSQL = cSQL & " AND Posy = '" & _Comillas(ValorBusca) & "'"
            Case TipoBusqueda.NombreUbicacion.ToString
                cSQL = cSQL & " AND U.NombreUbicacion = '" & _Comillas(ValorBusca) & "'"
        End Select

        cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Comando)
        ElseIf _ConConexion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Conexion)
        Else
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion")
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)

        Return dstTabla
    End Function

    ''' <summary>
    ''' Loads the row keyed by IDBodega and IDUbicacion into this object's properties and Nombre*
    ''' fields. It sets Err when the query fails or no row exists.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dstTabla As DataSet
        Dim dtbTabla As DataTable

        dstTabla = _SeleccionaLlave()
        ' The table is touched only after a successful query; on error, dstTabla and dtbTabla may
        ' stay Nothing, which the disposal below allows for.
        If Not _Err Then
            dtbTabla = dstTabla.Tables(0)

            If dtbTabla.Rows.Count > 0 Then
                IDBodega = dtbTabla.Rows(0)("IDBodega")
                _NombreBodega = dtbTabla.Rows(0)("NombreBodega")
                IDUbicacion = dtbTabla.Rows(0)("IDUbicacion")
                IDNave = dtbTabla.Rows(0)("IDNave")
                _NombreNave = dtbTabla.Rows(0)("NombreNave")
                IDArea = dtbTabla.Rows(0)("IDArea")
                _NombreArea = dtbTabla.Rows(0)("NombreArea")
                IDSector = dtbTabla.Rows(0)("IDSector")
                _NombreSector = dtbTabla.Rows(0)("NombreSector")
                IDPasillo = dtbTabla.Rows(0)("IDPasillo")
                _NombrePasillo = dtbTabla.Rows(0)("NombrePasillo")
                IDLado = dtbTabla.Rows(0)("IDLado")
                IDBloqueo = dtbTabla.Rows(0)("IDBloqueo")
                _NombreBloqueo = dtbTabla.Rows(0)("NombreBloqueo")
                IDVolumen = dtbTabla.Rows(0)("IDVolumen")
                _Volumen = dtbTabla.Rows(0)("Volumen")
                IDGrupoUbicacion = dtbTabla.Rows(0)("IDGrupoUbicacion")
                _NombreGrupo = dtbTabla.Rows(0)("NombreGrupo")
                IDUsoUbicacion = dtbTabla.Rows(0)("IDUsoUbicacion")
                _NombreUso = dtbTabla.Rows(0)("NombreUso")
                IDTipoUbicacion = dtbTabla.Rows(0)("IDTipoUbicacion")
                _NombreTipo = dtbTabla.Rows(0)("NombreTipo")
                IDEstadoUbicacion = dtbTabla.Rows(0)("IDEstadoUbicacion")
                _NombreEstado = dtbTabla.Rows(0)("NombreEstado")
                PosX = dtbTabla.Rows(0)("PosX")
                PosY = dtbTabla.Rows(0)("PosY")
                Capacidad = dtbTabla.Rows(0)("Capacidad")
                ' IIf evaluates both branches, but reading a NULL column returns DBNull without
                ' failing. Nothing then converts to 0 for PrioridadPS, matching the 0 → NULL rule
                ' on writes.
                PrioridadPS = IIf(dtbTabla.Rows(0).IsNull("PrioridadPS"), Nothing, dtbTabla.Rows(0)("PrioridadPS"))
                NombreUbicacion = IIf(dtbTabla.Rows(0).IsNull("NombreUbicacion"), Nothing, dtbTabla.Rows(0)("NombreUbicacion"))
                ' DataTable column lookup ignores case when there is no exact match, so "volumen"
                ' reads the Volumen column. A NULL becomes Nothing, which is stored as 0.
                _Volumen = IIf(dtbTabla.Rows(0).IsNull("volumen"), Nothing, dtbTabla.Rows(0)("volumen"))
            Else
                ' A key with no matching row, including one dropped by the inner joins, is
                ' reported as an error naming the bodega and location.
                _Err = True
                _ErrorStr = "Falta información en la entidad Ubicacion para el IDBodega " & IDBodega.ToString _
                & " IDUbicacion " & IDUbicacion.ToString

            End If
        End If

        ' Both objects are released on every path; the Is Nothing checks cover the error case,
        ' where neither was assigned.
        If Not dstTabla Is Nothing Then
            dstTabla.Dispose()
            dstTabla = Nothing
        End If
        If Not dtbTabla Is Nothing Then
            dtbTabla.Dispose()
            dtbTabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the first row of the OpcionConsulta query into the properties. Its column reads match
    ''' the PorCoordenadas query, which returns every field used here.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim dstTabla As DataSet
        Dim dtbTabla As DataTable

        dstTabla = _Selecciona(OpcionConsulta)
        If Not _Err Then
            dtbTabla = dstTabla.Tables(0)

            If dtbTabla.Rows.Count > 0 Then
                IDBodega = dtbTabla.Rows(0)("IDBodega")
                _NombreBodega = dtbTabla.Rows(0)("NombreBodega")
                IDUbicacion = dtbTabla.Rows(0)("IDUbicacion")
                IDNave = dtbTabla.Rows(0)("IDNave")
                _NombreNave = dtbTabla.Rows(0)("NombreNave")
                IDArea = dtbTabla.Rows(0)("IDArea")
                _NombreArea = dtbTabla.Rows(0)("NombreArea")
                IDSector = dtbTabla.Rows(0)("IDSector")
                _NombreSector = dtbTabla.Rows(0)("NombreSector")
                IDPasillo = dtbTabla.Rows(0)("IDPasillo")
                _NombrePasillo = dtbTabla.Rows(0)("NombrePasillo")
                IDLado = dtbTabla.Rows(0)("IDLado")
                IDBloqueo = dtbTabla.Rows(0)("IDBloqueo")
                _NombreBloqueo = dtbTabla.Rows(0)("NombreBloqueo")
                IDVolumen = dtbTabla.Rows(0)("IDVolumen")
                _Volumen = dtbTabla.Rows(0)("Volumen")
                IDGrupoUbicacion = dtbTabla.Rows(0)("IDGrupoUbicacion")
                _NombreGrupo = dtbTabla.Rows(0)("NombreGrupo")
                IDUsoUbicacion = dtbTabla.Rows(0)("IDUsoUbicacion")
                _NombreUso = dtbTabla.Rows(0)("NombreUso")
                IDTipoUbicacion = dtbTabla.Rows(0)("IDTipoUbicacion")
                _NombreTipo = dtbTabla.Rows(0)("NombreTipo")
                IDEstadoUbicacion = dtbTabla.Rows(0)("IDEstadoUbicacion")
                _NombreEstado = dtbTabla.Rows(0)("NombreEstado")
                PosX = dtbTabla.Rows(0)("PosX")
                PosY = dtbTabla.Rows(0)("PosY")
                Capacidad = dtbTabla.Rows(0)("Capacidad")
                PrioridadPS = IIf(dtbTabla.Rows(0).IsNull("PrioridadPS"), Nothing, dtbTabla.Rows(0)("PrioridadPS"))
                NombreUbicacion = IIf(dtbTabla.Rows(0).IsNull("NombreUbicacion"), Nothing, dtbTabla.Rows(0)("NombreUbicacion"))
            Else
                ' Only PorCoordenadas builds a message. For any other option, _Err becomes True
                ' and _ErrorStr keeps whatever the query left in it.
                _Err = True
                Select Case OpcionConsulta
                    Case Ubicacion_Class.OpcionConsulta.PorCoordenadas
                        _ErrorStr = "Falta información en la entidad Ubicacion para el IDBodega " & IDBodega.ToString _
                        & " IDNave " & IDNave.ToString _
                        & " IDArea " & IDArea.ToString _
                        & " IDSector " & IDSector.ToString _
                        & " IDPasillo " & IDPasillo & " IDLado " & IDLado.ToString _
                        & " IDNave " & IDNave.ToString & " PosX " & PosX.ToString & " PosY " & PosY.ToString
                End Select
            End If
        End If

        If Not dstTabla Is Nothing Then
            dstTabla.Dispose()
            dstTabla = Nothing
        End If
        If Not dtbTabla Is Nothing Then
            dtbTabla.Dispose()
            dtbTabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Searches locations across all bodegas that IDUsuario may use under IDCompania, narrowing by
    ''' each property that is not 0 or Nothing.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim strConn As Object
        Dim cSQL As String
        Dim dstTabla As DataSet

        strConn = TipoDB("strConnSQL")

        cSQL = "SELECT U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea,"
        cSQL = cSQL & " A.Nombre AS NombreArea, U.IDSector,S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo"
        cSQL = cSQL & " ,U.IDLado, U.IDBloqueo, BQ.Nombre AS NombreBloqueo, U.IDVolumen, V.Volumen, U.IDGrupoUbicacion,"
        cSQL = cSQL & " GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso, U.IDTipoUbicacion, TU.Nombre AS NombreTipo, "
        cSQL = cSQL & " U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad, U.NombreUbicacion"
        cSQL = cSQL & " FROM Nave AS N INNER JOIN"
        cSQL = cSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        cSQL = cSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        cSQL = cSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        cSQL = cSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        cSQL = cSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        cSQL = cSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        cSQL = cSQL & " Ubicacion AS U ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND L.IDPasillo = U.IDPasillo AND "
        cSQL = cSQL & " L.IDLado = U.IDLado INNER JOIN"
        cSQL = cSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        cSQL = cSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        cSQL = cSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        cSQL = cSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        cSQL = cSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        cSQL = cSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion"
        ' Results are always limited to the bodegas listed in UsuarioBodegaCompania for this
        ' company and user, even when IDBodega is set.
        cSQL = cSQL & " WHERE U.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        cSQL = cSQL & " WHERE IDCompania = " & IDCompania.ToString
        cSQL = cSQL & " AND IDUsuario = '" & _Comillas(IDUsuario) & "')"

        ' Each filter is optional: a 0 in a numeric ID adds no condition. For example, only IDNave
        ' = 2 set returns every location of nave 2 in the permitted bodegas.
        If Not IDBodega = 0 Then
            cSQL = cSQL & " AND U.IDBodega = " & IDBodega.ToString
        End If
        If Not IDUbicacion = 0 Then
            cSQL = cSQL & " AND U.IDUbicacion = " & IDUbicacion.ToString
        End If
        If Not IDNave = 0 Then
            cSQL = cSQL & " AND U.IDNave = " & IDNave.ToString
        End If
        If Not IDArea = 0 Then
            cSQL = cSQL & " AND U.IDArea = " & IDArea.ToString
        End If
        If Not IDSector = 0 Then
            cSQL = cSQL & " AND U.IDSector = " & IDSector.ToString
        End If
        ' Nothing and an empty string both count as Nothing in this comparison, so an empty
        ' IDPasillo also leaves the pasillo unfiltered.
        If Not IDPasillo = Nothing Then
            cSQL = cSQL & " AND U.IDPasillo = '" & _Comillas(IDPasillo) & "'"
        End If
        If Not IDLado = 0 Then
            cSQL = cSQL & " AND U.IDLado = " & IDLado.ToString
        End If
        If Not IDBloqueo = 0 Then
            cSQL = cSQL & " AND U.IDBloqueo = " & IDBloqueo.ToString
        End If
        If Not IDVolumen = 0 Then
            cSQL = cSQL & " AND U.IDVolumen = " & IDVolumen.ToString
        End If
        If Not IDGrupoUbicacion = 0 Then
            cSQL = cSQL & " AND U.IDGrupoUbicacion = " & IDGrupoUbicacion.ToString
        End If
        If Not IDUsoUbicacion = 0 Then
            cSQL = cSQL & " AND U.IDUsoUbicacion = " & IDUsoUbicacion.ToString
        End If
        If Not IDTipoUbicacion = 0 Then
            cSQL = cSQL & " AND U.IDTipoUbicacion = " & IDTipoUbicacion.ToString
        End If
        If Not IDEstadoUbicacion = 0 Then
            cSQL = cSQL & " AND U.IDEstadoUbicacion = " & IDEstadoUbicacion.ToString
        End If

        ' The custom order applies only when both CampoOrdena and TipoOrdena are set; otherwise
        ' rows come by bodega and location.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cSQL = cSQL & " ORDER BY U.IDBodega, U.IDUbicacion"
        Else
            cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Comando)
        ElseIf _ConConexion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Conexion)
        Else
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion")
        End If

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)

        Return dstTabla
    End Function

    ''' <summary>
    ''' Returns the highest IDUbicacion stored for IDBodega. It reads a single value through
    ''' CampoDB, which always runs without Comando or Conexion.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim strConn As Object
        Dim cSQL As String
        Dim strAux As String
        Dim lngAux As Long

        strConn = TipoDB("strConnSQL")

        cSQL = "SELECT Max(IDUbicacion) FROM Ubicacion"
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString

        strAux = strConn.CampoDB(cSQL)
        ' Val turns an empty or non-numeric string into 0, and its Double result narrows to Long.
        ' For example, "57" gives 57.
        lngAux = Val(strAux)

        _Err = CBool(strConn.Err)
        _ErrorStr = CStr(strConn.ErrorStr)

        Return lngAux
    End Function

    ''' <summary>
    ''' Maps a TipoBusqueda number to its name; for example, 2 gives "IDUbicacion" and 17 gives
    ''' "NombreUbicacion". Any other number returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strSeleccion As String

        Select Case Seleccion

            Case TipoBusqueda.IDBodega
                strSeleccion = "IDBodega"
            Case TipoBusqueda.Bodega
                strSeleccion = "Bodega"
            Case TipoBusqueda.IDUbicacion
                strSeleccion = "IDUbicacion"
            Case TipoBusqueda.IDNave
                strSeleccion = "IDNave"
            Case TipoBusqueda.IDArea
                strSeleccion = "IDArea"
            Case TipoBusqueda.IDSector
                strSeleccion = "IDSector"
            Case TipoBusqueda.IDPasillo
                strSeleccion = "IDPasillo"
            Case TipoBusqueda.IDLado
                strSeleccion = "IDLado"
            Case TipoBusqueda.IDUsoUbicacion
                strSeleccion = "IDUsoUbicacion"
            Case TipoBusqueda.Uso
                strSeleccion = "Uso"
            Case TipoBusqueda.IDTipoUbicacion
                strSeleccion = "IDTipoUbicacion"
            Case TipoBusqueda.Tipo
                strSeleccion = "Tipo"
            Case TipoBusqueda.IDEstadoUbicacion
                strSeleccion = "IDEstadoUbicacion"
            Case TipoBusqueda.Estado
                strSeleccion = "Estado"
            Case TipoBusqueda.Capacidad
                strSeleccion = "Capacidad"
            Case TipoBusqueda.PosX
                strSeleccion = "PosX"
            Case TipoBusqueda.PosY
                strSeleccion = "PosY"
            Case TipoBusqueda.NombreUbicacion
                strSeleccion = "NombreUbicacion"
        End Select

        Return strSeleccion
    End Function


    ''' <summary>
    ''' Clears keys, filters, positions and error state. The Nombre* fields, Volumen,
    ''' ListaUsoUbicacion, ListaEstadoInventario, IDUsuario and the Comando/Conexion routing keep
    ''' their values.
    ''' </summary>
    Private Sub _Reinicia()
        IDBodega = Nothing
        IDUbicacion = Nothing
        IDNave = Nothing
        IDArea = Nothing
        IDSector = Nothing
        IDPasillo = Nothing
        IDLado = Nothing
        IDBloqueo = Nothing
        IDVolumen = Nothing
        IDGrupoUbicacion = Nothing
        IDUsoUbicacion = Nothing
        IDTipoUbicacion = Nothing
        IDEstadoUbicacion = Nothing
        IDCompania = Nothing
        IDProducto = Nothing
        PosXI = Nothing
        PosYI = Nothing
        PosXF = Nothing
        PosYF = Nothing
        PosX = Nothing
        PosY = Nothing
        Capacidad = Nothing
        PrioridadPS = Nothing
        NombreUbicacion = Nothing
        _Err = Nothing
        _ErrorStr = Nothing
    End Sub

    ''' <summary>
    ''' Reports whether SeleccionaBuscaGeneral finds at least one location of type 3 under the
    ''' current filters.
    ''' </summary>
    Private Function _ExistenFilas() As Boolean
        Dim dstTabla As DataSet
        Dim dtbTabla As DataTable
        Dim pasillosConFilas As Boolean = False

        ' This overwrites IDTipoUbicacion on the object, so after the call it stays 3 for any
        ' later query or write.
        IDTipoUbicacion = 3 ' fila
        dstTabla = _SeleccionaBuscaGeneral()
        If Not Err Then
            dtbTabla = dstTabla.Tables(0)

            If dtbTabla.Rows.Count > 0 Then
                pasillosConFilas = True
            End If
        End If


        If Not dstTabla Is Nothing Then
            dstTabla.Dispose()
            dstTabla = Nothing
        End If
        If Not dtbTabla Is Nothing Then
            dtbTabla.Dispose()
            dtbTabla = Nothing
        End If

        Return pasillosConFilas
    End Function

    ''' <summary>
    ''' Reserves one location for the caller by switching IDBloqueo from 1 to 2 inside a short
    ''' transaction. Returns True only when that switch succeeded; otherwise it sets Err and a
    ''' message.
    ''' </summary>
    Private Function _Aparta() As Boolean
        Dim strConn As Object
        Dim cSQL As String
        Dim strAux As Object
        Dim Obtenida As Boolean = False

        strConn = TipoDB("strConnSQL")
        ' A fresh transaction is opened for each attempt, and assigning its command to Comando
        ' also routes the re-read below through it.
        strAux = TipoTransaccionDB("strConnSQL")
        Comando = strAux.cmd

        ' Touching the row with a no-change UPDATE makes the database hold a write lock on it
        ' until the Commit. A second caller's identical UPDATE waits, and then reads the IDBloqueo
        ' already set to 2.
        cSQL = " UPDATE Ubicacion SET IDBloqueo = IDBloqueo"
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString

        strConn.EjecutaDB(cSQL, Comando)

        If Not strConn.Err Then
            ' Re-reads the row through the same transaction command, so IDBloqueo reflects the
            ' state under the lock just taken.
            _SeleccionaProceso()

            If Not Err Then
                ' IDBloqueo 1 is free, so it is taken by writing 2. A value of 2 means another
                ' reservation holds it, and any other value is treated as blocked.
                If (IDBloqueo = 1) Then

                    'apartada
                    cSQL = " UPDATE Ubicacion SET IDBloqueo = 2"
                    cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
                    cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString
                    strConn.EjecutaDB(cSQL, Comando)

                    If Not strConn.Err Then
                        Obtenida = True

                    Else
                        _Err = True
                        _ErrorStr = "No se puede accesar en este momento a la ubicación. Espere un momento"
                    End If

                ElseIf (IDBloqueo = 2) Then
                    _Err = True
                    _ErrorStr = "La ubicación esta ocupada por otro usuario. Espere un momento"
                Else
                    _Err = True
                    _ErrorStr = "La ubicación esta bloqueada. Se asignara otra ubicación para surtir"
                End If
            Else
                _Err = True
                _ErrorStr = "No se puede accesar en este momento a la ubicación. Espere un momento"
            End If
        Else
            _Err = True
            _ErrorStr = "No se puede accesar en este momento a la ubicación. Espere un momento"
        End If

        ' Commit runs on every path, so a refused or failed attempt still ends the transaction and
        ' releases the row lock.
        strAux.Commit()
        Return Obtenida
    End Function

    ''' <summary>
    ''' Counts rows with the current key, which yields 0 or 1 when the key is unique. It can be used
    ''' to test existence before Agrega.
    ''' </summary>
    Private Function _CuentaPorLlave() As String
        Dim cSQL As String

        cSQL = "SELECT Count(*) AS nRegistros"
        cSQL = cSQL & " FROM Ubicacion"
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString

        Return cSQL
    End Function

    ''' <summary>
    ''' Counts locations of the bodega whose use code is in ListaUsoUbicacion. Each non-zero or
    ''' non-Nothing hierarchy ID or IDUbicacion narrows the count further.
    ''' </summary>
    Private Function _CuentaPorBodega() As String
        Dim cSQL As String

        cSQL = "SELECT Count(*) AS nRegistros"
        cSQL = cSQL & " FROM Ubicacion"
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND IDUsoUbicacion IN (" & ListaUsoUbicacion & ")"

        If Not IDNave = 0 Then
            cSQL = cSQL & " AND IDNave = " & IDNave.ToString
        End If
        If Not IDArea = 0 Then
            cSQL = cSQL & " AND IDArea = " & IDArea.ToString
        End If
        If Not IDSector = 0 Then
            cSQL = cSQL & " AND IDSector = " & IDSector.ToString
        End If
        If Not IDPasillo = Nothing Then
            cSQL = cSQL & " AND IDPasillo = '" & _Comillas(IDPasillo) & "'"
        End If
        If Not IDLado = 0 Then
            cSQL = cSQL & " AND IDLado = " & IDLado.ToString
        End If

        If Not IDUbicacion = 0 Then
            cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        End If


        Return cSQL
    End Function

    ''' <summary>
    ''' Produces the same statement as _CuentaPorBodega for the same property values.
    ''' </summary>
    Private Function _CuentaPorUsoUbicacion() As String
        Dim cSQL As String

        cSQL = "SELECT Count(*) AS nRegistros"
        cSQL = cSQL & " FROM Ubicacion"
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND IDUsoUbicacion IN (" & ListaUsoUbicacion & ")"
        If Not IDNave = 0 Then
            cSQL = cSQL & " AND IDNave = " & IDNave.ToString
        End If
        If Not IDArea = 0 Then
            cSQL = cSQL & " AND IDArea = " & IDArea.ToString
        End If
        If Not IDSector = 0 Then
            cSQL = cSQL & " AND IDSector = " & IDSector.ToString
        End If
        If Not IDPasillo = Nothing Then
            cSQL = cSQL & " AND IDPasillo = '" & _Comillas(IDPasillo) & "'"
        End If
        If Not IDLado = 0 Then
            cSQL = cSQL & " AND IDLado = " & IDLado.ToString
        End If


        If Not IDUbicacion = 0 Then
            cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        End If

        Return cSQL
    End Function

    ''' <summary>
    ''' Sums piece quantities stored in Conjunto for one location. SUM gives NULL when the location
    ''' has no rows, and _CuentaPorCondicion turns that into 0.
    ''' </summary>
    Private Function _CuentaPiezasPorUbicacion() As String
        Dim cSQL As String

        cSQL = "SELECT SUM(Cantidad) AS nRegistros"
        cSQL = cSQL & " FROM Conjunto(NOLOCK)"
        cSQL = cSQL & " WHERE IDBodega = " & IDBodega.ToString
        cSQL = cSQL & " AND IDUbicacion = " & IDUbicacion.ToString

        Return cSQL
    End Function

    ''' <summary>
    ''' Picks the builder for the requested count option; an option without a Case returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim cSQL As String

        Select Case OpcionCuenta

            Case Ubicacion_Class.OpcionCuenta.CuentaPorBodega
                cSQL = _CuentaPorBodega()
            Case Ubicacion_Class.OpcionCuenta.CuentaPorUsoUbicacion
                cSQL = _CuentaPorUsoUbicacion()
            Case Ubicacion_Class.OpcionCuenta.CuentaPiezasPorUbicacion
                cSQL = _CuentaPiezasPorUbicacion()
            Case Ubicacion_Class.OpcionCuenta.CuentaPorLlave
                cSQL = _CuentaPorLlave()

        End Select
        Return cSQL
    End Function

    ''' <summary>
    ''' Runs the chosen count and returns the nRegistros value of its first row, or 0 when there is
    ''' no row or the value is NULL.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cSQL As String
        Dim strConn As Object
        Dim dstTabla As DataSet
        Dim dtbTabla As DataTable
        Dim nRegistros As Integer = 0
        Dim cadOuter As String

        strConn = TipoDB("strConnSQL")

        cadOuter = CadenaOuter()

        cSQL = _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Comando)
        ElseIf _ConConexion Then
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion", Conexion)
        Else
            dstTabla = strConn.SeleccionaDB(cSQL, "Ubicacion")
        End If

        If Not strConn.err Then
            dtbTabla = dstTabla.Tables(0)

            If dtbTabla.Rows.Count > 0 Then
                ' The value passes through the Integer nRegistros before being returned as Double,
                ' so a piece SUM with decimals is rounded to a whole number.
                nRegistros = IIf(dtbTabla.Rows(0).IsNull("nRegistros"), Nothing, dtbTabla.Rows(0)("nRegistros"))
            End If
        Else
            _Err = CBool(strConn.Err)
            _ErrorStr = CStr(strConn.ErrorStr)
        End If


        If Not dstTabla Is Nothing Then
            dstTabla.Dispose()
            dstTabla = Nothing
        End If
        If Not dtbTabla Is Nothing Then
            dtbTabla.Dispose()
            dtbTabla = Nothing
        End If

        Return nRegistros
    End Function

    ''' <summary>
    ''' Rolls back the shared transaction. Only a failing rollback replaces the current error with
    ''' the helper's own.
    ''' </summary>
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Ends the shared transaction: it commits when no error is pending and rolls back otherwise. A
    ''' failed commit is recorded and then rolled back, and a failed rollback overrides that
    ''' message.
    ''' </summary>
    Private Sub _Procesa()
        If Not _Err Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr

                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If
        Else
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub

    ''' <summary>
    ''' One step of a chained transaction. It opens a transaction when InicioTransaccion is "SI",
    ''' runs the operation when FinTransaccion is "NO", and finishes when FinTransaccion is "SI".
    ''' </summary>
    Private Sub _ProcesaBloque(ByVal bTipoOperacion As TipoOperacion)
        ' With "NO", TransaccionDB must already hold the object returned by an earlier call;
        ' ProcesaBloque checks that before getting here.
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        ' The operation runs only on steps that do not end the transaction. A call with
        ' FinTransaccion "SI" executes no Agrega, Modifica or Elimina at all.
        If FinTransaccion = "NO" Then
            Comando = TransaccionDB.cmd

            Select Case bTipoOperacion
                Case TipoOperacion.Agrega
                    _Agrega()
                Case TipoOperacion.Modifica
                    _Modifica()
                Case TipoOperacion.Elimina
                    _Elimina()
            End Select
        End If

        ' The closing step commits only when _Err is False. ProcesaBloque resets _Err at the start
        ' of each call, so an error from an earlier step does not carry into this one.
        If FinTransaccion = "SI" Then
            _Procesa()
        ElseIf _Err = True Then
            _Rollback()
        End If
    End Sub


    ''' <summary>
    ''' The public write methods open no transaction of their own; they use Comando when one has
    ''' been assigned and otherwise run directly.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica(ByVal OpcionModifica As TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub Modifica(ByVal OpcionModifica As TipoModifica)
        _Modifica(OpcionModifica)
    End Sub

    ''' <summary>
    ''' Resets the locks and states of every location in IDBodega to 1.
    ''' </summary>
    Public Sub IniciaUbicacion()
        _IniciaUbicacion()
    End Sub

    ''' <summary>
    ''' Returns the unfiltered joined view of all locations; CampoOrdena must be set before calling.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    ''' <summary>
    ''' Returns the joined row for the current key without copying it into the properties;
    ''' SeleccionaProceso does the copying.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    ''' <summary>
    ''' Set CampoBusca, ValorBusca, CampoOrdena and TipoOrdena before calling.
    ''' </summary>
    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Returns 0 when CampoDB gives back an empty or non-numeric value.
    ''' </summary>
    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

    ''' <summary>
    ''' The names are listed in TipoBusqueda declaration order, so the position of a name in this
    ''' list equals the number ComboSeleccion maps back to it.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDUsoUbicacion, Uso, IDTipoUbicacion, Tipo, IDEstadoUbicacion, Estado, PosX, PosY, Capacidad, NombreUbicacion", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    Public Function ExistenFilas() As Boolean
        Return _ExistenFilas()
    End Function

    ''' <summary>
    ''' Values run from EnFila = 0 to CantidadEnPieza = 10, so UbicacionPorProducto is 8 and
    ''' UbicacionPorProductoEnPasilloSurtido is 9.
    ''' </summary>
    Public Enum OpcionConsulta
        EnFila
        NoEnFila
        AlmacenGeneral
        RangoLocalidad
        PasilloSurtido
        RevisaCapacidad
        RevisaCapacidadInventarioInicial
        PorCoordenadas
        UbicacionPorProducto
        UbicacionPorProductoEnPasilloSurtido
        CantidadEnPieza
    End Enum

    ''' <summary>
    ''' CuentaPorLlave = 0, CuentaPorBodega = 1, CuentaPorUsoUbicacion = 2 and
    ''' CuentaPiezasPorUbicacion = 3.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorBodega
        CuentaPorUsoUbicacion
        CuentaPiezasPorUbicacion
    End Enum

    ''' <summary>
    ''' Set IDBodega and IDUbicacion first. On success, the properties hold the reserved row as
    ''' re-read before IDBloqueo changed to 2.
    ''' </summary>
    Public Function Aparta() As Boolean
        Return _Aparta()
    End Function

    ''' <summary>
    ''' The result is a row count or a piece total, depending on the option.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' For example, ("SI", 0, "NO", t) opens a transaction, inserts and hands it back in t; ("NO",
    ''' 1, "NO", t) updates inside it; ("NO", 0, "SI", t) runs nothing and commits.
    ''' </summary>
    Public Sub ProcesaBloque(ByVal sInicioTransaccion As String, ByVal bTipoOperacion As Integer, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        ' sincroniza error
        _Err = False
        _ErrorStr = Nothing

        ' parametros obligatorios
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' Continuing a chain with "NO" needs the transaction object returned by a previous call;
        ' without it the call stops before touching the database.
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        ' Every check runs even after an earlier failure, so when several values are missing the
        ' last message set is the one kept.
        If Not _Err Then
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _ProcesaBloque(bTipoOperacion)
            ' The transaction is written back through the ByRef argument, so the caller passes the
            ' same variable to the next step of the chain.
            oTransaccionDB = TransaccionDB
        End If
    End Sub
End Class
