' Works out how much of one product can still be taken at a location, and builds the SQL that
' finds reserved stock, stock in picking aisles and stock held by other tasks. Every query filters
' on the instance's own properties (IDBodega, IDCompania, IDProducto, IDEstadoCalidad and, when
' nonzero, container type and pack sizes) plus CondicionesBusqueda, so a caller must set these
' first. The two _DisponibleLocalidad functions run their query at once through the object
' returned by TipoDB and copy any error into _Err and _ErrorStr. They use the open transaction
' command first, then the open connection, then a new one. The four _Consulta functions only
' return SQL text for a caller to run.
Imports VB = Microsoft.VisualBasic
Imports System.Configuration
Imports System.Data.SqlClient

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements System.IDisposable

#Region "METODOS PRIVADOS"

    ''' <summary>
    ''' Returns the summed Cantidad of the Conjunto rows at IDUbicacion that have no ConjuntoTarea
    ''' row or have at least one of task type 5. A conjunto with a type 5 task and another task type
    ''' is still included. A query error also yields 0 with _Err set, so callers must check _Err to
    ''' tell an empty location from a failed read.
    ''' </summary>
    Private Function _DisponibleLocalidad() As Double

        Dim _con As Object
        Dim Disponible As Double = 0
        _con = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT SUM(Cantidad) as Cantidad"
        strSQL = strSQL & " FROM Conjunto"
        ' The parentheses keep the OR from taking in the AND filters that follow; without them
        ' every conjunto with a type 5 task, in any warehouse and for any product, would be added
        ' to the sum.
        strSQL = strSQL & " WHERE (IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        strSQL = strSQL & " OR IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 5))"
        strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL = strSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        ' Zero means no filter for container type, units per box and boxes per conjunto; here each
        ' pack size is applied on its own, unlike the query builders below, which need both pack
        ' sizes nonzero.
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        ' Comparing a String to Nothing in Visual Basic also treats an empty string as Nothing, so
        ' the lot filter is added only when both the lot column name and the lot value are
        ' non-empty. The column name is inserted as written and must be a Conjunto column.
        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSQL = strSQL & " AND " & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If
        Dim _DsConjunto As DataSet
        Dim _TbConjunto As DataTable

        ' _EsTransaccion is tested first, so inside a transaction the query runs on Comando even
        ' when _ConConexion is also set.
        If _EsTransaccion Then
            _DsConjunto = _con.SeleccionaDB(strSQL, "Conjunto", Comando)
        ElseIf _ConConexion Then
            _DsConjunto = _con.SeleccionaDB(strSQL, "Conjunto", Conexion)
        Else
            _DsConjunto = _con.SeleccionaDB(strSQL, "Conjunto")
        End If

        If Not _con.err Then

            _TbConjunto = _DsConjunto.Tables(0)
            If _TbConjunto.Rows.Count > 0 Then
                ' SUM gives NULL when nothing matches; the Nothing branch of IIf assigned to a
                ' Double becomes 0, so an empty location returns 0. Example: matching rows with 30
                ' and 12 give 42.
                Disponible = IIf(_TbConjunto.Rows(0).IsNull("Cantidad"), Nothing, _TbConjunto.Rows(0)("Cantidad"))
            End If
        Else
            _Err = _con.Err
            _ErrorStr = _con.ErrorStr
        End If

        ' Both objects are released whether or not the query succeeded; only the Double leaves the
        ' function.
        If Not (_DsConjunto Is Nothing) Then
            _DsConjunto.Dispose()
            _DsConjunto = Nothing
        End If

        If Not (_TbConjunto Is Nothing) Then
            _TbConjunto.Dispose()
            _TbConjunto = Nothing
        End If

        _DisponibleLocalidad = Disponible

    End Function

    ''' <summary>
    ''' Same filters as _DisponibleLocalidad, but grouped by the lot column named in TipoLote. Only
    ''' the first group's quantity is returned, and that column name and the group's lot value are
    ''' written into _DetalleTareaSurtido.
    ''' </summary>
    Private Function _DisponibleLocalidadXLote(ByRef TipoLote As String, ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef AplicaCaducidad As String) As Double

        Dim _con As Object
        Dim Disponible As Double = 0
        _con = TipoDB("strConnSQL")
        Dim strSQL As String
        ' TipoLote is selected, grouped on and later read back from the row by name, so the same
        ' Conjunto column name serves all three uses.
        strSQL = "SELECT SUM(Cantidad) as Cantidad," & TipoLote
        strSQL = strSQL & " FROM Conjunto"
        strSQL = strSQL & " WHERE (IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        strSQL = strSQL & " OR IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 5))"
        strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL = strSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSQL = strSQL & " AND " & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If
        ' The group order decides which lot is returned. With AplicaCaducidad exactly "SI", groups
        ' also split by FechaCaducidad and the earliest expiry comes first, so one lot with two
        ' dates gives two rows. Otherwise the smallest total comes first: lot A with 10 and lot B
        ' with 4 returns 4 and sets Lote to B.
        strSQL = strSQL & " GROUP BY " & TipoLote
        If AplicaCaducidad = "SI" Then
            strSQL = strSQL & " ,FechaCaducidad"
            strSQL = strSQL & " ORDER BY FechaCaducidad ASC"
        Else
            strSQL = strSQL & " ORDER BY SUM(Cantidad)ASC"
        End If

        Dim _DsConjunto As DataSet
        Dim _TbConjunto As DataTable

        If _EsTransaccion Then
            _DsConjunto = _con.SeleccionaDB(strSQL, "Conjunto", Comando)
        ElseIf _ConConexion Then
            _DsConjunto = _con.SeleccionaDB(strSQL, "Conjunto", Conexion)
        Else
            _DsConjunto = _con.SeleccionaDB(strSQL, "Conjunto")
        End If

        If Not _con.err Then

            _TbConjunto = _DsConjunto.Tables(0)
            ' Only row 0 is used; when no group matches, Disponible stays 0 and
            ' _DetalleTareaSurtido is left as it was.
            If _TbConjunto.Rows.Count > 0 Then
                Disponible = IIf(_TbConjunto.Rows(0).IsNull("Cantidad"), Nothing, _TbConjunto.Rows(0)("Cantidad"))
                _DetalleTareaSurtido.IDTipoLote = TipoLote
                _DetalleTareaSurtido.Lote = IIf(_TbConjunto.Rows(0).IsNull(TipoLote), Nothing, _TbConjunto.Rows(0)(TipoLote))
            End If
        Else
            _Err = _con.Err
            _ErrorStr = _con.ErrorStr
        End If

        If Not (_DsConjunto Is Nothing) Then
            _DsConjunto.Dispose()
            _DsConjunto = Nothing
        End If

        If Not (_TbConjunto Is Nothing) Then
            _TbConjunto.Dispose()
            _TbConjunto = Nothing
        End If

        _DisponibleLocalidadXLote = Disponible

    End Function

    '''RECUPERA TODAS LAS LOCALIDADES QUE CONTIENEN UN PRODUCTO QUE YA ESTA APARTADO
    '''SE UTLIZA PARA SURTIR APARTADO
    Private Function _ConsultaSurtirGeneralApartadas() As String
        Dim Db As String
        Db = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        Dim strSQL As String
        ' Builds the SQL without running it. It selects conjuntos inner-joined to their location,
        ' product, container type, quality state and a type 5 ConjuntoTarea, so a conjunto lacking
        ' any of these rows is dropped. A conjunto with several type 5 task rows appears once per
        ' row.
        strSQL = " SELECT C.IDConjunto,C.IDBodega,C.IDUbicacion,C.Posicion,"
        strSQL = strSQL & " C.LoteInterno,C.LoteProveedor,C.LoteFabricante,C.UnidadXCaja,"
        strSQL = strSQL & " C.CajaXConjunto,C.Cantidad,C.IDEstadoCalidad,EC.Nombre as NombreEstadoCalidad,"
        strSQL = strSQL & " U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,"
        strSQL = strSQL & " P.Nombre as NombreProducto,U.IDUsoUbicacion,C.IDTipoContenedor,"
        strSQL = strSQL & " TC.Nombre as NombreTipoContenedor,U.IDTipoUbicacion,C.FechaCaducidad,"
        strSQL = strSQL & FtoCampoCantidad("CT.CantidadTransito") & " AS CantidadTransito, U.NombreUbicacion"
        strSQL = strSQL & " FROM Conjunto C, Ubicacion U, Producto P,TipoContenedor TC,"
        strSQL = strSQL & " EstadoCalidad EC, ConjuntoTarea CT"
        strSQL = strSQL & " WHERE C.IDBodega = U.IDBodega"
        strSQL = strSQL & " AND C.IDUbicacion = U.IDUbicacion"
        strSQL = strSQL & " AND C.IDCompania = P.IDCompania"
        strSQL = strSQL & " AND C.IDProducto = P.IDProducto"
        strSQL = strSQL & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL = strSQL & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        strSQL = strSQL & " AND C.IDConjunto = CT.IDConjunto"
        strSQL = strSQL & " AND CT.IDTipoTarea = 5"
        ' Warehouse, company, product and quality state are always filtered. The location is
        ' filtered further down only when IDUbicacion is nonzero, so by default every location of
        ' the warehouse is searched.
        strSQL = strSQL & " AND C.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND C.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSQL = strSQL & " AND C." & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        ' Pack sizes filter only when both are nonzero; setting just one of them adds nothing.
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND C.UnidadXCaja = " & UnidadXCaja.ToString
            strSQL = strSQL & " AND C.CajaXConjunto = " & CajaXConjunto.ToString
        End If
        ' TarimaCompleta exactly "SI" asks for full pallets with nothing in transit: units per box
        ' times boxes equals Cantidad, which also equals CantidadCompleta. Example: 12 x 10 = 120
        ' with Cantidad 120 and CantidadCompleta 120 matches, while Cantidad 96 does not. Any
        ' other value keeps only rows that do have a transit quantity.
        If CondicionesBusqueda.TarimaCompleta = "SI" Then
            strSQL = strSQL & " AND C.UnidadXCaja * C.CajaXConjunto = C.Cantidad"
            strSQL = strSQL & " AND C.Cantidad = " & CondicionesBusqueda.CantidadCompleta.ToString
            strSQL = strSQL & " AND CT.CantidadTransito IS NULL"
        Else
            strSQL = strSQL & " AND CT.CantidadTransito IS NOT NULL"
        End If
        ' LstUsosLocalidad is appended straight after the column name, so it must carry its own
        ' operator, for example IN (1,3).
        If CondicionesBusqueda.LstUsosLocalidad <> Nothing Then
            strSQL = strSQL & " AND U.IDUsoUbicacion " & CondicionesBusqueda.LstUsosLocalidad
        End If
        If CondicionesBusqueda.IndicaCaducidad = "SI" Then
            strSQL = strSQL & " AND C.FechaCaducidad >=  " & FormateaFecha(CondicionesBusqueda.FechaCaducidad)
        End If
        If IDUbicacion <> 0 Then
            strSQL = strSQL & " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If
        If IDConjunto <> Nothing Then
            strSQL = strSQL & " AND C.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        End If
        ' LstOrderBy is appended unconditionally after ORDER BY, so it must hold at least one
        ' column.
        strSQL = strSQL & "   ORDER BY " & CondicionesBusqueda.LstOrderBy

        _ConsultaSurtirGeneralApartadas = strSQL

    End Function

    '''RECUPERA TODAS LAS LOCALIDADES QUE CONTIENEN UN PRODUCTO QUE YA ESTA APARTADO
    '''SE UTLIZA PARA SURTIR RESTOS APARTADOS
    Private Function _ConsultaSurtirGeneralRestosApartadas() As String
        Dim Db As String
        Db = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        Dim strSQL As String
        ' Same base as _ConsultaSurtirGeneralApartadas, but without the quality-state and
        ' container-type joins and their names, and it always requires a non-NULL
        ' CantidadTransito.
        strSQL = " SELECT C.IDConjunto,C.IDBodega,C.IDUbicacion,C.Posicion,"
        strSQL = strSQL & " C.LoteInterno,C.LoteProveedor,C.LoteFabricante,C.UnidadXCaja,"
        strSQL = strSQL & " C.CajaXConjunto,C.Cantidad,C.IDEstadoCalidad,"
        strSQL = strSQL & " U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,"
        strSQL = strSQL & " P.Nombre,U.IDUsoUbicacion,C.IDTipoContenedor,"
        strSQL = strSQL & " U.IDTipoUbicacion,C.FechaCaducidad,"
        strSQL = strSQL & FtoCampoCantidad("CT.CantidadTransito") & " AS CantidadTransito, U.NombreUbicacion"
        strSQL = strSQL & " FROM Conjunto C, Ubicacion U, Producto P,ConjuntoTarea CT"
        strSQL = strSQL & " WHERE C.IDBodega = U.IDBodega"
        strSQL = strSQL & " AND C.IDUbicacion = U.IDUbicacion"
        strSQL = strSQL & " AND C.IDCompania = P.IDCompania"
        strSQL = strSQL & " AND C.IDProducto = P.IDProducto"
        strSQL = strSQL & " AND C.IDConjunto = CT.IDConjunto"
        strSQL = strSQL & " AND CT.CantidadTransito IS NOT NULL"
        strSQL = strSQL & " AND CT.IDTipoTarea = 5"
        strSQL = strSQL & " AND C.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND C.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSQL = strSQL & " AND C." & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND C.UnidadXCaja = " & UnidadXCaja.ToString
            strSQL = strSQL & " AND C.CajaXConjunto = " & CajaXConjunto.ToString
        End If
        If CondicionesBusqueda.LstUsosLocalidad <> Nothing Then
            strSQL = strSQL & " AND U.IDUsoUbicacion " & CondicionesBusqueda.LstUsosLocalidad
        End If
        If CondicionesBusqueda.IndicaCaducidad = "SI" Then
            strSQL = strSQL & " AND C.FechaCaducidad >=  " & FormateaFecha(CondicionesBusqueda.FechaCaducidad)
        End If
        ' EnBloqueo "SI" and "NO" are logical opposites: NOT (IDBloqueo NOT IN (1,2) OR
        ' IDEstadoUbicacion = 3) equals IDBloqueo IN (1,2) AND IDEstadoUbicacion <> 3. Any other
        ' value adds no location-state filter.
        If CondicionesBusqueda.EnBloqueo = "SI" Then
            strSQL = strSQL & " AND (U.IDBloqueo NOT IN (1,2) OR U.IDEstadoUbicacion = 3)"
        ElseIf CondicionesBusqueda.EnBloqueo = "NO" Then
            strSQL = strSQL & " AND (U.IDBloqueo IN (1,2) AND U.IDEstadoUbicacion <> 3)"
        End If
        ' ApartadaCompleta "NO" keeps only conjuntos holding more than their quantity in transit.
        ' Example: Cantidad 100 with 60 in transit stays, while 60 with 60 in transit is dropped.
        If CondicionesBusqueda.ApartadaCompleta = "NO" Then
            strSQL = strSQL & " AND C.Cantidad > " & FtoCampoCantidad("CT.CantidadTransito")
        End If
        If IDUbicacion <> 0 Then
            strSQL = strSQL & " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If
        strSQL = strSQL & "   ORDER BY " & CondicionesBusqueda.LstOrderBy

        _ConsultaSurtirGeneralRestosApartadas = strSQL

    End Function

    '''RECUPERA TODAS LAS LOCALIDADES DE UN PRODUCTO DE UN PASILLO DE SURTIDO
    Private Function _ConsultaEnPasilloSurtido(ByVal TipoTarea As String) As String
        Dim Db As String
        Db = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        CadenaOuter()

        Dim strSQL As String
        strSQL = " SELECT C.IDConjunto,C.IDBodega,C.IDUbicacion,C.Posicion,"
        strSQL = strSQL & " C.LoteInterno,C.LoteProveedor,C.LoteFabricante,C.UnidadXCaja,"
        strSQL = strSQL & " C.CajaXConjunto,C.Cantidad,C.IDEstadoCalidad,"
        strSQL = strSQL & " U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,"
        strSQL = strSQL & " P.Nombre,U.IDUsoUbicacion,C.IDTipoContenedor,"
        strSQL = strSQL & " U.IDTipoUbicacion,C.FechaCaducidad,PS.Prioridad, U.NombreUbicacion"
        ' TipoTarea exactly "Apartado" adds the CantidadTransito column, the ConjuntoTarea table
        ' and its type 5 join in three separate places, which have to stay in step for the SQL to
        ' be valid.
        If TipoTarea = "Apartado" Then
            strSQL = strSQL & "," & FtoCampoCantidad("CT.CantidadTransito") & "AS CantidadTransito"
        End If
        strSQL = strSQL & " FROM Conjunto C, Ubicacion U, Producto P,PasilloSurtido PS"
        If TipoTarea = "Apartado" Then
            strSQL = strSQL & ",ConjuntoTarea CT"
        End If
        strSQL = strSQL & " WHERE C.IDBodega = U.IDBodega"
        strSQL = strSQL & " AND C.IDUbicacion = U.IDUbicacion"
        strSQL = strSQL & " AND C.IDCompania = P.IDCompania"
        strSQL = strSQL & " AND C.IDProducto = P.IDProducto"
        ' PasilloSurtido is matched on warehouse, location, company and product, so only locations
        ' listed there for this same product qualify; IDTipoReposicion is always filtered as well.
        strSQL = strSQL & " AND C.IDBodega = PS.IDBodega"
        strSQL = strSQL & " AND C.IDUbicacion = PS.IDUbicacion"
        strSQL = strSQL & " AND C.IDCompania = PS.IDCompania"
        strSQL = strSQL & " AND C.IDProducto = PS.IDProducto"
        If TipoTarea = "Apartado" Then
            strSQL = strSQL & " AND C.IDConjunto = CT.IDConjunto"
            strSQL = strSQL & " AND CT.CantidadTransito IS NOT NULL"
            strSQL = strSQL & " AND CT.IDTipoTarea = 5"
        End If
        strSQL = strSQL & " AND C.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND C.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL = strSQL & " AND PS.IDTipoReposicion = " & CondicionesBusqueda.IDTipoReposicion.ToString
        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSQL = strSQL & " AND C." & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND C.UnidadXCaja = " & UnidadXCaja.ToString
            strSQL = strSQL & " AND C.CajaXConjunto = " & CajaXConjunto.ToString
        End If
        If CondicionesBusqueda.IndicaCaducidad = "SI" Then
            strSQL = strSQL & " AND C.FechaCaducidad >=  " & FormateaFecha(CondicionesBusqueda.FechaCaducidad)
        End If
        ' DisponibleSurtido, like EnBloqueo below, filters only on exactly "SI" or "NO"; any other
        ' value leaves that condition out.
        If CondicionesBusqueda.DisponibleSurtido = "SI" Then
            strSQL = strSQL & " AND PS.DisponibleSurtido = 'SI'"
        ElseIf CondicionesBusqueda.DisponibleSurtido = "NO" Then
            strSQL = strSQL & " AND PS.DisponibleSurtido = 'NO'"
        End If
        If CondicionesBusqueda.EnBloqueo = "SI" Then
            strSQL = strSQL & " AND (U.IDBloqueo NOT IN (1,2) OR U.IDEstadoUbicacion = 3)"
        ElseIf CondicionesBusqueda.EnBloqueo = "NO" Then
            strSQL = strSQL & " AND (U.IDBloqueo IN (1,2) AND U.IDEstadoUbicacion <> 3)"
        End If
        If IDUbicacion <> 0 Then
            strSQL = strSQL & " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If
        ' Without the "Apartado" join, task membership is filtered here instead.
        ' ConsideraApartadas "SI" lets in conjuntos whose only tasks are type 5; otherwise any
        ' task at all excludes the conjunto.
        If TipoTarea = "Apartado" Then
            If CondicionesBusqueda.ApartadaCompleta = "NO" Then
                strSQL = strSQL & " AND C.Cantidad > " & FtoCampoCantidad("CT.CantidadTransito")
            End If
        Else
            If CondicionesBusqueda.ConsideraApartadas = "SI" Then
                strSQL = strSQL & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea <> 5)"
            Else
                strSQL = strSQL & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
            End If
        End If

        strSQL = strSQL & "   ORDER BY " & CondicionesBusqueda.LstOrderBy

        _ConsultaEnPasilloSurtido = strSQL

    End Function

    '''RECUPERA LAS LOCALIDADES QUE ESTAN SIENDO UTILIZADAS POR OTRA TAREA
    '''SOLO POR TAREAS DE MOVIIENTO DE ARRASTRE O EMBARQUE
    Private Function _ConsultaEnMovimiento(ByVal TipoTarea As String) As String

        Dim Db As String
        Db = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        Dim strSQL As String
        ' Returns only the IDConjunto column, so the text can serve as a list or inside an IN
        ' subquery. Unlike the other builders it has no location filter and no ORDER BY.
        strSQL = " SELECT IDConjunto"
        strSQL = strSQL & " FROM Conjunto"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSQL = strSQL & " AND " & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If
        ' Same full-pallet test as in _ConsultaSurtirGeneralApartadas, but without the transit
        ' condition, since no ConjuntoTarea join exists here.
        If CondicionesBusqueda.TarimaCompleta = "SI" Then
            strSQL = strSQL & " AND UnidadXCaja * CajaXConjunto = Cantidad"
            strSQL = strSQL & " AND Cantidad = " & CondicionesBusqueda.CantidadCompleta.ToString
        End If
        strSQL = strSQL & " AND IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea "
        ' TipoTarea exactly "Arrastre" selects task types 2, 3 and 4; every other value selects 6,
        ' 7, 10 and 11.
        If TipoTarea = "Arrastre" Then
            strSQL = strSQL & " WHERE IDTipoTarea IN (2,3,4))"
        Else
            strSQL = strSQL & " WHERE IDTipoTarea IN (6,7,10,11))"
        End If
        If CondicionesBusqueda.IndicaCaducidad = "SI" Then
            strSQL = strSQL & " AND FechaCaducidad >=  " & FormateaFecha(CondicionesBusqueda.FechaCaducidad)
        End If
        _ConsultaEnMovimiento = strSQL

    End Function

#End Region

End Class
