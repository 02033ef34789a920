' The pallet fixture the movement tests share (MovimientosExternosTests, MovimientosTests): a warehouse of
' their own with its user, a location, a product and one pallet of it in stock, keyed by a prefix P and a
' number N of the test class's range.
Public Module TarimaPrueba
    ' Warehouse N of company 1, with a sequence period N that numbers P + n, and an office user Usuario
    ' in ADMIN's role with permission on warehouse N (none when Usuario is Nothing: the test made its own).
    Public Function Bodega(ByVal Usuario As String, ByVal P As String, ByVal N As Integer) As String
        Return If(Usuario Is Nothing, "", " Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Select '" & Usuario & "', IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'ADMIN';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('" & Usuario & "', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('" & Usuario & "', " & N & ");" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & Usuario & "', " & N & ", 1, 'SI');") &
            " Insert Into Bodega (IDBodega, NMonico, Nombre, RazonSocial) Values (" & N & ", 'B" & P & "', 'Bodega " & P & "', 'Bodega " & P & "'); Insert Into BodegaCompania (IDBodega, IDCompania) Values (" & N & ", 1);" &
            " Insert Into PeriodoSecuencia (IDPeriodoSecuencia, IDClasePeriodoSecuencia, Nombre, DiasPeriodo) Values (" & N & ", 8, 'Prefijo " & P & "', 0);"
    End Function

    ' Removes Bodega's rows and the label templates N to N + 99.
    Public Function BorraBodega(ByVal Usuario As String, ByVal P As String, ByVal N As Integer) As String
        Return If(Usuario Is Nothing, "", " Delete From Usuario Where IDUsuario = '" & Usuario & "'; Delete From UsuarioRol Where IDUsuario = '" & Usuario & "'; Delete From PermisoBodega Where IDUsuario = '" & Usuario & "';" &
            " Delete From UsuarioBodegaCompania Where IDUsuario = '" & Usuario & "'; Delete From Sesion Where IDUsuario = '" & Usuario & "';" &
            " Delete From VariablesPC Where IDUsuario = '" & Usuario & "';") &
            " Delete From Bodega Where IDBodega = " & N & "; Delete From BodegaCompania Where IDBodega = " & N & "; Delete From PeriodoSecuencia Where IDPeriodoSecuencia = " & N & ";" &
            " Delete From Etiqueta Where IDEtiqueta Between " & N & " And " & (N + 99) & "; Delete From DetalleEtiqueta Where IDEtiqueta Between " & N & " And " & (N + 99) & ";"
    End Function

    ' The pallet fixture: pallet P & "T1" (6 pieces, build of 2 boxes of 5, lot P & "L1", approved) of
    ' product P & "P1", received with document P & "DI1" (receipt type 1), at location N of warehouse N
    ' (Bodega); internal movement documents numbered P & "M" + n.
    Public Function Tarima(ByVal Usuario As String, ByVal P As String, ByVal N As Integer) As String
        Return Bodega(Usuario, P, N) &
            " Insert Into Nave (IDBodega, IDNave, Nombre) Values (" & N & ", " & N & ", 'Nave " & P & "'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (" & N & ", " & N & ", 1, 'Area " & P & "');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (" & N & ", " & N & ", 1, 1, 'Sector " & P & "');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (" & N & ", " & N & ", 1, 1, 'P1', 'Pasillo " & P & "');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (" & N & ", " & N & ", 1, 1, 'P1', 1);" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (" & N & ", " & N & ", " & N & ", 1, 1, 'P1', 1, 1, " & N & ", " & N & ", 1, 1, 2, 1, 1, 10, '" & P & "-P1-01');" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (" & N & ", 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (" & N & ", 'Grupo " & P & "');" &
            " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values (" & N & ", 1, 'Tipo " & P & "'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (" & N & ", 'Linea " & P & "');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('" & P & "U', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values (" & N & ", 1, 'Almacenaje " & P & "');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (" & N & ", 30, 60);" &
            " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
            " Values (1, '" & P & "P1', " & N & ", " & N & ", '" & P & "U', " & N & ", " & N & ", 2, 'Producto " & P & "', 1, 1, 'NO', 'NO');" &
            " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, IDTipoLote," &
            " AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion," &
            " PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga)" &
            " Values (1, '" & P & "P1', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', '1', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into Origen (IDOrigen, IDCompania, Nombre, RazonSocial) Values ('" & P & "O', 1, 'Proveedor " & P & "', 'Proveedor " & P & "');" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento)" &
            " Values ('" & P & "DI1', " & N & ", 1, 1, 3, 2, '" & P & "O', 1, 'REF-" & P & "', '2024-01-01');" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja," &
            " IDDocumentoIngreso, IDDetalleIngreso, LoteInterno, LoteProveedor, LoteFabricante, FechaCaducidad, FechaReanalisis, FechaFabricacion, Posicion)" &
            " Values ('" & P & "T1', 1, '" & P & "P1', " & N & ", " & N & ", 'A', 1, 'PZA', 6, 2, 5, '" & P & "DI1', 1, '" & P & "L1', 'LP1', 'LF1', '2030-01-01', '2030-01-01', '2024-01-01', 1);" &
            " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)" &
            " Values (" & N & ", 1, '" & P & "P1', -1, 'A', 'GENERICO', -1, -1, 0, 6);" &
            " Insert Into SecuenciaMovimientoInterno (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (" & N & ", 1, " & N & ", 0, '2024-01-01', '" & P & "M', 0);"
    End Function

    ' Removes Tarima's rows and the pallet's movements, documents and history in warehouse N.
    Public Function BorraTarima(ByVal Usuario As String, ByVal P As String, ByVal N As Integer) As String
        Return " Delete From Nave Where IDBodega = " & N & "; Delete From Area Where IDBodega = " & N & "; Delete From Sector Where IDBodega = " & N & ";" &
            " Delete From Pasillo Where IDBodega = " & N & "; Delete From Lado Where IDBodega = " & N & "; Delete From Ubicacion Where IDBodega = " & N & ";" &
            " Delete From Volumen Where IDVolumen = " & N & "; Delete From GrupoUbicacion Where IDGrupoUbicacion = " & N & ";" &
            " Delete From TipoProducto Where IDTipoProducto = " & N & "; Delete From LineaVenta Where IDLineaVenta = " & N & "; Delete From UnidadProducto Where IDUnidadProducto = '" & P & "U';" &
            " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = " & N & "; Delete From Caducidad Where IDCaducidad = " & N & ";" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = '" & P & "P1'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = '" & P & "P1'; Delete From DocumentoIngreso Where IDDocumentoIngreso = '" & P & "DI1';" &
            " Delete From Origen Where IDOrigen = '" & P & "O';" &
            " Delete From Conjunto Where IDBodega = " & N & "; Delete From InventarioBodega Where IDBodega = " & N & "; Delete From SecuenciaMovimientoInterno Where IDBodega = " & N & ";" &
            " Delete From DocumentoMovimientoInterno Where IDBodega = " & N & "; Delete From MovimientoInternoExportacion Where IDBodega = " & N & ";" &
            " Delete From DoctoMovtoInternoExportacion Where IDBodega = " & N & "; Delete From TransConjunto Where IDBodega = " & N & ";" &
            " Delete From HistTransConjunto Where IDBodega = " & N & ";" & BorraBodega(Usuario, P, N)
    End Function
End Module
