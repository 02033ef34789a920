' Maps rows of the EstacionUbicacion table, which links a station to a storage location inside a
' warehouse, to and from SQL Server statements. Every method builds its SQL text from the key
' properties or from the search and sort values, then runs it through the database helper returned
' by TipoDB. After each call, that helper's Err and ErrorStr are copied into _Err and _ErrorStr.
' Once Comando has been assigned, every statement runs through that command; otherwise each call
' runs on its own. SeleccionaProceso also fills the read-only properties from the joined Bodega,
' Estacion and Ubicacion tables.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Data

''' <summary>
''' One instance holds one link key (warehouse, station, location) plus the descriptive columns read
''' for it; the public methods only forward to the private ones of the same name.
''' </summary>
Public Class EstacionUbicacion_Class
    Inherits EntidadGenerica_Class

    '***********************************************************
    Private _Comando As Object                          'Manejo de conexion
    ''' <summary>
    ''' Starts False, and only the Comando setter changes it; nothing shown sets it back, so the
    ''' choice lasts for the life of the object.
    ''' </summary>
    Private _EsTransaccion As Boolean = False         'Manejo de conexion

    Private _IDBodega As Integer                        'PK
    Private _IDEstacion As Integer                      'PK
    ''' <summary>
    ''' Although only the two fields above are marked PK, the delete, the key select and the key
    ''' count all filter on this value too, so the three together identify one row.
    ''' </summary>
    Private _IDUbicacion As Long

    '***********************************************************
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Assigning any value switches every later insert, delete, select and count to the
            ' overloads that take this command object.
            _EsTransaccion = True
        End Set
    End Property
    '***********************************************************
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property
    '***********************************************************
    Public Property IDEstacion() As Integer
        Get
            Return _IDEstacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstacion = Value
        End Set
    End Property
    '***********************************************************
    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property
    '***********************************************************
    Private _NombreBodega As String
    ''' <summary>
    ''' This and the read-only properties below have no setter; only SeleccionaProceso assigns their
    ''' fields, from the first row it finds, so they keep their defaults until a lookup succeeds.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    '***********************************************************
    Private _NombreEstacion As String
    Public ReadOnly Property NombreEstacion() As String
        Get
            Return _NombreEstacion
        End Get
    End Property
    '***********************************************************
    Private _IDNave As Integer
    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property
    '***********************************************************
    Private _IDArea As Integer
    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property
    '***********************************************************
    Private _IDSector As Integer
    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property
    '***********************************************************
    Private _IDPasillo As String
    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property
    '***********************************************************
    Private _IDLado As Integer
    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property
    '***********************************************************
    Private _PosX As Integer
    Public ReadOnly Property PosX() As Integer
        Get
            Return _PosX
        End Get
    End Property
    '***********************************************************
    Private _PosY As Integer
    Public ReadOnly Property PosY() As Integer
        Get
            Return _PosY
        End Get
    End Property
    '***********************************************************
    Private _Capacidad As Integer
    Public ReadOnly Property Capacidad() As Integer
        Get
            Return _Capacidad
        End Get
    End Property
    '***********************************************************
    Private Function _OrdenaValido() As Boolean
        Dim sTipo As String = UCase(Trim(TipoOrdena))

        ' For example, "E.Nombre" with " desc " passes, while "E.Nombre DESC" as the field fails
        ' because of the space, and so does a field with a comma or a quote.
        Return Not (CampoOrdena Like "*[!A-Za-z0-9_.]*") And (sTipo = "ASC" Or sTipo = "DESC")

    End Function
    '***********************************************************
    Private Sub _Agrega()
        Dim DB As Object
        Dim sSQL As String

        ' The key strConnSQL picks the connection; the object is late bound, so EjecutaDB,
        ' SeleccionaDB, Err and ErrorStr are resolved only at run time.
        DB = TipoDB("strConnSQL")

        '-----------------------------------------------------------------------------------
        'Agregando el registro..............................................................
        sSQL = "INSERT INTO EstacionUbicacion(IDBodega, IDEstacion, IDUbicacion)"
        ' The numbers are written into the text, so IDBodega 2, IDEstacion 5 and IDUbicacion 1040
        ' give VALUES (2,5,1040).
        sSQL += " VALUES (" & IDBodega.ToString & "," & IDEstacion.ToString & "," & IDUbicacion.ToString & ")"

        ' The same branch appears in every method: with a command assigned, the statement joins
        ' that command's work; otherwise it runs on its own.
        If _EsTransaccion = True Then
            DB.EjecutaDB(sSQL, Comando)

        Else
            DB.EjecutaDB(sSQL)

        End If

        ' The outcome is copied on success and on failure, so a caller checks _Err after calling
        ' Agrega.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr


    End Sub
    '***********************************************************
    Private Sub _Elimina()
        Dim DB As Object
        Dim sSQL As String

        DB = TipoDB("strConnSQL")

        '-----------------------------------------------------------------------------------
        'Eliminando el registro.............................................................
        sSQL = "DELETE FROM EstacionUbicacion"
        ' All three key values are required, so at most the single link they name is removed; a
        ' key with no match deletes nothing.
        sSQL += " WHERE IDBodega = " & IDBodega.ToString
        sSQL += " AND IDEstacion = " & IDEstacion.ToString
        sSQL += " AND IDUbicacion = " & IDUbicacion.ToString

        If _EsTransaccion = True Then
            DB.EjecutaDB(sSQL, Comando)

        Else
            DB.EjecutaDB(sSQL)

        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr


    End Sub
    '***********************************************************
    Private Function _Selecciona() As DataSet
        ' Returns every link, with no filter, joined to its warehouse, station and location
        ' details.
        Dim DB As Object
        Dim sSQL As String
        Dim dts As DataSet

        DB = TipoDB("strConnSQL")

        '--------------------------------------------------------------
        'Buscando la informacion del registro...
        sSQL = "SELECT  EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEstacion, E.Nombre AS NombreEstacion, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
        sSQL += " U.PosX, U.PosY, U.Capacidad"
        ' These are inner joins, so a link whose warehouse, station or location row is missing
        ' does not appear in the result; station and location are matched inside the same
        ' warehouse.
        sSQL += " FROM EstacionUbicacion AS EU INNER JOIN"
        sSQL += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
        sSQL += " Estacion AS E ON EU.IDBodega = E.IDBodega AND EU.IDEstacion = E.IDEstacion INNER JOIN"
        sSQL += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"

        '--------------------------------------------------------------
        'Agregando ordenamiento...
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing And _OrdenaValido() Then
            ' In VB, a string compared with Nothing also equals "", so an empty field or direction
            ' falls to the default order. And does not short-circuit, so _OrdenaValido runs even
            ' when these are empty.
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            ' With no valid sort, rows come ordered by the full key: warehouse, then station, then
            ' location.
            sSQL += " ORDER BY EU.IDBodega, EU.IDEstacion, EU.IDUbicacion"
        End If

        '--------------------------------------------------------------
        If _EsTransaccion = True Then
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion", Comando)
        Else
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        '--------------------------------------------------------------
        Return dts

    End Function
    '***********************************************************
    Public Enum OpcionConsulta
        ''' <summary>
        ''' The values are 0, 1 and 2 in this order; _Selecciona(Integer) receives them as plain
        ''' numbers.
        ''' </summary>
        SeleccionaLlave
        SeleccionaXEstacion
        SeleccionXUbicacion
    End Enum
    '***********************************************************
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String

        ' Only the station and location options are handled here. For SeleccionaLlave or any other
        ' value, sSQL stays Nothing, which is why both callers send SeleccionaLlave to
        ' _SeleccionaLlave instead.
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaXEstacion
                sSQL = "SELECT  EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEstacion, E.Nombre AS NombreEstacion, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
                sSQL += " U.PosX, U.PosY, U.Capacidad"
                sSQL += " FROM EstacionUbicacion AS EU INNER JOIN"
                sSQL += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
                sSQL += " Estacion AS E ON EU.IDBodega = E.IDBodega AND EU.IDEstacion = E.IDEstacion INNER JOIN"
                sSQL += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
                sSQL += " WHERE EU.IDBodega =" & IDBodega.ToString
                sSQL += " AND EU.IDEstacion = " & IDEstacion.ToString
                ' The station filter fixes IDBodega and IDEstacion, so the rows returned differ
                ' only by location, and they come out in location order.
                sSQL += " ORDER BY EU.IDBodega, EU.IDUbicacion"

            Case OpcionConsulta.SeleccionXUbicacion
                sSQL = "SELECT  EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEstacion, E.Nombre AS NombreEstacion, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
                sSQL += " U.PosX, U.PosY, U.Capacidad"
                sSQL += " FROM EstacionUbicacion AS EU INNER JOIN"
                sSQL += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
                sSQL += " Estacion AS E ON EU.IDBodega = E.IDBodega AND EU.IDEstacion = E.IDEstacion INNER JOIN"
                sSQL += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
                sSQL += " WHERE EU.IDBodega =" & IDBodega.ToString
                sSQL += " AND EU.IDUbicacion = " & IDUbicacion.ToString
                ' The location filter fixes IDBodega and IDUbicacion and returns every station
                ' linked to that location.
                sSQL += " ORDER BY EU.IDBodega, EU.IDUbicacion"

        End Select

        Return sSQL

    End Function
    '***********************************************************
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        ' Takes the option as an Integer and passes it on to _CreaCondicion, which turns it back
        ' into OpcionConsulta. In practice it receives 1 (by station) or 2 (by location).
        Dim DB As Object
        Dim sSQL As String
        Dim dts As DataSet

        DB = TipoDB("strConnSQL")

        '--------------------------------------------------------------
        'Buscando la informacion del registro...
        sSQL = _CreaCondicion(OpcionConsulta)

        '--------------------------------------------------------------
        If _EsTransaccion = True Then
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion", Comando)
        Else
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        '--------------------------------------------------------------
        Return dts

    End Function
    '***********************************************************
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object
        Dim sSQL As String
        Dim dts As DataSet

        DB = TipoDB("strConnSQL")

        '--------------------------------------------------------------
        'Buscando la informacion del registro...
        sSQL = "SELECT EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEstacion, E.Nombre AS NombreEstacion, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
        sSQL += " U.PosX, U.PosY, U.Capacidad"
        sSQL += " FROM EstacionUbicacion AS EU INNER JOIN"
        sSQL += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
        sSQL += " Estacion AS E ON EU.IDBodega = E.IDBodega AND EU.IDEstacion = E.IDEstacion INNER JOIN"
        sSQL += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
        ' All three key values are needed, so the result has at most one row when the key is
        ' unique, or none when no link exists or a joined row is missing.
        sSQL += " WHERE EU.IDBodega = " & IDBodega.ToString
        sSQL += " AND EU.IDEstacion = " & IDEstacion.ToString
        sSQL += " AND EU.IDUbicacion = " & IDUbicacion.ToString

        '--------------------------------------------------------------
        If _EsTransaccion = True Then
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion", Comando)
        Else
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        '--------------------------------------------------------------
        Return dts

    End Function
    '***********************************************************
    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object
        Dim sSQL As String
        Dim dts As DataSet
        ' A numeric search value is pasted in as given, and anything else becomes NULL. For
        ' example, "12" gives "= 12", while "abc" gives "= NULL", which matches no row under
        ' standard SQL comparison.
        Dim sValorNum As String = IIf(IsNumeric(ValorBusca), ValorBusca, "NULL")
        ' Doubling single quotes keeps the value inside its SQL literal, so O'Brien becomes
        ' 'O''Brien%'.
        Dim sValorTexto As String = Replace(ValorBusca, "'", "''")

        DB = TipoDB("strConnSQL")

        '--------------------------------------------------------------
        'Buscando la informacion del registro...
        sSQL = "SELECT EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEstacion, E.Nombre AS NombreEstacion, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
        sSQL += " U.PosX, U.PosY, U.Capacidad"
        sSQL += " FROM EstacionUbicacion AS EU INNER JOIN"
        sSQL += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
        sSQL += " Estacion AS E ON EU.IDBodega = E.IDBodega AND EU.IDEstacion = E.IDEstacion INNER JOIN"
        sSQL += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
        sSQL += " WHERE 1 = 1"

        '--------------------------------------------------------------
        'Filtrando de acuerdo a la seleccion del usuario...
        Select Case CampoBusca
            ' CampoBusca holds one of the names produced by ComboSeleccion. Any other value,
            ' including Nothing, adds no filter, so WHERE 1 = 1 returns every link.
            Case "IDBodega"
                sSQL += " AND EU.IDBodega = " & sValorNum

            Case "Bodega"
                ' The text fields use a prefix match, so "Nor" finds every warehouse whose name
                ' starts with Nor.
                sSQL += " AND B.Nombre LIKE '" & sValorTexto & "%'"

            Case "IDEstacion"
                sSQL += " AND EU.IDEstacion = " & sValorNum

            Case "Estacion"
                sSQL += " AND E.Nombre LIKE '" & sValorTexto & "%'"

            Case "IDUbicacion"
                sSQL += " AND EU.IDUbicacion = " & sValorNum

            Case "IDNave"
                sSQL += " AND U.IDNave = " & sValorNum

            Case "IDArea"
                sSQL += " AND U.IDArea = " & sValorNum

            Case "IDSector"
                sSQL += " AND U.IDSector = " & sValorNum

            Case "IDPasillo"
                ' IDPasillo is a string column, so it gets the text prefix match rather than the
                ' numeric comparison used for the other ID fields.
                sSQL += " AND U.IDPasillo LIKE '" & sValorTexto & "%'"

            Case "IDLado"
                sSQL += " AND U.IDLado = " & sValorNum

            Case "PosX"
                sSQL += " AND U.PosX = " & sValorNum

            Case "PosY"
                sSQL += " AND U.Posy = " & sValorNum

        End Select

        '--------------------------------------------------------------
        'Agregando ordenamiento...
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing And _OrdenaValido() Then
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            sSQL += " ORDER BY EU.IDBodega, EU.IDEstacion, EU.IDUbicacion"
        End If

        '--------------------------------------------------------------
        If _EsTransaccion = True Then
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion", Comando)
        Else
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        '--------------------------------------------------------------
        Return dts

    End Function
    '***********************************************************
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim dts As DataSet
        Dim dtb As DataTable

        ' The key option reads by all three IDs; the other two go through _Selecciona(Integer)
        ' with the option's numeric value.
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaLlave
                dts = _SeleccionaLlave()

            Case OpcionConsulta.SeleccionaXEstacion
                dts = _Selecciona(OpcionConsulta)

            Case OpcionConsulta.SeleccionXUbicacion
                dts = _Selecciona(OpcionConsulta)

        End Select

        ' When the database call itself failed, the properties are left untouched and the helper's
        ' error stays in _ErrorStr.
        If _Err = False Then
            dtb = dts.Tables(0)

            If dtb.Rows.Count > 0 Then
                ' Only the first row is read, so a station or location lookup that matches several
                ' links loads the lowest location, because of the query order. The key properties
                ' are overwritten with that row's values.
                IDBodega = dtb.Rows(0).Item("IDBodega")
                _NombreBodega = dtb.Rows(0).Item("NombreBodega")
                IDEstacion = dtb.Rows(0).Item("IDEstacion")
                _NombreEstacion = dtb.Rows(0).Item("NombreEstacion")
                IDUbicacion = dtb.Rows(0).Item("IDUbicacion")
                _IDNave = dtb.Rows(0).Item("IDNave")
                _IDArea = dtb.Rows(0).Item("IDArea")
                _IDSector = dtb.Rows(0).Item("IDSector")
                _IDPasillo = dtb.Rows(0).Item("IDPasillo")
                _IDLado = dtb.Rows(0).Item("IDLado")
                _PosX = dtb.Rows(0).Item("PosX")
                _PosY = dtb.Rows(0).Item("PosY")
                _Capacidad = dtb.Rows(0).Item("Capacidad")

            Else
                ' No rows counts as an error, and a message is set for each option.
                _Err = True

                Select Case OpcionConsulta
                    Case OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad EstacionUbicacion" _
                                    & " para el IDBodega " & IDBodega.ToString _
                                    & " IDEstacion " & IDEstacion.ToString _
                                    & " IDUbicacion " & IDUbicacion.ToString

                    Case OpcionConsulta.SeleccionaXEstacion
                        _ErrorStr = "Falta información en la entidad EstacionUbicacion" _
                                    & " para el IDBodega " & IDBodega.ToString _
                                    & " IDEstacion " & IDEstacion.ToString

                    Case OpcionConsulta.SeleccionXUbicacion
                        _ErrorStr = "Falta información en la entidad EstacionUbicacion" _
                                    & " para el IDBodega " & IDBodega.ToString _
                                    & " IDUbicacion " & IDUbicacion.ToString

                End Select

            End If
        End If

        ' Releases the DataSet and the table taken from it; dtb stays Nothing when an error
        ' skipped the read.
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If

        If Not dtb Is Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If

    End Sub
    '***********************************************************
    Private Enum TipoBusqueda
        ''' <summary>
        ''' The order matches the list of names that ComboBusqueda passes to _ComboBusqueda, so a
        ''' position in that list maps here: 0 is IDBodega and 11 is PosY.
        ''' </summary>
        IDBodega
        Bodega
        IDEstacion
        Estacion
        IDUbicacion
        IDNave
        IDArea
        IDSector
        IDPasillo
        IDLado
        PosX
        PosY
    End Enum
    '***********************************************************
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB As Object
        Dim sSQL As String
        Dim dts As DataSet

        DB = TipoDB("strConnSQL")

        '--------------------------------------------------------------
        'Buscando la informacion del registro...
        sSQL = "SELECT EU.IDBodega, B.Nombre AS NombreBodega, EU.IDEstacion, E.Nombre AS NombreEstacion, EU.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, "
        sSQL += " U.PosX, U.PosY, U.Capacidad"
        sSQL += " FROM EstacionUbicacion AS EU INNER JOIN"
        sSQL += " Bodega AS B ON EU.IDBodega = B.IDBodega INNER JOIN"
        sSQL += " Estacion AS E ON EU.IDBodega = E.IDBodega AND EU.IDEstacion = E.IDEstacion INNER JOIN"
        sSQL += " Ubicacion AS U ON EU.IDBodega = U.IDBodega AND EU.IDUbicacion = U.IDUbicacion"
        sSQL += " WHERE 1 = 1"

        '--------------------------------------------------------------
        'Filtrando de acuerdo a la seleccion del usuario...
        If IDBodega <> 0 Then
            ' A zero key means no filter, so with all three keys left at 0, every link is
            ' returned. Setting only IDEstacion, for example, lists that station in all
            ' warehouses.
            sSQL += " AND EU.IDBodega = " & IDBodega.ToString
        End If

        If IDEstacion <> 0 Then
            sSQL += " AND EU.IDEstacion = " & IDEstacion.ToString
        End If

        ' IDUbicacion is a Long, and comparing it with Nothing means comparing with 0, the same
        ' test used for the two keys above.
        If IDUbicacion <> Nothing Then
            sSQL += " AND EU.IDUbicacion = " & IDUbicacion.ToString
        End If

        '--------------------------------------------------------------
        'Agregando ordenamiento...
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing And _OrdenaValido() Then
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            ' This default order differs from the one in _Selecciona: location comes before
            ' station.
            sSQL += " ORDER BY EU.IDBodega, EU.IDUbicacion, EU.IDEstacion"
        End If

        '--------------------------------------------------------------
        If _EsTransaccion = True Then
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion", Comando)
        Else
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        '--------------------------------------------------------------
        Return dts

    End Function
    '*************************************************************************************
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim ComboSeleccion As String

        ' Turns a list position back into a search name for CampoBusca; for example, 3 gives
        ' "Estacion", which _SeleccionaBusca matches against the station name.
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                ComboSeleccion = "IDBodega"

            Case TipoBusqueda.Bodega
                ComboSeleccion = "Bodega"

            Case TipoBusqueda.IDEstacion
                ComboSeleccion = "IDEstacion"

            Case TipoBusqueda.Estacion
                ComboSeleccion = "Estacion"

            Case TipoBusqueda.IDUbicacion
                ComboSeleccion = "IDUbicacion"

            Case TipoBusqueda.IDNave
                ComboSeleccion = "IDNave"

            Case TipoBusqueda.IDArea
                ComboSeleccion = "IDArea"

            Case TipoBusqueda.IDSector
                ComboSeleccion = "IDSector"

            Case TipoBusqueda.IDPasillo
                ComboSeleccion = "IDPasillo"

            Case TipoBusqueda.IDLado
                ComboSeleccion = "IDLado"

            Case TipoBusqueda.PosX
                ComboSeleccion = "PosX"

            Case TipoBusqueda.PosY
                ComboSeleccion = "PosY"

        End Select

        ' Any number outside 0 to 11 leaves the result Nothing, which _SeleccionaBusca then treats
        ' as having no filter.
        Return ComboSeleccion

    End Function
    '***********************************************************
    Public Enum OpcionCuenta
        ''' <summary>
        ''' The values are 0, 1 and 2; each one counts rows of the link table alone, without the
        ''' joins used by the selects.
        ''' </summary>
        CuentaPorLlave
        CuentaPorUbicacion
        CuentaPorEstacion
    End Enum
    '***********************************************************
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim sSQL As String

        ' CuentaPorLlave is 1 when the exact link exists and 0 when it does not. The other two
        ' count how many stations use a location, or how many locations a station has, within one
        ' warehouse.
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                sSQL = "SELECT Count(*) AS nRegistros"
                sSQL += " FROM EstacionUbicacion"
                sSQL += " WHERE IDBodega = " & IDBodega.ToString
                sSQL += " AND IDEstacion = " & IDEstacion.ToString
                sSQL += " AND IDUbicacion = " & IDUbicacion.ToString

            Case OpcionCuenta.CuentaPorUbicacion
                sSQL = "SELECT Count(*) AS nRegistros"
                sSQL += " FROM EstacionUbicacion"
                sSQL += " WHERE IDBodega = " & IDBodega.ToString
                sSQL += " AND IDUbicacion = " & IDUbicacion.ToString

            Case OpcionCuenta.CuentaPorEstacion
                sSQL = "SELECT Count(*) AS nRegistros"
                sSQL += " FROM EstacionUbicacion"
                sSQL += " WHERE IDBodega = " & IDBodega.ToString
                sSQL += " AND IDEstacion = " & IDEstacion.ToString

        End Select

        Return sSQL

    End Function
    '***********************************************************
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegs As Integer
        Dim DB As Object
        Dim sSQL As String
        Dim dts As DataSet
        Dim dtb As DataTable

        ' The count stays 0 when the query fails or returns no rows, so 0 does not by itself mean
        ' the query succeeded.
        nRegs = 0
        DB = TipoDB("strConnSQL")

        '-----------------------------------------
        sSQL += _CreaCuentaCondicion(OpcionCuenta)

        '-----------------------------------------------------------------------------------
        If _EsTransaccion = True Then
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion", Comando)
        Else
            dts = DB.SeleccionaDB(sSQL, "EstacionUbicacion")
        End If

        ' The outcome is copied on success and on failure, as in the other methods.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        If Not DB.err Then
            dtb = dts.Tables(0)

            If dtb.Rows.Count > 0 Then
                ' A NULL count would become 0 here. As an example, a station with 4 linked
                ' locations returns 4 for CuentaPorEstacion.
                nRegs = IIf(dtb.Rows(0).IsNull("nRegistros"), Nothing, dtb.Rows(0).Item("nRegistros"))

            End If
        End If

        '--------------------------------------------------------
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If

        If Not dtb Is Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If

        ' The Integer count is widened to Double on return.
        Return nRegs

    End Function
    '***********************************************************
    Public Sub Agrega()
        _Agrega()
    End Sub
    '***********************************************************
    Public Sub Elimina()
        _Elimina()
    End Sub
    '***********************************************************
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    '***********************************************************
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        ' Sends the key option to the key query, and station or location lookups to the
        ' option-driven query, so _CreaCondicion never sees SeleccionaLlave from here.
        If OpcionConsulta = OpcionConsulta.SeleccionaLlave Then Return _SeleccionaLlave()
        Return _Selecciona(OpcionConsulta)
    End Function
    '***********************************************************
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    '***********************************************************
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    '***********************************************************
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        ' After this call, check _Err; on success, the key and read-only properties describe the
        ' first matching row.
        _SeleccionaProceso(OpcionConsulta)
    End Sub
    '***********************************************************
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    '***********************************************************
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names are listed in the same order as TipoBusqueda, so the selected position can
        ' later be turned back into a name with ComboSeleccion.
        _ComboBusqueda("IDBodega, Bodega, IDEstacion, Estacion, IDUbicacion, IDNave, IDArea" _
                        & ", IDSector, IDPasillo, IDLado, PosX, PosY", ddlBusqueda)
    End Sub
    '***********************************************************
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Wraps _ComboSeleccion; the returned name is meant for CampoBusca before calling
        ' SeleccionaBusca.
        Return _ComboSeleccion(Seleccion)
    End Function
    '***********************************************************
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        ' Returns 0 on error as well, so callers should check _Err before relying on the count.
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
    '***********************************************************
End Class
