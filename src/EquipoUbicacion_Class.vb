''' <summary>
''' Manages rows of the EquipoUbicacion table, which link a bodega and an equipo to an ubicacion,
''' and provides insert, delete, lookups, searches and counts over them. Each operation builds a SQL
''' string from the key properties or from the search and ordering values, gets a connection object
''' from TipoDB("strConnSQL"), runs the SQL through EjecutaDB or SeleccionaDB, and copies the
''' connection's Err and ErrorStr into _Err and _ErrorStr, so callers check those after every call.
''' Assigning Comando makes all later statements run with that command, and nothing here switches
''' that off again. The read-only detail properties are filled only by SeleccionaProceso, from the
''' first row of the query joined with Bodega, Equipo and Ubicacion. The other select methods return
''' the DataSet and leave those properties unchanged.
''' </summary>
Public Class EquipoUbicacion_Class
    Inherits EntidadGenerica_Class
    'tabla Equipo_Ubicacion
    Public Enum OpcionConsulta
        ''' <summary>
        ''' Chooses the query for Selecciona and SeleccionaProceso: SeleccionaLlave filters on all
        ''' three key fields, and SeleccionaXEquipo filters on bodega and equipo only.
        ''' </summary>
        SeleccionaLlave
        SeleccionaXEquipo
    End Enum
    Public Enum OpcionCuenta
        ''' <summary>
        ''' Picks which key fields _CreaCuentaCondicion filters the count on. Every option includes
        ''' IDBodega.
        ''' </summary>
        CuentaPorLlave
        CuentaPorUbicacion
        CuentaPorEquipo
    End Enum
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDEquipo
        Equipo
        IDUbicacion
        IDNave
        IDArea
        IDSector
        IDPasillo
        IDLado
        PosX
        PosY
    End Enum

    'propiedades privadas
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True the first time Comando is assigned and stays True for the life of the object.
    ''' Every query method checks it to decide whether to pass Comando to the connection.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Integer
    Private _IDEquipo As Integer
    Private _IDUbicacion As Long
    Private _NombreBodega As String
    Private _NombreEquipo As String
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    ''' <summary>
    ''' Unlike the other location fields, the pasillo is text, and _SeleccionaBusca matches it by
    ''' prefix with LIKE.
    ''' </summary>
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer
    Private _Capacidad As Integer

    'Propiedades públicas
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment, even Nothing, marks the object as transactional, so later calls pass
            ' whatever Comando then holds.
            _EsTransaccion = True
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
    Public Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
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
    ''' <summary>
    ''' This and the following read-only values change only when SeleccionaProceso finds a row.
    ''' After a lookup that fails, they keep their earlier values.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreEquipo() As String
        Get
            Return _NombreEquipo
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
#Region "métodos privados"
    Private Sub _Agrega()
        ' dar de alta un registro en la tabla equipo_ubicacion
        Dim MiConexion As Object = TipoDB("strConnSQL")
        ' Only the three key columns are written; nave, area, position and capacity come from the
        ' Ubicacion row joined in on reads. For example, keys 2, 5 and 104 produce VALUES
        ' (2,5,104).
        Dim StrInsert As String = "INSERT INTO EquipoUbicacion(IDBodega, IDEquipo, IDUbicacion)"
        StrInsert += " VALUES (" & IDBodega.ToString & "," & IDEquipo.ToString & "," & IDUbicacion.ToString & ")"
        If _EsTransaccion Then
            MiConexion.EjecutaDB(StrInsert, Comando)
        Else
            MiConexion.EjecutaDB(StrInsert)
        End If
        ' The outcome is read from _Err and _ErrorStr after Agrega returns; nothing is returned or
        ' raised here.
        _Err = MiConexion.Err
        _ErrorStr = MiConexion.ErrorStr
    End Sub
    Private Sub _Elimina()
        ' dar de baja un registro en la tabla equipo_ubicacion
        Dim MiConexion As Object = TipoDB("strConnSQL")
        Dim StrDelete As String = "DELETE FROM EquipoUbicacion"
        ' All three key fields must match, so removing one equipo from one location leaves its
        ' other locations untouched.
        StrDelete += " WHERE IDBodega = " & IDBodega.ToString
        StrDelete += " AND IDEquipo = " & IDEquipo.ToString
        StrDelete += " AND IDUbicacion = " & IDUbicacion.ToString
        If _EsTransaccion Then
            MiConexion.EjecutaDB(StrDelete, Comando)
        Else
            MiConexion.EjecutaDB(StrDelete)
        End If
        _Err = MiConexion.Err
        _ErrorStr = MiConexion.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists every assignment, with no filter, sorted by the caller's ordering or by default by
    ''' bodega, equipo and ubicacion.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim MiConexion As Object = TipoDB("strConnSQL")
        Dim aDataSet As DataSet
        Dim StrSelect As String = "SELECT  EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEquipo, E.Nombre AS NombreEquipo, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
        StrSelect += " U.PosX, U.PosY, U.Capacidad"
        StrSelect += " FROM EquipoUbicacion AS EU INNER JOIN"
        StrSelect += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
        StrSelect += " Equipo AS E ON EU.IDEquipo = E.IDEquipo INNER JOIN"
        ' The Ubicacion join matches on both IDBodega and IDUbicacion, so an ubicacion id is
        ' resolved within its own bodega. The inner joins drop any assignment that lacks a
        ' matching Bodega, Equipo or Ubicacion row.
        StrSelect += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
        StrSelect += _ClausulaOrden("EU.IDBodega, EU.IDEquipo, EU.IDUbicacion")
        If _EsTransaccion Then
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion", Comando)
        Else
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion")
        End If
        _Err = MiConexion.Err
        _ErrorStr = MiConexion.ErrorStr
        Return aDataSet
    End Function
    ''' <summary>
    ''' Only SeleccionaXEquipo has a case. Selecciona sends SeleccionaLlave to _SeleccionaLlave
    ''' before it reaches this method.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim StrSelect As String
        Select Case OpcionConsulta
            Case EquipoUbicacion_Class.OpcionConsulta.SeleccionaXEquipo
                StrSelect = "SELECT EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEquipo, E.Nombre AS NombreEquipo, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
                StrSelect += " U.PosX, U.PosY, U.Capacidad"
                StrSelect += " FROM EquipoUbicacion AS EU INNER JOIN"
                StrSelect += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
                StrSelect += " Equipo AS E ON EU.IDEquipo = E.IDEquipo INNER JOIN"
                StrSelect += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
                StrSelect += " WHERE EU.IDBodega =" & IDBodega.ToString
                StrSelect += " AND EU.IDEquipo = " & IDEquipo.ToString
                ' This order is fixed and does not use CampoOrdena or TipoOrdena, so rows come
                ' back by ascending ubicacion.
                StrSelect += " ORDER BY EU.IDBodega, EU.IDUbicacion"
        End Select
        Return StrSelect
    End Function

    ''' <summary>
    ''' Takes the option as an Integer and casts it back to the enum for _CreaCondicion.
    ''' SeleccionaXEquipo has the value 1.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim MiConexion As Object = TipoDB("strConnSQL")
        Dim aDataSet As DataSet
        Dim StrSelect As String = _CreaCondicion(CType(OpcionConsulta, OpcionConsulta))
        If _EsTransaccion Then
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion", Comando)
        Else
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion")
        End If
        _Err = MiConexion.Err
        _ErrorStr = MiConexion.ErrorStr
        Return aDataSet
    End Function
    ''' <summary>
    ''' Selects by the full key IDBodega, IDEquipo and IDUbicacion with no ORDER BY, so it returns
    ''' one row per matching key combination.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        'selecciona el registro por su llave
        Dim MiConexion As Object = TipoDB("strConnSQL")
        Dim aDataSet As DataSet
        Dim StrSelect As String = "SELECT  EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEquipo, E.Nombre AS NombreEquipo, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
        StrSelect += " U.PosX, U.PosY, U.Capacidad"
        StrSelect += " FROM EquipoUbicacion AS EU INNER JOIN"
        StrSelect += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
        StrSelect += " Equipo AS E ON EU.IDEquipo = E.IDEquipo INNER JOIN"
        StrSelect += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
        StrSelect += " WHERE EU.IDBodega = " & IDBodega.ToString
        StrSelect += " AND EU.IDEquipo = " & IDEquipo.ToString
        StrSelect += " AND EU.IDUbicacion = " & IDUbicacion.ToString
        If _EsTransaccion Then
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion", Comando)
        Else
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion")
        End If
        _Err = MiConexion.Err
        _ErrorStr = MiConexion.ErrorStr
        Return aDataSet
    End Function
    Private Function _SeleccionaBusca() As DataSet
        'selecciona por propiedad o campo de búsqueda
        Dim MiConexion As Object = TipoDB("strConnSQL")
        Dim aDataSet As DataSet
        ' Single quotes are doubled so the value stays inside the quoted SQL literal: Patio'B
        ' becomes Patio''B.
        Dim Valor As String = Replace(ValorBusca, "'", "''")
        Dim StrSelect As String = "SELECT EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEquipo, E.Nombre AS NombreEquipo, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
        StrSelect += " U.PosX, U.PosY, U.Capacidad"
        StrSelect += " FROM EquipoUbicacion AS EU INNER JOIN"
        StrSelect += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
        StrSelect += " Equipo AS E ON EU.IDEquipo = E.IDEquipo INNER JOIN"
        StrSelect += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
        ' WHERE 1 = 1 lets each optional filter begin with AND. When CampoBusca matches no case,
        ' no filter is added and every assignment is returned.
        StrSelect += " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDBodega"
                ' Id and position fields are compared for equality with a quoted value, while
                ' names and IDPasillo use a prefix LIKE. For example, CampoBusca "Bodega" with
                ' "Cen" adds B.Nombre LIKE 'Cen%'.
                StrSelect += " AND EU.IDBodega = '" & Valor & "'"
            Case "Bodega"
                StrSelect += " AND B.Nombre LIKE '" & Valor & "%'"
            Case "IDEquipo"
                StrSelect += " AND EU.IDEquipo = '" & Valor & "'"
            Case "Equipo"
                StrSelect += " AND E.Nombre LIKE '" & Valor & "%'"
            Case "IDUbicacion"
                StrSelect += " AND EU.IDUbicacion = '" & Valor & "'"
            Case "IDNave"
                StrSelect += " AND U.IDNave = '" & Valor & "'"
            Case "IDArea"
                StrSelect += " AND U.IDArea = '" & Valor & "'"
            Case "IDSector"
                StrSelect += " AND U.IDSector = '" & Valor & "'"
            Case "IDPasillo"
                StrSelect += " AND U.IDPasillo LIKE '" & Valor & "%'"
            Case "IDLado"
                StrSelect += " AND U.IDLado = '" & Valor & "'"
            Case "PosX"
                StrSelect += " AND U.PosX = '" & Valor & "'"
            Case "PosY"
                StrSelect += " AND U.Posy = '" & Valor & "'"
        End Select
        StrSelect += _ClausulaOrden("EU.IDBodega, EU.IDEquipo, EU.IDUbicacion")
        If _EsTransaccion Then
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion", Comando)
        Else
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion")
        End If
        _Err = MiConexion.Err
        _ErrorStr = MiConexion.ErrorStr
        Return aDataSet
    End Function
    ''' <summary>
    ''' Loads the detail properties from the chosen query. Callers set IDBodega and IDEquipo first,
    ''' and also IDUbicacion for SeleccionaLlave.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim aDataSet As DataSet
        Dim aDataTable As DataTable
        Select Case OpcionConsulta
            Case EquipoUbicacion_Class.OpcionConsulta.SeleccionaLlave
                aDataSet = _SeleccionaLlave()
            Case EquipoUbicacion_Class.OpcionConsulta.SeleccionaXEquipo
                aDataSet = _Selecciona(CInt(OpcionConsulta))
        End Select
        ' Only the first row is copied, and the key properties are overwritten. After a
        ' SeleccionaXEquipo lookup, IDUbicacion therefore holds the lowest ubicacion of that
        ' equipo in the bodega, because of that query's ORDER BY.
        If Not _Err Then
            aDataTable = aDataSet.Tables(0)
            If aDataTable.Rows.Count > 0 Then
                IDBodega = CInt(aDataTable.Rows(0).Item("IDBodega"))
                _NombreBodega = CStr(aDataTable.Rows(0).Item("NombreBodega"))
                IDEquipo = CInt(aDataTable.Rows(0).Item("IDEquipo"))
                _NombreEquipo = CStr(aDataTable.Rows(0).Item("NombreEquipo"))
                IDUbicacion = CLng(aDataTable.Rows(0).Item("IDUbicacion"))
                _IDNave = CInt(aDataTable.Rows(0).Item("IDNave"))
                _IDArea = CInt(aDataTable.Rows(0).Item("IDArea"))
                _IDSector = CInt(aDataTable.Rows(0).Item("IDSector"))
                _IDPasillo = CStr(aDataTable.Rows(0).Item("IDPasillo"))
                _IDLado = CInt(aDataTable.Rows(0).Item("IDLado"))
                _PosX = CInt(aDataTable.Rows(0).Item("PosX"))
                _PosY = CInt(aDataTable.Rows(0).Item("PosY"))
                _Capacidad = CInt(aDataTable.Rows(0).Item("Capacidad"))
            Else
                ' An empty result counts as a failure: _Err is set, and the message names the keys
                ' that were searched, so "not found" is reported the same way as a query error.
                _Err = True
                Select Case OpcionConsulta
                    Case EquipoUbicacion_Class.OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad EquipoUbicacion para el IDBodega " & IDBodega.ToString & " IDEquipo " & IDEquipo.ToString & " IDUbicacion " & IDUbicacion.ToString
                    Case EquipoUbicacion_Class.OpcionConsulta.SeleccionaXEquipo
                        _ErrorStr = "Falta información en la entidad EquipoUbicacion para el IDBodega " & IDBodega.ToString & " IDEquipo " & IDEquipo.ToString
                End Select
            End If
        End If
        ' The DataSet and the table are disposed here because the values have already been copied
        ' into fields.
        If Not aDataSet Is Nothing Then
            aDataSet.Dispose()
            aDataSet = Nothing
        End If
        If Not aDataTable Is Nothing Then
            aDataTable.Dispose()
            aDataTable = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the filter from whichever key properties are non-zero, which lets the same method
    ''' list by bodega, by equipo, by ubicacion or any mix of them.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        'selecciona por propiedad o campo de búsqueda
        Dim MiConexion As Object = TipoDB("strConnSQL")
        Dim aDataSet As DataSet
        Dim StrSelect As String = "SELECT EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEquipo, E.Nombre AS NombreEquipo, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
        StrSelect += " U.PosX, U.PosY, U.Capacidad"
        StrSelect += " FROM EquipoUbicacion AS EU INNER JOIN"
        StrSelect += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
        StrSelect += " Equipo AS E ON EU.IDEquipo = E.IDEquipo INNER JOIN"
        StrSelect += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
        StrSelect += " WHERE 1 = 1"
        ' Comparing an Integer with Nothing compares it with 0, so a zero key adds no filter. For
        ' example, IDBodega 3, IDEquipo 0 and IDUbicacion 12 give WHERE 1 = 1 AND EU.IDBodega = 3
        ' AND EU.IDUbicacion = 12.
        If IDBodega <> Nothing Then
            StrSelect += " AND EU.IDBodega = " & IDBodega.ToString
        End If
        If IDEquipo <> Nothing Then
            StrSelect += " AND EU.IDEquipo = " & IDEquipo.ToString
        End If
        If IDUbicacion <> Nothing Then
            StrSelect += " AND EU.IDUbicacion = " & IDUbicacion.ToString
        End If
        ' The default order here groups by location before equipo, unlike the other listings.
        StrSelect += _ClausulaOrden("EU.IDBodega, EU.IDUbicacion, EU.IDEquipo")
        If _EsTransaccion Then
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion", Comando)
        Else
            aDataSet = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion")
        End If
        _Err = MiConexion.Err
        _ErrorStr = MiConexion.ErrorStr
        Return aDataSet
    End Function

    ''' <summary>
    ''' Returns the caller's ORDER BY when both CampoOrdena and TipoOrdena are set and pass
    ''' validation. Otherwise it falls back to OrdenDefault.
    ''' </summary>
    Private Function _ClausulaOrden(ByVal OrdenDefault As String) As String
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            Dim Campo As String = CStr(CampoOrdena)
            Dim Tipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
            ' The direction must trim and uppercase to exactly ASC or DESC. Each comma-separated
            ' column must be non-empty and use only letters, digits, underscores or dots.
            Dim Valido As Boolean = (Tipo = "ASC" Or Tipo = "DESC")
            For Each Parte As String In Campo.Split(","c)
                Dim Nombre As String = Parte.Trim()
                If Nombre.Length = 0 Then Valido = False
                For Each c As Char In Nombre
                    If Not (Char.IsLetterOrDigit(c) Or c = "_"c Or c = "."c) Then Valido = False
                Next
            Next
            If Valido Then
                ' For example, CampoOrdena "B.Nombre, EU.IDEquipo" with TipoOrdena " desc" gives "
                ' ORDER BY B.Nombre, EU.IDEquipo DESC". "Nombre Asc" as a column fails because of
                ' the space, so the default is used.
                Return " ORDER BY " & Campo & " " & Tipo
            End If
        End If
        Return " ORDER BY " & OrdenDefault
    End Function

    ''' <summary>
    ''' Maps a search-list index to its field name. The order matches the list passed in
    ''' ComboBusqueda and the CampoBusca cases in _SeleccionaBusca, and an index outside 0 to 11
    ''' returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim StrCombo As String
        Select Case Seleccion
            Case 0
                StrCombo = "IDBodega"
            Case 1
                StrCombo = "Bodega"
            Case 2
                StrCombo = "IDEquipo"
            Case 3
                StrCombo = "Equipo"
            Case 4
                StrCombo = "IDUbicacion"
            Case 5
                StrCombo = "IDNave"
            Case 6
                StrCombo = "IDArea"
            Case 7
                StrCombo = "IDSector"
            Case 8
                StrCombo = "IDPasillo"
            Case 9
                StrCombo = "IDLado"
            Case 10
                StrCombo = "PosX"
            Case 11
                StrCombo = "PosY"
        End Select
        Return StrCombo
    End Function

    ''' <summary>
    ''' Builds a COUNT(*) statement on EquipoUbicacion alone, with no joins, so assignments are
    ''' counted even when a joined row is absent.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim StrSelect As String
        Select Case OpcionCuenta
            Case EquipoUbicacion_Class.OpcionCuenta.CuentaPorLlave
                StrSelect = "SELECT Count(*) AS nRegistros"
                StrSelect += " FROM EquipoUbicacion"
                StrSelect += " WHERE IDBodega = " & IDBodega.ToString
                StrSelect += " AND IDEquipo = " & IDEquipo.ToString
                StrSelect += " AND IDUbicacion = " & IDUbicacion.ToString
            Case EquipoUbicacion_Class.OpcionCuenta.CuentaPorUbicacion
                StrSelect = "SELECT Count(*) AS nRegistros"
                StrSelect += " FROM EquipoUbicacion"
                StrSelect += " WHERE IDBodega = " & IDBodega.ToString
                StrSelect += " AND IDUbicacion = " & IDUbicacion.ToString
            Case EquipoUbicacion_Class.OpcionCuenta.CuentaPorEquipo
                StrSelect = "SELECT Count(*) AS nRegistros"
                StrSelect += " FROM EquipoUbicacion"
                StrSelect += " WHERE IDBodega = " & IDBodega.ToString
                StrSelect += " AND IDEquipo = " & IDEquipo.ToString
        End Select
        Return StrSelect
    End Function
    ''' <summary>
    ''' Runs the count and returns it, or 0 when the query fails or returns no row.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As EquipoUbicacion_Class.OpcionCuenta) As Double
        Dim Cuenta As Integer = 0
        Dim MiConexion As Object = TipoDB("strConnSQL")
        Dim StrSelect As String
        Dim Ds As DataSet
        Dim Dt As DataTable

        StrSelect += _CreaCuentaCondicion(OpcionCuenta)
        If _EsTransaccion Then
            Ds = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion", Comando)
        Else
            Ds = MiConexion.SeleccionaDB(StrSelect, "EquipoUbicacion")
        End If
        ' _Err and _ErrorStr are copied from the connection after every count.
        _Err = MiConexion.Err
        _ErrorStr = MiConexion.ErrorStr
        If Not MiConexion.err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                ' A NULL count becomes 0, because the Nothing branch converts to 0 through CInt.
                Cuenta = CInt(IIf(Dt.Rows(0).IsNull("nRegistros"), Nothing, Dt.Rows(0).Item("nRegistros")))
            End If
        Else
            _Err = MiConexion.Err
            _ErrorStr = MiConexion.ErrorStr
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
        ' The Integer count widens to Double. Because failures also return 0, check _Err to tell
        ' an error from a real zero count.
        Return Cuenta
    End Function
#End Region
#Region " métodos públicos "
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' SeleccionaLlave is handled directly. Every other option goes through _CreaCondicion, which
    ''' only builds SQL for SeleccionaXEquipo.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        If OpcionConsulta = EquipoUbicacion_Class.OpcionConsulta.SeleccionaLlave Then Return _SeleccionaLlave()
        Return _Selecciona(CInt(OpcionConsulta))
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    ''' <summary>
    ''' Fills the read-only properties, so check Err after the call before reading them.
    ''' </summary>
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' The comma-separated names go to _ComboBusqueda in the same order that _ComboSeleccion uses
    ''' for its indexes, so both lists must change together.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDEquipo, Equipo, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosX, PosY", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    ''' <summary>
    ''' For example, with IDBodega 2 and IDUbicacion 104, CuentaPorUbicacion counts every equipo
    ''' assigned to that location.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As EquipoUbicacion_Class.OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region
End Class
