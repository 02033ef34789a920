Imports System.Configuration
Imports System.IO

' A reception the receiving tests share: a receipt document (receipt type <Serie>00, product
' <Tag>P1, supplier <Tag>PROV) with its pallet <Tag>CJ1 at dock <Serie>00, its receipt settings and label
' template (ConfiguracionIngreso, Etiqueta <Serie>00), printer <Tag>ZEBRA and user <Tag>ADMIN.
Friend Module RecepcionPrueba

    ' The receiving settings a receipt type and a product share (ConfiguracionIngreso, ConfiguracionProductoIngreso).
    Public Const Configuracion As String = "IDEstadoCalidad, IDTipoContenedor, IDNivelImpresion, " &
        "IDCondicionIngreso, IDEtiqueta, AplicaModuloCitas, AplicaModuloPatios, CapturaDoctoEnLinea, " &
        "TomarIDDoctoOriginal, PorcentajeReciboAdicional, GeneraConjuntoEnAduana, SolicitaEstadoCalidad, " &
        "SolicitaTipoContenedor, SolicitaArmado, SolicitaLoteFabricante, SolicitaLoteProveedor, " &
        "SolicitaFacturaOriginal, SolicitaFechaFactura, SolicitaFechaCaducidad, SolicitaObservacion, " &
        "MostrarDatosVerificacion, VerificacionAutomatica, VerificaEstadoCalidad, VerificaLoteFabricante, " &
        "VerificaLoteProveedor, VerificaLoteInterno, VerificaArmado, VerificaProducto, " &
        "VerificaFechaCaducidad, UbicacionAutomatica, ConfirmacionAutomatica, PesarProducto, " &
        "DistribucionIngreso, NuevoLoteArmadoCompleto, NuevoLoteArmadoIncompleto, AplicaPreVerificacion, " &
        "DiasCaducidad, IngresoConPesos, VerificacionConCajas"
    Public Const ConfiguracionTipo As String = "LoteDeterminaConjunto, " &
        "TipoLoteDeterminaConjunto, VerificaFechaFabricacion, AplicaMotivoAjuste, VerificaCantidad, " &
        "AplicaControlCalidad, ControlCalidadPorcentaje, ControlCalidadIDEstadoCalidad, EnviarAlerta, " &
        "FactorCaducidad, AplicaFactorCaducidad, PreIngreso, DesgloseFactura, SolicitaLoteProveedorDetalle, " &
        "SolicitaLoteFabricanteDetalle, SolicitaFechaCaducidadDetalle, SolicitaEstadoCalidadDetalle, " &
        "SolicitaCantidadDetalle, CantidadMaximaRecepcion, SolicitaPeso, VerificaPeso, ValidaFacturaHist, " &
        "SolicitaPedimento, SolicitaFechaPedimento, ValidaMes, SolicitaManiobra, RecepcionUnitaria, " &
        "VerificaCantidadAux, SolicitaCantidadAux, IDTipoIngresoImportacion, IDTipoIngresoExportacion, " &
        "ReciboCompleto, MuestraProductoRecepcionXPallet, ValidaLoteRecepcion, IDUbicacionDefault, " &
        "VerificaReciboPC, FactorIngreso, AplicaFactorIngreso"

    Private Const RecepcionC7 As String = "Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
        " Values ('C7ADMIN', 1, 1, '20991231', '0B1E70FD850E54B20F79877B2361F7BF', 'Recibo', 'C7');" &
        " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('C7ADMIN', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('C7ADMIN', 1);" &
        " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('C7ADMIN', 1, 1, 'SI');" &
        " Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (9300, 'Ingreso C7');" &
        " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9300, 'Pallet C7', 8, '.txt');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9300, 1, NULL, 'SI', '^XA');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9300, 2, 'IDConjunto', 'SI', '^FD');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9300, 3, 'IDProducto', 'SI', '^FD');" &
        " Insert Into Impresora (IDBodega, IDImpresora, Nombre) Values (1, 9300, 'C7ZEBRA');" &
        " Insert Into TipoProducto (IDTipoProducto, Nombre) Values (9300, 'Terminado C7'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (9300, 'Linea C7');" &
        " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('9300', 'PZA', 'PZA', 1, 1);" &
        " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, Nombre) Values (9300, 'Rack C7'); Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (9300, 0, 0);" &
        " Insert Into Producto (IDCompania, IDProducto, Nombre, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, SeEmpaca, Etiqueta)" &
        " Values (1, 'C7P1', 'Caja C7', 9300, 9300, '9300', 9300, 9300, 1, 'NO', 'NO');" &
        " Insert Into Zona (IDZona, Nombre) Values (9300, 'Zona C7');" &
        " Insert Into Origen (IDOrigen, IDCompania, IDTipoOrigen, IDPrioridad, IDZona, Nombre, RazonSocial, CorreoElectronico) Values ('C7PROV', 1, 1, 1, 9300, 'Proveedor C7', 'Proveedor C7 SA', 'proveedor.c7@prueba.local');" &
        " Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 9300, 'Nave C7'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 9300, 1, 'Area C7');" &
        " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 9300, 1, 1, 'Sector C7');" &
        " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 9300, 1, 1, 'P1', 'Pasillo C7');" &
        " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 9300, 1, 1, 'P1', 1);" &
        " Insert Into Volumen (IDVolumen, Volumen) Values (9300, 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (9300, 'Grupo C7');" &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (1, 9300, 9300, 1, 1, 'P1', 1, 1, 9300, 9300, 3, 2, 1, 1, 1, 100, 'ANDEN-C7');" &
        " Insert Into UbicacionAnden (IDBodega, IDUbicacion, IDAnden) Values (1, 9300, 9300);" &
        " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, CargaPiso) Values (1, 9300, 4, 2, 1, 1, 'Anden C7', 'NO');" &
        " Insert Into RecepcionTransporte (IDRecepcionTransporte, IDBodega, IDCompania, IDAnden, IDTipoRecepcion, IDSubtipoRecepcion, IDEstadoRecepcion, IDEstadoOperacion) Values ('C7RT1', 1, 1, 9300, 1, -1, 1, 1);" &
        " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
        " Values ('C7DI1', 1, 1, 9300, 1, 2, 'C7PROV', 3, 'FAC-C7', '2024-03-05', '2024-03-05', '2099-12-31');" &
        " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, CantidadRecibida, IDEstadoIngreso, IDEstadoCalidad, CajaXConjunto, UnidadXCaja)" &
        " Values ('C7DI1', 1, 1, 'C7P1', 10, 10, 1, 'A', 1, 10);" &
        " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDDocumentoIngreso, IDDetalleIngreso, CajaXConjunto, UnidadXCaja, IDUnidadMedida, LoteInterno)" &
        " Values ('C7CJ1', 1, 'C7P1', 1, 'A', 10, 1, 'C7DI1', 1, 1, 10, 'PZA', 'C7L1');" &
        " Insert Into ConfiguracionIngreso (IDBodega, IDCompania, IDTipoIngreso, " & Configuracion & ", " & ConfiguracionTipo & ")" &
        " Values (1, 1, 9300, 'A', 1, 2, 3, 9300, 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', " &
        "'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', " &
        "'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 'A', 'NO', 0, 'NO', " &
        "'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', " &
        "'NO', 0, 0, 'NO', 'NO', 'NO', 0, 'NO', 0, 'NO')"

    Private Const LimpiaRecepcionC7 As String = "Delete From Usuario Where IDUsuario = 'C7ADMIN'; Delete From UsuarioRol Where IDUsuario = 'C7ADMIN';" &
        " Delete From PermisoBodega Where IDUsuario = 'C7ADMIN'; Delete From UsuarioBodegaCompania Where IDUsuario = 'C7ADMIN'; Delete From Sesion Where IDUsuario = 'C7ADMIN';" &
        " Delete From TipoIngreso Where IDTipoIngreso = 9300;" &
        " Delete From Impresora Where IDBodega = 1 And IDImpresora = 9300;" &
        " Delete From TipoProducto Where IDTipoProducto = 9300; Delete From LineaVenta Where IDLineaVenta = 9300; Delete From UnidadProducto Where IDUnidadProducto = '9300';" &
        " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 9300; Delete From Caducidad Where IDCaducidad = 9300;" &
        " Delete From Producto Where IDCompania = 1 And IDProducto Like 'C7%'; Delete From Origen Where IDOrigen = 'C7PROV';" &
        " Delete From Zona Where IDZona = 9300; Delete From Anden Where IDBodega = 1 And IDAnden = 9300; Delete From UbicacionAnden Where IDBodega = 1 And IDAnden = 9300;" &
        " Delete From Nave Where IDBodega = 1 And IDNave = 9300; Delete From Area Where IDBodega = 1 And IDNave = 9300; Delete From Sector Where IDBodega = 1 And IDNave = 9300;" &
        " Delete From Pasillo Where IDBodega = 1 And IDNave = 9300; Delete From Lado Where IDBodega = 1 And IDNave = 9300; Delete From Ubicacion Where IDBodega = 1 And IDNave = 9300;" &
        " Delete From Volumen Where IDVolumen = 9300; Delete From GrupoUbicacion Where IDGrupoUbicacion = 9300;" &
        " Delete From RecepcionTransporte Where IDRecepcionTransporte Like 'C7%' Or (IDBodega = 1 And IDAnden = 9300);" &
        " Delete From RecepcionDoctoIngreso Where IDDocumentoIngreso Like 'C7%'; Delete From RecepcionDetIngreso Where IDDocumentoIngreso Like 'C7%';" &
        " Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso Like 'C7%'; Delete From DetalleIngresoExportacion Where IDDocumentoIngreso Like 'C7%';" &
        " Delete From VariablesPC Where IDUsuario = 'C7ADMIN'; Delete From Preingreso Where IDDocumentoIngreso Like 'C7%'; Delete From HistRecepcionDetIngreso Where IDDocumentoIngreso Like 'C7%'; Delete From HistTransRecepcionTransporte Where IDRecepcionTransporte Like 'C7%';" &
        " Delete From DocumentoIngreso Where IDDocumentoIngreso Like 'C7%'; Delete From DetalleIngreso Where IDDocumentoIngreso Like 'C7%';" &
        " Delete From ConjuntoTarea Where IDConjunto Like 'C7%' Or (IDBodega = 1 And IDUbicacionActual = 9300);" &
        " Delete From Conjunto Where IDConjunto Like 'C7%' Or IDDocumentoIngreso Like 'C7%' Or (IDCompania = 1 And IDProducto = 'C7P1');" &
        " Delete From DetalleIngresoRecibido Where IDDocumentoIngreso Like 'C7%' Or IDDocumentoIngreso In (Select IDDocumentoIngreso From DocumentoIngreso Where IDOrigen = 'C7PROV');" &
        " Delete From DocumentoIngreso Where IDOrigen = 'C7PROV'; Delete From DetalleIngreso Where IDCompania = 1 And IDProducto = 'C7P1';" &
        " Delete From DocumentoIngresoExportacion Where IDOrigen = 'C7PROV'; Delete From DetalleIngresoExportacion Where IDCompania = 1 And IDProducto = 'C7P1';" &
        " Delete From TransConjunto Where IDCompania = 1 And IDProducto = 'C7P1'; Delete From HistTransConjunto Where IDCompania = 1 And IDProducto = 'C7P1'; Delete From TransDetalleIngreso Where IDCompania = 1 And IDProducto = 'C7P1';" &
        " Delete From Lote Where IDCompania = 1 And IDProducto = 'C7P1'; Delete From InventarioBodega Where IDCompania = 1 And IDProducto = 'C7P1';" &
        " Delete From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 9300;" &
        " Delete From ConfiguracionProductoIngreso Where IDCompania = 1 And IDProducto Like 'C7%'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto Like 'C7%';" &
        " Delete From ImpresionEtiquetas Where Referencia Like 'C7%'; Delete From Etiqueta Where IDEtiqueta Between 9300 And 9399; Delete From DetalleEtiqueta Where IDEtiqueta Between 9300 And 9399"

    ' The product's picking criteria (a weighed product).
    Private Const CriterioC7 As String = "Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio," &
        " AplicaLote, LoteObligatorio, AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, GeneraMovPiezas, VerificaProductoSurtido," &
        " VerificaProductoCarga, Pesar, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido)" &
        " Values (1, 'C7P1', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'SI', 'NO', 'NO', 'NO', 'NO');"

    ' A test class's own copy of these rows: its tag (Tag, "C7" as written above) in every string id and
    ' the first two digits of its numbers (Serie, "93" above).
    Private Function Propia(ByVal Sql As String, ByVal Tag As String, ByVal Serie As String) As String
        Return Sql.Replace("C7", Tag).Replace("93", Serie)
    End Function

    ' The reception's rows.
    Public Function Recepcion(Optional ByVal Tag As String = "C7", Optional ByVal Serie As String = "93") As String
        Return Propia(RecepcionC7, Tag, Serie)
    End Function

    ' Removes the reception's rows and what the receiving left of them.
    Public Function LimpiaRecepcion(Optional ByVal Tag As String = "C7", Optional ByVal Serie As String = "93") As String
        Return Propia(LimpiaRecepcionC7, Tag, Serie)
    End Function

    ' The product's picking criteria (a weighed product).
    Public Function Criterio(Optional ByVal Tag As String = "C7") As String
        Return Propia(CriterioC7, Tag, "93")
    End Function

    ' The shared reception's rows (after removing what an earlier broken run left).
    Public Function CreaRecepcion(Optional ByVal Tag As String = "C7", Optional ByVal Serie As String = "93") As LORSANIX.DBNew_Class
        Dim DB As New LORSANIX.DBNew_Class
        DB.EjecutaQuery(LimpiaRecepcion(Tag, Serie))
        DB.EjecutaQuery(Recepcion(Tag, Serie))
        Return DB
    End Function

    ' The text of the label file Nombre in the spool folder (removed after reading), "" when none.
    Public Function EtiquetaEnCola(ByVal Nombre As String) As String
        Dim Archivo As String = ConfigurationSettings.AppSettings("strRutaEtiqueta") & Nombre
        If Not File.Exists(Archivo) Then Return ""
        Dim Texto As String = File.ReadAllText(Archivo)
        File.Delete(Archivo)
        Return Texto
    End Function
End Module
