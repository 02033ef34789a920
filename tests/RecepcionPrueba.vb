Imports System.Configuration
Imports System.IO

' A reception the receiving tests share (DatosPrueba.RecepcionEnAnden: receipt type <Serie>00, product
' <Tag>P1, supplier <Tag>PROV, pallet <Tag>CJ1 at dock <Serie>00, receipt settings, label template
' <Serie>00, printer <Tag>ZEBRA) with its user <Tag>ADMIN, and the settings columns the tests copy.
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

    ' The reception's rows (DatosPrueba.RecepcionEnAnden, numbers from Serie & "00") and its user <Tag>ADMIN.
    Public Function Recepcion(Optional ByVal Tag As String = "C7", Optional ByVal Serie As String = "93") As String
        Return "Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Values ('" & Tag & "ADMIN', 1, 1, '20991231', '0B1E70FD850E54B20F79877B2361F7BF', 'Recibo', '" & Tag & "');" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('" & Tag & "ADMIN', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('" & Tag & "ADMIN', 1);" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & Tag & "ADMIN', 1, 1, 'SI');" & DatosPrueba.RecepcionEnAnden(Tag, CInt(Serie & "00"))
    End Function

    ' Removes the reception's rows, its user and what the receiving left of them.
    Public Function LimpiaRecepcion(Optional ByVal Tag As String = "C7", Optional ByVal Serie As String = "93") As String
        Return "Delete From Usuario Where IDUsuario = '" & Tag & "ADMIN'; Delete From UsuarioRol Where IDUsuario = '" & Tag & "ADMIN';" &
            " Delete From PermisoBodega Where IDUsuario = '" & Tag & "ADMIN'; Delete From UsuarioBodegaCompania Where IDUsuario = '" & Tag & "ADMIN'; Delete From Sesion Where IDUsuario = '" & Tag & "ADMIN';" &
            DatosPrueba.LimpiaRecepcionEnAnden(Tag, CInt(Serie & "00"))
    End Function

    ' The product's picking criteria (a weighed product).
    Public Function Criterio(Optional ByVal Tag As String = "C7") As String
        Return "Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio," &
            " AplicaLote, LoteObligatorio, AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, GeneraMovPiezas, VerificaProductoSurtido," &
            " VerificaProductoCarga, Pesar, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido)" &
            " Values (1, '" & Tag & "P1', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'SI', 'NO', 'NO', 'NO', 'NO');"
    End Function

    ' The shared reception's rows (after removing what an earlier broken run left).
    Public Function CreaRecepcion(Optional ByVal Tag As String = "C7", Optional ByVal Serie As String = "93") As LORSANIX.DBNew_Class
        Dim DB As New LORSANIX.DBNew_Class
        DB.EjecutaQuery(LimpiaRecepcion(Tag, Serie))
        DB.EjecutaQuery(Recepcion(Tag, Serie))
        Return DB
    End Function

    ' The dock-receiving page of line 1 of <Tag>DI1 (DatosPrueba.RecepcionEnAnden(Tag, Anden)) as Usuario
    ' reaches it: the document associated with the dock, the physical-handling menu, the dock's documents,
    ' the document's lines and the line's link (with Pesar where the product is weighed).
    Public Function PartidaDesdeElAnden(ByVal Usuario As String, ByVal Tag As String, ByVal Anden As Integer, Optional ByVal Pesar As String = "") As Navegador
        Dim AndenPatio As New LORSANIX.AndenPatio_Class(LORSANIX.AndenPatioComun_Class.TipoConstructor.DocumentoIngreso)
        AndenPatio.AsociaDoctoAAnden(Tag & "DI1", 1, Usuario, Anden, Tag & "RT1")
        Xunit.Assert.False(AndenPatio.Err, AndenPatio.ErrorStr)
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.DesdeMenu("men_IndexManejoFisico", "Recepción de documentos en andén")
        N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAnden"), CStr(Anden)).Clic(N.Nombre("cmdAplicaFiltro"))
        N.Sigue("ent_RecepcionDocto.aspx?IDDocumentoIngreso=" & Tag & "DI1")
        N.Sigue("ent_RecepcionPartida.aspx?IDDocto=" & Tag & "DI1&amp;IDDetalleIngreso=1" & If(Pesar = "", "", "&amp;Pesar=" & Pesar))
        Xunit.Assert.True(N.ErrorServidor = "", N.Pagina & ": " & N.ErrorServidor)
        Return N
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
