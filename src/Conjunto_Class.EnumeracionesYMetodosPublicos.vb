' Declares the option enumerations and search-condition structure used by Conjunto queries, builds
' the SQL text for the general resupply search, resets the entity on disposal, and exposes public
' wrappers that forward to underscore-prefixed private implementations. Callers configure the
' instance first, setting key properties such as IDBodega, IDCompania and IDProducto plus the
' CondicionesBusqueda filters, and then call a public method. The SQL builder reads that state
' directly instead of taking parameters. Zero, Date.MinValue and unset strings on the optional
' filter properties mean the matching filter is left out. Dispose clears the same properties back
' to those defaults.
Imports System.Web.UI.WebControls
Imports System.Configuration


Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements IDisposable

    ''' <summary>
    ''' Passed through CuentaPorCondicion to choose the counting variant. Members take implicit
    ''' values from 0 in declaration order, so inserting or reordering entries renumbers every later
    ''' member and changes any integer already stored or cast from it.
    ''' </summary>
    Enum OpcionCuenta
        ObtieneCapacidadOcupada
        CuentaPorLlave
        CuentaPorUbicacion
        CuentaPorUbicacionContenedor
        CuentaPorUbicacionProducto
        CuentaTipoTareaDoctoIngreso
        CuentaTipoTareaDetIngreso
        CuentaTipoTarea
        CuentaPorUbicacionPosicion
        CuentaPorBodega
        CuentaPorContenedor
        CuentaPorEtiquetaMaestra
        MaximaPosicion
        CuentaXUbicProdConjuntos
        CuentaXUbicProdConjuntosPorLlegar
        CuentaXUbicacionProdCajas
        CuentaXUbicacionProdCajasPorLlegar
        CuentaXUbicacionProdPzas
        CuentaXUbicacionProdPzasPorLlegar
        EnUbicacionPendienteTarea
        CuentaDocumentoIngreso
        CuentaDetalleIngreso
        CuentaXUbicProdCantidad
        CuentaXUbicProdCantidadReal
        CuentaXUbicCantidadReal
        CadenaCuentaXUbicVolumenReal
        CuentaConjuntosAgrupadoDocto
        CuentaConjuntosAgrupadoDetalle
        CuentaConjuntosAgrupadoOrigen
        CuentaConjuntosAgrupadoOrigenProducto
        CuentaConjuntosAgrupadoDestino
        CuentaConjuntosAgrupadoDestinoProducto
        CuentaConjuntosAgrupadoProducto
        CuentaContenedoresAgrupadoDocto
        CuentaContenedoresAgrupadoDetalle
        CuentaContenedoresAgrupadoOrigen
        CuentaContenedoresAgrupadoOrigenProducto
        CuentaContenedoresAgrupadoDestino
        CuentaContenedoresAgrupadoDestinoProducto
        CuentaContenedoresAgrupadoProducto
        CuentaPorUbicacionConjuntos
        CuentaPorUbicacionConjuntosPorLlegar
        CuentaPorUbicacionContenedores
        CuentaPorUbicacionContenedorPorLlegar
        SumaCantidadPorTipoTarea
        SumaDistintosConjuntoPorTipoTarea
    End Enum

    ''' <summary>
    ''' Chooses the query variant for Selecciona, SeleccionaProceso and CargaComboDB. Like the other
    ''' enums here, its values are implicit and positional, starting at 0.
    ''' </summary>
    Enum OpcionConsulta
        SeleccionaUbicacionesPorProducto
        SeleccionaLlave
        SeleccionaTipoTarea
        SeleccionaTipoTareaDoctoIngreso
        SeleccionaTipoTareaDetIngreso
        SeleccionaDoctoDisponible
        SeleccionaDocto
        SeleccionaDetalleDocto
        SeleccionaBuscaLocalidadProducto
        SeleccionaBuscaLocalidadProductoParaSurtir
        SeleccionaBuscaLocalidadConjunto
        SeleccionaBuscaPasillosConInventario
        SeleccionaBuscaLocalidadConjuntoParaSurtir
        SeleccionaDisponiblesParaSurtir
        SeleccionaTipoTareaConDetalle
        SeleccionaTipoTareaConDetalleConAnden
        SeleccionaProductoUbicacion
        SeleccionaProductoUbicacionSinMovimientoPendiente
        SeleccionaSinMovimientoPendienteAgrupadoContenedor
        SeleccionaInventarioProductoConUbicacionAnden
        SeleccionaInventarioProductoSinUbicacionAnden
        SeleccionaInventarioProductoEnUbicacionAnden
        SeleccionaProductoUsoTipoUbicacionEdoCalConUbicacionAnden
        SeleccionaProductoUsoTipoUbicacionEdoCalSinUbicacionAnden
        SeleccionaProductoUsoTipoUbicacionEdoCalEnUbicacionAnden
        SeleccionaPorContenedor
        SeleccionaParaRegistroSalida
        SeleccionaPorProducto
        SeleccionaSurtidosEnAlmacen
        SeleccionaPorUbicacion
        SeleccionaSinMovimientoPendiente
        SeleccionaInventarioAgrupado
        SeleccionaPorUbicacionPorProductoPorDestino
        SeleccionaConMovimientoPendiente
        SeleccionaSinMovimientoPendienteAduanado
        SeleccionaSinMovimientoPendienteAduanadoConContenedor
        SeleccionaCreadoAduanado
        SeleccionaSinMovimientoPendienteSinApartar
        SeleccionaBuscaGeneral
        SeleccionaPreingreso
        SeleccionaCaducos
        SeleccionaPorCaducarFechas
        SeleccionaPorCaducarDias
        SeleccionaContenedorPatio
        SeleccionaContenedorEnPatio
        SeleccionaProductoSinMov
        SeleccionaProductoSinMovXCad
        SeleccionaInventarioPorFechaIngreso
        SeleccionaPalletsXAgrupadoContenedor
        SeleccionaPalletsXSinMovPendAgrupadoContenedor
        SeleccionaPalletsXSinMovPendAgrupadoContenedorCruceAnden
        SeleccionaPalletsXContenedor
        SeleccionaTotalDoctosSFAgrupadoDocto
        SeleccionaTotalDoctosSFDetalleAgrupadoDetalle
        SeleccionaTotalDoctosSFAgrupadoOrigen
        SeleccionaTotalDoctosSFAgrupadoOrigenProducto
        SeleccionaTotalDoctosSFAgrupadoDestino
        SeleccionaTotalDoctosSFAgrupadoDestinoDistribucion
        SeleccionaTotalDoctosSFAgrupadoDestinoProducto
        SeleccionaTotalDoctosSFAgrupadoDestinoProductoDistribucion
        SeleccionaTotalDoctosSFAgrupadoProducto
        SeleccionDisponibleAjustar
        SeleccionaPalletsXSinMovPendAgrupadoContenedorRemision
        SeleccionaConjuntosYaVerificados
        SeleccionaPorLoteProveedor
        SeleccionaPorLoteProveedorExtraccion
        SeleccionaPorLoteProveedorParaDistribuir
        SeleccionaParaDistribuir
        SumaPorLoteProveedorParaDistribuir
    End Enum

    ''' <summary>
    ''' Search filters read by the query builders through CondicionesBusqueda. Being a Structure, it
    ''' is copied by value on assignment and when passed ByVal.
    ''' </summary>
    Structure CondicionesBusqueda_struc
        ''' <summary>
        ''' Appended verbatim after U.IDUsoUbicacion, so it must carry its own operator and operand.
        ''' For example, IN (1,2) yields AND U.IDUsoUbicacion IN (1,2).
        ''' </summary>
        Public Property LstUsosLocalidad As String
        Public Property IndicaCaducidad As String
        Public Property DiasCaducidad As Integer
        Public Property TarimaCompleta As String
        Public Property CantidadCompleta As Double
        Public Property Lote As String
        ''' <summary>
        ''' Names the Conjunto lot column to match, such as LoteProveedor. In
        ''' _ConsultaResurtirGeneral it takes effect only when Lote is also set.
        ''' </summary>
        Public Property IDTipoLote As String
        ''' <summary>
        ''' Compared against the exact text SI; any other value skips the Fila filter.
        ''' </summary>
        Public Property EnFila As String
        Public Property FechaCaducidad As Date
        ''' <summary>
        ''' Placed after ORDER BY unconditionally, so it must hold a valid column list whenever
        ''' _ConsultaResurtirGeneral is used.
        ''' </summary>
        Public Property LstOrderBy As String
        ''' <summary>
        ''' SI and NO select opposite location-blocking filters; any other value applies none.
        ''' </summary>
        Public Property EnBloqueo As String
        Public Property DisponibleSurtido As String
        Public Property IDTipoReposicion As Integer
        Public Property IDUsuario As String
        Private _IDNave As Integer
        Public Property ApartadaCompleta As String
        Public Property ConsideraApartadas As String
    End Structure

    Enum ConsultaCantidad
        Todos
        CantidadRecibida
    End Enum

    ''' <summary>
    ''' Chooses the variant that SeleccionaSurtir passes to _SeleccionaSurtir.
    ''' </summary>
    Enum OpcionConsultaSurtir
        SurtirGeneral
        EnArrastre
        EnMovimiento
        EnPasilloSurtidoApartado
        EnPasilloSurtidoSinApartar
        SurtirGeneralRestosApartadas
        SurtirGeneralApartadas
        DisponiblesSurtido
        CierreEmbarque
        ArmadosEnPasilloSurt
        ResurtirGeneral
        EnArrasteResurtir
        EnMovimientoResurtir
        EnPasilloSurtidoResurtir
        ArmadosEnTarea
        ConjuntosEnAlmacen
        ConjuntosEnAlmacenPasilloSurtido
        ConjuntosEnAlmacenResurtir
        PresentacionProductoExistencia
        ProductoParaResurtir
    End Enum

    Private Enum TipoBusqueda
        IDConjunto
        IDBodega
        IDCompania
    End Enum

    ''' <summary>
    ''' Secondary choice for CuentaPorCondicion, which defaults to CuentaPallet when the argument is
    ''' omitted.
    ''' </summary>
    Enum TipoCuenta
        CuentaPallet
        CuentaPalletEnContenedor
    End Enum

    ''' <summary>
    ''' Builds, without executing, the SELECT for resupply candidates of one product in one
    ''' warehouse and company. It joins each Conjunto to its location, product, quality state and
    ''' container type so the rows carry names alongside the ids.
    ''' </summary>
    Private Function _ConsultaResurtirGeneral() As String
        ' The first value of the strDB app setting names the database dialect (SQL, ORA or DB2),
        ' which decides the syntax of the Fila filter below.
        Dim ConnectionStringArray As Array = ConfigurationSettings.AppSettings.GetValues("strDB")
        Dim tipoDB As String = ConnectionStringArray.GetValue(0)

        Dim strCmdTxt As String
        strCmdTxt = " SELECT  C.IDConjunto, C.IDBodega, C.IDUbicacion, C.Posicion, C.LoteInterno, C.LoteFabricante, C.LoteProveedor, C.UnidadXCaja, C.CajaXConjunto, C.Cantidad, "
        strCmdTxt = strCmdTxt & " C.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, P.Nombre AS NombreProducto, "
        strCmdTxt = strCmdTxt & " U.IDUsoUbicacion, C.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, U.IDTipoUbicacion, C.FechaCaducidad, U.NombreUbicacion"
        strCmdTxt = strCmdTxt & " FROM Conjunto AS C INNER JOIN"
        strCmdTxt = strCmdTxt & " Ubicacion AS U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion INNER JOIN"
        strCmdTxt = strCmdTxt & " Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto INNER JOIN"
        strCmdTxt = strCmdTxt & " EstadoCalidad AS EC ON C.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strCmdTxt = strCmdTxt & " TipoContenedor AS TC ON C.IDTipoContenedor = TC.IDTipoContenedor"

        strCmdTxt = strCmdTxt & " WHERE C.IDBodega = " & IDBodega.ToString
        strCmdTxt = strCmdTxt & " AND C.IDCompania = " & IDCompania.ToString
        ' Single quotes are doubled so the value stays inside its SQL literal; a product id A'B
        ' becomes 'A''B'.
        strCmdTxt = strCmdTxt & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        If IDEstadoCalidad <> vbNullString Then
            strCmdTxt = strCmdTxt & " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If
        ' Only Conjuntos without a destination qualify.
        strCmdTxt = strCmdTxt & " AND C.IDDestino IS NULL "

        ' Restricts results to naves for which CondicionesBusqueda.IDUsuario has a PermisoNave row
        ' in this warehouse. If the user has no such rows, the query returns nothing.
        strCmdTxt = strCmdTxt & " AND U.IDNave IN (SELECT IDNave FROM PermisoNave "
        strCmdTxt = strCmdTxt & " WHERE IDBodega = " & IDBodega.ToString
        strCmdTxt = strCmdTxt & " AND IDUsuario = '" & Replace(CondicionesBusqueda.IDUsuario, "'", "''") & "')"

        ' Both IDTipoLote and Lote must be set. IDTipoLote is spliced in as the column name after
        ' C., so LoteProveedor with lot X gives AND C.LoteProveedor = 'X'.
        If CondicionesBusqueda.IDTipoLote <> vbNullString And CondicionesBusqueda.Lote <> vbNullString Then
            strCmdTxt = strCmdTxt & " AND C." & CondicionesBusqueda.IDTipoLote & " = '" & Replace(CondicionesBusqueda.Lote, "'", "''") & "'"
        End If

        ' Zero means no filter here, as it does for units per box, boxes per set and, further
        ' down, location.
        If IDTipoContenedor <> 0 Then
            strCmdTxt = strCmdTxt & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If UnidadXCaja <> 0 Then
            strCmdTxt = strCmdTxt & " AND C.UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strCmdTxt = strCmdTxt & " AND C.CajaXConjunto = " & CajaXConjunto.ToString
        End If

        ' Excludes any Conjunto with a ConjuntoTarea row in this warehouse whose task type is not
        ' 5. Conjuntos whose only tasks are type 5 stay eligible.
        strCmdTxt = strCmdTxt & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        strCmdTxt = strCmdTxt & " WHERE IDTipoTarea <> 5 "
        strCmdTxt = strCmdTxt & " AND IDBodega = " & IDBodega.ToString
        strCmdTxt = strCmdTxt & ")"

        If CondicionesBusqueda.LstUsosLocalidad <> vbNullString Then
            strCmdTxt = strCmdTxt & " AND U.IDUsoUbicacion " & CondicionesBusqueda.LstUsosLocalidad
        End If

        ' Keeps only Conjuntos whose warehouse, location, company and product match a Fila row.
        ' For SQL, the composite key is built by concatenating STR() of the numeric ids with the
        ' product. ORA compares the four columns as a row value, and DB2 concatenates CHAR()
        ' values. Any other dialect value adds no clause.
        If CondicionesBusqueda.EnFila = "SI" Then
            Select Case tipoDB
                Case "SQL"
                    strCmdTxt = strCmdTxt & " AND (STR(C.IDBodega)+STR(C.IDUbicacion)+STR(C.IDCompania)+C.IDProducto)"
                    strCmdTxt = strCmdTxt & " IN (SELECT (STR(IDBodega)+STR(IDUbicacion)+STR(IDCompania)+IDProducto)"
                    strCmdTxt = strCmdTxt & " FROM Fila)"
                Case "ORA"
                    strCmdTxt = strCmdTxt & " AND (C.IDBodega ,C.IDUbicacion,C.IDCompania,C.IDProducto)"
                    strCmdTxt = strCmdTxt & " IN (SELECT IDBodega,IDUbicacion,IDCompania,IDProducto"
                    strCmdTxt = strCmdTxt & " FROM Fila)"
                Case "DB2"
                    strCmdTxt = strCmdTxt & " AND (CHAR(C.IDBodega) CONCAT CHAR(C.IDUbicacion) CONCAT CHAR(C.IDCompania) CONCAT C.IDProducto)"
                    strCmdTxt = strCmdTxt & " IN (SELECT CHAR(IDBodega)CONCAT CHAR(IDUbicacion) CONCAT CHAR(IDCompania)CONCAT IDProducto"
                    strCmdTxt = strCmdTxt & " FROM Fila)"
            End Select
        End If

        ' Date.MinValue means no expiry filter. Otherwise the date is matched exactly, in the
        ' literal form produced by General_Module.FormateaFecha.
        If FechaCaducidad <> Date.MinValue Then
            strCmdTxt = strCmdTxt & " AND C.FechaCaducidad =  " & General_Module.FormateaFecha(FechaCaducidad)
        End If

        ' SI keeps locations whose blocking code is outside 1 and 2 or whose location state is 3.
        ' NO keeps the logical complement (NULL columns aside): blocking code 1 or 2 with a state
        ' other than 3.
        If CondicionesBusqueda.EnBloqueo = "SI" Then
            strCmdTxt = strCmdTxt & " AND (U.IDBloqueo NOT IN (1,2) OR U.IDEstadoUbicacion = 3)"
        ElseIf CondicionesBusqueda.EnBloqueo = "NO" Then
            strCmdTxt = strCmdTxt & " AND (U.IDBloqueo IN (1,2) AND U.IDEstadoUbicacion <> 3)"
        End If

        If IDUbicacion <> 0 Then
            strCmdTxt = strCmdTxt & " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If

        ' Always the last clause, so every filter above must be appended before this point.
        strCmdTxt = strCmdTxt & "   ORDER BY " & CondicionesBusqueda.LstOrderBy

        Return strCmdTxt
    End Function

    ''' <summary>
    ''' Resets the listed entity properties to null strings, zero numbers and Date.MinValue dates.
    ''' These are the same values the query builder treats as "no filter", so a reused instance
    ''' starts with no filters applied.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        IDConjunto = vbNullString
        IDBodega = 0
        IDCompania = 0
        IDTipoContenedor = 0
        IDContenedor = vbNullString
        IDDocumentoIngreso = vbNullString
        IDDetalleIngreso = 0
        IDDocumentoMovimientoInterno = vbNullString
        IDEstadoCalidad = vbNullString
        IDProducto = vbNullString
        IDUnidadMedida = vbNullString
        IDUbicacion = 0
        IDDestino = vbNullString
        ConjuntoOrigen = vbNullString
        EtiquetaMaestra = vbNullString
        Posicion = 0
        LoteInterno = vbNullString
        LoteFabricante = vbNullString
        LoteProveedor = vbNullString
        CajaXConjunto = 0
        UnidadXCaja = 0
        Cantidad = 0
        FechaReanalisis = Date.MinValue
        FechaCaducidad = Date.MinValue
        Observacion = vbNullString
        Nota1 = vbNullString
        Nota2 = vbNullString
        FechaFabricacion = Date.MinValue
    End Sub

#Region "Métodos/Funciones Generados"

    ''' <summary>
    ''' The public methods in this region up to TotalSurtidoProducto forward their arguments
    ''' unchanged to the underscore-prefixed private counterparts and add no checks of their own.
    ''' </summary>
    Public Function ObtieneConjuntoProductoSustituto() As System.Data.DataSet
        Return _ObtieneConjuntoProductoSustituto()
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
    ''' Passes the TipoModificacion choice through to the matching _Modifica overload.
    ''' </summary>
    Public Sub Modifica(ByVal TipoMod As LORSANIX.Conjunto_Class.TipoModificacion)
        _Modifica(TipoMod)
    End Sub

    Public Function Selecciona() As System.Data.DataSet
        Return _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As LORSANIX.Conjunto_Class.OpcionConsulta) As System.Data.DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As System.Data.DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaLlaveContenedor() As System.Data.DataSet
        Return _SeleccionaLlaveContenedor()
    End Function

    Public Function SeleccionaBusca() As System.Data.DataSet
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso(ByVal OpcionConsulta As LORSANIX.Conjunto_Class.OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function SeleccionaLoteInterno() As System.Data.DataSet
        Return _SeleccionaLoteInterno()
    End Function

    Public Function BuscaImpresoraPallet(ByVal pallet As String) As System.Data.DataSet
        Return _BuscaImpresoraPallet(pallet)
    End Function

    ''' <summary>
    ''' bSeguridad defaults to False when omitted; the same holds for SeleccionaBuscaGeneral2.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral(Optional ByVal bSeguridad As Boolean = False) As System.Data.DataSet
        Return _SeleccionaBuscaGeneral(bSeguridad)
    End Function

    Public Function SeleccionaBuscaGeneral2(Optional ByVal bSeguridad As Boolean = False) As System.Data.DataSet
        Return _SeleccionaBuscaGeneral2(bSeguridad)
    End Function

    ''' <summary>
    ''' Always passes IDConjunto as the field name. ddlBusqueda is ByRef Object, so the callee may
    ''' replace the caller's control reference.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDConjunto", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    ''' <summary>
    ''' TablaDatos and Registro are ByRef, so the callee can hand a new table and current row back
    ''' to the caller alongside the Integer result.
    ''' </summary>
    Public Function SeleccionaSurtir(ByVal OpnConsultaSurtir As LORSANIX.Conjunto_Class.OpcionConsultaSurtir, ByRef TablaDatos As DataTable, ByRef Registro As DataRow) As Integer
        Return _SeleccionaSurtir(OpnConsultaSurtir, TablaDatos, Registro)
    End Function

    Public Function DisponibleLocalidad() As Double
        Return _DisponibleLocalidad()
    End Function

    ''' <summary>
    ''' All three arguments are ByRef, so the callee can change the caller's variables, including
    ''' the TipoLote and AplicaCaducidad strings.
    ''' </summary>
    Public Function DisponibleLocalidadXLote(ByRef TipoLote As String, ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef AplicaCaducidad As String) As Double
        Return _DisponibleLocalidadXLote(TipoLote, _DetalleTareaSurtido, AplicaCaducidad)
    End Function

    Public Function ExistenConjuntosEnLoc() As Integer
        Return _ExistenConjuntosEnLoc()
    End Function

    Public Sub Copia(ByVal _ConjuntoOriginal As Conjunto_Class)
        _Copia(_ConjuntoOriginal)
    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As LORSANIX.Conjunto_Class.OpcionCuenta, Optional ByVal TipoCuenta As LORSANIX.Conjunto_Class.TipoCuenta = LORSANIX.Conjunto_Class.TipoCuenta.CuentaPallet) As Double
        Return _CuentaPorCondicion(OpcionCuenta, TipoCuenta)
    End Function

    Public Function ObtieneCapacidadOcupada() As Double
        Return _ObtieneCapacidadOcupada()
    End Function

    Public Sub CopiaInventarioInicial(ByVal _Inventarioinicial As InventarioInicial_Class)
        _CopiaInventarioInicial(_Inventarioinicial)
    End Sub

    Public Sub CargaComboDB(ByVal OpcionConsulta As OpcionConsulta, ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(OpcionConsulta, ComboBox)
    End Sub

    Public Function TotalTarea() As Double
        Return _TotalTarea()
    End Function

    Public Function TotalSurtidoProducto() As Object
        Return _TotalSurtidoProducto()
    End Function

    ''' <summary>
    ''' Clears state through Dispose(True), then calls SuppressFinalize to take the object off the
    ''' finalization queue so no finalizer runs for it later.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Undoes an earlier SuppressFinalize, such as the one in Dispose, and puts the object back on
    ''' the finalization queue.
    ''' </summary>
    Public Sub Finaliza()
        GC.ReRegisterForFinalize(Me)
    End Sub

    ''' <summary>
    ''' Passed to the Modifica overload to choose which kind of change _Modifica applies.
    ''' </summary>
    Enum TipoModificacion
        Ajusta
        Ubicacion
        EstadoCalidad
        EtiquetaMaestra
        Armado
        Observacion
        ContenedorReabasto
        CamionRemision
        Contenedor
        FechaCaducidad
    End Enum

#End Region

End Class
