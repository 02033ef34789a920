Imports System.Collections.Generic
Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Xunit

' Shipment jobs with an outside need, through their pages: each test turns the switch on with
' its own rows or settings, restores them after, and checks what the stand-in received. They share
' one small shipment: one outbound document of one product, one pallet in a location, one dock.
Public Class SalidasExternosTests
    Inherits PruebaEnSitio

    Private Const Correo As String = "/tmp/lorsanix/mail"
    Private Const Usuario As String = "E7ADMIN"
    Private Const Liberacion As String = "/LORSANIX/Salidas/sld_LiberacionSurtido.aspx?embarqueID=E7EMB&detalleEmbarqueID=1&tipoEmbarqueID=1&BodegaID=1"

    Private Shared ReadOnly Limpia As String = DatosSalida.BorraEmbarque("E7", 9500, Usuario)

    ' User E7ADMIN (a copy of ADMIN) and the shipment E7EMB/1 ready for release at dock 9500:
    ' document E7DS (destination E7D, mail cliente@localhost, output type 9500 with alerts on) asks
    ' 10 of E7P, all assigned from pallet E7C1 (2 boxes of 5) in storage location 9501. Earlier
    ' mails about E7DS are removed.
    Private Shared Sub CreaEmbarque(ByVal DB As DBNew_Class)
        DB.EjecutaQuery(Limpia)
        For Each Archivo As String In Directory.GetFiles(Correo, "*.eml")
            If File.ReadAllText(Archivo).Contains("Subject: Documento E7DS ") Then File.Delete(Archivo)
        Next
        DB.EjecutaQuery(DatosSalida.Embarque("E7", 9500, Usuario))
    End Sub

    ' The message the SMTP stand-in wrote whose text holds Texto, "" when none; its base64 parts
    ' follow it decoded.
    Private Shared Function MensajeCon(ByVal Texto As String) As String
        For Each Archivo As String In Directory.GetFiles(Correo, "*.eml")
            Dim Contenido As String = File.ReadAllText(Archivo)
            For Each Parte As Match In Regex.Matches(Contenido, "Content-Transfer-Encoding: base64\r\n(?:[^\r\n]+\r\n)*\r\n([A-Za-z0-9+/=\r\n]+)", RegexOptions.IgnoreCase)
                Contenido &= vbCrLf & Encoding.UTF8.GetString(Convert.FromBase64String(Parte.Groups(1).Value))
            Next
            If Contenido.Contains(Texto) Then Return Contenido
        Next
        Return ""
    End Function

    ' The outbound export reads these InterfazConfig keys (src/InterfazConfig.xml holds them; the
    ' shared copy may come from another checkout): adds those missing, returns the ones added.
    Private Shared Function ClavesSalida() As List(Of String)
        Dim Config As String = ConfigurationSettings.AppSettings("InterfazConfig")
        Dim Doc As New XmlDocument
        Doc.Load(Config)
        Dim Nodo As XmlNode = Doc.SelectSingleNode("//appSettings")
        Dim Puestas As New List(Of String)
        For Each Clave As String() In New String()() {New String() {"NoInterfazS", ""}, New String() {"TipoSalOrigen", ""}, New String() {"TipoSalDestino", ""},
                                                      New String() {"AplicaFactorConversionSE", "NO"}, New String() {"HistoricoDS", "NO"}, New String() {"SurtidoDS", "NO"}}
            If Nodo.SelectSingleNode("add[@key='" & Clave(0) & "']") Is Nothing Then
                Dim Nuevo As XmlElement = Doc.CreateElement("add")
                Nuevo.SetAttribute("key", Clave(0))
                Nuevo.SetAttribute("value", Clave(1))
                Nodo.AppendChild(Nuevo)
                Puestas.Add(Clave(0))
            End If
        Next
        Doc.Save(Config)
        Return Puestas
    End Function

    Private Shared Sub QuitaClaves(ByVal Puestas As List(Of String))
        Dim Config As String = ConfigurationSettings.AppSettings("InterfazConfig")
        Dim Doc As New XmlDocument
        Doc.Load(Config)
        For Each Clave As String In Puestas
            Dim Nodo As XmlNode = Doc.SelectSingleNode("//appSettings/add[@key='" & Clave & "']")
            If Nodo IsNot Nothing Then Nodo.ParentNode.RemoveChild(Nodo)
        Next
        Doc.Save(Config)
    End Sub

    ' The shipment closed (state 7) and its document queued for the host in the interface tables.
    Private Shared Sub CerradoYExportado(ByVal DB As DBNew_Class)
        Assert.Equal("7", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'E7EMB' And IDDetalleEmbarque = 1"))
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        Assert.Equal("1", Interfaz.ObtienePrimerDato("Select IDEstadoInterfaz From DocumentoSalidaExportacion Where IDDocumentoSalida = 'E7DS' And IDTipoSalida = 9500 And IDDestino = 'E7D'"))
        Assert.Equal("E7EMB", Interfaz.ObtienePrimerDato("Select IDEmbarque From DetalleSalidaExportacion Where IDDocumentoSalida = 'E7DS' And IDProducto = 'E7P' And CantidadRequerida = 10"))
    End Sub



    ' sld_LiberacionSurtido (H9): releasing the shipment makes its picking task and, with
    ' alerts on for the output type, mails the destination the document's lines to be picked.
    <Fact>
    Public Sub LiberacionAvisaAlClientePorCorreo()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Try
            CreaEmbarque(DB)
            DatosSalida.Libera("E7", Usuario)
            Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'E7EMB' And IDDetalleEmbarque = 1"))
            Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(CantidadRequerida) From DetalleTareaSurtido Where IDEmbarque = 'E7EMB'"))
            Dim Recibido As String = MensajeCon("Documento E7DS Por Surtir")
            Assert.Contains("X-Envelope-To: cliente@localhost", Recibido)
            Assert.Contains("E7REF", Recibido)
            Assert.Contains("<td>E7P</td><td>Aceite</td>", Recibido)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' sld_LiberacionSurtido (H14): for a GALVAREL company the release sends the sorter one row
    ' per dock and DUN14 of the products picked from sector 1, in the interface database's own
    ' Embarque; a second release of the shipment is refused.
    <Fact>
    Public Sub LiberacionMandaElEmbarqueAlSorter()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        Dim SubProyecto As String = Common_Class.ObtieneSubProyecto("1")
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Update ConfiguracionCompania Set IDSubProyecto = 'GALVAREL' Where IDCompania = 1;" &
                " Update Producto Set DUN14 = '17501234569500' Where IDCompania = 1 And IDProducto = 'E7P';" &
                " Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto) Values (1, 9501, 1, 'E7P')")
            Dim N As Navegador = DatosSalida.Libera("E7", Usuario)
            Assert.Equal("9500|10|1|0", Interfaz.ObtienePrimerDato("Select Concat(IDAnden, '|', CantidadRequerida, '|', IDEstadoInterfaz, '|', CantidadSurtida) From Embarque" &
                " Where IDEmbarque = 'E7EMB' And CodigoDeBarras = '17501234569500'"))
            N.Clic(N.Nombre("cmdGenerarSurtido"))
            Assert.Contains("no puede ser liberado por segunda vez", N.Html)
        Finally
            DB.EjecutaQuery("Update ConfiguracionCompania Set IDSubProyecto = '" & SubProyecto & "' Where IDCompania = 1;" &
                " Delete From PasilloSurtido Where IDBodega = 1 And IDUbicacion = 9501 And IDProducto = 'E7P'")
            Interfaz.EjecutaQuery("Delete From Embarque Where IDEmbarque = 'E7EMB'")
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' sld_SurtidoEmbarquesLS -> sld_SurtidoListaSurtido (H2): once the automatic processor has
    ' given the released shipment's task its location, registering the checked task on the web picks it,
    ' takes it to the dock and, with closing on for the output type, closes the shipment and queues the
    ' document for the host.
    <Fact>
    Public Sub SurtidoPorListaExportaAlHost()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Puestas As New List(Of String)
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Update ConfiguracionSurtido Set CierreEmbarque = 'SI' Where IDTipoSalida = 9500")
            DatosSalida.ConEquipoWeb(DB, 9500,
                Sub()
                    DatosSalida.Libera("E7", Usuario)
                    Dim Procesador As New Salida_Class(Salida_Class.TipoConstructor.ProcesadorAutomatico)
                    Procesador.ProcesadorAutomatico("E7EMB", 1)
                    Assert.False(Procesador.Err, Procesador.ErrorStr)
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    N.Abre("/LORSANIX/Salidas/sld_SurtidoEmbarquesLS.aspx?BodegaID=1")
                    Assert.Equal("", N.ErrorServidor)
                    N.Abre(Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "href=""([^""]*sld_SurtidoListaSurtido\.aspx\?embarqueID=E7EMB&[^""]*)""").Groups(1).Value))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("<td>9501</td>", N.Html)
                    Puestas = ClavesSalida()
                    N.Llena(N.Nombre("chkSelect"), "on")
                    N.Clic(N.Nombre("cmdRegistraSurtido"))
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Assert.True(N.Html.Contains("Surtido de producto completado con exito"), DatosSalida.Aviso(N))
                    CerradoYExportado(DB)
                End Sub)
        Finally
            QuitaClaves(Puestas)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub


    ' sld_SurtidoDocumentoSalidaDet (H2): for the released shipment of the document, with
    ' picking and closing on in the output type's settings, accepting picks the pallet, closes the
    ' shipment and queues the document for the host in the interface tables.
    <Fact>
    Public Sub SurtidoDeDocumentoExportaAlHost()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Puestas As New List(Of String)
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Update ConfiguracionSurtido Set SurtidoEmbarque = 'SI', CierreEmbarque = 'SI' Where IDTipoSalida = 9500")
            DatosSalida.Libera("E7", Usuario)
            DatosSalida.Surte("E7", Usuario, Sub() Puestas = ClavesSalida())
            Assert.Equal("0", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'E7C1'"))
            CerradoYExportado(DB)
        Finally
            QuitaClaves(Puestas)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' sld_SurtidoProductoSeleccionado -> Det (H2): the document assigned to equipment 9500 is
    ' listed for it; with picking and closing on, accepting its checked line picks it, closes the released
    ' shipment, frees the equipment and queues the document for the host in the interface tables.
    <Fact>
    Public Sub SurtidoDeProductoSeleccionadoExportaAlHost()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Puestas As New List(Of String)
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Update ConfiguracionSurtido Set SurtidoEmbarque = 'SI', CierreEmbarque = 'SI' Where IDTipoSalida = 9500;" &
                " Delete From Equipo Where IDEquipo = 9500; Delete From EquipoDoctoSalida Where IDEquipo = 9500; Delete From TipoEquipo Where IDTipoEquipo = 9500;" &
                " Insert Into TipoEquipo (IDTipoEquipo, Nombre) Values (9500, 'Montacargas E8');" &
                " Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroContenedores) Values (9500, 9500, 1, 'Montacargas E8', 1);" &
                " Insert Into EquipoDoctoSalida (IDEquipo, IDDocumentoSalida) Values (9500, 'E7DS')")
            DatosSalida.Libera("E7", Usuario)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre("/LORSANIX/Salidas/sld_SurtidoProductoSeleccionado.aspx")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtBodegaID"), "1").Llena(N.Nombre("txtIDEquipo"), "9500").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            N.Abre(Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "href=""([^""]*sld_SurtidoProductoSeleccionadoDet\.aspx\?IDDocumentoSalida=E7DS)""").Groups(1).Value))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("E7EMB", N.Html)
            Assert.Contains("Montacargas E8", N.Html)
            Puestas = ClavesSalida()
            N.Llena(N.Nombre("ckbSurtir"), "on")
            N.Clic(N.Nombre("cmdAceptar"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.True(N.Html.Contains("Surtido del embarque E7EMB completado con exito"), DatosSalida.Aviso(N))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From EquipoDoctoSalida Where IDEquipo = 9500"))
            CerradoYExportado(DB)
        Finally
            QuitaClaves(Puestas)
            DB.EjecutaQuery("Delete From Equipo Where IDEquipo = 9500; Delete From EquipoDoctoSalida Where IDEquipo = 9500; Delete From TipoEquipo Where IDTipoEquipo = 9500")
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' sld_CierreSurtido (H9, H2, H5): closing the picked shipment mails the destination the
    ' delivery receipt PDF, queues the document in the interface tables and, with the company linked
    ' to the TMS, sends the TMS the picked quantity and volume of the line.
    <Fact>
    Public Sub CierreDeEmbarqueAvisaExportaYActualizaElTms()
        If EnOtroDominio() Then Return
        Dim Url As New Uri(New TMS.ActualizaBitacora().Url)
        ServicioPrueba.Inicia(Url.GetLeftPart(UriPartial.Authority) & "/LORSANIX/stubs/")
        Dim Almacen As String = "/tmp/lorsanix/tms/tms.xml"
        Dim Antes As String = If(File.Exists(Almacen), File.ReadAllText(Almacen), Nothing)
        Dim DB As New DBNew_Class
        Dim Vinculado As String = DB.ObtienePrimerDato("Select VinculadoTMS From ConfiguracionCompania Where IDCompania = 1")
        Dim Puestas As New List(Of String)
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Update ConfiguracionSurtido Set SurtidoEmbarque = 'SI', CierreEmbarque = 'NO' Where IDTipoSalida = 9500")
            DatosSalida.Libera("E7", Usuario)
            DatosSalida.Surte("E7", Usuario, Sub() Return)
            Assert.Equal("6", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'E7EMB' And IDDetalleEmbarque = 1"))
            DB.EjecutaQuery("Update ConfiguracionCompania Set VinculadoTMS = 'SI' Where IDCompania = 1")
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre(Liberacion.Replace("sld_LiberacionSurtido", "sld_CierreSurtido"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("E7DS", N.Texto)
            Puestas = ClavesSalida()
            N.Clic(N.Nombre("cmdCierre"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.True(N.Html.Contains("Cierre completado con exito"), DatosSalida.Aviso(N))
            Assert.Equal("7", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'E7EMB' And IDDetalleEmbarque = 1"))
            Dim Recibido As String = MensajeCon("Documento E7DS Surtido. Supplied")
            Assert.Contains("X-Envelope-To: cliente@localhost", Recibido)
            Assert.Contains("AcuseRecibo_E7DS_1.pdf", Recibido)
            Assert.Contains("%PDF-", Recibido)
            Assert.Contains("<td>E7P</td><td>Aceite</td>", Recibido)
            Dim Interfaz As New DBNew_Class
            Interfaz.TipoDB = "strConnInterfaz"
            Assert.Equal("1", Interfaz.ObtienePrimerDato("Select IDEstadoInterfaz From DocumentoSalidaExportacion Where IDDocumentoSalida = 'E7DS'"))
            Dim Tms As New DataSet
            Tms.ReadXml(Almacen)
            Assert.Equal(1, Tms.Tables("Detalles").Select("Documento = 'E7DS' And IDDetalleDocumento = '1' And CantidadReal = '10' And VolumenM3 = '5'").Length)
        Finally
            QuitaClaves(Puestas)
            DB.EjecutaQuery("Update ConfiguracionCompania Set VinculadoTMS = '" & Vinculado & "' Where IDCompania = 1")
            DB.EjecutaQuery(Limpia)
            If Antes Is Nothing Then File.Delete(Almacen) Else File.WriteAllText(Almacen, Antes)
        End Try
    End Sub

    ' sld_CierreSurtido (H3): with the output type in ListaDoctosNoCarga, closing the picked
    ' shipment first has the host close its truck remission (t_4U_Termina_Remision_Camion on BDHost).
    <Fact>
    Public Sub CierreDeEmbarqueTerminaLaRemisionEnElHost()
        If EnOtroDominio() Then Return
        Dim Url As New Uri(New TMS.ActualizaBitacora().Url)
        ServicioPrueba.Inicia(Url.GetLeftPart(UriPartial.Authority) & "/LORSANIX/stubs/")
        Dim DB As New DBNew_Class
        Dim Lista As String = Nothing
        Dim Puestas As New List(Of String)
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Delete From t_remision_camion Where idembarque = 'E7EMB';" &
                " Update ConfiguracionSurtido Set SurtidoEmbarque = 'SI', CierreEmbarque = 'NO' Where IDTipoSalida = 9500")
            DatosSalida.Libera("E7", Usuario)
            DatosSalida.Surte("E7", Usuario, Sub() Return)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre(Liberacion.Replace("sld_LiberacionSurtido", "sld_CierreSurtido"))
            Assert.Equal("", N.ErrorServidor)
            Lista = DatosPrueba.Ajuste("ListaDoctosNoCarga", "9500")
            Puestas = ClavesSalida()
            N.Clic(N.Nombre("cmdCierre"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.True(N.Html.Contains("Cierre completado con exito"), DatosSalida.Aviso(N))
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From t_remision_camion Where idembarque = 'E7EMB' And fechatermino Is Not Null"))
            Assert.Equal("7", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'E7EMB' And IDDetalleEmbarque = 1"))
        Finally
            If Lista IsNot Nothing Then DatosPrueba.Ajuste("ListaDoctosNoCarga", Lista)
            QuitaClaves(Puestas)
            DB.EjecutaQuery("Delete From t_remision_camion Where idembarque = 'E7EMB'")
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' sld_CierreSurtidoRemisionII (H2): with the output type in TipoSalida, closing the picked
    ' remission shipment detaches its document, removes the shipment and queues the document with the
    ' shipment in the interface's DocumentoSalidaRemisionExportacion.
    <Fact>
    Public Sub CierreDeRemisionExportaAlHost()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        Dim Tipo As String = Nothing
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Update ConfiguracionSurtido Set SurtidoEmbarque = 'SI', CierreEmbarque = 'NO' Where IDTipoSalida = 9500")
            DatosSalida.Libera("E7", Usuario)
            DatosSalida.Surte("E7", Usuario, Sub() Return)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre(Liberacion.Replace("sld_LiberacionSurtido", "sld_CierreSurtidoRemisionII"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("E7DS", N.Texto)
            Tipo = DatosPrueba.Ajuste("TipoSalida", "9500")
            N.Clic(N.Nombre("cmdCierre"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("sld_CierraEmbarqueRemision.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleEmbarque Where IDEmbarque = 'E7EMB'"))
            Assert.Equal("1|1|1|E7EMB", Interfaz.ObtienePrimerDato("Select Concat(IDBodega, '|', IDCompania, '|', IDEstadoInterfaz, '|', IDEmbarque) From DocumentoSalidaRemisionExportacion Where IDDocumentoSalida = 'E7DS'"))
        Finally
            If Tipo IsNot Nothing Then DatosPrueba.Ajuste("TipoSalida", Tipo)
            Interfaz.EjecutaQuery("Delete From DocumentoSalidaRemisionExportacion Where IDDocumentoSalida = 'E7DS'")
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' sld_ReporteGuiaEmbarqueXConjunto (PDF): asked for the PDF dispatch receipt, the page
    ' writes the shipment's receipt, built from the pallets loaded on it, into strRutaPDF; lines of
    ' 2.4 and 3.4 total 5.8 in the general receipt and 5.80 in the lot receipt, the sum of the
    ' amounts the lines show.
    <Fact>
    Public Sub GuiaDeEmbarqueEnPdf()
        If EnOtroDominio() Then Return
        Dim Archivo As String = ConfigurationSettings.AppSettings("strRutaPDF") & "E7EMB.pdf"
        Dim DB As New DBNew_Class
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Update Embarque Set FechaSurtido = '2024-03-05' Where IDEmbarque = 'E7EMB';" &
                " Insert Into HistTransConjunto (FechaHora, IDUsuario, IDTipoTransaccion, IDConjunto, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDBodega, Cantidad, IDDocumentoIngreso, IDDetalleIngreso, LoteProveedor)" &
                " Values ('2024-03-05 10:00:00', 'E7ADMIN', 5, 'E7C1', 'E7DS', 1, 0, 1, 'E7P', 1, 2.4, 'E7DI', 1, 'E7L1'), ('2024-03-05 10:01:00', 'E7ADMIN', 5, 'E7C1', 'E7DS', 1, 0, 1, 'E7P', 1, 3.4, 'E7DI', 1, 'E7L2')," &
                " ('2024-03-05 11:00:00', 'E7ADMIN', 7, 'E7C1', 'E7DS', 1, 0, 1, 'E7P', 1, 2.4, 'E7DI', 1, 'E7L1'), ('2024-03-05 11:01:00', 'E7ADMIN', 7, 'E7C1', 'E7DS', 1, 0, 1, 'E7P', 1, 3.4, 'E7DI', 1, 'E7L2')")
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(Archivo)))
            Dim N As Navegador = Navegador.Firmado(Usuario)
            For Each Reporte As String() In New String()() {New String() {"General", "(2.4)", "(3.4)", "(5.8)"}, New String() {"Lote", "(2.40)", "(3.40)", "(5.80)"}}
                File.Delete(Archivo)
                N.Abre("/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx?IDEmbarque=E7EMB&IDDetalleEmbarque=1&PDF=true&TipoReporte=" & Reporte(0))
                Assert.Contains("PDF/E7EMB.pdf", N.Pagina)
                Dim Pdf As Byte() = File.ReadAllBytes(Archivo)
                Assert.Equal("%PDF-", Encoding.ASCII.GetString(Pdf, 0, 5))
                Assert.True(Pdf.Length > 1000)
                Dim Lector As New iTextSharp.text.pdf.PdfReader(Archivo)
                Dim Pagina As String = Encoding.Default.GetString(Lector.GetPageContent(1))
                Lector.Close()
                For Each Dato As String In Reporte.Skip(1)
                    Assert.Contains(Dato, Pagina)
                Next
            Next
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub

    ' sld_ReporteGuiaEmbarqueXConjunto (PDF, lot receipt): a receipt that stops on a row (the
    ' destination has no business name) shows the error and leaves no file behind.
    <Fact>
    Public Sub GuiaDeEmbarquePorLoteFallidaNoDejaArchivo()
        If EnOtroDominio() Then Return
        Dim Archivo As String = ConfigurationSettings.AppSettings("strRutaPDF") & "E7EMB.pdf"
        Dim DB As New DBNew_Class
        Try
            CreaEmbarque(DB)
            DB.EjecutaQuery("Update Destino Set RazonSocial = Null Where IDDestino = 'E7D';" &
                " Insert Into HistTransConjunto (FechaHora, IDUsuario, IDTipoTransaccion, IDConjunto, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDBodega, Cantidad, LoteProveedor)" &
                " Values ('2024-03-05 10:00:00', 'E7ADMIN', 7, 'E7C1', 'E7DS', 1, 0, 1, 'E7P', 1, 10, 'E7LP')")
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(Archivo)))
            File.Delete(Archivo)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre("/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx?IDEmbarque=E7EMB&IDDetalleEmbarque=1&PDF=true&TipoReporte=Lote")
            Assert.DoesNotContain("PDF/E7EMB.pdf", N.Pagina)
            Assert.Contains("showErrorScript('Error'", N.Html)
            Assert.False(File.Exists(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
End Class
