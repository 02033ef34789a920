' Builds and runs the SELECT queries that load conjunto rows into a DataSet whose table is named
' "Conjunto". _CreaCondicion maps an OpcionConsulta value to the SQL string produced by one of the
' _CreaCadena builders, and _Selecciona runs that string. _SeleccionaPreingreso, _SeleccionaLlave
' and _BuscaImpresoraPallet write their own SQL from the instance's current IDConjunto or a given
' pallet text. Every query runs through the late-bound object returned by TipoDB("strConnSQL") on
' one of three paths: the open transaction's Comando, the shared Conexion, or a connection the
' data object opens itself. After each call the data object's Err and ErrorStr are copied into
' _Err and _ErrorStr, and callers read them there.
Option Strict Off
Option Explicit On

Imports System.Text

Imports System.Drawing
Imports System.Data.SqlDbType
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class


#Region "Funciones Privadas"
    ''' <summary>
    ''' Returns the SQL text for the chosen query option by calling the matching builder. Most
    ''' builders that take a string receive cadOuter unchanged, and those with no parameter read the
    ''' instance's properties themselves. The result is only returned, never run here.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String

        Dim Resultado As String

        Select Case OpcionConsulta

            Case OpcionConsulta.SeleccionaPorUbicacionPorProductoPorDestino
                Resultado = _CreaCadenaSeleccionaPorUbicacionPorProductoPorDestino()
            Case OpcionConsulta.SeleccionaInventarioAgrupado
                ' This branch calls CadenaOuter() itself, so the cadOuter argument does not reach
                ' this builder.
                Resultado = _CreaCadenaSeleccionaInventarioAgrupado(CadenaOuter())
            Case OpcionConsulta.SeleccionaUbicacionesPorProducto
                Resultado = _CreaCadenaSeleccionUbicacionPorProducto()
            Case OpcionConsulta.SeleccionaTipoTarea
                Resultado = _CreaCadenaSeleccionaTipoTarea(cadOuter)
            Case OpcionConsulta.SeleccionaTipoTareaDoctoIngreso
                Resultado = _CreaCadenaSeleccionaTipoTareaDoctoIngreso(cadOuter)
            Case OpcionConsulta.SeleccionaTipoTareaDetIngreso
                Resultado = _CreaCadenaSeleccionaTipoTareaDetIngreso(cadOuter)
            Case OpcionConsulta.SeleccionaDoctoDisponible
                Resultado = _CreaCadenaSeleccionaDoctoDisponible()
            Case OpcionConsulta.SeleccionaDocto
                Resultado = _CreaCadenaSeleccionaDocto(cadOuter)
            Case OpcionConsulta.SeleccionaDetalleDocto
                Resultado = _CreaCadenaSeleccionaDetalleDocto(cadOuter)
            Case OpcionConsulta.SeleccionaBuscaLocalidadProducto
                Resultado = _CreaCadenaSeleccionaBuscaLocalidadProducto()
            Case OpcionConsulta.SeleccionaBuscaLocalidadProductoParaSurtir
                Resultado = _CreaCadenaSeleccionaBuscaLocalidadProductoParaSurtir()
            Case OpcionConsulta.SeleccionaBuscaPasillosConInventario
                Resultado = _CreaCadenaSeleccionaBuscaPasillosConInventario()
            Case OpcionConsulta.SeleccionaBuscaLocalidadConjunto
                Resultado = _CreaCadenaSeleccionaBuscaLocalidadConjunto()
            Case OpcionConsulta.SeleccionaBuscaLocalidadConjuntoParaSurtir
                Resultado = _CreaCadenaSeleccionaBuscaLocalidadConjuntoParaSurtir()
            Case OpcionConsulta.SeleccionaDisponiblesParaSurtir
                Resultado = _CreaCadenaSeleccionaDisponiblesParaSurtir()
            Case OpcionConsulta.SeleccionaTipoTareaConDetalle
                Resultado = _CreaCadenaSeleccionaTipoTareaConDetalle(cadOuter)
            Case OpcionConsulta.SeleccionaTipoTareaConDetalleConAnden
                Resultado = _CreaCadenaSeleccionaTipoTareaConDetalleConAnden(cadOuter)
            Case OpcionConsulta.SeleccionaProductoUbicacion
                Resultado = _CreaCadenaSeleccionaProductoUbicacion(cadOuter)
            Case OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente
                Resultado = _CreaCadenaSeleccionaProductoUbicacionSinMovimientoPendiente(cadOuter)
            Case OpcionConsulta.SeleccionaInventarioProductoConUbicacionAnden
                Resultado = _CreaCadenaSeleccionaInventarioProductoConUbicacionAnden()
            Case OpcionConsulta.SeleccionaInventarioProductoSinUbicacionAnden
                Resultado = _CreaCadenaSeleccionaInventarioProductoSinUbicacionAnden()
            Case OpcionConsulta.SeleccionaInventarioProductoEnUbicacionAnden
                Resultado = _CreaCadenaSeleccionaInventarioProductoEnUbicacionAnden()
            Case OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalConUbicacionAnden
                Resultado = _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalConUbicacionAnden(cadOuter)
            Case OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalSinUbicacionAnden
                Resultado = _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalSinUbicacionAnden(cadOuter)
            Case OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalEnUbicacionAnden
                Resultado = _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalEnUbicacionAnden(cadOuter)
            Case OpcionConsulta.SeleccionaPorContenedor
                Resultado = _CreaCadenaSeleccionaPorContenedor(cadOuter)
            Case OpcionConsulta.SeleccionaParaRegistroSalida
                Resultado = _CreaCadenaSeleccionaParaRegistroSalida()
            Case OpcionConsulta.SeleccionaPorProducto
                Resultado = _CreaCadenaSeleccionaPorProducto(cadOuter)
            Case OpcionConsulta.SeleccionaSurtidosEnAlmacen
                Resultado = _CreaCadenaSeleccionaSurtidosEnAlmacen()
            Case OpcionConsulta.SeleccionaPorUbicacion
                Resultado = _CreaCadenaSeleccionaPorUbicacion(cadOuter)
            Case OpcionConsulta.SeleccionaSinMovimientoPendiente
                Resultado = _CreaCadenaSeleccionaSinMovimientoPendiente(cadOuter)
            Case OpcionConsulta.SeleccionaSinMovimientoPendienteAgrupadoContenedor
                Resultado = _CreaCadenaSeleccionaSinMovimientoPendienteAgrupadoContenedor(cadOuter)
            Case OpcionConsulta.SeleccionaConMovimientoPendiente
                Resultado = _CreaCadenaSeleccionaConMovimientoPendiente(cadOuter)
            Case OpcionConsulta.SeleccionaSinMovimientoPendienteAduanado
                Resultado = _CreaCadenaSeleccionaSinMovimientoPendienteAduanado(cadOuter)
            Case OpcionConsulta.SeleccionaSinMovimientoPendienteAduanadoConContenedor
                Resultado = _CreaCadenaSeleccionaSinMovimientoPendienteAduanadoConContenedor(cadOuter)
            Case OpcionConsulta.SeleccionaCreadoAduanado
                Resultado = _CreaCadenaSeleccionaCreadoAduanado(cadOuter)
            Case OpcionConsulta.SeleccionaSinMovimientoPendienteSinApartar
                Resultado = _CreaCadenaSeleccionaSinMovimientoPendienteSinApartar(cadOuter)
            Case OpcionConsulta.SeleccionaBuscaGeneral
                Resultado = _CreaCadenaSeleccionaBuscaGeneral(cadOuter)
            Case OpcionConsulta.SeleccionaCaducos
                Resultado = _CreaCadenaSeleccionaCaducos(cadOuter)
            Case OpcionConsulta.SeleccionaPorCaducarFechas
                Resultado = _CreaCadenaSeleccionaPorCaducarFechas(cadOuter)
            Case OpcionConsulta.SeleccionaPorCaducarDias
                Resultado = _CreaCadenaSeleccionaPorCaducarDias(cadOuter)
            Case OpcionConsulta.SeleccionaContenedorPatio
                Resultado = _CreaCadenaSeleccionaContenedorPatio(cadOuter)
            Case OpcionConsulta.SeleccionaProductoSinMov
                Resultado = _CreaCadenaSeleccionaProductoSinMov()
            Case OpcionConsulta.SeleccionaProductoSinMovXCad
                Resultado = _CreaCadenaSeleccionaProductoSinMovXCad()
            Case OpcionConsulta.SeleccionaInventarioPorFechaIngreso
                Resultado = _CreaCadenaSeleccionaInventarioPorFechaIngreso()
            Case OpcionConsulta.SeleccionaPalletsXAgrupadoContenedor
                Resultado = _CreaCadenaSeleccionaPalletsXAgrupadoContenedor()
            Case OpcionConsulta.SeleccionaPalletsXSinMovPendAgrupadoContenedor
                Resultado = _CreaCadenaSeleccionaPalletsXSinMovPendAgrupadoContenedor()
            Case OpcionConsulta.SeleccionaPalletsXSinMovPendAgrupadoContenedorRemision
                Resultado = _CreaCadenaSeleccionaPalletsXSinMovPendAgrupadoContenedorRemision()
            Case OpcionConsulta.SeleccionaPalletsXSinMovPendAgrupadoContenedorCruceAnden
                Resultado = _CreaCadenaSeleccionaPalletsXSinMovPendAgrupadoContenedorCruceAnden()
            Case OpcionConsulta.SeleccionaPalletsXContenedor
                Resultado = _CreaCadenaSeleccionaPalletsXContenedor(cadOuter)
            Case OpcionConsulta.SeleccionaPorLoteProveedor
                ' These five branches concatenate onto Resultado while it is still unassigned, and
                ' VB concatenation treats Nothing as an empty string, so the result equals the
                ' builder's string.
                Resultado &= _CreaCadenaSeleccionaPorLoteProveedor
            Case OpcionConsulta.SeleccionaPorLoteProveedorExtraccion
                Resultado &= _CreaCadenaSeleccionaPorLoteProveedorExtraccion
            Case OpcionConsulta.SeleccionaPorLoteProveedorParaDistribuir
                Resultado &= _CreaCadenaSeleccionaPorLoteProveedorParaDistribuir
            Case OpcionConsulta.SumaPorLoteProveedorParaDistribuir
                Resultado &= _CreaCadenaSumaPorLoteProveedorParaDistribuir
            Case OpcionConsulta.SeleccionaParaDistribuir
                Resultado &= _CreaCadenaSeleccionaParaDistribuir
            ' All seven total options share one builder, which receives the option itself and can
            ' tell the groupings apart.
            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto, OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle, OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen, OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto, OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino, OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto, OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto
                Resultado = _ControlaCreaCadenaTotalDoctosSF(OpcionConsulta, cadOuter)
            Case OpcionConsulta.SeleccionDisponibleAjustar
                Resultado = _CreaCadenaSeleccionDisponibleAjustar()
            Case OpcionConsulta.SeleccionaConjuntosYaVerificados
                Resultado = _CreaCadenaSeleccionaConjuntosYaVerificados(cadOuter)
            ' For an option not listed above Resultado is never assigned, so the function returns
            ' Nothing.
            Case Else
        End Select

        Return Resultado
    End Function
    ''' <summary>
    ''' Runs the query that _CreaCondicion builds for an option and returns the DataSet.
    ''' OpcionConsulta is declared as Integer, and Option Strict Off lets it convert implicitly to
    ''' the enum _CreaCondicion expects.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet

        Dim oDatos As Object
        Dim cuenta As String
        Dim CadOuter As String
        Dim oDataSet As DataSet

        ' The data object is late-bound through Object, so SeleccionaDB, CommandTimeout, Err and
        ' ErrorStr are resolved at run time.
        oDatos = TipoDB("strConnSQL")
        ' The outer string is worked out once here and passed on to every builder that accepts it.
        CadOuter = CadenaOuter()
        cuenta = _CreaCondicion(OpcionConsulta, CadOuter)

        ' A running transaction takes precedence over a shared connection, so the query sees the
        ' transaction's uncommitted rows.
        If _EsTransaccion Then
            oDataSet = oDatos.SeleccionaDB(cuenta, "Conjunto", Comando)
        Else
            If _ConConexion Then
                ' Only this path sets the timeout to 0, which in ADO.NET means no time limit. The
                ' other two paths keep the data object's own setting.
                oDatos.CommandTimeout = 0
                oDataSet = oDatos.SeleccionaDB(cuenta, "Conjunto", Conexion)
            Else
                oDataSet = oDatos.SeleccionaDB(cuenta, "Conjunto")
            End If
        End If

        ' The error state is copied whether or not the query succeeded, so _Err always reflects
        ' this call.
        _Err = oDatos.Err
        _ErrorStr = oDatos.ErrorStr
        Return oDataSet

    End Function
    ''' <summary>
    ''' Loads a preingress record as if it were a conjunto, using IDConjunto as the Preingreso
    ''' folio.
    ''' </summary>
    Private Function _SeleccionaPreingreso() As DataSet

        Dim x As Object
        Dim oDataSet As DataSet
        Dim cuenta As String

        x = TipoDB("strConnSQL")

        ' The columns have the same names as those _SeleccionaLlave returns, except Peso and
        ' Contador. Where a preingress has no value, such as warehouse location, unit or
        ' destination, the column is NULL, so the row can be read by the same column names.
        cuenta = "SELECT PI.Folio IDConjunto, B.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        cuenta = cuenta & "	C.Nombre NombreCompania,NULL IDTipoContenedor,NULL NombreTipoContenedor,NULL IDContenedor,"
        cuenta = cuenta & "	DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        cuenta = cuenta & "	DI.IDProducto, P.Nombre NombreProducto,NULL IDUnidadMedida,NULL NombreUnidadMedida,"

        cuenta = cuenta & "	NULL FacturaOriginal,NULL IDUbicacion,NULL IDNave,NULL IDArea,NULL IDSector,NULL IDPasillo,NULL IDLado,NULL PosX,NULL PosY,NULL Capacidad,"
        cuenta = cuenta & "	NULL IDDestino,NULL NombreDestino,NULL ConjuntoOrigen,NULL EtiquetaMaestra,NULL  Posicion,NULL  LoteInterno,DI.LoteFabricante,DI.LoteProveedor,DI.CajaXConjunto,"
        ' Cantidad is fixed at 1 for every preingress row instead of being read from the detail.
        cuenta = cuenta & "	DI.UnidadXCaja,1 Cantidad,NULL FechaReanalisis, DI.FechaCaducidad, DI.Observacion, DI.Nota1, DI.Nota2,NULL Pesar, DI.FechaFabricacion,NULL NombreUbicacion,NULL IDArmadoOrigen,NULL VolumenContenedor,NULL IDOrigen, NULL IDRecepcionTransporte,NULL Precio"

        ' The inner joins drop the folio if its detail, ingress document, company, warehouse or
        ' product cannot be matched. EstadoCalidad is a left join, so a missing quality state only
        ' leaves NombreEstadoCalidad NULL.
        cuenta = cuenta & " FROM Preingreso PI"
        cuenta = cuenta & "	INNER JOIN DetalleIngreso DI ON PI.IDDocumentoIngreso=DI.IDDocumentoIngreso AND PI.IDDetalleIngreso=DI.IDDetalleIngreso"
        cuenta = cuenta & "		AND PI.IDCompania=DI.IDCompania"
        cuenta = cuenta & "	INNER JOIN DocumentoIngreso DoctI ON DoctI.IDDocumentoIngreso=DI.IDDocumentoIngreso AND DoctI.IDCompania=DI.IDCompania"
        cuenta = cuenta & "	INNER JOIN Compania C ON C.IDCompania=DI.IDCompania"
        cuenta = cuenta & "	INNER JOIN Bodega B ON B.IDBodega=DoctI.IDBodega"
        cuenta = cuenta & "	INNER JOIN Producto P ON P.IDCompania=DI.IDCompania AND P.IDProducto=DI.IDProducto"
        cuenta = cuenta & "	LEFT JOIN EstadoCalidad EC ON EC.IDEstadoCalidad=DI.IDEstadoCalidad"
        ' Single quotes in IDConjunto are doubled inside the literal; for example, O'B becomes
        ' 'O''B'.
        cuenta = cuenta & " WHERE PI.Folio='" & Replace(IDConjunto, "'", "''") & "'"

        ' Uses the same three connection paths as _Selecciona but leaves the command timeout
        ' unchanged.
        If _EsTransaccion Then
            oDataSet = x.SeleccionaDB(cuenta, "Conjunto", Comando)
        Else
            If _ConConexion Then
                oDataSet = x.SeleccionaDB(cuenta, "Conjunto", Conexion)
            Else
                oDataSet = x.SeleccionaDB(cuenta, "Conjunto")
            End If
        End If

        _Err = x.Err
        _ErrorStr = x.ErrorStr
        x = Nothing
        Return oDataSet

    End Function

    ''' <summary>
    ''' Loads one or several conjuntos by ID, together with their warehouse, company, container
    ''' type, quality, product, unit, location, destination and assembly details.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim x As Object
        Dim cuenta As New StringBuilder
        Dim Bodegapredeterminada As String
        Dim oDataSet As DataSet

        x = TipoDB("strConnSQL")
        Bodegapredeterminada = CadenaOuter()

        ' The column list mixes aliases: columns without a prefix, such as IDConjunto, Posicion or
        ' Cantidad, must exist in only one joined table for SQL Server to accept them.
        cuenta.Append("SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,")
        cuenta.Append(" Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,")

        cuenta.Append(" C.IDDocumentoIngreso, C.IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,")
        cuenta.Append(" C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,")
        cuenta.Append(" C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,")
        cuenta.Append(" C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,")
        cuenta.Append(" C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen, A.VolumenContenedor,DI.IDOrigen,C.Precio,C.Peso,C.Contador ")

        ' The comma-listed tables are inner-joined through the equalities in the WHERE clause, so
        ' a conjunto missing any of those lookup rows is not returned. NOLOCK reads these tables
        ' without waiting on other transactions' locks.
        cuenta.Append(" FROM Bodega B(NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), ")
        cuenta.Append(" UnidadMedida UM(NOLOCK), DocumentoIngreso DI(NOLOCK), Conjunto C(NOLOCK) ")
        ' Producto is joined with INNER JOIN directly after Conjunto C, so its ON clause can refer
        ' to C.
        cuenta.Append(" INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto ")
        ' The left outer joins keep a conjunto that has no location, supply criterion, destination
        ' or source assembly, and the related columns come back NULL.
        cuenta.Append(" LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion ")
        cuenta.Append(" LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto ")
        cuenta.Append(" LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino ")
        cuenta.Append(" LEFT OUTER JOIN Armado A ON A.IDArmado = C.IDArmadoOrigen ")
        cuenta.Append(" WHERE C.IDBodega = B.IDBodega")
        cuenta.Append(" AND C.IDCompania = Cia.IDCompania")
        cuenta.Append(" AND C.IDTipoContenedor = TC.IDTipoContenedor")
        cuenta.Append(" AND C.IDEstadoCalidad = EC.IDEstadoCalidad")
        cuenta.Append(" AND C.IDCompania = P.IDCompania")
        cuenta.Append(" AND C.IDProducto = P.IDProducto")
        cuenta.Append(" AND C.IDUnidadMedida = UM.IDUnidadMedida")
        ' The ingress document must match on document, warehouse and company together, so a
        ' conjunto whose document belongs to another warehouse is left out.
        cuenta.Append(" AND C.IDDocumentoIngreso = DI.IDDocumentoIngreso")
        cuenta.Append(" AND C.IDBodega = DI.IDBodega")
        cuenta.Append(" AND C.IDCompania = DI.IDCompania")

        ' IDConjunto may hold several IDs joined by ','. For example, A1','B2 splits into A1 and
        ' B2, and a single ID gives a one-element array. Quotes left in each piece are then
        ' doubled.
        Dim ListaConjuntos() As String = Split(IDConjunto, "','")
        For i As Integer = 0 To ListaConjuntos.Length - 1
            ListaConjuntos(i) = Replace(ListaConjuntos(i), "'", "''")
        Next

        ' The pieces are joined back with ',' inside IN ('...'), so A1 and B2 produce IN
        ' ('A1','B2').
        cuenta.Append(" AND IDConjunto IN ('")
        cuenta.Append(Join(ListaConjuntos, "','"))
        cuenta.Append("')")


        If _EsTransaccion Then
            oDataSet = x.SeleccionaDB(cuenta.ToString, "Conjunto", Comando)
        Else
            If _ConConexion Then
                oDataSet = x.SeleccionaDB(cuenta.ToString, "Conjunto", Conexion)
            Else
                oDataSet = x.SeleccionaDB(cuenta.ToString, "Conjunto")
            End If
        End If

        _Err = x.Err
        _ErrorStr = x.ErrorStr
        x = Nothing
        cuenta = Nothing
        Return oDataSet

    End Function

    ''' <summary>
    ''' Finds label-printing rows whose valor column contains the given pallet text.
    ''' </summary>
    Private Function _BuscaImpresoraPallet(ByVal pallet As String) As DataSet

        Dim x As Object
        Dim cuenta As New StringBuilder
        Dim oDataSet As DataSet

        x = TipoDB("strConnSQL")
        CadenaOuter()

        ' The pallet text is wrapped in % on both sides, so any valor containing it matches, not
        ' only an exact value. Its single quotes are doubled.
        cuenta.Append("SELECT * FROM impresionetiquetas where valor like '%" & Replace(pallet, "'", "''") & "%'")


        If _EsTransaccion Then
            oDataSet = x.SeleccionaDB(cuenta.ToString, "Conjunto", Comando)
        Else
            If _ConConexion Then
                oDataSet = x.SeleccionaDB(cuenta.ToString, "Conjunto", Conexion)
            Else
                oDataSet = x.SeleccionaDB(cuenta.ToString, "Conjunto")
            End If
        End If

        _Err = x.Err
        _ErrorStr = x.ErrorStr
        x = Nothing
        cuenta = Nothing
        Return oDataSet

    End Function

#End Region

End Class
