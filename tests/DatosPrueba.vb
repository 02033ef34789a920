Imports System.Collections.Generic
Imports System.Configuration
Imports System.Data
Imports System.IO

' Rows the tests share (their own ids), in the form the program reads them, and the setting switch.
Friend Module DatosPrueba

    ' The receipt configuration of warehouse 1 and company 1 for a receipt type: every option off but
    ' asking the supplier's lot (unless told), approved quality, the given container type, print level and label
    ' (another warehouse, or the appointment module on, when told).
    Public Function ConfiguracionIngreso(ByVal IDTipoIngreso As Integer, ByVal IDTipoContenedor As Integer, ByVal IDNivelImpresion As Integer,
                                         ByVal IDEtiqueta As Integer, Optional ByVal SolicitaLoteProveedor As String = "SI",
                                         Optional ByVal IDBodega As Long = 1, Optional ByVal AplicaModuloCitas As String = "NO") As String
        Return "Insert Into ConfiguracionIngreso (IDBodega, IDCompania, IDTipoIngreso, IDEstadoCalidad, IDTipoContenedor, IDNivelImpresion, " &
            "IDCondicionIngreso, IDEtiqueta, AplicaModuloCitas, AplicaModuloPatios, CapturaDoctoEnLinea, " &
            "TomarIDDoctoOriginal, PorcentajeReciboAdicional, GeneraConjuntoEnAduana, SolicitaEstadoCalidad, " &
            "SolicitaTipoContenedor, SolicitaArmado, SolicitaLoteFabricante, SolicitaLoteProveedor, " &
            "SolicitaFacturaOriginal, SolicitaFechaFactura, SolicitaFechaCaducidad, SolicitaObservacion, " &
            "MostrarDatosVerificacion, VerificacionAutomatica, VerificaEstadoCalidad, VerificaLoteFabricante, " &
            "VerificaLoteProveedor, VerificaLoteInterno, VerificaArmado, VerificaProducto, VerificaFechaCaducidad, " &
            "UbicacionAutomatica, ConfirmacionAutomatica, PesarProducto, DistribucionIngreso, " &
            "NuevoLoteArmadoCompleto, NuevoLoteArmadoIncompleto, AplicaPreVerificacion, DiasCaducidad, " &
            "IngresoConPesos, VerificacionConCajas, LoteDeterminaConjunto, TipoLoteDeterminaConjunto, " &
            "VerificaFechaFabricacion, AplicaMotivoAjuste, VerificaCantidad, AplicaControlCalidad, " &
            "ControlCalidadPorcentaje, ControlCalidadIDEstadoCalidad, EnviarAlerta, FactorCaducidad, " &
            "AplicaFactorCaducidad, PreIngreso, DesgloseFactura, SolicitaLoteProveedorDetalle, " &
            "SolicitaLoteFabricanteDetalle, SolicitaFechaCaducidadDetalle, SolicitaEstadoCalidadDetalle, " &
            "SolicitaCantidadDetalle, CantidadMaximaRecepcion, SolicitaPeso, VerificaPeso, ValidaFacturaHist, " &
            "SolicitaPedimento, SolicitaFechaPedimento, ValidaMes, SolicitaManiobra, RecepcionUnitaria, " &
            "VerificaCantidadAux, SolicitaCantidadAux, IDTipoIngresoImportacion, IDTipoIngresoExportacion, " &
            "ReciboCompleto, MuestraProductoRecepcionXPallet, ValidaLoteRecepcion, IDUbicacionDefault, " &
            "VerificaReciboPC, FactorIngreso, AplicaFactorIngreso)" &
            " Values (" & IDBodega & ", 1, " & IDTipoIngreso & ", 'A', " & IDTipoContenedor & ", " & IDNivelImpresion & ", 3, " & IDEtiqueta & ", " &
            "'" & AplicaModuloCitas & "', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', '" & SolicitaLoteProveedor & "', 'NO', " &
            "'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', " &
            "'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 'A', 'NO', 0, 'NO', 'NO', 'NO', " &
            "'NO', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 0, " &
            "'NO', 'NO', 'NO', 0, 'NO', 0, 'NO')"
    End Function

    ' The picking configuration of warehouse 1 and company 1 for an output type: approved quality,
    ' picking type 2, shipment type 1, the given label, every option off but those told.
    Public Function ConfiguracionSurtido(ByVal IDTipoSalida As Integer, ByVal IDEtiqueta As Integer, Optional ByVal CreaDocumentoAutomatico As String = "NO",
                                         Optional ByVal ArmadoEmbarque As String = "NO", Optional ByVal DistribucionSalida As String = "NO") As String
        Return " Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, IDEstadoCalidad, IDTipoSurtido, IDEtiqueta, IDTipoEmbarque, EnviarAlerta, AplicaModuloCitas, AplicaModuloPatios," &
            " CreaDocumentoAutomatico, AsignaExistencias, ArmadoEmbarque, LiberacionEmbarque, SurtidoInterno, SurtidoEmbarque, VerificacionUbicacion, VerificacionSurtido, SeleccionaPrioridad," &
            " CancelaSurtido, CierreEmbarque, AsignaExistenciaAutomatico, ArmaEmbarqueAutomatico, LiberaEmbarqueAutomatico, SurteEmbarqueAutomatico, CierraEmbarqueAutomatico, DistribucionSalida," &
            " ForzarReabastoEnSurtido, Empaque, VerificaEquipo, EmpaqueMultipleEtiqueta, SolicitaDatosTransporteEmb)" &
            " Values (1, 1, " & IDTipoSalida & ", 'A', 2, " & IDEtiqueta & ", 1, 'NO', 'NO', 'NO', '" & CreaDocumentoAutomatico & "', 'NO', '" & ArmadoEmbarque & "', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO'," &
            " 'NO', 'NO', 'NO', 'NO', 'NO', '" & DistribucionSalida & "', 'NO', 'NO', 'NO', 'NO', 'NO')"
    End Function

    ' A user of the test's own, IDUsuario, with ADMIN's password, role 1 and warehouse 1/company 1:
    ' signing in as it leaves ADMIN's session (one open session a user) to the other tests.
    Public Sub CreaUsuario(ByVal IDUsuario As String)
        BorraUsuario(IDUsuario)
        Call New LORSANIX.DBNew_Class().EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno)" &
            " Select '" & IDUsuario & "', IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'ADMIN';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('" & IDUsuario & "', 1);" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & IDUsuario & "', 1, 1, 'SI')")
    End Sub

    ' Removes the user of CreaUsuario with its sessions and saved page choices.
    Public Sub BorraUsuario(ByVal IDUsuario As String)
        Dim DB As New LORSANIX.DBNew_Class
        For Each Tabla As String In New String() {"UsuarioBodegaCompania", "UsuarioRol", "Usuario", "Sesion", "VariablesPC"}
            DB.EjecutaQuery("Delete From " & Tabla & " Where IDUsuario = '" & IDUsuario & "'")
        Next
    End Sub

    ' Clears a test's rows (Limpia) and its user IDUsuario, then writes the user (CreaUsuario) and the
    ' rows (Datos).
    Public Sub Prepara(ByVal IDUsuario As String, ByVal Limpia As String, ByVal Datos As String)
        Quita(IDUsuario, Limpia)
        CreaUsuario(IDUsuario)
        If Datos <> "" Then Call New LORSANIX.DBNew_Class().EjecutaQuery(Datos)
    End Sub

    ' Removes a test's user IDUsuario (BorraUsuario) and its rows (Limpia).
    Public Sub Quita(ByVal IDUsuario As String, ByVal Limpia As String)
        BorraUsuario(IDUsuario)
        If Limpia <> "" Then Call New LORSANIX.DBNew_Class().EjecutaQuery(Limpia)
    End Sub

    ' Runs Prueba as a test of its own: its user IDUsuario and its rows (Datos) written after Limpia
    ' (Prepara), both removed again (Quita) however it ends.
    Public Sub Corre(ByVal IDUsuario As String, ByVal Limpia As String, ByVal Datos As String, ByVal Prueba As Action(Of LORSANIX.DBNew_Class))
        Try
            Prepara(IDUsuario, Limpia, Datos)
            Prueba(New LORSANIX.DBNew_Class)
        Finally
            Quita(IDUsuario, Limpia)
        End Try
    End Sub

    ' The inserts of rows Primero to Ultimo of Tabla (its columns Campos), each row's values written by
    ' Fila from its number.
    Public Function Filas(ByVal Tabla As String, ByVal Campos As String, ByVal Primero As Integer, ByVal Ultimo As Integer,
                          ByVal Fila As Func(Of Integer, String)) As String
        Dim Sql As String = ""
        For n As Integer = Primero To Ultimo
            Sql &= "Insert Into " & Tabla & " (" & Campos & ") Values (" & Fila(n) & ");"
        Next
        Return Sql
    End Function

    ' The TMS stand-in's store (Almacen; Antes, its text before the test, or Nothing) with company 1's
    ' billing scheme 3: 10 a unit.
    Public Sub EsquemaTms(ByVal Almacen As String, ByVal Antes As String)
        Dim Tms As New DataSet("TMS")
        If Antes IsNot Nothing Then Tms.ReadXml(Almacen)
        If Not Tms.Tables.Contains("Esquema") Then Tms.Tables.Add("Esquema")
        For Each Columna As String In New String() {"IDClienteRemitente", "IDEsquema", "IDUnidadVenta", "InOut", "Tarifa"}
            If Not Tms.Tables("Esquema").Columns.Contains(Columna) Then Tms.Tables("Esquema").Columns.Add(Columna)
        Next
        Tms.Tables("Esquema").Rows.Add("1", "3", "2", "0", "10")
        Directory.CreateDirectory(Path.GetDirectoryName(Almacen))
        Tms.WriteXml(Almacen)
    End Sub

    ' Puts Valor in the site's appSetting Clave for this run, in the application's collection and in
    ' the copies the web configuration keeps per page (each is read-only: its flag is cleared first);
    ' returns the value it had. Called once the site has opened a page (the copies exist from then on).
    Public Function Ajuste(ByVal Clave As String, ByVal Valor As String) As String
        Dim Antes As String = ConfigurationSettings.AppSettings(Clave)
        Dim Privado As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic
        Dim Cache As Object = GetType(Web.Configuration.WebConfigurationManager).GetField("sectionCache", Privado).GetValue(Nothing)
        Dim Copias As New List(Of Object)(CType(Cache.GetType().GetField("list", Privado).GetValue(Cache), IEnumerable).Cast(Of Object))
        Copias.Add(ConfigurationManager.AppSettings)
        For Each Ajustes As Specialized.NameValueCollection In Copias.OfType(Of Specialized.NameValueCollection)
            If Ajustes(Clave) Is Nothing Then Continue For
            For Each Campo As Reflection.FieldInfo In GetType(Specialized.NameObjectCollectionBase).GetFields(Privado)
                If Campo.FieldType Is GetType(Boolean) AndAlso Campo.Name.ToLower.Contains("readonly") Then Campo.SetValue(Ajustes, False)
            Next
            Ajustes(Clave) = Valor
        Next
        Return Antes
    End Function

    ' Warehouse Numero of company 1, with a sequence period that numbers Tag + n, and an office user
    ' Usuario in ADMIN's role (one open session per user: other runs signing in as ADMIN don't end it).
    Public Function BodegaDePrueba(ByVal Usuario As String, ByVal Tag As String, ByVal Numero As Integer) As String
        Return Llaves(" Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Select '{U}', IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'ADMIN';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('{U}', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('{U}', {N});" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('{U}', {N}, 1, 'SI');" &
            " Insert Into Bodega (IDBodega, NMonico, Nombre, RazonSocial) Values ({N}, 'B{T}', 'Bodega {T}', 'Bodega {T}'); Insert Into BodegaCompania (IDBodega, IDCompania) Values ({N}, 1);" &
            " Insert Into PeriodoSecuencia (IDPeriodoSecuencia, IDClasePeriodoSecuencia, Nombre, DiasPeriodo) Values ({N}, 8, 'Prefijo {T}', 0);", Usuario, Tag, Numero)
    End Function

    Public Function BorraBodegaDePrueba(ByVal Usuario As String, ByVal Tag As String, ByVal Numero As Integer) As String
        Return Llaves(" Delete From Usuario Where IDUsuario = '{U}'; Delete From UsuarioRol Where IDUsuario = '{U}'; Delete From PermisoBodega Where IDUsuario = '{U}';" &
            " Delete From UsuarioBodegaCompania Where IDUsuario = '{U}'; Delete From Sesion Where IDUsuario = '{U}';" &
            " Delete From VariablesPC Where IDUsuario = '{U}';" &
            " Delete From Bodega Where IDBodega = {N}; Delete From BodegaCompania Where IDBodega = {N}; Delete From PeriodoSecuencia Where IDPeriodoSecuencia = {N};" &
            " Delete From Etiqueta Where IDEtiqueta Between {N} And {M}; Delete From DetalleEtiqueta Where IDEtiqueta Between {N} And {M};", Usuario, Tag, Numero)
    End Function

    ' The pallet fixture: pallet Tag+T1 (6 pieces, build of 2 boxes of 5, lot Tag+L1, approved) of product Tag+P1,
    ' received with document Tag+DI1 (receipt type 1), at location Numero of warehouse Numero (with its
    ' stock row); internal movement documents numbered Tag+M + n.
    Public Function TarimaDePrueba(ByVal Usuario As String, ByVal Tag As String, ByVal Numero As Integer) As String
        Return Llaves(BodegaDePrueba(Usuario, Tag, Numero) &
            " Insert Into Nave (IDBodega, IDNave, Nombre) Values ({N}, {N}, 'Nave {T}'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values ({N}, {N}, 1, 'Area {T}');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values ({N}, {N}, 1, 1, 'Sector {T}');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values ({N}, {N}, 1, 1, 'P1', 'Pasillo {T}');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values ({N}, {N}, 1, 1, 'P1', 1);" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values ({N}, {N}, {N}, 1, 1, 'P1', 1, 1, {N}, {N}, 1, 1, 2, 1, 1, 10, '{T}-P1-01');" &
            " Insert Into Volumen (IDVolumen, Volumen) Values ({N}, 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values ({N}, 'Grupo {T}');" &
            " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values ({N}, 1, 'Tipo {T}'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values ({N}, 'Linea {T}');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('{T}U', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values ({N}, 1, 'Almacenaje {T}');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values ({N}, 30, 60);" &
            " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
            " Values (1, '{T}P1', {N}, {N}, '{T}U', {N}, {N}, 2, 'Producto {T}', 1, 1, 'NO', 'NO');" &
            " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, IDTipoLote," &
            " AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion," &
            " PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga)" &
            " Values (1, '{T}P1', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', '1', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into Origen (IDOrigen, IDCompania, Nombre, RazonSocial) Values ('{T}O', 1, 'Proveedor {T}', 'Proveedor {T}');" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento)" &
            " Values ('{T}DI1', {N}, 1, 1, 3, 2, '{T}O', 1, 'REF-{T}', '2024-01-01');" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja," &
            " IDDocumentoIngreso, IDDetalleIngreso, LoteInterno, LoteProveedor, LoteFabricante, FechaCaducidad, FechaReanalisis, FechaFabricacion, Posicion)" &
            " Values ('{T}T1', 1, '{T}P1', {N}, {N}, 'A', 1, 'PZA', 6, 2, 5, '{T}DI1', 1, '{T}L1', 'LP1', 'LF1', '2030-01-01', '2030-01-01', '2024-01-01', 1);" &
            " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)" &
            " Values ({N}, 1, '{T}P1', -1, 'A', 'GENERICO', -1, -1, 0, 6);" &
            " Insert Into SecuenciaMovimientoInterno (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values ({N}, 1, {N}, 0, '2024-01-01', '{T}M', 0);", Usuario, Tag, Numero)
    End Function

    Public Function BorraTarimaDePrueba(ByVal Usuario As String, ByVal Tag As String, ByVal Numero As Integer) As String
        Return Llaves(" Delete From Nave Where IDBodega = {N}; Delete From Area Where IDBodega = {N}; Delete From Sector Where IDBodega = {N};" &
            " Delete From Pasillo Where IDBodega = {N}; Delete From Lado Where IDBodega = {N}; Delete From Ubicacion Where IDBodega = {N};" &
            " Delete From Volumen Where IDVolumen = {N}; Delete From GrupoUbicacion Where IDGrupoUbicacion = {N};" &
            " Delete From TipoProducto Where IDTipoProducto = {N}; Delete From LineaVenta Where IDLineaVenta = {N}; Delete From UnidadProducto Where IDUnidadProducto = '{T}U';" &
            " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = {N}; Delete From Caducidad Where IDCaducidad = {N};" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = '{T}P1'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = '{T}P1'; Delete From DocumentoIngreso Where IDDocumentoIngreso = '{T}DI1';" &
            " Delete From Origen Where IDOrigen = '{T}O';" &
            " Delete From Conjunto Where IDBodega = {N}; Delete From InventarioBodega Where IDBodega = {N}; Delete From SecuenciaMovimientoInterno Where IDBodega = {N};" &
            " Delete From DocumentoMovimientoInterno Where IDBodega = {N}; Delete From MovimientoInternoExportacion Where IDBodega = {N};" &
            " Delete From DoctoMovtoInternoExportacion Where IDBodega = {N}; Delete From TransConjunto Where IDBodega = {N};" &
            " Delete From HistTransConjunto Where IDBodega = {N};" & BorraBodegaDePrueba(Usuario, Tag, Numero), Usuario, Tag, Numero)
    End Function

    ' The fixture's keys in Sql: {U}, {T}, {N}, {M} are Usuario, Tag, Numero and Numero + 99.
    Private Function Llaves(ByVal Sql As String, ByVal Usuario As String, ByVal Tag As String, ByVal Numero As Integer) As String
        Return Sql.Replace("{U}", Usuario).Replace("{T}", Tag).Replace("{N}", Numero.ToString).Replace("{M}", (Numero + 99).ToString)
    End Function
End Module
