''' <summary>
''' Stores and reads per-location inventory-count records for a warehouse in the UbicacionInventario
''' table, building SQL text from the object's properties and running it through the object returned
''' by TipoDB("strConnSQL"). Callers set the key (IDBodega, IDUbicacion) and any filter properties,
''' then call a public wrapper that hands off to the private underscore method of the same name.
''' After each database call, the helper's Err and ErrorStr are copied into _Err and _ErrorStr, so
''' callers check those after every operation. Assigning Comando makes every later statement run on
''' that command instead of standalone. Count progress lives in IDEstadoInventario (rounds 1 to 4,
''' 10 for ready-to-adjust) plus one user column per round, IDUsuario1 to IDUsuario4.
''' </summary>
Public Class UbicacionInventario_Class
    Inherits EntidadGenerica_Class

#Region "Constructor"
    Public Sub New()
        ' Starts in standalone mode. Only the Comando setter turns _EsTransaccion on, so until a
        ' command is assigned every statement goes through the one-argument EjecutaDB and the
        ' two-argument SeleccionaDB overloads.
        _EsTransaccion = False
    End Sub

    ''' <summary>
    ''' Values stored in UbicacionInventario.IDEstadoInventario. The update and query builders below
    ''' write and filter on these numbers directly rather than through the enum, so any renumbering
    ''' has to be matched in those SQL strings.
    ''' </summary>
    Public Enum EstadoInventario
        PrimerConteo = 1
        SegundoConteo = 2
        TercerConteo = 3
        CuartoConteo = 4
        InventariadaListaParaAjuste = 10
    End Enum

#End Region

#Region "Declaración de Variables"

    ''' <summary>
    ''' Command object passed as the extra last argument to EjecutaDB and SeleccionaDB whenever
    ''' _EsTransaccion is true, so the statement runs on the caller's command and inside whatever
    ''' transaction that command carries.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Chooses between the transactional and standalone overloads in every database method of the
    ''' class.
    ''' </summary>
    Private _EsTransaccion As Boolean

    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDEstadoInventario As Integer
    ''' <summary>
    ''' User who took the location in round 1; rounds 2 to 4 follow below. In _Agrega() and
    ''' _Modifica() a value equal to Nothing (VB also treats an empty string as equal to Nothing) is
    ''' written as SQL NULL.
    ''' </summary>
    Private _IDUsuario1 As String
    Private _IDUsuario2 As String
    Private _IDUsuario3 As String
    Private _IDUsuario4 As String

    ''' <summary>
    ''' Display names filled only by _SeleccionaProceso from the joined Bodega, EstadoInventario and
    ''' Usuario tables; they are exposed read-only and never written back by any statement here.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreEstadoInventario As String
    Private _NombreUsuario1 As String
    Private _NombreUsuario2 As String
    Private _NombreUsuario3 As String
    Private _NombreUsuario4 As String

    ''' <summary>
    ''' Round number, 1 to 4, that picks which IDUsuarioN column the ApartaXInv2, LiberaUbicacion
    ''' and LiberaParaConteo1 updates set.
    ''' </summary>
    Private _NumeroConteo As Integer
    ''' <summary>
    ''' User ID that ApartaXInv2 writes into the column chosen by NumeroConteo; unlike IDUsuario1 to
    ''' IDUsuario4 it is not a column of its own.
    ''' </summary>
    Private _IDUsuario As String

    ''' <summary>
    ''' Location hierarchy filters for the query and count builders. Each is compared with "&lt;&gt;
    ''' Nothing", which for an Integer means "&lt;&gt; 0", so 0 leaves that level unfiltered.
    ''' </summary>
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    ''' <summary>
    ''' String filter; Nothing and "" both count as "no filter", because VB's string equality treats
    ''' them as the same.
    ''' </summary>
    Private _IDPasillo As String
    Private _IDLado As Integer

    ''' <summary>
    ''' Comma-separated lists of numeric codes; they are never put into SQL as given but rebuilt by
    ''' _ListaNumerica into an IN list.
    ''' </summary>
    Private _ListaEstadoInventario As String
    Private _ListaUsoUbicacion As String

#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Picks the SELECT that _CreaCadenaConsulta builds for Selecciona(OpcionConsulta).
    ''' </summary>
    Public Enum OpcionConsulta
        InventarioConteo1
        InventarioConteo2
        InventarioConteo3
        InventarioConteo4
        ListaParaAjuste
        InicioInventario
        SinInventario
    End Enum

    ''' <summary>
    ''' Picks the Count(*) statement that _CreaCuentaCondicion builds for CuentaPorCondicion.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorEstadoInventario
        CuentaPorNoInventariada
        CuentaTotalPorEstadoInventario
    End Enum

    ''' <summary>
    ''' Picks the UPDATE that _CreaCadenaModificacion builds for Modifica(OpcionModifica).
    ''' </summary>
    Public Enum TipoModificacion
        ApartaXInv
        ApartaXInv2
        LiberaUbicacion
        EstadoInventario
        LiberaParaConteo1
    End Enum

    ''' <summary>
    ''' Assigning any value, Nothing included, sets _EsTransaccion, and no member of this class
    ''' clears it again, so the object stays in transactional mode from then on.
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
    ''' Warehouse key, used in the WHERE clause of nearly every statement. Only the interface bulk
    ''' insert treats 0 as "all warehouses"; the others put " = 0" in the SQL as it stands.
    ''' </summary>
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    ''' <summary>
    ''' Location key. Key-based statements always filter on it; the list queries and counts skip the
    ''' filter when it is 0.
    ''' </summary>
    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Current count state. _Modifica and the insert write it as given; _InicioInventario and the
    ''' total count skip the filter when it is 0; _ListaParaAjuste always applies it.
    ''' </summary>
    Public Property IDEstadoInventario() As Integer
        Get
            Return _IDEstadoInventario
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInventario = Value
        End Set
    End Property

    Public Property IDUsuario1() As String
        Get
            Return _IDUsuario1
        End Get
        Set(ByVal Value As String)
            _IDUsuario1 = Value
        End Set
    End Property

    Public Property IDUsuario2() As String
        Get
            Return _IDUsuario2
        End Get
        Set(ByVal Value As String)
            _IDUsuario2 = Value
        End Set
    End Property

    Public Property IDUsuario3() As String
        Get
            Return _IDUsuario3
        End Get
        Set(ByVal Value As String)
            _IDUsuario3 = Value
        End Set
    End Property

    Public Property IDUsuario4() As String
        Get
            Return _IDUsuario4
        End Get
        Set(ByVal Value As String)
            _IDUsuario4 = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only; filled by _SeleccionaProceso, so it is Nothing until that method has loaded a
    ''' row.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreEstadoInventario() As String
        Get
            Return _NombreEstadoInventario
        End Get
    End Property

    Public ReadOnly Property NombreUsuario1() As String
        Get
            Return _NombreUsuario1
        End Get
    End Property

    Public ReadOnly Property NombreUsuario2() As String
        Get
            Return _NombreUsuario2
        End Get
    End Property

    Public ReadOnly Property NombreUsuario3() As String
        Get
            Return _NombreUsuario3
        End Get
    End Property

    Public ReadOnly Property NombreUsuario4() As String
        Get
            Return _NombreUsuario4
        End Get
    End Property

    ''' <summary>
    ''' Read by the round-specific update options; a value outside 1 to 4 adds no user column to the
    ''' statement.
    ''' </summary>
    Public Property NumeroConteo() As Integer
        Get
            Return _NumeroConteo
        End Get
        Set(ByVal Value As Integer)
            _NumeroConteo = Value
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

    ''' <summary>
    ''' Optional state filter, for example "1,2", used by the round queries and by
    ''' CuentaPorEstadoInventario.
    ''' </summary>
    Public Property ListaEstadoInventario() As String
        Get
            Return _ListaEstadoInventario
        End Get
        Set(ByVal Value As String)
            _ListaEstadoInventario = Value
        End Set
    End Property

    ''' <summary>
    ''' Optional usage-code filter used by SinInventario and CuentaPorNoInventariada; the
    ''' start-of-inventory paths use the fixed list 1,2,4 instead.
    ''' </summary>
    Public Property ListaUsoUbicacion() As String
        Get
            Return _ListaUsoUbicacion
        End Get
        Set(ByVal Value As String)
            _ListaUsoUbicacion = Value
        End Set
    End Property

    Private Enum TipoBusqueda
        IDBodega
        IDUbicacion
        IDEstadoInventario
        IDUsuario1
        IDUsuario2
        IDUsuario3
        IDUsuario4

        NombreBodega
        NombreEstadoInventario
        NombreUsuario1
        NombreUsuario2
        NombreUsuario3
        NombreUsuario4
    End Enum

#End Region

#Region "Métodos"

#Region "Generados"

    ''' <summary>
    ''' Inserts one row from the current properties. Each user ID is either NULL or a quoted literal
    ''' with single quotes doubled, so "ab'c" becomes 'ab''c'. The numeric fields are written
    ''' through ToString with no quoting.
    ''' </summary>
    Private Sub _Agrega()

        'Declaración de Variables
        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Se crea la cadena para agregar los parámetros del nuevo en la tabla UbicacionInventario
        sSQL = "INSERT INTO UbicacionInventario(IDBodega, IDUbicacion, IDEstadoInventario,"
        sSQL = sSQL & " IDUsuario1, IDUsuario2, IDUsuario3, IDUsuario4)"
        sSQL = sSQL & " VALUES (" & IDBodega.ToString & "," & IDUbicacion.ToString & ","
        sSQL = sSQL & IDEstadoInventario.ToString & ","
        ' IIf evaluates both branches before it chooses, so the Replace call runs even when the
        ' NULL branch is taken.
        sSQL = sSQL & IIf(IDUsuario1 = Nothing, "NULL", "'" & Replace(IDUsuario1, "'", "''") & "'") & ","
        sSQL = sSQL & IIf(IDUsuario2 = Nothing, "NULL", "'" & Replace(IDUsuario2, "'", "''") & "'") & ","
        sSQL = sSQL & IIf(IDUsuario3 = Nothing, "NULL", "'" & Replace(IDUsuario3, "'", "''") & "'") & ","
        sSQL = sSQL & IIf(IDUsuario4 = Nothing, "NULL", "'" & Replace(IDUsuario4, "'", "''") & "'") & ")"

        'Ejecuta el comando para agrega el nuevo objeto
        If _EsTransaccion Then
            ' Runs on the caller's command so the insert commits or rolls back together with the
            ' caller's other statements.
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If

        'Status del Comando
        _Err = DB.Err
        ' Status is copied right after the statement, overwriting any earlier error on the object.
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Bulk-inserts one row per distinct location found in InventarioCiclicoImportacion in the
    ''' interface database, each with state 10 and all four users NULL. The bInterfaz value itself
    ''' is never read; it only selects this overload.
    ''' </summary>
    Private Sub _Agrega(ByVal bInterfaz As Boolean)

        'Declaración de Variables
        Dim DB As Object
        Dim sSQL As String

        Dim cNomDBInterfaz As String

        ' If the interface database name cannot be resolved (Nothing or empty), no SQL is run and
        ' a descriptive error is set instead.
        cNomDBInterfaz = ObtieneNombreDB("strConnInterfaz")

        If cNomDBInterfaz <> Nothing Then
            ' The statement runs on the main connection and reaches the interface database by
            ' name, so both databases must be reachable from that connection.
            DB = TipoDB("strConnSQL")

            'Se crea la cadena para agregar los parámetros del nuevo en la tabla UbicacionInventario
            sSQL = "INSERT INTO UbicacionInventario(IDBodega, IDUbicacion, IDEstadoInventario,"
            sSQL = sSQL & " IDUsuario1, IDUsuario2, IDUsuario3, IDUsuario4)"
            sSQL = sSQL & " SELECT IDBodega, IDUbicacion, 10 IDEstadoInventario,"
            sSQL = sSQL & " NULL IDUsuario1, NULL IDUsuario2, NULL IDUsuario3, NULL IDUsuario4"
            ' The "name..table" form is a cross-database reference that uses the default schema of
            ' the interface database.
            sSQL = sSQL & " FROM " & cNomDBInterfaz & "..InventarioCiclicoImportacion"
            ' "WHERE 1=1" lets the optional filters below all start with AND, whether or not any
            ' is added.
            sSQL = sSQL & " WHERE 1=1"
            ' With IDBodega 0 the import rows of every warehouse are copied, for example locations
            ' of warehouses 1 and 2 in one statement.
            If IDBodega <> Nothing Then sSQL = sSQL & " AND IDBodega = " & IDBodega.ToString
            If IDUbicacion <> Nothing Then sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString
            ' Grouping by the key collapses several import rows for the same location into a
            ' single inserted row, so each location gets at most one new record from this
            ' statement.
            sSQL = sSQL & " GROUP BY IDBodega, IDUbicacion"

            'Ejecuta el comando para agrega el nuevo objeto
            If _EsTransaccion Then
                DB.EjecutaDB(sSQL, Comando)
            Else
                DB.EjecutaDB(sSQL)
            End If

            'Status del Comando
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        Else
            ' Marks failure the same way a failed statement would, so callers need only one check.
            _Err = True
            _ErrorStr = "No se puede obtener el nombre de la base de datos de la Interfaz"
        End If


    End Sub

    ''' <summary>
    ''' Deletes the row for IDBodega and IDUbicacion. The number of rows affected is not checked, so
    ''' a key with no row still leaves _Err as reported by the command.
    ''' </summary>
    Private Sub _Elimina()

        'Declaración de variables
        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Se crea la cadena para eliminar el objeto de la tabla UbicacionInventario
        sSQL = "DELETE FROM UbicacionInventario"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString

        'Ejecuta el comando para eliminar el objeto
        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes every inventory row of the warehouse; IDUbicacion is ignored here.
    ''' </summary>
    Private Sub _EliminaXBodega()

        'Declaración de variables
        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Se crea la cadena para eliminar el objeto de la tabla UbicacionInventario
        sSQL = "DELETE FROM UbicacionInventario"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString

        'Ejecuta el comando para eliminar el objeto
        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds an UPDATE for the current key. Every option ends with the same WHERE on IDBodega and
    ''' IDUbicacion, so at most the one location's rows change.
    ''' </summary>
    Private Function _CreaCadenaModificacion(OpcionModifica As TipoModificacion) As String

        'Declaración de Variables
        Dim sRegresa As String

        'Cadena de Modificación
        sRegresa = "UPDATE UbicacionInventario SET"

        Select Case OpcionModifica

            ' Assigns the state to itself, so no value changes. The UPDATE still writes the row,
            ' and under the database's usual locking the row stays locked until the caller's
            ' transaction ends when this runs through Comando.
            Case TipoModificacion.ApartaXInv
                sRegresa = sRegresa & " IDEstadoInventario = IDEstadoInventario"
                sRegresa = sRegresa & " WHERE IDBodega = " & IDBodega.ToString
                sRegresa = sRegresa & " AND IDUbicacion = " & IDUbicacion.ToString

            ' Sets the state and records IDUsuario in the column for NumeroConteo. Example:
            ' NumeroConteo 2, IDEstadoInventario 2 and IDUsuario "u7" give "SET IDEstadoInventario
            ' = 2, IDUsuario2 = 'u7' WHERE ...". NumeroConteo must be 1 to 4, because the state
            ' assignment ends in a comma that needs a column after it.
            Case TipoModificacion.ApartaXInv2
                sRegresa = sRegresa & " IDEstadoInventario = " & IDEstadoInventario.ToString & ","
                Select Case NumeroConteo
                    Case 1
                        sRegresa = sRegresa & " IDUsuario1 = '" & Replace(IDUsuario, "'", "''") & "'"
                    Case 2
                        sRegresa = sRegresa & " IDUsuario2 = '" & Replace(IDUsuario, "'", "''") & "'"
                    Case 3
                        sRegresa = sRegresa & " IDUsuario3 = '" & Replace(IDUsuario, "'", "''") & "'"
                    Case 4
                        sRegresa = sRegresa & " IDUsuario4 = '" & Replace(IDUsuario, "'", "''") & "'"
                End Select
                sRegresa = sRegresa & " WHERE IDBodega = " & IDBodega.ToString
                sRegresa = sRegresa & " AND IDUbicacion = " & IDUbicacion.ToString

            ' Lowers the stored state by 4 in SQL, not from the property, and clears the user
            ' column for NumeroConteo. For example, a row in state 6 with NumeroConteo 2 ends in
            ' state 2 with IDUsuario2 NULL. As above, NumeroConteo must be 1 to 4 for the comma to
            ' be followed by a column.
            Case TipoModificacion.LiberaUbicacion
                sRegresa = sRegresa & " IDEstadoInventario = IDEstadoInventario - 4,"
                Select Case NumeroConteo
                    Case 1
                        sRegresa = sRegresa & " IDUsuario1 = NULL"
                    Case 2
                        sRegresa = sRegresa & " IDUsuario2 = NULL"
                    Case 3
                        sRegresa = sRegresa & " IDUsuario3 = NULL"
                    Case 4
                        sRegresa = sRegresa & " IDUsuario4 = NULL"
                End Select
                sRegresa = sRegresa & " WHERE IDBodega = " & IDBodega.ToString
                sRegresa = sRegresa & " AND IDUbicacion = " & IDUbicacion.ToString

            ' Resets the state to 1 but clears only the user column for NumeroConteo; the users of
            ' the other rounds stay on the row.
            Case TipoModificacion.LiberaParaConteo1
                sRegresa = sRegresa & " IDEstadoInventario = 1, "
                Select Case NumeroConteo
                    Case 1
                        sRegresa = sRegresa & " IDUsuario1 = NULL"
                    Case 2
                        sRegresa = sRegresa & " IDUsuario2 = NULL"
                    Case 3
                        sRegresa = sRegresa & " IDUsuario3 = NULL"
                    Case 4
                        sRegresa = sRegresa & " IDUsuario4 = NULL"
                End Select
                sRegresa = sRegresa & " WHERE IDBodega = " & IDBodega.ToString
                sRegresa = sRegresa & " AND IDUbicacion = " & IDUbicacion.ToString

            ' Sets the state and, only when IDUsuario1 is not Nothing, IDUsuario1 as well.
            ' IsNothing is true only for Nothing, so an empty string is written as '' here,
            ' whereas _Modifica() turns it into NULL.
            Case TipoModificacion.EstadoInventario
                sRegresa = sRegresa & " IDEstadoInventario = " & IDEstadoInventario.ToString
                If Not IsNothing(IDUsuario1) Then
                    sRegresa = sRegresa & ", IDUsuario1 = '" & Replace(IDUsuario1, "'", "''") & "'"
                End If
                sRegresa = sRegresa & " WHERE IDBodega = " & IDBodega.ToString
                sRegresa = sRegresa & " AND IDUbicacion = " & IDUbicacion.ToString

        End Select

        'Regresa la cadena
        Return sRegresa

    End Function
    ''' <summary>
    ''' Runs the UPDATE chosen by OpcionModifica; all the logic is in _CreaCadenaModificacion.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)

        'Declaración de Variables
        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String = _CreaCadenaModificacion(OpcionModifica)

        'Ejecuta el comando para modificar los datos del Parámetro
        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Overwrites the state and all four user columns of the key's row. Any user property left
    ''' Nothing becomes NULL, so loading the row first with SeleccionaProceso keeps values the
    ''' caller does not mean to change.
    ''' </summary>
    Private Sub _Modifica()

        'Declaración de Variables
        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        '2. Crea la cadena de modificación
        sSQL = "UPDATE UbicacionInventario SET"
        ' IDEstadoInventario is written unconditionally, so an object that was never loaded writes
        ' state 0.
        sSQL = sSQL & " IDEstadoInventario = " & IDEstadoInventario.ToString & ","
        sSQL = sSQL & " IDUsuario1 = " & IIf(IDUsuario1 = Nothing, "NULL", "'" & Replace(IDUsuario1, "'", "''") & "'") & ","
        sSQL = sSQL & " IDUsuario2 = " & IIf(IDUsuario2 = Nothing, "NULL", "'" & Replace(IDUsuario2, "'", "''") & "'") & ","
        sSQL = sSQL & " IDUsuario3 = " & IIf(IDUsuario3 = Nothing, "NULL", "'" & Replace(IDUsuario3, "'", "''") & "'") & ","
        sSQL = sSQL & " IDUsuario4 = " & IIf(IDUsuario4 = Nothing, "NULL", "'" & Replace(IDUsuario4, "'", "''") & "'")
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString

        'Ejecuta el comando para modificar los datos
        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Creates a state-1 row with no users for each Ubicacion of the warehouse whose usage code is
    ''' 1, 2 or 4. It does not skip locations that already have a row, so existing rows for the
    ''' warehouse either collide with the new ones or sit beside them, depending on the table's
    ''' keys.
    ''' </summary>
    Private Sub _IniciaUbicacionInventario()

        'Declaración de Variables
        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        '2) Crea la cadena de modificación
        sSQL = "INSERT INTO UbicacionInventario(IDBodega, IDUbicacion, IDEstadoInventario,"
        sSQL = sSQL & " IDUsuario1, IDUsuario2, IDUsuario3, IDUsuario4)"
        sSQL = sSQL & " SELECT IDBodega,IDUbicacion,1,NULL,NULL,NULL,NULL FROM Ubicacion"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString
        ' Same usage codes as the filter in _InicioInventario; change both together so the started
        ' locations and the listed ones match.
        sSQL = sSQL & " AND IDUsoUbicacion IN (1,2,4)"
        ' In an INSERT ... SELECT the ORDER BY affects only the order in which rows are produced,
        ' not any order of the stored rows.
        sSQL = sSQL & " ORDER BY IDBodega, IDUbicacion"

        'Ejecuta el comando para modificar los datos
        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists every inventory row of the warehouse with warehouse, state and user names. The INNER
    ''' JOINs drop rows whose warehouse or state has no matching entry, and the LEFT OUTER JOINs
    ''' leave a user name NULL when its ID is NULL or unknown.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        'Declaración de Variables
        Dim cadOuter As String = CadenaOuter()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim dsTemp As DataSet = Nothing

        'Crea la cadena del Select
        sSQL = "SELECT UI.IDBodega, B.Nombre AS NombreBodega, UI.IDUbicacion, UI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UI.IDUsuario1, "
        sSQL = sSQL & " U1.Nombre AS NombreUsuario1, UI.IDUsuario2, U2.Nombre AS NombreUsuario2, UI.IDUsuario3, U3.Nombre AS NombreUsuario3, UI.IDUsuario4, "
        sSQL = sSQL & " U4.Nombre AS NombreUsuario4"
        sSQL = sSQL & " FROM UbicacionInventario AS UI INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " EstadoInventario AS EI ON UI.IDEstadoInventario = EI.IDEstadoInventario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U1 ON UI.IDUsuario1 = U1.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U2 ON UI.IDUsuario2 = U2.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U3 ON UI.IDUsuario3 = U3.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U4 ON UI.IDUsuario4 = U4.IDUsuario"
        sSQL = sSQL & " WHERE UI.IDBodega = " & IDBodega.ToString
        ' Appends the caller's sort if CampoOrdena and TipoOrdena pass the checks in _CadenaOrden,
        ' else the key order.
        sSQL = sSQL & _CadenaOrden("UI.IDBodega, UI.IDUbicacion")

        'Ejecuta el select
        If _EsTransaccion Then
            ' The returned DataSet names its table "UbicacionInventario"; the DataSet is returned
            ' even when _Err is set.
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario", Comando)
        Else
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario")
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        'Regresa el DataSet
        Return dsTemp

    End Function

    ''' <summary>
    ''' Returns a SELECT with no ORDER BY so callers can append more AND conditions and join several
    ''' of these with UNION. User columns after round iConteo come back as literal NULL, which gives
    ''' every branch the same column list. iConteo must be 1 to 4, or the column list ends in a
    ''' trailing comma.
    ''' </summary>
    Private Function _InventarioConteo(iConteo As Integer) As String

        'Declaración de Variables
        Dim sSQL As String

        'Crea la cadena del Select
        sSQL = "SELECT U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea, A.Nombre AS NombreArea, U.IDSector, "
        sSQL = sSQL & " S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo, U.IDLado, U.IDBloqueo, BQ.Nombre AS NombreBloqueo, U.IDVolumen, V.Volumen, "
        sSQL = sSQL & " U.IDGrupoUbicacion, GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso, U.IDTipoUbicacion, TU.Nombre AS NombreTipo, "
        sSQL = sSQL & " U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad,"
        Select Case iConteo
            Case 1
                sSQL = sSQL & " IDUsuario1, null AS IDUsuario2, null AS IDUsuario3, null AS IDUsuario4"
            Case 2
                sSQL = sSQL & " IDUsuario1, IDUsuario2, null AS IDUsuario3, null AS IDUsuario4"
            Case 3
                sSQL = sSQL & " IDUsuario1, IDUsuario2, IDUsuario3, null AS IDUsuario4"
            Case 4
                sSQL = sSQL & " IDUsuario1, IDUsuario2, IDUsuario3, IDUsuario4"
        End Select
        ' The chain of INNER JOINs from Nave down to Ubicacion, then the lookup tables, means a
        ' location missing any of these rows does not appear at all.
        sSQL = sSQL & " FROM Nave AS N INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        sSQL = sSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        sSQL = sSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        sSQL = sSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        sSQL = sSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        sSQL = sSQL & " Ubicacion AS U ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND L.IDPasillo = U.IDPasillo AND "
        sSQL = sSQL & " L.IDLado = U.IDLado INNER JOIN"
        sSQL = sSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        sSQL = sSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        sSQL = sSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        sSQL = sSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        sSQL = sSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        sSQL = sSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion INNER JOIN"
        ' Restricts the result to locations that already have an inventory row.
        sSQL = sSQL & " UbicacionInventario AS UI ON U.IDBodega = UI.IDBodega AND U.IDUbicacion = UI.IDUbicacion"
        sSQL = sSQL & " WHERE U.IDBodega = " & IDBodega.ToString
        ' Each filter is added only when set; for example IDNave 3 with IDArea 0 adds just " AND
        ' U.IDNave = 3".
        If IDUbicacion <> Nothing Then sSQL = sSQL & " AND U.IDUbicacion = " & IDUbicacion.ToString
        If IDNave <> Nothing Then sSQL = sSQL & " AND U.IDNave = " & IDNave.ToString
        If IDArea <> Nothing Then sSQL = sSQL & " AND U.IDArea = " & IDArea.ToString
        If IDSector <> Nothing Then sSQL = sSQL & " AND U.IDSector = " & IDSector.ToString
        If IDPasillo <> Nothing Then sSQL = sSQL & " AND U.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        If IDLado <> Nothing Then sSQL = sSQL & " AND U.IDLado = " & IDLado.ToString
        ' The list goes through _ListaNumerica, so "1, 2,x" becomes "IN (1,2)" and a list with no
        ' numbers becomes "IN (NULL)", which matches nothing.
        If ListaEstadoInventario <> Nothing Then sSQL = sSQL & " AND UI.IDEstadoInventario IN (" & _ListaNumerica(ListaEstadoInventario) & ")"

        'Regresa la cadena
        Return sSQL

    End Function

    ''' <summary>
    ''' Same location columns as the round queries, but always with all four users, limited to usage
    ''' codes 1, 2 and 4 and already sorted, so _CreaCadenaConsulta appends nothing to it.
    ''' </summary>
    Private Function _InicioInventario() As String

        'Declaración de Variables
        Dim sSQL As String

        'Crea la cadena del Select
        sSQL = "SELECT U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea, A.Nombre AS NombreArea, U.IDSector, "
        sSQL = sSQL & " S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo, U.IDLado, U.IDBloqueo, BQ.Nombre AS NombreBloqueo, U.IDVolumen, V.Volumen, "
        sSQL = sSQL & " U.IDGrupoUbicacion, GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso, U.IDTipoUbicacion, TU.Nombre AS NombreTipo, "
        sSQL = sSQL & " U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad, UI.IDUsuario1, UI.IDUsuario2, UI.IDUsuario3, UI.IDUsuario4"
        sSQL = sSQL & " FROM Nave AS N INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        sSQL = sSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        sSQL = sSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        sSQL = sSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        sSQL = sSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        sSQL = sSQL & " Ubicacion AS U ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND L.IDPasillo = U.IDPasillo AND "
        sSQL = sSQL & " L.IDLado = U.IDLado INNER JOIN"
        sSQL = sSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        sSQL = sSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        sSQL = sSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        sSQL = sSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        sSQL = sSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        sSQL = sSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion INNER JOIN"
        sSQL = sSQL & " UbicacionInventario AS UI ON U.IDBodega = UI.IDBodega AND U.IDUbicacion = UI.IDUbicacion"
        sSQL = sSQL & " WHERE U.IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND U.IDUsoUbicacion IN (1,2,4)"
        ' State 0 means every state; there is no space after "=", which SQL accepts.
        If IDEstadoInventario <> Nothing Then sSQL = sSQL & " AND UI.IDEstadoInventario =" & IDEstadoInventario.ToString
        If IDUbicacion <> Nothing Then sSQL = sSQL & " AND U.IDUbicacion = " & IDUbicacion.ToString
        If IDNave <> Nothing Then sSQL = sSQL & " AND U.IDNave = " & IDNave.ToString
        If IDArea <> Nothing Then sSQL = sSQL & " AND U.IDArea = " & IDArea.ToString
        If IDSector <> Nothing Then sSQL = sSQL & " AND U.IDSector = " & IDSector.ToString
        If IDPasillo <> Nothing Then sSQL = sSQL & " AND U.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        If IDLado <> Nothing Then sSQL = sSQL & " AND U.IDLado = " & IDLado.ToString
        sSQL = sSQL & _CadenaOrden("U.IDBodega, U.IDUbicacion")

        'Regresa la cadena
        Return sSQL

    End Function

    ''' <summary>
    ''' Same shape as _InicioInventario plus DISTINCT and without the usage-code limit. The state
    ''' comes from IDEstadoInventario rather than a fixed value, so it must be set before the call;
    ''' left at 0 it produces "= 0".
    ''' </summary>
    Private Function _ListaParaAjuste() As String

        'Declaración de Variables
        Dim sSQL As String

        '1.3 Crea la cadena del Select para obtener las ubicaciones con un estado de inventario igual a inventariada y lista para ajuste
        sSQL = "SELECT DISTINCT  U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea, A.Nombre AS NombreArea, U.IDSector, "
        sSQL = sSQL & " S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo, U.IDLado, U.IDBloqueo, BQ.Nombre AS NombreBloqueo, U.IDVolumen, V.Volumen, "
        sSQL = sSQL & " U.IDGrupoUbicacion, GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso, U.IDTipoUbicacion, TU.Nombre AS NombreTipo, "
        sSQL = sSQL & " U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad, UI.IDUsuario1, UI.IDUsuario2, UI.IDUsuario3, UI.IDUsuario4"
        sSQL = sSQL & " FROM Nave AS N INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        sSQL = sSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        sSQL = sSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        sSQL = sSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        sSQL = sSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        sSQL = sSQL & " Ubicacion AS U ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND L.IDPasillo = U.IDPasillo AND "
        sSQL = sSQL & " L.IDLado = U.IDLado INNER JOIN"
        sSQL = sSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        sSQL = sSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        sSQL = sSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        sSQL = sSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        sSQL = sSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        sSQL = sSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion INNER JOIN"
        sSQL = sSQL & " UbicacionInventario AS UI ON U.IDBodega = UI.IDBodega AND U.IDUbicacion = UI.IDUbicacion"
        sSQL = sSQL & " WHERE U.IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND UI.IDEstadoInventario = " & IDEstadoInventario.ToString
        If IDUbicacion <> Nothing Then sSQL = sSQL & " AND U.IDUbicacion = " & IDUbicacion.ToString
        If IDNave <> Nothing Then sSQL = sSQL & " AND U.IDNave = " & IDNave.ToString
        If IDArea <> Nothing Then sSQL = sSQL & " AND U.IDArea = " & IDArea.ToString
        If IDSector <> Nothing Then sSQL = sSQL & " AND U.IDSector = " & IDSector.ToString
        If IDPasillo <> Nothing Then sSQL = sSQL & " AND U.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        If IDLado <> Nothing Then sSQL = sSQL & " AND U.IDLado = " & IDLado.ToString
        sSQL = sSQL & _CadenaOrden("U.IDBodega, U.IDUbicacion")

        'Regresa la cadena 
        Return sSQL

    End Function

    ''' <summary>
    ''' Lists locations of the warehouse that have no inventory row yet. UbicacionInventario is not
    ''' joined here, so the four user columns are literal NULLs that keep the same column layout as
    ''' the other queries.
    ''' </summary>
    Private Function _SinInventario() As String

        'Declaración de Variables
        Dim sSQL As String

        '1.4 Crea la cadena del Select para obtener las ubicaciones no inventariadas en la bodega definidas por la lista de uso de ubicación
        sSQL = "Select U.IDBodega, B.Nombre AS NombreBodega, U.IDUbicacion, U.IDNave, N.Nombre AS NombreNave, U.IDArea, A.Nombre AS NombreArea, U.IDSector, "
        sSQL = sSQL & " S.Nombre AS NombreSector, U.IDPasillo, P.Nombre AS NombrePasillo, U.IDLado, U.IDBloqueo, BQ.Nombre AS NombreBloqueo, U.IDVolumen, V.Volumen, "
        sSQL = sSQL & " U.IDGrupoUbicacion, GU.Nombre AS NombreGrupo, U.IDUsoUbicacion, UU.Nombre AS NombreUso, U.IDTipoUbicacion, TU.Nombre AS NombreTipo, "
        sSQL = sSQL & " U.IDEstadoUbicacion, EU.Nombre AS NombreEstado, U.PosX, U.PosY, U.Capacidad, NULL AS IDUsuario1, NULL AS IDUsuario2, NULL AS IDUsuario3, NULL "
        sSQL = sSQL & " AS IDUsuario4"
        sSQL = sSQL & " FROM Nave AS N INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON N.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave INNER JOIN"
        sSQL = sSQL & " Sector AS S ON A.IDBodega = S.IDBodega AND A.IDNave = S.IDNave AND A.IDArea = S.IDArea INNER JOIN"
        sSQL = sSQL & " Pasillo AS P ON S.IDBodega = P.IDBodega AND S.IDNave = P.IDNave AND S.IDArea = P.IDArea AND S.IDSector = P.IDSector INNER JOIN"
        sSQL = sSQL & " Lado AS L ON P.IDBodega = L.IDBodega AND P.IDNave = L.IDNave AND P.IDArea = L.IDArea AND P.IDSector = L.IDSector AND "
        sSQL = sSQL & " P.IDPasillo = L.IDPasillo INNER JOIN"
        sSQL = sSQL & " Ubicacion AS U ON L.IDBodega = U.IDBodega AND L.IDNave = U.IDNave AND L.IDArea = U.IDArea AND L.IDSector = U.IDSector AND L.IDPasillo = U.IDPasillo AND "
        sSQL = sSQL & " L.IDLado = U.IDLado INNER JOIN"
        sSQL = sSQL & " Bloqueo AS BQ ON U.IDBloqueo = BQ.IDBloqueo INNER JOIN"
        sSQL = sSQL & " Volumen AS V ON U.IDVolumen = V.IDVolumen INNER JOIN"
        sSQL = sSQL & " GrupoUbicacion AS GU ON U.IDGrupoUbicacion = GU.IDGrupoUbicacion INNER JOIN"
        sSQL = sSQL & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        sSQL = sSQL & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        sSQL = sSQL & " EstadoUbicacion AS EU ON U.IDEstadoUbicacion = EU.IDEstadoUbicacion"
        sSQL = sSQL & " WHERE U.IDBodega = " & IDBodega.ToString
        ' The subquery is limited to the same warehouse, so a location counts as not inventoried
        ' when it has no row under this IDBodega.
        sSQL = sSQL & " AND U.IDUbicacion NOT IN (SELECT IDUbicacion FROM UbicacionInventario"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString & ")"
        ' Optional here, unlike the fixed codes used when starting an inventory; an empty list
        ' adds no usage filter.
        If ListaUsoUbicacion <> Nothing Then sSQL = sSQL & " AND U.IDUsoUbicacion IN (" & _ListaNumerica(ListaUsoUbicacion) & ")"
        If IDUbicacion <> Nothing Then sSQL = sSQL & " AND U.IDUbicacion = " & IDUbicacion.ToString
        If IDNave <> Nothing Then sSQL = sSQL & " AND U.IDNave = " & IDNave.ToString
        If IDArea <> Nothing Then sSQL = sSQL & " AND U.IDArea = " & IDArea.ToString
        If IDSector <> Nothing Then sSQL = sSQL & " AND U.IDSector = " & IDSector.ToString
        If IDPasillo <> Nothing Then sSQL = sSQL & " AND U.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        If IDLado <> Nothing Then sSQL = sSQL & " AND U.IDLado = " & IDLado.ToString
        sSQL = sSQL & _CadenaOrden("U.IDBodega, U.IDUbicacion")

        'Regresa la cadena
        Return sSQL

    End Function

    ''' <summary>
    ''' Selects the query text for Selecciona(OpcionConsulta). The round options join
    ''' _InventarioConteo branches and add the ordering once at the end; the other options already
    ''' carry their own ORDER BY.
    ''' </summary>
    Private Function _CreaCadenaConsulta(OpcionConsulta As OpcionConsulta) As String

        'Declaración de Variables
        Dim sRegresa As String

        'Opción de Consulta
        Select Case OpcionConsulta

            ' Only round-1 columns are returned, so later users are hidden even for locations that
            ' have them.
            Case OpcionConsulta.InventarioConteo1
                '1.1 Crea la cadena del Select para obtener la información de las ubicaciones que actualmente se encuentran en primer conteo
                sRegresa = _InventarioConteo(1)
                sRegresa = sRegresa & _CadenaOrden("U.IDBodega, U.IDUbicacion")

            Case OpcionConsulta.InventarioConteo2
                '1.2 Crea la cadena del Select para obtener las ubicaciones que actualmente se encuentran en segundo conteo
                sRegresa = _InventarioConteo(1) & " AND UI.IDUsuario2 IS NULL"
                ' Each branch keeps the user columns up to its own round and returns NULL for
                ' the rest, so all branches have the same columns. UNION merges rows only when
                ' every column matches, so each earlier branch keeps only locations whose later
                ' user columns are NULL, and every location comes out once.
                sRegresa = sRegresa & " UNION "
                ' Example: a location with users 'a' and 'b' fails the first branch and comes from
                ' this one as ('a','b',NULL,NULL). A location with only 'a' gives
                ' ('a',NULL,NULL,NULL) in both branches and is merged.
                sRegresa = sRegresa & _InventarioConteo(2)
                sRegresa = sRegresa & _CadenaOrden("U.IDBodega, U.IDUbicacion")

            ' The extra IS NULL conditions are ANDed after the filters that _InventarioConteo
            ' already added, so location and state filters hold in every branch. Example: users
            ' 'a','b' only, the first branch drops it, the second and third both give
            ' ('a','b',NULL,NULL) and these merge.
            Case OpcionConsulta.InventarioConteo3
                '1.3 Crea la cadena del Select para obtener las ubicaciones que actualmente se encuentran en tercer conteo
                sRegresa = _InventarioConteo(1) & " AND UI.IDUsuario2 IS NULL AND UI.IDUsuario3 IS NULL"
                sRegresa = sRegresa & " UNION "
                sRegresa = sRegresa & _InventarioConteo(2) & " AND UI.IDUsuario3 IS NULL"
                sRegresa = sRegresa & " UNION "
                sRegresa = sRegresa & _InventarioConteo(3)
                sRegresa = sRegresa & _CadenaOrden("U.IDBodega, U.IDUbicacion")

            ' Same pattern extended to four branches; each branch n requires every user column
            ' after n to be NULL.
            Case OpcionConsulta.InventarioConteo4
                '1.2 Crea la cadena del Select para obtener las ubicaciones que actualmente se encuentran en cuarto conteo
                sRegresa = _InventarioConteo(1) & " AND UI.IDUsuario2 IS NULL AND UI.IDUsuario3 IS NULL AND UI.IDUsuario4 IS NULL"
                sRegresa = sRegresa & " UNION "
                sRegresa = sRegresa & _InventarioConteo(2) & " AND UI.IDUsuario3 IS NULL AND UI.IDUsuario4 IS NULL"
                sRegresa = sRegresa & " UNION "
                sRegresa = sRegresa & _InventarioConteo(3) & " AND UI.IDUsuario4 IS NULL"
                sRegresa = sRegresa & " UNION "
                sRegresa = sRegresa & _InventarioConteo(4)
                sRegresa = sRegresa & _CadenaOrden("U.IDBodega, U.IDUbicacion")

            Case OpcionConsulta.InicioInventario
                '2.1 Crea la cadena del Select
                sRegresa = _InicioInventario()

            Case OpcionConsulta.ListaParaAjuste
                '1.3 Crea la cadena del Select para obtener las ubicaciones con un estado de inventario igual a inventariada y lista para ajuste
                sRegresa = _ListaParaAjuste()

            Case OpcionConsulta.SinInventario
                '1.4 Crea la cadena del Select para obtener las ubicaciones no inventariadas en la bodega definidas por la lista de uso de ubicación
                sRegresa = _SinInventario()

        End Select

        'Regresa la cadena de Selección
        Return sRegresa

    End Function

    ''' <summary>
    ''' Takes the option as an Integer (the public overload widens the enum) and hands it back to
    ''' _CreaCadenaConsulta through an implicit conversion to OpcionConsulta.
    ''' </summary>
    Private Function _Selecciona(OpcionConsulta As Integer) As DataSet

        'Declaración de Variables
        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim dsTemp As DataSet


        ' sSQL starts as Nothing, and concatenating Nothing with a string gives just that string.
        sSQL = sSQL & _CreaCadenaConsulta(OpcionConsulta)


        'Ejecuta el select
        If _EsTransaccion Then
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario", Comando)
        Else
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario")
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        'Regresa el DataSet
        Return dsTemp

    End Function

    ''' <summary>
    ''' Reads the single key row with its joined names; a key with no row gives an empty table
    ''' rather than an error here.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        'Declaración de Variables
        Dim cadOuter As String = CadenaOuter()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim dsRegresa As DataSet = Nothing

        'Crea la cadena del Select
        sSQL = "SELECT UI.IDBodega, B.Nombre AS NombreBodega, UI.IDUbicacion, UI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UI.IDUsuario1, "
        sSQL = sSQL & " U1.Nombre AS NombreUsuario1, UI.IDUsuario2, U2.Nombre AS NombreUsuario2, UI.IDUsuario3, U3.Nombre AS NombreUsuario3, UI.IDUsuario4, "
        sSQL = sSQL & " U4.Nombre AS NombreUsuario4"
        sSQL = sSQL & " FROM UbicacionInventario AS UI INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " EstadoInventario AS EI ON UI.IDEstadoInventario = EI.IDEstadoInventario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U1 ON UI.IDUsuario1 = U1.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U2 ON UI.IDUsuario2 = U2.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U3 ON UI.IDUsuario3 = U3.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U4 ON UI.IDUsuario4 = U4.IDUsuario"
        sSQL = sSQL & " WHERE UI.IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND UI.IDUbicacion = " & IDUbicacion.ToString

        'Ejecuta el select
        If _EsTransaccion Then
            dsRegresa = DB.SeleccionaDB(sSQL, "UbicacionInventario", Comando)
        Else
            dsRegresa = DB.SeleccionaDB(sSQL, "UbicacionInventario")
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        'Regresa el DataSet
        Return dsRegresa

    End Function

    ''' <summary>
    ''' Builds the same statement as _Selecciona(): the whole warehouse with names, sorted by
    ''' _CadenaOrden.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        'Declaración de Variables
        Dim cadOuter As String = CadenaOuter()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim dsTemp As DataSet

        'Crea la cadena del Select
        sSQL = "SELECT  UI.IDBodega, B.Nombre AS NombreBodega, UI.IDUbicacion, UI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UI.IDUsuario1, "
        sSQL = sSQL & " U1.Nombre AS NombreUsuario1, UI.IDUsuario2, U2.Nombre AS NombreUsuario2, UI.IDUsuario3, U3.Nombre AS NombreUsuario3, UI.IDUsuario4, "
        sSQL = sSQL & " U4.Nombre AS NombreUsuario4"
        sSQL = sSQL & " FROM UbicacionInventario AS UI INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " EstadoInventario AS EI ON UI.IDEstadoInventario = EI.IDEstadoInventario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U1 ON UI.IDUsuario1 = U1.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U2 ON UI.IDUsuario2 = U2.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U3 ON UI.IDUsuario3 = U3.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U4 ON UI.IDUsuario4 = U4.IDUsuario"
        sSQL = sSQL & " WHERE UI.IDBodega = " & IDBodega.ToString
        sSQL = sSQL & _CadenaOrden("UI.IDBodega, UI.IDUbicacion")

        'Ejecuta el select
        If _EsTransaccion Then
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario", Comando)
        Else
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario")
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        'Regresa el DataSet
        Return dsTemp

    End Function

    ''' <summary>
    ''' Loads the key row into the properties and name fields. IDBodega and IDUbicacion must be set
    ''' before the call, because _SeleccionaLlave filters on them.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        'Declaración de Variables
        Dim dsTemp As DataSet = _SeleccionaLlave()
        Dim dtTemp As DataTable

        ' When the query failed, no property is touched and the database error stays in _Err.
        If Not _Err Then

            dtTemp = dsTemp.Tables(0)
            ' Zero rows turns into an error naming both keys; the properties keep their earlier
            ' values.
            If dtTemp.Rows.Count > 0 Then

                ' Keys and state go back through the property setters, so later statements use the
                ' stored values.
                IDBodega = dtTemp.Rows(0).Item("IDBodega")
                IDUbicacion = dtTemp.Rows(0).Item("IDUbicacion")
                IDEstadoInventario = dtTemp.Rows(0).Item("IDEstadoInventario")
                ' DBNull becomes Nothing, so a later _Modifica() writes NULL back for that user
                ' rather than an empty string.
                IDUsuario1 = IIf(dtTemp.Rows(0).IsNull("IDUsuario1"), Nothing, dtTemp.Rows(0).Item("IDUsuario1"))
                IDUsuario2 = IIf(dtTemp.Rows(0).IsNull("IDUsuario2"), Nothing, dtTemp.Rows(0).Item("IDUsuario2"))
                IDUsuario3 = IIf(dtTemp.Rows(0).IsNull("IDUsuario3"), Nothing, dtTemp.Rows(0).Item("IDUsuario3"))
                IDUsuario4 = IIf(dtTemp.Rows(0).IsNull("IDUsuario4"), Nothing, dtTemp.Rows(0).Item("IDUsuario4"))

                _NombreBodega = dtTemp.Rows(0).Item("NombreBodega")
                _NombreEstadoInventario = dtTemp.Rows(0).Item("NombreEstadoInventario")
                ' User names come from LEFT OUTER JOINs, so they are NULL whenever the user ID is
                ' NULL or has no Usuario row; those become Nothing.
                _NombreUsuario1 = IIf(dtTemp.Rows(0).IsNull("NombreUsuario1"), Nothing, dtTemp.Rows(0).Item("NombreUsuario1"))
                _NombreUsuario2 = IIf(dtTemp.Rows(0).IsNull("NombreUsuario2"), Nothing, dtTemp.Rows(0).Item("NombreUsuario2"))
                _NombreUsuario3 = IIf(dtTemp.Rows(0).IsNull("NombreUsuario3"), Nothing, dtTemp.Rows(0).Item("NombreUsuario3"))
                _NombreUsuario4 = IIf(dtTemp.Rows(0).IsNull("NombreUsuario4"), Nothing, dtTemp.Rows(0).Item("NombreUsuario4"))

            Else

                _Err = True
                _ErrorStr = "Falta información en la entidad UbicacionInventario para el IDBodega " & IDBodega.ToString & " IDUbicacion " & IDUbicacion.ToString

            End If

        End If

        'Libera los objetos
        If dsTemp IsNot Nothing Then
            ' Released on both success and failure, after the values have been copied out.
            dsTemp.Dispose()
            dsTemp = Nothing
        End If

        ' dtTemp is assigned only on success; otherwise it is Nothing and this step is skipped.
        If dtTemp IsNot Nothing Then
            dtTemp.Dispose()
            dtTemp = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Builds the same warehouse-wide statement with names and the same ordering as _Selecciona()
    ''' and _SeleccionaBusca().
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        'Declaración de Variables
        Dim cadOuter As String = CadenaOuter()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim dsTemp As DataSet

        'Crea la cadena del Select
        sSQL = "SELECT UI.IDBodega, B.Nombre AS NombreBodega, UI.IDUbicacion, UI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UI.IDUsuario1, "
        sSQL = sSQL & " U1.Nombre AS NombreUsuario1, UI.IDUsuario2, U2.Nombre AS NombreUsuario2, UI.IDUsuario3, U3.Nombre AS NombreUsuario3, UI.IDUsuario4, "
        sSQL = sSQL & " U4.Nombre AS NombreUsuario4"
        sSQL = sSQL & " FROM UbicacionInventario AS UI INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " EstadoInventario AS EI ON UI.IDEstadoInventario = EI.IDEstadoInventario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U1 ON UI.IDUsuario1 = U1.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U2 ON UI.IDUsuario2 = U2.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U3 ON UI.IDUsuario3 = U3.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U4 ON UI.IDUsuario4 = U4.IDUsuario"
        sSQL = sSQL & " WHERE  UI.IDBodega = " & IDBodega.ToString
        sSQL = sSQL & _CadenaOrden("UI.IDBodega, UI.IDUbicacion")

        'Ejecuta el select
        If _EsTransaccion Then
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario", Comando)
        Else
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario")
        End If

        'Status del Comando
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        'Regresa el DataSet
        Return dsTemp

    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        'DEclaración de Variables
        Dim sRegresa As String

        'Regresa la cadena del Combo
        Return sRegresa

    End Function
#End Region

#Region "Codigo Escrito"

    ''' <summary>
    ''' Builds the ORDER BY from the inherited CampoOrdena and TipoOrdena and falls back to
    ''' sOrdenDefault whenever either is empty or fails a check. The direction is appended after the
    ''' last field only, so "U.IDNave, U.IDLado" with "DESC" sorts IDNave ascending and IDLado
    ''' descending.
    ''' </summary>
    Private Function _CadenaOrden(ByVal sOrdenDefault As String) As String

        'Arma la cláusula de ordenamiento con el campo y tipo indicados o con el orden por omisión
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return " ORDER BY " & sOrdenDefault
        ' Trimmed and upper-cased only for the check; the original TipoOrdena text is what gets
        ' appended, so " desc " passes and is written as given.
        Dim sTipo As String = Trim(CStr(TipoOrdena)).ToUpperInvariant()
        If sTipo <> "ASC" And sTipo <> "DESC" Then Return " ORDER BY " & sOrdenDefault
        For Each c As Char In CStr(CampoOrdena)
            ' Only letters, digits, underscore, dot, comma, space and square brackets may appear;
            ' any other character, such as ';', '-' or '(', sends back the default order.
            If Not (Char.IsLetterOrDigit(c) Or c = "_"c Or c = "."c Or c = ","c Or c = " "c Or c = "["c Or c = "]"c) Then Return " ORDER BY " & sOrdenDefault
        Next
        Return " ORDER BY " & CampoOrdena & " " & TipoOrdena

    End Function

    ''' <summary>
    ''' Rebuilds a comma-separated list keeping only entries that parse as Long. Example: "3, x,007"
    ''' gives "3,7". If nothing parses it returns "NULL", so "IN (NULL)" matches no row. Callers
    ''' call it only after checking the list is not Nothing or empty.
    ''' </summary>
    Private Function _ListaNumerica(ByVal sLista As String) As String

        'Arma la lista de valores numéricos separados por coma
        Dim lValores As New System.Collections.Generic.List(Of String)
        Dim nValor As Long
        For Each sValor As String In sLista.Split(","c)
            If Long.TryParse(Trim(sValor), nValor) Then lValores.Add(nValor.ToString)
        Next
        If lValores.Count = 0 Then Return "NULL"
        Return String.Join(",", lValores)

    End Function

    ''' <summary>
    ''' Counts the rows with the current IDBodega and IDUbicacion, for example to check whether a
    ''' location already has an inventory row before inserting one.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim sRegresa As String

        sRegresa = "SELECT Count(*) AS nRegistros"
        sRegresa = sRegresa & " FROM UbicacionInventario"
        sRegresa = sRegresa & " WHERE IDBodega = " & IDBodega.ToString
        sRegresa = sRegresa & " AND IDUbicacion = " & IDUbicacion.ToString

        Return sRegresa

    End Function

    ''' <summary>
    ''' Counts inventory rows of the warehouse joined to Ubicacion, so hierarchy filters can be
    ''' applied. Inventory rows with no matching Ubicacion are not counted; every filter is
    ''' optional.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorEstadoInventario() As String
        Dim sRegresa As String

        'Cadena para la opcion por EstadoInventario
        sRegresa = "SELECT Count(*) AS nRegistros"
        sRegresa = sRegresa & " FROM UbicacionInventario AS UI INNER JOIN Ubicacion AS U ON UI.IDBodega = U.IDBodega AND UI.IDUbicacion = U.IDUbicacion"
        sRegresa = sRegresa & " WHERE UI.IDBodega = " & IDBodega.ToString
        If IDNave <> Nothing Then sRegresa = sRegresa & " AND U.IDNave = " & IDNave.ToString
        If IDArea <> Nothing Then sRegresa = sRegresa & " AND U.IDArea = " & IDArea.ToString
        If IDSector <> Nothing Then sRegresa = sRegresa & " AND U.IDSector = " & IDSector.ToString
        If IDPasillo <> Nothing Then sRegresa = sRegresa & " AND U.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        If IDLado <> Nothing Then sRegresa = sRegresa & " AND U.IDLado = " & IDLado.ToString
        If IDUbicacion <> Nothing Then sRegresa = sRegresa & " AND U.IDUbicacion = " & IDUbicacion.ToString
        If ListaEstadoInventario <> Nothing Then sRegresa = sRegresa & " AND UI.IDEstadoInventario IN (" & _ListaNumerica(ListaEstadoInventario) & ")"

        'Regresa la cadena de búsqueda de Cuenta
        Return sRegresa

    End Function

    ''' <summary>
    ''' Counts the warehouse's locations that have no inventory row. It reads Ubicacion alone
    ''' without the lookup joins, so it can count locations that _SinInventario leaves out for lack
    ''' of a Nave, Area or lookup row.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorNoInventariada() As String
        Dim sRegresa As String

        'Cadena para la opcion por NoInventariada
        sRegresa = "SELECT Count(*) AS nRegistros"
        sRegresa = sRegresa & " FROM Ubicacion"
        sRegresa = sRegresa & " WHERE IDBodega = " & IDBodega.ToString
        sRegresa = sRegresa & " AND IDUbicacion NOT IN (SELECT IDUbicacion FROM UbicacionInventario"
        sRegresa = sRegresa & " WHERE IDBodega = " & IDBodega.ToString & ")"
        If IDNave <> Nothing Then sRegresa = sRegresa & " AND IDNave = " & IDNave.ToString
        If IDArea <> Nothing Then sRegresa = sRegresa & " AND IDArea = " & IDArea.ToString
        If IDSector <> Nothing Then sRegresa = sRegresa & " AND IDSector = " & IDSector.ToString
        If IDPasillo <> Nothing Then sRegresa = sRegresa & " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        If IDLado <> Nothing Then sRegresa = sRegresa & " AND IDLado = " & IDLado.ToString
        If IDUbicacion <> Nothing Then sRegresa = sRegresa & " AND IDUbicacion = " & IDUbicacion.ToString
        If ListaUsoUbicacion <> Nothing Then sRegresa = sRegresa & " AND IDUsoUbicacion IN (" & _ListaNumerica(ListaUsoUbicacion) & ")"

        'Regresa la cadena de búsqueda de Cuenta
        Return sRegresa

    End Function

    ''' <summary>
    ''' Counts rows across all warehouses, since IDBodega is not used; state 0 counts every row.
    ''' </summary>
    Private Function _CreaCadenaCuentaTotalPorEstadoInventario() As String
        Dim sRegresa As String

        'Cadena para la opcion total por EstadoInventario
        sRegresa = "SELECT Count(*) AS nRegistros"
        sRegresa = sRegresa & " FROM UbicacionInventario"
        sRegresa = sRegresa & " WHERE 1=1"
        If IDEstadoInventario <> Nothing Then sRegresa = sRegresa & " AND IDEstadoInventario = " & IDEstadoInventario.ToString

        'Regresa la cadena de búsqueda de Cuenta
        Return sRegresa

    End Function

    ''' <summary>
    ''' Dispatches to one count builder per OpcionCuenta member; every member has a branch.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, cadOuter As String) As String
        'Variables
        Dim sRegresa As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                sRegresa = _CreaCadenaCuentaPorLlave()
            Case OpcionCuenta.CuentaPorEstadoInventario
                sRegresa = _CreaCadenaCuentaPorEstadoInventario()
            Case OpcionCuenta.CuentaPorNoInventariada
                sRegresa = _CreaCadenaCuentaPorNoInventariada()
            Case OpcionCuenta.CuentaTotalPorEstadoInventario
                sRegresa = _CreaCadenaCuentaTotalPorEstadoInventario()
        End Select

        Return sRegresa

    End Function

    ''' <summary>
    ''' Runs the chosen count and returns it as a Double, although the value is held in an Integer.
    ''' On failure the result stays 0.
    ''' </summary>
    Private Function _CuentaPorCondicion(OpcionCuenta As OpcionCuenta) As Double

        Dim nCuantos As Integer = 0
        Dim DB As Object
        Dim sSQL As String
        Dim cadOuter As String

        'Crea la cadena del Select
        DB = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()
        sSQL = sSQL & _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        Dim dsTemp As DataSet
        'Ejecuta la cuenta
        If _EsTransaccion Then
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario", Comando)
        Else
            dsTemp = DB.SeleccionaDB(sSQL, "UbicacionInventario")
        End If

        Dim dtTemp As DataTable

        ' On failure the method returns 0 and copies the error. On success _Err and _ErrorStr
        ' are reset from the command status.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        ' Same status as _Err; VB late binding ignores the case difference in "err".
        If Not DB.err Then

            dtTemp = dsTemp.Tables(0)
            ' Count(*) yields one row; a NULL would map to Nothing, which becomes 0 in the
            ' Integer.
            If dtTemp.Rows.Count > 0 Then
                'Regresa el valor de la cuenta
                nCuantos = IIf(dtTemp.Rows(0).IsNull("nRegistros"), Nothing, dtTemp.Rows(0).Item("nRegistros"))
            End If
        End If

        'Libera los objetos
        If dsTemp IsNot Nothing Then
            dsTemp.Dispose()
            dsTemp = Nothing
        End If

        ' dtTemp is Nothing when the query failed, so only an assigned table is disposed.
        If dtTemp IsNot Nothing Then
            dtTemp.Dispose()
            dtTemp = Nothing
        End If

        'Regresa el número de registros
        Return nCuantos

    End Function

