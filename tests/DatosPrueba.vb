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

    ' A reception at a dock of its own, the rows the receiving tests share (ids starting Tag, numbers
    ' from Numero): receipt type, pallet label and printer Numero, product <Tag>P1 (unit Numero),
    ' supplier <Tag>PROV, dock Numero with its location Numero (nave Numero), the truck reception <Tag>RT1
    ' at that dock, document <Tag>DI1 (line 1: 10 units, all received into pallet <Tag>CJ1) and the
    ' receipt configuration of the type (ConfiguracionIngreso, lots not asked).
    Public Function RecepcionEnAnden(ByVal Tag As String, ByVal Numero As Integer) As String
        Return " Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (" & Numero & ", 'Ingreso " & Tag & "');" &
            " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (" & Numero & ", 'Pallet " & Tag & "', 8, '.txt');" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (" & Numero & ", 1, NULL, 'SI', '^XA');" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (" & Numero & ", 2, 'IDConjunto', 'SI', '^FD');" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (" & Numero & ", 3, 'IDProducto', 'SI', '^FD');" &
            " Insert Into Impresora (IDBodega, IDImpresora, Nombre) Values (1, " & Numero & ", '" & Tag & "ZEBRA');" &
            " Insert Into TipoProducto (IDTipoProducto, Nombre) Values (" & Numero & ", 'Terminado " & Tag & "'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (" & Numero & ", 'Linea " & Tag & "');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('" & Numero & "', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, Nombre) Values (" & Numero & ", 'Rack " & Tag & "'); Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (" & Numero & ", 0, 0);" &
            " Insert Into Producto (IDCompania, IDProducto, Nombre, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, SeEmpaca, Etiqueta)" &
            " Values (1, '" & Tag & "P1', 'Caja " & Tag & "', " & Numero & ", " & Numero & ", '" & Numero & "', " & Numero & ", " & Numero & ", 1, 'NO', 'NO');" &
            " Insert Into Zona (IDZona, Nombre) Values (" & Numero & ", 'Zona " & Tag & "');" &
            " Insert Into Origen (IDOrigen, IDCompania, IDTipoOrigen, IDPrioridad, IDZona, Nombre, RazonSocial, CorreoElectronico) Values ('" & Tag & "PROV', 1, 1, 1, " & Numero & ", 'Proveedor " & Tag & "', 'Proveedor " & Tag & " SA', 'proveedor." & Tag.ToLower() & "@prueba.local');" &
            " Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, " & Numero & ", 'Nave " & Tag & "'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, " & Numero & ", 1, 'Area " & Tag & "');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, " & Numero & ", 1, 1, 'Sector " & Tag & "');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, " & Numero & ", 1, 1, 'P1', 'Pasillo " & Tag & "');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, " & Numero & ", 1, 1, 'P1', 1);" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (" & Numero & ", 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (" & Numero & ", 'Grupo " & Tag & "');" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, " & Numero & ", " & Numero & ", 1, 1, 'P1', 1, 1, " & Numero & ", " & Numero & ", 3, 2, 1, 1, 1, 100, 'ANDEN-" & Tag & "');" &
            " Insert Into UbicacionAnden (IDBodega, IDUbicacion, IDAnden) Values (1, " & Numero & ", " & Numero & ");" &
            " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, CargaPiso) Values (1, " & Numero & ", 4, 2, 1, 1, 'Anden " & Tag & "', 'NO');" &
            " Insert Into RecepcionTransporte (IDRecepcionTransporte, IDBodega, IDCompania, IDAnden, IDTipoRecepcion, IDSubtipoRecepcion, IDEstadoRecepcion, IDEstadoOperacion) Values ('" & Tag & "RT1', 1, 1, " & Numero & ", 1, -1, 1, 1);" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
            " Values ('" & Tag & "DI1', 1, 1, " & Numero & ", 1, 2, '" & Tag & "PROV', 3, 'FAC-" & Tag & "', '2024-03-05', '2024-03-05', '2099-12-31');" &
            " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, CantidadRecibida, IDEstadoIngreso, IDEstadoCalidad, CajaXConjunto, UnidadXCaja)" &
            " Values ('" & Tag & "DI1', 1, 1, '" & Tag & "P1', 10, 10, 1, 'A', 1, 10);" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDDocumentoIngreso, IDDetalleIngreso, CajaXConjunto, UnidadXCaja, IDUnidadMedida, LoteInterno)" &
            " Values ('" & Tag & "CJ1', 1, '" & Tag & "P1', 1, 'A', 10, 1, '" & Tag & "DI1', 1, 1, 10, 'PZA', '" & Tag & "L1');" &
            ConfiguracionIngreso(Numero, 1, 2, Numero, "NO")
    End Function

    ' Removes the rows of RecepcionEnAnden and what receiving them made (documents of the supplier,
    ' pallets, labels, lots, interface rows, labels Numero to Numero + 99).
    Public Function LimpiaRecepcionEnAnden(ByVal Tag As String, ByVal Numero As Integer) As String
        Return " Delete From TipoIngreso Where IDTipoIngreso = " & Numero & ";" &
            " Delete From Impresora Where IDBodega = 1 And IDImpresora = " & Numero & ";" &
            " Delete From TipoProducto Where IDTipoProducto = " & Numero & "; Delete From LineaVenta Where IDLineaVenta = " & Numero & "; Delete From UnidadProducto Where IDUnidadProducto = '" & Numero & "';" &
            " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = " & Numero & "; Delete From Caducidad Where IDCaducidad = " & Numero & ";" &
            " Delete From Producto Where IDCompania = 1 And IDProducto Like '" & Tag & "%'; Delete From Origen Where IDOrigen = '" & Tag & "PROV';" &
            " Delete From Zona Where IDZona = " & Numero & "; Delete From Anden Where IDBodega = 1 And IDAnden = " & Numero & "; Delete From UbicacionAnden Where IDBodega = 1 And IDAnden = " & Numero & ";" &
            " Delete From Nave Where IDBodega = 1 And IDNave = " & Numero & "; Delete From Area Where IDBodega = 1 And IDNave = " & Numero & "; Delete From Sector Where IDBodega = 1 And IDNave = " & Numero & ";" &
            " Delete From Pasillo Where IDBodega = 1 And IDNave = " & Numero & "; Delete From Lado Where IDBodega = 1 And IDNave = " & Numero & "; Delete From Ubicacion Where IDBodega = 1 And IDNave = " & Numero & ";" &
            " Delete From Volumen Where IDVolumen = " & Numero & "; Delete From GrupoUbicacion Where IDGrupoUbicacion = " & Numero & ";" &
            " Delete From RecepcionTransporte Where IDRecepcionTransporte Like '" & Tag & "%' Or (IDBodega = 1 And IDAnden = " & Numero & ");" &
            " Delete From RecepcionDoctoIngreso Where IDDocumentoIngreso Like '" & Tag & "%'; Delete From RecepcionDetIngreso Where IDDocumentoIngreso Like '" & Tag & "%';" &
            " Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso Like '" & Tag & "%'; Delete From DetalleIngresoExportacion Where IDDocumentoIngreso Like '" & Tag & "%';" &
            " Delete From VariablesPC Where IDUsuario = '" & Tag & "ADMIN'; Delete From Preingreso Where IDDocumentoIngreso Like '" & Tag & "%'; Delete From HistRecepcionDetIngreso Where IDDocumentoIngreso Like '" & Tag & "%'; Delete From HistTransRecepcionTransporte Where IDRecepcionTransporte Like '" & Tag & "%';" &
            " Delete From DocumentoIngreso Where IDDocumentoIngreso Like '" & Tag & "%'; Delete From DetalleIngreso Where IDDocumentoIngreso Like '" & Tag & "%';" &
            " Delete From ConjuntoTarea Where IDConjunto Like '" & Tag & "%' Or (IDBodega = 1 And IDUbicacionActual = " & Numero & ");" &
            " Delete From Conjunto Where IDConjunto Like '" & Tag & "%' Or IDDocumentoIngreso Like '" & Tag & "%' Or (IDCompania = 1 And IDProducto = '" & Tag & "P1');" &
            " Delete From DetalleIngresoRecibido Where IDDocumentoIngreso Like '" & Tag & "%' Or IDDocumentoIngreso In (Select IDDocumentoIngreso From DocumentoIngreso Where IDOrigen = '" & Tag & "PROV');" &
            " Delete From DocumentoIngreso Where IDOrigen = '" & Tag & "PROV'; Delete From DetalleIngreso Where IDCompania = 1 And IDProducto = '" & Tag & "P1';" &
            " Delete From DocumentoIngresoExportacion Where IDOrigen = '" & Tag & "PROV'; Delete From DetalleIngresoExportacion Where IDCompania = 1 And IDProducto = '" & Tag & "P1';" &
            " Delete From TransConjunto Where IDCompania = 1 And IDProducto = '" & Tag & "P1'; Delete From HistTransConjunto Where IDCompania = 1 And IDProducto = '" & Tag & "P1'; Delete From TransDetalleIngreso Where IDCompania = 1 And IDProducto = '" & Tag & "P1';" &
            " Delete From Lote Where IDCompania = 1 And IDProducto = '" & Tag & "P1'; Delete From InventarioBodega Where IDCompania = 1 And IDProducto = '" & Tag & "P1';" &
            " Delete From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = " & Numero & ";" &
            " Delete From ConfiguracionProductoIngreso Where IDCompania = 1 And IDProducto Like '" & Tag & "%'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto Like '" & Tag & "%';" &
            " Delete From ImpresionEtiquetas Where Referencia Like '" & Tag & "%'; Delete From Etiqueta Where IDEtiqueta Between " & Numero & " And " & (Numero + 99) & "; Delete From DetalleEtiqueta Where IDEtiqueta Between " & Numero & " And " & (Numero + 99) & ""
    End Function

    ' The document of RecepcionEnAnden received and its pallet <Tag>CJ1 at the dock (location Numero)
    ' waiting for verification (task 1, state 4), the document in the truck reception <Tag>RT1.
    Public Function PalletPorVerificar(ByVal Tag As String, ByVal Numero As Integer) As String
        Return "Update DocumentoIngreso Set IDEstadoIngreso = 3 Where IDDocumentoIngreso = '" & Tag & "DI1';" &
            " Update DetalleIngreso Set CantidadAduana = 10, IDEstadoIngreso = 3 Where IDDocumentoIngreso = '" & Tag & "DI1';" &
            " Update Conjunto Set IDUbicacion = " & Numero & ", IDRecepcionTransporte = '" & Tag & "RT1', FechaCaducidad = '2099-12-31' Where IDConjunto = '" & Tag & "CJ1';" &
            " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, CantidadTransito) Values ('" & Tag & "CJ1', 1, 1, " & Numero & ", 4, 0);" &
            " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('" & Tag & "RT1', '" & Tag & "DI1')"
    End Function

    ' A user of the test's own, IDUsuario, a copy of Modelo (ADMIN, or OPERADOR for the hand-held) with its
    ' password, role, warehouse/company and warehouse permissions, not signed in (whatever Modelo's state):
    ' signing in as it leaves Modelo's session (one open session a user) to the other tests.
    Public Sub CreaUsuario(ByVal IDUsuario As String, Optional ByVal Modelo As String = "ADMIN")
        BorraUsuario(IDUsuario)
        Call New LORSANIX.DBNew_Class().EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno)" &
            " Select '" & IDUsuario & "', 1, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno From Usuario Where IDUsuario = '" & Modelo & "';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Select '" & IDUsuario & "', IDRol From UsuarioRol Where IDUsuario = '" & Modelo & "';" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Select '" & IDUsuario & "', IDBodega, IDCompania, EsSupervisor From UsuarioBodegaCompania Where IDUsuario = '" & Modelo & "';" &
            " Insert Into PermisoBodega (IDUsuario, IDBodega) Select '" & IDUsuario & "', IDBodega From PermisoBodega Where IDUsuario = '" & Modelo & "'")
    End Sub

    ' Removes the user of CreaUsuario with its sessions and saved page choices.
    Public Sub BorraUsuario(ByVal IDUsuario As String)
        Dim DB As New LORSANIX.DBNew_Class
        For Each Tabla As String In New String() {"UsuarioBodegaCompania", "UsuarioRol", "PermisoBodega", "Usuario", "Sesion", "VariablesPC", "VariablesRF"}
            DB.EjecutaQuery("Delete From " & Tabla & " Where IDUsuario = '" & IDUsuario & "'")
        Next
    End Sub

    ' Clears a test's rows (Limpia) and its user IDUsuario, then writes the user (CreaUsuario, a copy of
    ' Modelo) and the rows (Datos).
    Public Sub Prepara(ByVal IDUsuario As String, ByVal Limpia As String, ByVal Datos As String, Optional ByVal Modelo As String = "ADMIN")
        Quita(IDUsuario, Limpia)
        CreaUsuario(IDUsuario, Modelo)
        If Datos <> "" Then Call New LORSANIX.DBNew_Class().EjecutaQuery(Datos)
    End Sub

    ' Removes a test's user IDUsuario (BorraUsuario) and its rows (Limpia).
    Public Sub Quita(ByVal IDUsuario As String, ByVal Limpia As String)
        BorraUsuario(IDUsuario)
        If Limpia <> "" Then Call New LORSANIX.DBNew_Class().EjecutaQuery(Limpia)
    End Sub

    ' Runs Prueba as a test of its own: its user IDUsuario (a copy of Modelo) and its rows (Datos)
    ' written after Limpia (Prepara), both removed again (Quita) however it ends.
    Public Sub Corre(ByVal IDUsuario As String, ByVal Limpia As String, ByVal Datos As String, ByVal Prueba As Action(Of LORSANIX.DBNew_Class),
                     Optional ByVal Modelo As String = "ADMIN")
        Try
            Prepara(IDUsuario, Limpia, Datos, Modelo)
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

    ' The page ran without a server error (the error's whole text in the failure).
    Public Sub SinError(ByVal N As Navegador)
        Xunit.Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' The page shows Texto (the whole page text in the failure).
    Public Sub Muestra(ByVal N As Navegador, ByVal Texto As String)
        Xunit.Assert.True(N.Texto.Contains(Texto), N.Pagina & ": " & N.Texto & N.ErrorServidor)
    End Sub
End Module
