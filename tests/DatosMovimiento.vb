' The warehouse, location and pallet rows the movement and container tests start from, for warehouse
' B (its number also keys its nave, location, product type, ...) and key prefix P, with office user U.
Public Module DatosMovimiento

    ' Label template IDEtiqueta of the given type: one line per (Campo, Valor) pair.
    Public Function Plantilla(ByVal IDEtiqueta As Integer, ByVal IDTipoEtiqueta As Integer, ByVal ParamArray Lineas As String()) As String
        Dim Sql As String = " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (" & IDEtiqueta & ", 'Prueba', " & IDTipoEtiqueta & ", '.txt');"
        For i As Integer = 0 To Lineas.Length - 1 Step 2
            Sql &= " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (" & IDEtiqueta & ", " & (i \ 2 + 1) & ", " &
                If(Lineas(i) Is Nothing, "NULL", "'" & Lineas(i) & "'") & ", 'SI', '" & Lineas(i + 1) & "');"
        Next
        Return Sql
    End Function

    ' Warehouse B of company 1, with sequence period B (a sequence on it numbers P + n), and an office
    ' user U in ADMIN's role (one open session per user: other runs signing in as ADMIN don't end it;
    ' none when U is Nothing: the test made its own).
    Public Function Bodega(ByVal B As Integer, ByVal P As String, ByVal U As String) As String
        Return If(U Is Nothing, "", " Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Select '" & U & "', IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'ADMIN';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('" & U & "', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('" & U & "', " & B & ");" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & U & "', " & B & ", 1, 'SI');") &
            " Insert Into Bodega (IDBodega, NMonico, Nombre, RazonSocial) Values (" & B & ", 'B" & P & "', 'Bodega " & P & "', 'Bodega " & P & "'); Insert Into BodegaCompania (IDBodega, IDCompania) Values (" & B & ", 1);" &
            " Insert Into PeriodoSecuencia (IDPeriodoSecuencia, IDClasePeriodoSecuencia, Nombre, DiasPeriodo) Values (" & B & ", 8, 'Prefijo " & P & "', 0);"
    End Function

    ' Removes the rows of Bodega, with label templates B to B + 99.
    Public Function BorraBodega(ByVal B As Integer, ByVal P As String, ByVal U As String) As String
        Return If(U Is Nothing, "", " Delete From Usuario Where IDUsuario = '" & U & "'; Delete From UsuarioRol Where IDUsuario = '" & U & "'; Delete From PermisoBodega Where IDUsuario = '" & U & "';" &
            " Delete From UsuarioBodegaCompania Where IDUsuario = '" & U & "'; Delete From Sesion Where IDUsuario = '" & U & "';" &
            " Delete From VariablesPC Where IDUsuario = '" & U & "';") &
            " Delete From Bodega Where IDBodega = " & B & "; Delete From BodegaCompania Where IDBodega = " & B & "; Delete From PeriodoSecuencia Where IDPeriodoSecuencia = " & B & ";" &
            " Delete From Etiqueta Where IDEtiqueta Between " & B & " And " & (B + 99) & "; Delete From DetalleEtiqueta Where IDEtiqueta Between " & B & " And " & (B + 99) & ";"
    End Function

    ' The pallet fixture: pallet P & "T1" (6 pieces, build of 2 boxes of 5, lot P & "L1", approved) of
    ' product P & "P1", received with document P & "DI1" (receipt type 1), at location B (nave B, pasillo
    ' P1) of warehouse B; internal movement documents numbered P & "M" + n.
    Public Function Tarima(ByVal B As Integer, ByVal P As String, ByVal U As String) As String
        Return Bodega(B, P, U) &
            " Insert Into Nave (IDBodega, IDNave, Nombre) Values (" & B & ", " & B & ", 'Nave " & P & "'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (" & B & ", " & B & ", 1, 'Area " & P & "');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (" & B & ", " & B & ", 1, 1, 'Sector " & P & "');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (" & B & ", " & B & ", 1, 1, 'P1', 'Pasillo " & P & "');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (" & B & ", " & B & ", 1, 1, 'P1', 1);" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (" & B & ", " & B & ", " & B & ", 1, 1, 'P1', 1, 1, " & B & ", " & B & ", 1, 1, 2, 1, 1, 10, '" & P & "-P1-01');" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (" & B & ", 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (" & B & ", 'Grupo " & P & "');" &
            " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values (" & B & ", 1, 'Tipo " & P & "'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (" & B & ", 'Linea " & P & "');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('" & P & "U', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values (" & B & ", 1, 'Almacenaje " & P & "');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (" & B & ", 30, 60);" &
            " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
            " Values (1, '" & P & "P1', " & B & ", " & B & ", '" & P & "U', " & B & ", " & B & ", 2, 'Producto " & P & "', 1, 1, 'NO', 'NO');" &
            " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, IDTipoLote," &
            " AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion," &
            " PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga)" &
            " Values (1, '" & P & "P1', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', '1', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into Origen (IDOrigen, IDCompania, Nombre, RazonSocial) Values ('" & P & "O', 1, 'Proveedor " & P & "', 'Proveedor " & P & "');" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento)" &
            " Values ('" & P & "DI1', " & B & ", 1, 1, 3, 2, '" & P & "O', 1, 'REF-" & P & "', '2024-01-01');" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja," &
            " IDDocumentoIngreso, IDDetalleIngreso, LoteInterno, LoteProveedor, LoteFabricante, FechaCaducidad, FechaReanalisis, FechaFabricacion, Posicion)" &
            " Values ('" & P & "T1', 1, '" & P & "P1', " & B & ", " & B & ", 'A', 1, 'PZA', 6, 2, 5, '" & P & "DI1', 1, '" & P & "L1', 'LP1', 'LF1', '2030-01-01', '2030-01-01', '2024-01-01', 1);" &
            " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)" &
            " Values (" & B & ", 1, '" & P & "P1', -1, 'A', 'GENERICO', -1, -1, 0, 6);" &
            " Insert Into SecuenciaMovimientoInterno (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (" & B & ", 1, " & B & ", 0, '2024-01-01', '" & P & "M', 0);"
    End Function

    ' Storage in warehouse B for company C of the fixture's product (prefix P) in each quality state
    ' given: location settings for receipt type 1, the storage range of its aisle (positions 1 to 9),
    ' no mixing of the product, and the warehouse settings of warehouse 1.
    Public Function Almacenaje(ByVal B As Integer, ByVal C As Integer, ByVal P As String, ByVal ParamArray Estados As String()) As String
        Dim Texto As String = ""
        For Each Estado As String In Estados
            Texto &= " Insert Into ConfiguracionUbicacion (IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad)" &
                " Values (" & B & ", " & C & ", 1, 1, 1, '" & Estado & "', 1, 1, 1), (" & B & ", " & C & ", 1, 1, 2, '" & Estado & "', 1, 1, 1);" &
                " Insert Into RangoDefinicionAlmacenaje (IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
                " Values (" & B & ", " & C & ", " & B & ", '" & Estado & "', " & B & ", 1, 1, 'P1', 1, 1, 9, 1, 9, 1);"
        Next
        Return Texto &
            " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
            " Values (" & B & ", " & C & ", 1, 1, '" & P & "P1', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into ConfiguracionBodegaCompania (IDBodega, IDCompania, IDSurtidoSeleccion, IDEtiquetaEmpaque, ProductoConversionTipoIngreso, IDEtiquetaEmpaqueReimpresion, InventarioInicialAUnConteo," &
            " CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral," &
            " CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia," &
            " DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual," &
            " CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion)" &
            " Select " & B & ", " & C & ", IDSurtidoSeleccion, IDEtiquetaEmpaque, ProductoConversionTipoIngreso, IDEtiquetaEmpaqueReimpresion, InventarioInicialAUnConteo," &
            " CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral," &
            " CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia," &
            " DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual," &
            " CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1;"
    End Function

    ' Removes the rows of Almacenaje of warehouse B.
    Public Function BorraAlmacenaje(ByVal B As Integer) As String
        Return " Delete From ConfiguracionUbicacion Where IDBodega = " & B & "; Delete From ConfiguracionBodegaCompania Where IDBodega = " & B & "; Delete From CriterioAlmacenaje Where IDBodega = " & B & "; Delete From RangoDefinicionAlmacenaje Where IDBodega = " & B & ";"
    End Function

    ' Runs Prueba on the pallet fixture (Tarima) of warehouse B and prefix P, with the rows of Mas,
    ' signed in as U (or by Firma, e.g. a hand-held sign-in): the fixture's rows and those that Quita
    ' deletes are removed before and after.
    Public Sub ConTarima(ByVal B As Integer, ByVal P As String, ByVal U As String, ByVal Mas As String, ByVal Quita As String,
                         ByVal Prueba As Action(Of LORSANIX.DBNew_Class, Navegador), Optional ByVal Firma As Func(Of Navegador) = Nothing)
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = Quita & BorraTarima(B, P, U)
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(Tarima(B, P, U) & Mas)
            Prueba(DB, If(Firma Is Nothing, Navegador.Firmado(U), Firma()))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Removes the rows of Tarima and the movements made on warehouse B.
    Public Function BorraTarima(ByVal B As Integer, ByVal P As String, ByVal U As String) As String
        Return " Delete From Nave Where IDBodega = " & B & "; Delete From Area Where IDBodega = " & B & "; Delete From Sector Where IDBodega = " & B & ";" &
            " Delete From Pasillo Where IDBodega = " & B & "; Delete From Lado Where IDBodega = " & B & "; Delete From Ubicacion Where IDBodega = " & B & ";" &
            " Delete From Volumen Where IDVolumen = " & B & "; Delete From GrupoUbicacion Where IDGrupoUbicacion = " & B & ";" &
            " Delete From TipoProducto Where IDTipoProducto = " & B & "; Delete From LineaVenta Where IDLineaVenta = " & B & "; Delete From UnidadProducto Where IDUnidadProducto = '" & P & "U';" &
            " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = " & B & "; Delete From Caducidad Where IDCaducidad = " & B & ";" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = '" & P & "P1'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = '" & P & "P1'; Delete From DocumentoIngreso Where IDDocumentoIngreso = '" & P & "DI1';" &
            " Delete From Origen Where IDOrigen = '" & P & "O';" &
            " Delete From Conjunto Where IDBodega = " & B & "; Delete From InventarioBodega Where IDBodega = " & B & "; Delete From SecuenciaMovimientoInterno Where IDBodega = " & B & ";" &
            " Delete From DocumentoMovimientoInterno Where IDBodega = " & B & "; Delete From MovimientoInternoExportacion Where IDBodega = " & B & ";" &
            " Delete From DoctoMovtoInternoExportacion Where IDBodega = " & B & "; Delete From TransConjunto Where IDBodega = " & B & ";" &
            " Delete From HistTransConjunto Where IDBodega = " & B & ";" & BorraBodega(B, P, U)
    End Function

    ' The pallet fixture's count set-up: location B counted and adjusted before (state 12), product
    ' P & "P1" with a numeric unit id B (the inventory classes read it as a number) and a build B of 2
    ' boxes of 5 for supplier P & "O" (for the pallets a close creates), and its cyclic-count set-up (by
    ' unit, one count).
    Public Function Inventario(ByVal B As Integer, ByVal P As String) As String
        Return " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('" & B & "', 'PZA', 'PZA', 1, 1);" &
            " Update Producto Set IDUnidadProducto = '" & B & "' Where IDCompania = 1 And IDProducto = '" & P & "P1';" &
            " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (" & B & ", 1, '" & P & "P1', 2, 5, 1); Insert Into ArmadoOrigen (IDArmado, IDOrigen) Values (" & B & ", '" & P & "O');" &
            " Insert Into UbicacionInventario (IDBodega, IDUbicacion, IDEstadoInventario) Values (" & B & ", " & B & ", 12);" &
            " Insert Into ConfiguracionInventario (IDCompania, IDProducto, IDTipoInventario, SolicitaEstadoCalidad, SolicitaTipoContenedor, SolicitaLoteFabricante, SolicitaLoteProveedor," &
            " SolicitaArmado, SolicitaFechaCaducidad, SolicitaFechaReanalisis, InventarioPorPieza, SegundoConteo) Values (1, '" & P & "P1', 2, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');"
    End Function

    ' The initial inventory's set-up: one count for warehouse B, user U allowed in nave B, pallet labels
    ' numbered yearly with prefix P (15 characters, as the RF page asks), and the initial-count set-up
    ' of P & "P1" (quality A, container 1, lots "LF"/"LP" & P's last character, 2 boxes of 5, expiry
    ' 2031-01-01).
    Public Function InventarioInicial(ByVal B As Integer, ByVal P As String, ByVal U As String) As String
        Return SecuenciasInventario(B, P, 1, P) & "; " & DatosPrueba.ConfiguracionIngreso(1, 1, 1, 1, "NO", B) &
            " Insert Into ConfiguracionBodegaCompania Select " & B & ", 1, IDSurtidoSeleccion, IDEtiquetaEmpaque, ProductoConversionTipoIngreso, IDEtiquetaEmpaqueReimpresion, 'SI', CancelarDoctoEnCierreEmbarque," &
            " GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral, CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto," &
            " LoteAsignaExistencia, EstadoCalidadAsignaExistencia, DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual," &
            " CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1;" &
            " Insert Into PermisoNave (IDUsuario, IDBodega, IDNave) Values ('" & U & "', " & B & ", " & B & ");" &
            " Insert Into ConfiguracionInventario (IDCompania, IDProducto, IDTipoInventario, SolicitaEstadoCalidad, IDEstadoCalidad, SolicitaTipoContenedor, IDTipoContenedor, SolicitaLoteFabricante, LoteFabricante," &
            " SolicitaLoteProveedor, LoteProveedor, SolicitaArmado, UnidadXCaja, CajaXConjunto, SolicitaFechaCaducidad, IDCriterioFechaCaducidad, FechaCaducidad, SolicitaFechaReanalisis, IDCriterioFechaReanalisis, FechaReanalisis," &
            " InventarioPorPieza, SegundoConteo) Values (1, '" & P & "P1', 1, 'NO', 'A', 'NO', 1, 'NO', 'LF" & Right(P, 1) & "', 'NO', 'LP" & Right(P, 1) & "', 'NO', 5, 2, 'NO', 2, '2031-01-01', 'NO', 2, '2031-01-01', 'NO', 'NO')"
    End Function

    ' Warehouse B's inbound document (P & "D"), lot (P & "N") and pallet sequences, the pallets numbered
    ' in period PeriodoConjunto with prefix PrefijoConjunto: for the pallets and documents a close creates.
    Public Function SecuenciasInventario(ByVal B As Integer, ByVal P As String, ByVal PeriodoConjunto As Integer, ByVal PrefijoConjunto As String) As String
        Return " Insert Into SecuenciaDocumentoIngreso (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (" & B & ", 1, " & B & ", 0, '2024-01-01', '" & P & "D', 0);" &
            " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (" & B & ", 1, " & PeriodoConjunto & ", 0, '2024-01-01', '" & PrefijoConjunto & "', 0);" &
            " Insert Into SecuenciaLote (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (" & B & ", 1, " & B & ", 0, '2024-01-01', '" & P & "N', 0)"
    End Function

    ' Removes the rows of Inventario, InventarioInicial and SecuenciasInventario, the counts of
    ' warehouse B with their counters, and what their closes made (documents P & "D" + n, product P & "P2" of a test).
    Public Function BorraInventario(ByVal B As Integer, ByVal P As String) As String
        Return "Delete From UbicacionInventario Where IDBodega = " & B & "; Delete From UbicacionProductoInventario Where IDBodega = " & B & ";" &
            " Delete From UbicacionProductoInventarioSis Where IDBodega = " & B & "; Delete From HistUbicacionProductoInv Where IDBodega = " & B & ";" &
            " Delete From HistUbicacionProductoInvSis Where IDBodega = " & B & "; Delete From InventarioInicial Where IDBodega = " & B & "; Delete From ConjuntoInventario Where IDBodega = " & B & ";" &
            " Delete From ConfiguracionInventario Where IDCompania = 1 And IDProducto = '" & P & "P1'; Delete From ConfiguracionIngreso Where IDBodega = " & B & ";" &
            " Delete From DocumentoIngreso Where IDBodega = " & B & "; Delete From Lote Where IDBodega = " & B & "; Delete From DetalleIngreso Where IDDocumentoIngreso Like '" & P & "D%';" &
            " Delete From DetalleIngresoRecibido Where IDDocumentoIngreso Like '" & P & "D%'; Delete From TransDetalleIngreso Where IDDocumentoIngreso Like '" & P & "D%';" &
            " Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso Like '" & P & "D%'; Delete From DetalleIngresoExportacion Where IDDocumentoIngreso Like '" & P & "D%';" &
            " Delete From CuentaInventario Where IDBodega = " & B & "; Delete From UsuarioInventario Where IDBodega = " & B & "; Delete From PermisoNave Where IDBodega = " & B & "; Delete From ConfiguracionBodegaCompania Where IDBodega = " & B & ";" &
            " Delete From UnidadProducto Where IDUnidadProducto = '" & B & "'; Delete From Producto Where IDCompania = 1 And IDProducto = '" & P & "P2'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = '" & P & "P2';" &
            " Delete From Armado Where IDArmado In (" & B & ", " & (B + 1) & "); Delete From ArmadoOrigen Where IDArmado In (" & B & ", " & (B + 1) & ");" &
            " Delete From SecuenciaDocumentoIngreso Where IDBodega = " & B & "; Delete From SecuenciaConjunto Where IDBodega = " & B & "; Delete From SecuenciaLote Where IDBodega = " & B & ";"
    End Function
End Module