#End Region

#Region "Sobrecarga de métodos"

    ' se agrega esta forma de métodos sobrecargados para validar si está habilitada la interfaz
    Public Sub Agrega(Optional ByVal bInterfaz As Boolean = False)

        ' False inserts one row from the properties; True copies every location from the interface
        ' import table with state 10.
        If bInterfaz = False Then
            _Agrega()
        Else
            _Agrega(bInterfaz)
        End If

    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub EliminaXBodega()
        _EliminaXBodega()
    End Sub

    ''' <summary>
    ''' Targeted update: only the columns for the chosen option change.
    ''' </summary>
    Public Sub Modifica(OpcionModifica As TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub

    ''' <summary>
    ''' Full update: state and all four users are overwritten from the properties.
    ''' </summary>
    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub IniciaUbicacionInventario()
        _IniciaUbicacionInventario()
    End Sub

    ''' <summary>
    ''' Whole warehouse with names; same result as SeleccionaBusca and SeleccionaBuscaGeneral.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' The enum widens to Integer here and becomes OpcionConsulta again inside _CreaCadenaConsulta.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Fills the properties from the stored row; the results are in the properties and in _Err, not
    ''' in a return value.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub


    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Passes a fixed comma-separated list of field names and the control reference to the
    ''' inherited _ComboBusqueda; change the names it receives by editing this list.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDUsoUbicacion, Uso, IDTipoUbicacion, Tipo, IDEstadoUbicacion, Estado, PosX, PosY, Capacidad", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Returns the count from the chosen Count(*) statement, or 0 when the statement fails; check
    ''' _Err to tell a true zero from a failure.
    ''' </summary>
    Public Function CuentaPorCondicion(OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region

#End Region

End Class
