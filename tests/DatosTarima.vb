' The warehouse and pallet fixture of the movement and inventory tests: a warehouse n with its user,
' one location n holding one pallet of one product, in the form the program reads them; ids n and Tag.
Friend Module DatosTarima

    ' Warehouse n of company 1, with a sequence period n that numbers Tag + n, and an office user
    ' Usuario in ADMIN's role (one open session per user: other runs signing in as ADMIN don't end it).
    Public Function Bodega(ByVal n As Integer, ByVal Tag As String, ByVal Usuario As String) As String
        Return " Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Select '" & Usuario & "', IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'ADMIN';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('" & Usuario & "', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('" & Usuario & "', " & n & ");" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & Usuario & "', " & n & ", 1, 'SI');" &
            " Insert Into Bodega (IDBodega, NMonico, Nombre, RazonSocial) Values (" & n & ", 'B" & Tag & "', 'Bodega " & Tag & "', 'Bodega " & Tag & "'); Insert Into BodegaCompania (IDBodega, IDCompania) Values (" & n & ", 1);" &
            " Insert Into PeriodoSecuencia (IDPeriodoSecuencia, IDClasePeriodoSecuencia, Nombre, DiasPeriodo) Values (" & n & ", 8, 'Prefijo " & Tag & "', 0);"
    End Function

    Public Function BorraBodega(ByVal n As Integer, ByVal Tag As String, ByVal Usuario As String) As String
        Return " Delete From Usuario Where IDUsuario = '" & Usuario & "'; Delete From UsuarioRol Where IDUsuario = '" & Usuario & "'; Delete From PermisoBodega Where IDUsuario = '" & Usuario & "';" &
            " Delete From UsuarioBodegaCompania Where IDUsuario = '" & Usuario & "'; Delete From Sesion Where IDUsuario = '" & Usuario & "';" &
            " Delete From VariablesPC Where IDUsuario = '" & Usuario & "';" &
            " Delete From Bodega Where IDBodega = " & n & "; Delete From BodegaCompania Where IDBodega = " & n & "; Delete From PeriodoSecuencia Where IDPeriodoSecuencia = " & n & ";" &
            " Delete From Etiqueta Where IDEtiqueta Between " & n & " And " & (n + 99) & "; Delete From DetalleEtiqueta Where IDEtiqueta Between " & n & " And " & (n + 99) & ";"
    End Function

    ' The pallet fixture: pallet Tag+T1 (6 pieces, build of 2 boxes of 5, lot Tag+L1, approved) of product Tag+P1,
    ' received with document Tag+DI1 (receipt type 1), at location n of warehouse n; internal
    ' movement documents numbered Tag+M + n.
    Public Function Tarima(ByVal n As Integer, ByVal Tag As String, ByVal Usuario As String) As String
        Return Bodega(n, Tag, Usuario) &
            " Insert Into Nave (IDBodega, IDNave, Nombre) Values (" & n & ", " & n & ", 'Nave " & Tag & "'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (" & n & ", " & n & ", 1, 'Area " & Tag & "');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (" & n & ", " & n & ", 1, 1, 'Sector " & Tag & "');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (" & n & ", " & n & ", 1, 1, 'P1', 'Pasillo " & Tag & "');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (" & n & ", " & n & ", 1, 1, 'P1', 1);" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (" & n & ", " & n & ", " & n & ", 1, 1, 'P1', 1, 1, " & n & ", " & n & ", 1, 1, 2, 1, 1, 10, '" & Tag & "-P1-01');" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (" & n & ", 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (" & n & ", 'Grupo " & Tag & "');" &
            " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values (" & n & ", 1, 'Tipo " & Tag & "'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (" & n & ", 'Linea " & Tag & "');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('" & Tag & "U', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values (" & n & ", 1, 'Almacenaje " & Tag & "');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (" & n & ", 30, 60);" &
            " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
            " Values (1, '" & Tag & "P1', " & n & ", " & n & ", '" & Tag & "U', " & n & ", " & n & ", 2, 'Producto " & Tag & "', 1, 1, 'NO', 'NO');" &
            " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, IDTipoLote," &
            " AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion," &
            " PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga)" &
            " Values (1, '" & Tag & "P1', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', '1', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into Origen (IDOrigen, IDCompania, Nombre, RazonSocial) Values ('" & Tag & "O', 1, 'Proveedor " & Tag & "', 'Proveedor " & Tag & "');" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento)" &
            " Values ('" & Tag & "DI1', " & n & ", 1, 1, 3, 2, '" & Tag & "O', 1, 'REF-" & Tag & "', '2024-01-01');" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja," &
            " IDDocumentoIngreso, IDDetalleIngreso, LoteInterno, LoteProveedor, LoteFabricante, FechaCaducidad, FechaReanalisis, FechaFabricacion, Posicion)" &
            " Values ('" & Tag & "T1', 1, '" & Tag & "P1', " & n & ", " & n & ", 'A', 1, 'PZA', 6, 2, 5, '" & Tag & "DI1', 1, '" & Tag & "L1', 'LP1', 'LF1', '2030-01-01', '2030-01-01', '2024-01-01', 1);" &
            " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)" &
            " Values (" & n & ", 1, '" & Tag & "P1', -1, 'A', 'GENERICO', -1, -1, 0, 6);" &
            " Insert Into SecuenciaMovimientoInterno (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (" & n & ", 1, " & n & ", 0, '2024-01-01', '" & Tag & "M', 0);"
    End Function

    Public Function BorraTarima(ByVal n As Integer, ByVal Tag As String, ByVal Usuario As String) As String
        Return " Delete From Nave Where IDBodega = " & n & "; Delete From Area Where IDBodega = " & n & "; Delete From Sector Where IDBodega = " & n & ";" &
            " Delete From Pasillo Where IDBodega = " & n & "; Delete From Lado Where IDBodega = " & n & "; Delete From Ubicacion Where IDBodega = " & n & ";" &
            " Delete From Volumen Where IDVolumen = " & n & "; Delete From GrupoUbicacion Where IDGrupoUbicacion = " & n & ";" &
            " Delete From TipoProducto Where IDTipoProducto = " & n & "; Delete From LineaVenta Where IDLineaVenta = " & n & "; Delete From UnidadProducto Where IDUnidadProducto = '" & Tag & "U';" &
            " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = " & n & "; Delete From Caducidad Where IDCaducidad = " & n & ";" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = '" & Tag & "P1'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = '" & Tag & "P1'; Delete From DocumentoIngreso Where IDDocumentoIngreso = '" & Tag & "DI1';" &
            " Delete From Origen Where IDOrigen = '" & Tag & "O';" &
            " Delete From Conjunto Where IDBodega = " & n & "; Delete From InventarioBodega Where IDBodega = " & n & "; Delete From SecuenciaMovimientoInterno Where IDBodega = " & n & ";" &
            " Delete From DocumentoMovimientoInterno Where IDBodega = " & n & "; Delete From MovimientoInternoExportacion Where IDBodega = " & n & ";" &
            " Delete From DoctoMovtoInternoExportacion Where IDBodega = " & n & "; Delete From TransConjunto Where IDBodega = " & n & ";" &
            " Delete From HistTransConjunto Where IDBodega = " & n & ";" & BorraBodega(n, Tag, Usuario)
    End Function
End Module
