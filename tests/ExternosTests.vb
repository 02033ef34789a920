Imports System.Collections.Generic
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

' Jobs that reach an outside system (HOSTS.md), each against its stand-in: the host system's
' procedures (H3), the licensing database (H4), the TMS (H5), SMTP (H9), the EasyWMS FTP drop (H10),
' the label printers' spool folder (H12).
Public Class ExternosTests
    Inherits PruebaEnSitio

    Private Const Correo As String = "/tmp/lorsanix/mail"

    ' The message the SMTP stand-in wrote that holds Texto, "" when none.
    Private Shared Function MensajeCon(ByVal Texto As String) As String
        For Each Archivo As String In Directory.GetFiles(Correo, "*.eml")
            Dim Contenido As String = File.ReadAllText(Archivo)
            If Contenido.Contains(Texto) Then Return Contenido
        Next
        Return ""
    End Function

    ' The parameters as doc_SalidaDet._ValidaProductoUsuario builds them.
    Private Shared Function ValidaComprador(ByVal Articulo As Integer, ByVal Comprador As Integer, ByRef Mensaje As String) As Object
        Dim Parametros As New Collection
        Dim pArticulo As New SqlParameter("@Articulo", SqlDbType.Int, ParameterDirection.Input)
        Dim pComprador As New SqlParameter("@Comprador", SqlDbType.Int, ParameterDirection.Input)
        Dim pMensaje As New SqlParameter("@Mensaje", SqlDbType.VarChar, 100, CStr(QParameterDirection.Output))
        Dim pRetorno As New SqlParameter("RETURN_VALUE", SqlDbType.Int)
        pArticulo.Value = Articulo
        pComprador.Value = Comprador
        pMensaje.Direction = ParameterDirection.Output
        pRetorno.Direction = ParameterDirection.ReturnValue
        Parametros.Add(pArticulo) : Parametros.Add(pComprador) : Parametros.Add(pMensaje) : Parametros.Add(pRetorno)
        Dim DB As Object = TipoDB("strConnSQL")
        DB.EjecutaSP(Persistencia_Class._LeerConfiguracion(ConfigurationSettings.AppSettings("InterfazConfig"), "BDHost") & ".dbo.t_reparto_valida_comprador", Parametros)
        Assert.False(DB.Err, DB.ErrorStr)
        Mensaje = pMensaje.Value.ToString()
        Return pRetorno.Value
    End Function

    <Fact>
    Public Sub ProcedimientoDelHostValidaConSusTablas()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        DB.EjecutaQuery("Delete From t_articulo Where articulo = 9001")
        DB.EjecutaQuery("Insert Into t_articulo (articulo, descripcion, comprador) Values (9001, 'Prueba', 77)")
        Try
            Dim Mensaje As String = Nothing
            Assert.Equal(CInt(QWarning_Stauts.SG_NoError), ValidaComprador(9001, 77, Mensaje))
            Assert.NotEqual(CInt(QWarning_Stauts.SG_NoError), ValidaComprador(9001, 78, Mensaje))
            Assert.Equal("El articulo 9001 no pertenece al comprador 78", Mensaje)
        Finally
            DB.EjecutaQuery("Delete From t_articulo Where articulo = 9001")
        End Try
    End Sub

    <Fact>
    Public Sub TerminaRemisionCamionEnElHost()
        If EnOtroDominio() Then Return
        ' As sld_CierreSurtido._SPTerminaRemisionCamion calls it.
        Dim DB As New DBNew_Class
        DB.EjecutaQuery("Delete From t_remision_camion Where idembarque = 'PRUEBA9001'")
        Dim Parametros As New Collection
        Dim pEmbarque As New SqlParameter("@IDEmbarque", SqlDbType.VarChar, 15, 1)
        Dim pRetorno As New SqlParameter("RETURN_VALUE", SqlDbType.Int)
        pEmbarque.Value = "PRUEBA9001"
        pRetorno.Direction = ParameterDirection.ReturnValue
        Parametros.Add(pEmbarque) : Parametros.Add(pRetorno)
        TipoDB("strConnSQL").EjecutaSP("LORSANIX.dbo.t_4U_Termina_Remision_Camion", Parametros)
        Try
            Assert.Equal(1, pRetorno.Value)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From t_remision_camion Where idembarque = 'PRUEBA9001'"))
        Finally
            DB.EjecutaQuery("Delete From t_remision_camion Where idembarque = 'PRUEBA9001'")
        End Try
    End Sub

    <Fact>
    Public Sub LicenciaMulticuentaRechazada()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Antes As String = DB.ObtienePrimerDato("Select Multicuenta From ConfiguracionSistema Where IDSistema = 1")
        DB.EjecutaQuery("Update ConfiguracionSistema Set Multicuenta = 'SI' Where IDSistema = 1")
        Try
            Dim Licencia As New Licencia_Class
            Assert.False(Licencia.controlLicencias())
            ' The licensing database (ConfiguracionSistema.ConexionLicencias) refused the login.
            Dim Externa As New DBNew_Class
            Assert.Null(Externa.ObtienConsultaExterna("select * from licencias"))
            Assert.Contains("Login failed", Externa.errorClase)
        Finally
            DB.EjecutaQuery("Update ConfiguracionSistema Set Multicuenta = '" & Antes & "' Where IDSistema = 1")
        End Try
    End Sub

    <Fact>
    Public Sub CorreoConAdjuntoDeLaCita()
        If EnOtroDominio() Then Return
        ' As cit_CitaTransporte_ABC sends the appointment: the PDF from strRutaArchivoAdjunto, deleted after.
        Dim Asunto As String = "Cita " & Guid.NewGuid().ToString("N")
        Dim Adjunto As String = Asunto.Replace(" ", "") & ".pdf"
        Dim Ruta As String = ConfigurationSettings.AppSettings("strRutaArchivoAdjunto") & Adjunto
        Directory.CreateDirectory(Path.GetDirectoryName(Ruta))
        File.WriteAllText(Ruta, "%PDF-1.4 cita")
        Dim Para As String = "proveedor@localhost"
        Dim Mensaje As String = "Su cita quedo registrada"
        Common_Class.MandaMail(Para, Asunto, Mensaje, String.Copy(Adjunto))
        Dim Recibido As String = MensajeCon(Asunto)
        Assert.Contains("X-Envelope-To: proveedor@localhost, wms@localhost", Recibido)
        Assert.Contains(Adjunto, Recibido)
        Assert.False(File.Exists(Ruta))
    End Sub

    <Fact>
    Public Sub NotificacionPorStartTls()
        If EnOtroDominio() Then Return
        ' As ent_DoctosEntEnAnden notifies the supplier (EnableSsl: STARTTLS to the stand-in).
        Dim Asunto As String = "Arribo " & Guid.NewGuid().ToString("N")
        Dim Para As String = "proveedor@localhost,compras@localhost"
        Dim Mensaje As String = "<b>Su transporte arribo al anden</b>"
        Common_Class.MandaNotificacion(Para, Asunto, Mensaje)
        Dim Recibido As String = MensajeCon(Asunto)
        Assert.Contains("X-Envelope-To: proveedor@localhost, compras@localhost, wms@localhost", Recibido)
        Assert.Contains("text/html", Recibido)
    End Sub

    <Fact>
    Public Sub ArchivoEasyWMSPorFtp()
        If EnOtroDominio() Then Return
        ' A product record as InterfazEasyWMS.Producto builds it, uploaded to serverFTP.
        Dim Easy As New EasyWMS_Class
        Easy.NombreArchivo = "PRO10" & Easy.FormateaFechaHora(Now) & New Random().Next(1000, 9999)
        Dim Variables As New List(Of VariablesEasy_Class)
        Variables.Add(New VariablesEasy_Class With {.Nombre = "OPERATION", .Valor = "A", .Formato = EasyWMS_Class.TipoDato.Alfanumerico, .Longitud = 1})
        Variables.Add(New VariablesEasy_Class With {.Nombre = "PRODUCT_CODE", .Valor = "P9001", .Formato = EasyWMS_Class.TipoDato.Alfanumerico, .Longitud = 10})
        Dim Registros As New List(Of RegistroEasy_Class)
        Registros.Add(New RegistroEasy_Class With {.Registro = Variables})
        Directory.CreateDirectory(ConfigurationSettings.AppSettings("strRutaArchivosWebS"))
        Assert.Equal("1", Easy.GeneraArchivo(Registros))
        Dim Subido As String = "/tmp/lorsanix/ftp/easywms/" & Easy.NombreArchivo & ".txt"
        Assert.Equal("AP9001     ", File.ReadAllText(Subido))
        Assert.False(File.Exists(ConfigurationSettings.AppSettings("strRutaArchivosWebS") & Easy.NombreArchivo & ".txt"))
    End Sub

    <Fact>
    Public Sub EtiquetaEnLaCarpetaDeImpresion()
        If EnOtroDominio() Then Return
        ' A location label (ubi_EtiquetaUbicacion) for printer ZEBRA9: the file the spooler picks up.
        Dim Carpeta As String = ConfigurationSettings.AppSettings("strRutaEtiqueta")
        Directory.CreateDirectory(Carpeta)
        For Each Viejo As String In Directory.GetFiles(Carpeta, "ZEBRA9ADMIN*")
            File.Delete(Viejo)
        Next
        Dim Etiqueta As New GeneraEtiqueta_Class
        Etiqueta.IDImpresora = "ZEBRA9"
        Etiqueta.GeneraArchivo("ADMIN", 9001, GeneraEtiqueta_Class.TipoEtiqueta.Ubicacion, ".txt", "^XA^FDA-01-02^FS^XZ")
        Assert.False(Etiqueta.Err, Etiqueta.ErrorStr)
        Dim Archivos As String() = Directory.GetFiles(Carpeta, "ZEBRA9ADMIN*9001*.txt")
        Assert.Single(Archivos)
        Assert.StartsWith("^XA^FDA-01-02^FS^XZ" & vbCrLf, File.ReadAllText(Archivos(0)))
        File.Delete(Archivos(0))
    End Sub
End Class
