' Private helpers of Conjunto_Class that count, total and list conjuntos and prepare other objects
' from them. _CuentaPorCondicion, _TotalTarea, _TotalSurtidoProducto and _CargaComboDB run their
' SQL through the TipoDB("strConnSQL") data object and read the first table of the DataSet it
' returns. The _Consulta functions only build and return SQL text for a caller to run. All of them
' filter on the instance's current properties, such as IDBodega, IDCompania, IDProducto and
' IDEstadoCalidad, and on CondicionesBusqueda, so these must be set before the call. Numeric
' filters equal to 0 and empty strings usually mean "do not filter".
Imports System.Configuration

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements IDisposable

#Region "Metodos Privados"

    ''' <summary>
    ''' Returns the value of the nRegistros column in the first row of the count query that
    ''' _CreaCuentaCondicion builds. When the query returns no row, or nRegistros is NULL, the
    ''' result is 0.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta, Optional ByVal TipoCuenta As Conjunto_Class.TipoCuenta = Conjunto_Class.TipoCuenta.CuentaPallet) As Double
        Dim lngNumeroRegistros As Double = 0
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")

        Dim strDB As String
        strDB = CadenaOuter()
        Dim StrSql As String
        ' TipoCuenta defaults to CuentaPallet and is passed on, so the builder decides what is
        ' counted.
        StrSql = _CreaCuentaCondicion(OpcionCuenta, strDB, TipoCuenta)

        Dim DS As DataSet
        Dim Tabla As DataTable
        If _EsTransaccion Then
            DS = ObjDB.SeleccionaDB(StrSql, "Conjunto", Comando)
        ElseIf _ConConexion Then
            DS = ObjDB.SeleccionaDB(StrSql, "Conjunto", Conexion)
        Else
            DS = ObjDB.SeleccionaDB(StrSql, "Conjunto")
        End If

        ' _Err and _ErrorStr are written only on the failure branch, and in that case the count
        ' stays 0.
        If Not ObjDB.err Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' IIf picks Nothing for a NULL column, and assigning Nothing to a Double gives 0.
                lngNumeroRegistros = IIf(Tabla.Rows(0).IsNull("nRegistros"), Nothing, Tabla.Rows(0)("nRegistros"))
            End If
        Else
            _Err = ObjDB.Err
            _ErrorStr = ObjDB.ErrorStr
        End If

        ' The DataSet and the table are released before returning, because only the number is
        ' needed.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

        Return lngNumeroRegistros
    End Function

    ''' <summary>
    ''' Fills this conjunto's fields from an initial inventory record: identity, location, product,
    ''' lots, packaging, quantity and dates.
    ''' </summary>
    Private Sub _CopiaInventarioInicial(ByVal _InventarioInicial As InventarioInicial_Class)
        IDConjunto = _InventarioInicial.IDConjunto
        IDBodega = _InventarioInicial.IDBodega
        IDCompania = _InventarioInicial.IDCompania
        IDTipoContenedor = _InventarioInicial.IDTipoContenedor
        IDContenedor = _InventarioInicial.IDContenedor
        ' The fields the initial inventory does not supply are cleared instead of kept, so values
        ' from an earlier load do not carry over. These are the ingress document and detail, unit,
        ' destination, origin, master label, position, internal lot and notes.
        IDDocumentoIngreso = Nothing
        IDDetalleIngreso = 0
        IDEstadoCalidad = _InventarioInicial.IDEstadoCalidad
        IDProducto = _InventarioInicial.IDProducto
        IDUnidadMedida = Nothing
        IDUbicacion = _InventarioInicial.IDUbicacion
        IDDestino = Nothing
        ConjuntoOrigen = Nothing
        EtiquetaMaestra = Nothing
        Posicion = 0
        LoteInterno = Nothing
        LoteFabricante = _InventarioInicial.LoteFabricante
        LoteProveedor = _InventarioInicial.LoteProveedor
        CajaXConjunto = _InventarioInicial.CajaXConjunto
        UnidadXCaja = _InventarioInicial.UnidadXCaja
        Cantidad = _InventarioInicial.Cantidad
        FechaReanalisis = _InventarioInicial.FechaReanalisis
        FechaCaducidad = _InventarioInicial.FechaCaducidad
        Observacion = Nothing
        Nota1 = Nothing
        Nota2 = Nothing
        FechaFabricacion = _InventarioInicial.FechaFabricacion
    End Sub

    ''' <summary>
    ''' Fills a web drop-down with the IDs of the conjuntos in the current ingress document detail.
    ''' Each ID is used as both the item's text and its value.
    ''' </summary>
    Private Sub _CargaComboDB(ByVal OpcionConsulta As OpcionConsulta, ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")

        Dim strSql As String
        Select Case OpcionConsulta
            ' For this option only conjuntos that have a ConjuntoTarea of the current IDTipoTarea
            ' are listed. Every other option lists all conjuntos of the detail.
            Case Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDetIngreso
                strSql = "SELECT C.IDConjunto FROM Conjunto C, ConjuntoTarea CT"
                strSql += " WHERE C.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
                strSql += " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString
                strSql += " AND C.IDConjunto = CT.IDConjunto"
                strSql += " AND CT.IDTipoTarea = " & IDTipoTarea.ToString
                strSql += " ORDER BY C.IDConjunto"
            Case Else
                strSql = "SELECT IDConjunto FROM Conjunto"
                strSql += " WHERE IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
                strSql += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
                strSql += " ORDER BY IDConjunto"
        End Select

        Dim DS As DataSet
        ' This query always opens its own connection; it ignores any running transaction or shared
        ' connection.
        DS = ObjDB.SeleccionaDB(strSql, "Conjunto")

        _Err = ObjDB.Err
        _ErrorStr = ObjDB.ErrorStr

        Dim Tabla As DataTable
        Dim Row As DataRow

        ' The list is cleared only after a successful query, so on error the drop-down keeps its
        ' previous items.
        If Not _Err Then
            Tabla = DS.Tables(0)

            ComboBox.Items.Clear()

            If Tabla.Rows.Count > 0 Then
                For Each Row In Tabla.Rows
                    ComboBox.Items.Add(Row("IDConjunto"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = Row("IDConjunto")
                Next
            End If
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns, as text, a query for the distinct packaging combinations (CajaXConjunto by
    ''' UnidadXCaja) of a product with a given quality in the warehouse.
    ''' </summary>
    Private Function _ConsultaPresentacionProductoExistencia() As Object

        Dim strSql As String
        strSql = " SELECT IDCompania,IDProducto,CajaXConjunto,UnidadXCaja"
        strSql += " FROM Conjunto"
        strSql += " WHERE IDBodega = " & IDBodega.ToString
        strSql += " AND IDCompania = " & IDCompania.ToString
        strSql += " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSql += " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        ' A container type or location of 0 means that filter is left out.
        If IDTipoContenedor <> 0 Then
            strSql += " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        ' IDTipoLote is inserted as a column name, not as a value, so it must name a Conjunto
        ' column. When compared with Nothing, an empty string counts as Nothing, so empty lot type
        ' or lot also skips the filter.
        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSql += " AND " & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If
        ' Packaging is filtered only when both factors are nonzero. If only one is set, neither is
        ' applied.
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSql += " AND UnidadXCaja = " & UnidadXCaja.ToString
            strSql += " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If
        If IDUbicacion <> 0 Then
            strSql += " AND IDUbicacion = " & IDUbicacion.ToString
        End If

        strSql += " GROUP BY IDCompania,IDProducto,CajaXConjunto,UnidadXCaja"
        ' Larger pallets come first. For example, 10 boxes of 12 (120 units) is listed before 5
        ' boxes of 12 (60 units).
        strSql += " ORDER BY (UnidadXCaja * CajaXConjunto) desc "

        Return strSql

    End Function

    ''' <summary>
    ''' Returns, as text, a query for the IDs of conjuntos in the warehouse that match product,
    ''' quality and the optional container, lot and packaging filters.
    ''' </summary>
    Private Function _ConsultaConjuntosEnAlmacen() As String
        Dim strSql As String
        strSql = " SELECT IDConjunto"
        strSql += " FROM Conjunto"
        strSql += " WHERE IDBodega = " & IDBodega.ToString
        strSql += " AND IDCompania = " & IDCompania.ToString
        strSql += " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSql += " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        If IDTipoContenedor <> 0 Then
            strSql += " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSql += " AND " & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If

        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSql += " AND UnidadXCaja = " & UnidadXCaja.ToString
            strSql += " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If

        ' With TarimaCompleta set to SI, only full pallets qualify. For example, 4 boxes of 25
        ' qualifies only if Cantidad is 100 and CantidadCompleta is also 100.
        If CondicionesBusqueda.TarimaCompleta = "SI" Then
            strSql += " AND UnidadXCaja * CajaXConjunto = Cantidad"
            strSql += " AND Cantidad = " & CondicionesBusqueda.CantidadCompleta.ToString
        End If
        ' Conjuntos with a ConjuntoTarea of type 8 or 9 are excluded.
        strSql += " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea IN (8,9)"
        strSql += " AND IDBodega = " & IDBodega.ToString & ")"

        If CondicionesBusqueda.IndicaCaducidad = "SI" Then
            ' With IndicaCaducidad set to SI, only conjuntos expiring on or after the given date
            ' are kept. FormateaFecha supplies the date literal.
            strSql += " AND FechaCaducidad >=  " & FormateaFecha(CondicionesBusqueda.FechaCaducidad)
        End If

        Return strSql

    End Function

    ''' <summary>
    ''' Same selection as _ConsultaConjuntosEnAlmacen, but joined to Ubicacion so it can also filter
    ''' by the location's use type.
    ''' </summary>
    Private Function _ConsultaConjuntosEnAlmacenPasilloSurtido() As String

        Dim strSql As String

        Dim nombreConexc As String
        nombreConexc = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        strSql = " SELECT C.IDConjunto"
        strSql += " FROM Conjunto C, Ubicacion U"
        strSql += " WHERE C.IDBodega = " & IDBodega.ToString
        strSql += " AND C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion"
        strSql += " AND C.IDCompania = " & IDCompania.ToString
        strSql += " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSql += " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        If IDTipoContenedor <> 0 Then
            strSql += " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSql += " AND " & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If

        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSql += " AND C.UnidadXCaja = " & UnidadXCaja.ToString
            strSql += " AND C.CajaXConjunto = " & CajaXConjunto.ToString
        End If

        If CondicionesBusqueda.LstUsosLocalidad <> Nothing Then
            ' LstUsosLocalidad is appended right after the column name, so it must carry its own
            ' comparison operator and operand.
            strSql += " AND U.IDUsoUbicacion " & CondicionesBusqueda.LstUsosLocalidad
        End If

        If CondicionesBusqueda.TarimaCompleta = "SI" Then
            strSql += " AND C.UnidadXCaja * C.CajaXConjunto = Cantidad"
            strSql += " AND C.Cantidad = " & CondicionesBusqueda.CantidadCompleta.ToString
        End If
        ' Inside the subquery, C.IDBodega refers to the outer conjunto, which the outer WHERE
        ' already fixes to IDBodega. So the subquery effectively filters by task type only.
        strSql += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea IN (8,9)"
        strSql += " AND C.IDBodega = " & IDBodega.ToString & ")"

        If CondicionesBusqueda.IndicaCaducidad = "SI" Then
            strSql += " AND C.FechaCaducidad >=  " & FormateaFecha(CondicionesBusqueda.FechaCaducidad)
        End If

        Return strSql

    End Function

    ''' <summary>
    ''' Returns, as text, a query for the distinct packaging combinations of the conjuntos at one
    ''' location, largest pallet first.
    ''' </summary>
    Private Function _ConsultaArmadosEnPasilloSurt() As String
        Dim strSql As String
        strSql = "SELECT UnidadXCaja, CajaXConjunto"
        strSql += " FROM Conjunto"
        ' A conjunto is available when it has no task at all or has a task of type 5.
        strSql += " WHERE (IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        strSql += " OR IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 5))"
        strSql += " AND IDBodega = " & IDBodega.ToString
        strSql += " AND IDCompania = " & IDCompania.ToString
        strSql += " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSql += " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        ' The location filter is always added, even when IDUbicacion is 0.
        strSql += " AND IDUbicacion = " & IDUbicacion.ToString
        If IDTipoContenedor <> 0 Then
            strSql += " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSql += " AND " & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If

        ' Unlike the other builders, each packaging factor is filtered on its own here, so setting
        ' only one of them still narrows the result.
        If UnidadXCaja <> 0 Then
            strSql += " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If

        If CajaXConjunto <> 0 Then
            strSql += " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If

        strSql += " GROUP BY UnidadXCaja, CajaXConjunto"
        strSql += " ORDER BY (UnidadXCaja * CajaXConjunto) DESC"

        Return strSql

    End Function

    ''' <summary>
    ''' Returns, as text, a query for the conjuntos of a product that carry a task of type 8 in
    ''' state 9, with their location, product, quality and container-type names.
    ''' </summary>
    Private Function _ConsultaCierreEmbarque() As String
        Dim strSql As String

        Dim nombreConexc As String
        nombreConexc = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        strSql = " SELECT C.IDConjunto,C.IDBodega,C.IDUbicacion,C.Posicion,"
        strSql += " C.LoteInterno,C.LoteFabricante,C.LoteProveedor,C.UnidadXCaja,"
        strSql += " C.CajaXConjunto,C.Cantidad,C.IDEstadoCalidad,EC.Nombre as NombreEstadoCalidad,"
        strSql += " U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,"
        strSql += " P.Nombre as NombreProducto,U.IDUsoUbicacion,C.IDTipoContenedor,"
        strSql += " TC.Nombre as NombreTipoContenedor,U.IDTipoUbicacion,C.FechaCaducidad, U.NombreUbicacion"
        strSql += " FROM Conjunto C, Ubicacion U, Producto P,EstadoCalidad EC,TipoContenedor TC"
        strSql += " WHERE C.IDBodega = U.IDBodega"
        strSql += " AND C.IDUbicacion = U.IDUbicacion"
        strSql += " AND C.IDCompania = P.IDCompania"
        strSql += " AND C.IDProducto = P.IDProducto"
        strSql += " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSql += " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        strSql += " AND C.IDBodega = " & IDBodega.ToString
        strSql += " AND C.IDCompania = " & IDCompania.ToString
        strSql += " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If IDEstadoCalidad <> Nothing Then
            strSql += " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If

        ' A container ID takes precedence. Nota1 is used only when IDContenedor is empty, and
        ' never both.
        If IDContenedor <> Nothing Then
            strSql += " AND C.IDContenedor = '" & Replace(IDContenedor, "'", "''") & "'"
        ElseIf Nota1 <> Nothing Then
            strSql += " AND C.Nota1 = '" & Replace(Nota1, "'", "''") & "'"
        End If

        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            ' Here the lot column is prefixed with C., because several joined tables are in scope.
            strSql += " AND C." & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If

        If IDTipoContenedor <> 0 Then
            strSql += " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSql += " AND C.UnidadXCaja = " & UnidadXCaja.ToString
            strSql += " AND C.CajaXConjunto = " & CajaXConjunto.ToString
        End If

        strSql += " AND C.IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea"
        strSql += " WHERE IDTipoTarea = 8 AND IDEstadoTarea = 9)"

        If IDUbicacion <> 0 Then
            strSql += " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If

        Return strSql
    End Function

    ''' <summary>
    ''' Returns, as text, a query for the ID, quantity and location of each available conjunto of a
    ''' product, using the same availability rule as _ConsultaArmadosEnPasilloSurt.
    ''' </summary>
    Private Function _ConsultaDisponiblesSurtido() As String
        Dim strSql As String
        strSql = "SELECT IDConjunto,Cantidad,IDUbicacion"
        strSql += " FROM Conjunto"
        strSql += " WHERE (IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        strSql += " OR IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 5))"
        strSql += " AND IDBodega = " & IDBodega.ToString
        strSql += " AND IDCompania = " & IDCompania.ToString
        strSql += " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSql += " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        ' Unlike _ConsultaArmadosEnPasilloSurt, the location is optional here, and 0 means any
        ' location.
        If IDUbicacion <> 0 Then
            strSql += " AND IDUbicacion = " & IDUbicacion.ToString
        End If
        If IDTipoContenedor <> 0 Then
            strSql += " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If CondicionesBusqueda.IDTipoLote <> Nothing And CondicionesBusqueda.Lote <> Nothing Then
            strSql += " AND " & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If
        If UnidadXCaja <> 0 Then
            strSql += " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strSql += " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If
        ' Ordering by internal lot ascending puts the lowest internal lot first.
        strSql += " ORDER BY LoteInterno ASC"

        Return strSql
    End Function

    ''' <summary>
    ''' Returns the total Cantidad of the conjuntos linked through ConjuntoTarea to the current
    ''' IDTarea.
    ''' </summary>
    Private Function _TotalTarea() As Double
        Dim dblCantidad As Double = 0
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")

        Dim strSql As String

        strSql = "SELECT SUM(Cantidad) as Cantidad"
        strSql += " FROM Conjunto"
        strSql += " WHERE IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea"
        strSql += " WHERE IDTarea = '" & Replace(IDTarea, "'", "''") & "')"


        Dim DS As DataSet
        Dim Tabla As DataTable
        If _EsTransaccion Then
            DS = ObjDB.SeleccionaDB(strSql, "Conjunto", Comando)
        ElseIf _ConConexion Then
            DS = ObjDB.SeleccionaDB(strSql, "Conjunto", Conexion)
        Else
            DS = ObjDB.SeleccionaDB(strSql, "Conjunto")
        End If

        If Not ObjDB.err Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' SUM over no matching rows gives NULL, which becomes 0 here through Nothing.
                dblCantidad = IIf(Tabla.Rows(0).IsNull("Cantidad"), Nothing, Tabla.Rows(0)("Cantidad"))
            End If
        Else
            _Err = ObjDB.Err
            _ErrorStr = ObjDB.ErrorStr
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

        Return dblCantidad

    End Function

    ''' <summary>
    ''' Returns the total Cantidad of a product with a given quality in the warehouse, counting only
    ''' conjuntos that have any task of type 8. When nothing matches, the result is 0.
    ''' </summary>
    Private Function _TotalSurtidoProducto() As Double
        Dim dblCantidad As Double = 0
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")

        Dim strSql As String

        strSql = "SELECT SUM(Cantidad) as Cantidad"
        strSql += " FROM Conjunto"
        strSql += " WHERE IDCompania = " & IDCompania.ToString
        strSql += " AND   IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSql += " AND   IDBodega = " & IDBodega.ToString
        strSql += " AND   IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        ' The subquery does not filter by warehouse. The warehouse filter comes from the outer
        ' WHERE on Conjunto.
        strSql += " AND IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea"
        strSql += " WHERE IDTipoTarea = 8)"

        Dim DS As DataSet
        Dim Tabla As DataTable
        If _EsTransaccion Then
            DS = ObjDB.SeleccionaDB(strSql, "Conjunto", Comando)
        ElseIf _ConConexion Then
            DS = ObjDB.SeleccionaDB(strSql, "Conjunto", Conexion)
        Else
            DS = ObjDB.SeleccionaDB(strSql, "Conjunto")
        End If

        If Not ObjDB.err Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                dblCantidad = IIf(Tabla.Rows(0).IsNull("Cantidad"), Nothing, Tabla.Rows(0)("Cantidad"))
            End If
        Else
            _Err = ObjDB.Err
            _ErrorStr = ObjDB.ErrorStr
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

        Return dblCantidad

    End Function

#End Region


End Class
