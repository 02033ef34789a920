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
End Module
