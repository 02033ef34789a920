' Tests jobs that call outside systems: a host stored procedure, the licensing database and the
' EasyWMS FTP upload. Each test returns early when EnOtroDominio is true. Any rows a test changes
' are put back in a Finally block, so the database is restored even when an assertion fails.
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

' Jobs that reach an outside system (HOSTS.md), each against its stand-in: the host system's
' procedures (H3), the licensing database (H4), the EasyWMS FTP drop (H10).
Public Class ExternosTests
    Inherits PruebaEnSitio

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
        ' The procedure name is prefixed with the host database name, read from the interface
        ' configuration file, so the call runs in the host's database.
        DB.EjecutaSP(Persistencia_Class._LeerConfiguracion(ConfigurationSettings.AppSettings("InterfazConfig"), "BDHost") & ".dbo.t_reparto_valida_comprador", Parametros)
        ' ErrorStr becomes the assertion message, so a failed call reports the database error.
        Assert.False(DB.Err, DB.ErrorStr)
        ' The message can only be read back because the parameter's direction was set to Output.
        Mensaje = pMensaje.Value.ToString()
        ' The caller compares this return status with SG_NoError.
        Return pRetorno.Value
    End Function

    <Fact>
    Public Sub ProcedimientoDelHostValidaConSusTablas()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Deleting first clears a row left by an aborted run, which would otherwise break the
        ' insert.
        DB.EjecutaQuery("Delete From t_articulo Where articulo = 9001")
        DB.EjecutaQuery("Insert Into t_articulo (articulo, descripcion, comprador) Values (9001, 'Prueba', 77)")
        Try
            Dim Mensaje As String = Nothing
            Assert.Equal(CInt(QWarning_Stauts.SG_NoError), ValidaComprador(9001, 77, Mensaje))
            ' Article 9001 belongs to buyer 77, so buyer 78 must get a non-zero status and a
            ' message naming both.
            Assert.NotEqual(CInt(QWarning_Stauts.SG_NoError), ValidaComprador(9001, 78, Mensaje))
            Assert.Equal("El articulo 9001 no pertenece al comprador 78", Mensaje)
        Finally
            DB.EjecutaQuery("Delete From t_articulo Where articulo = 9001")
        End Try
    End Sub

    <Fact>
    Public Sub LicenciaMulticuentaRechazada()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' The current value is kept so the Finally block can restore it.
        Dim Antes As String = DB.ObtienePrimerDato("Select Multicuenta From ConfiguracionSistema Where IDSistema = 1")
        DB.EjecutaQuery("Update ConfiguracionSistema Set Multicuenta = 'SI' Where IDSistema = 1")
        Try
            Dim Licencia As New Licencia_Class
            Assert.False(Licencia.controlLicencias())
            ' The licensing database (ConfiguracionSistema.ConexionLicencias) refused the login.
            Dim Externa As New DBNew_Class
            ' A failed external query gives Nothing, and errorClase holds the server's error text.
            Assert.Null(Externa.ObtienConsultaExterna("select * from licencias"))
            Assert.Contains("Login failed", Externa.errorClase)
        Finally
            DB.EjecutaQuery("Update ConfiguracionSistema Set Multicuenta = '" & Antes & "' Where IDSistema = 1")
        End Try
    End Sub

    <Fact>
    Public Sub ArchivoEasyWMSPorFtp()
        If EnOtroDominio() Then Return
        ' A product record as InterfazEasyWMS.Producto builds it, uploaded to serverFTP.
        Dim Easy As New EasyWMS_Class
        ' Random.Next excludes its upper bound, so the suffix runs from 1000 to 9998 and repeated
        ' runs get different names.
        Easy.NombreArchivo = "PRO10" & Easy.FormateaFechaHora(Now) & New Random().Next(1000, 9999)
        Dim Variables As New List(Of VariablesEasy_Class)
        Variables.Add(New VariablesEasy_Class With {.Nombre = "OPERATION", .Valor = "A", .Formato = EasyWMS_Class.TipoDato.Alfanumerico, .Longitud = 1})
        Variables.Add(New VariablesEasy_Class With {.Nombre = "PRODUCT_CODE", .Valor = "P9001", .Formato = EasyWMS_Class.TipoDato.Alfanumerico, .Longitud = 10})
        Dim Registros As New List(Of RegistroEasy_Class)
        Registros.Add(New RegistroEasy_Class With {.Registro = Variables})
        ' CreateDirectory does nothing if the folder already exists.
        Directory.CreateDirectory(ConfigurationSettings.AppSettings("strRutaArchivosWebS"))
        Assert.Equal("1", Easy.GeneraArchivo(Registros))
        Dim Subido As String = "/tmp/lorsanix/ftp/easywms/" & Easy.NombreArchivo & ".txt"
        ' The fields are fixed width: "A" fills width 1 and "P9001" is padded to width 10, giving
        ' 11 characters.
        Assert.Equal("AP9001     ", File.ReadAllText(Subido))
        ' After a successful upload, no copy of the file remains in the local folder.
        Assert.False(File.Exists(ConfigurationSettings.AppSettings("strRutaArchivosWebS") & Easy.NombreArchivo & ".txt"))
    End Sub

End Class
