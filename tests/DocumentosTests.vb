Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of inbound documents: the documents and their lines, the received ones, their cancelling,
' the receipt of a customer return and the analysis of a receipt, each from its line in the physical
' handling menu. The tests use their own rows (keys starting S3, numbers 9800-9899) and user S3USR.
Public Class DocumentosTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "S3USR"

    ' Receipt type 9801 of warehouse 1 / company 1 (its ConfiguracionIngreso, with distribution of lines), supplier S3ORI, product
    ' S3P01 and destination S3DES.
    Private Shared ReadOnly Alta As String = "Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (9801, 'Ingreso S3');" &
        " Insert Into Origen (IDOrigen, IDCompania, Nombre) Values ('S3ORI', 1, 'Proveedor S3');" &
        " Insert Into TipoProducto (IDTipoProducto, Nombre) Values (9801, 'Tipo S3'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (9801, 'Linea S3');" &
        " Insert Into Producto (IDCompania, IDProducto, Nombre, IDTipoProducto, IDLineaVenta) Values (1, 'S3P01', 'Caja S3', 9801, 9801);" &
        " Insert Into Destino (IDDestino, Nombre) Values ('S3DES', 'Destino S3');" &
        DatosPrueba.ConfiguracionIngreso(9801, 1, 1, 1) & "; Update ConfiguracionIngreso Set DistribucionIngreso = 'SI' Where IDTipoIngreso = 9801;"
    Private Const Limpia As String = "Delete From DistribucionIngreso Where IDDocumentoIngreso Like 'S3%'; Delete From DetalleIngreso Where IDDocumentoIngreso Like 'S3%';" &
        " Delete From DocumentoIngreso Where IDDocumentoIngreso Like 'S3%'; Delete From TransDetalleIngreso Where IDDocumentoIngreso Like 'S3%';" &
        " Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso Like 'S3%'; Delete From DetalleIngresoExportacion Where IDDocumentoIngreso Like 'S3%';" &
        " Delete From ConfiguracionIngreso Where IDTipoIngreso = 9801; Delete From TipoIngreso Where IDTipoIngreso = 9801;" &
        " Delete From Origen Where IDOrigen = 'S3ORI'; Delete From Producto Where IDProducto Like 'S3%'; Delete From Destino Where IDDestino = 'S3DES';" &
        " Delete From TipoProducto Where IDTipoProducto = 9801; Delete From LineaVenta Where IDLineaVenta = 9801; Delete From DetalleIngresoRecibido Where IDDocumentoIngreso Like 'S3%';" &
        " Delete From DetalleSalida Where IDDocumentoSalida Like 'S3%'; Delete From DocumentoSalida Where IDDocumentoSalida Like 'S3%';" &
        " Delete From DetalleEmbarque Where IDEmbarque Like 'S3%'; Delete From Embarque Where IDEmbarque Like 'S3%'; Delete From Conjunto Where IDConjunto Like 'S3%'"

    ' A document S3DI.. of type 9801 from S3ORI, in state Estado, with one line of 30 S3P01.
    Private Shared Function Documento(ByVal ID As String, ByVal Estado As Integer, ByVal Fecha As String) As String
        Return " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento)" &
            " Values ('" & ID & "', 1, 1, 9801, " & Estado & ", 1, 'S3ORI', 3, 'REF-" & ID & "', '" & Fecha & "');" &
            " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, IDEstadoIngreso, CantidadPedida, CantidadImportada, CantidadRecibida, CantidadAduana, LoteProveedor, LoteFabricante)" &
            " Values ('" & ID & "', 1, 1, 'S3P01', " & Estado & ", 30, 30, 0, 0, 'LP', 'LF');"
    End Function

    ' Runs a test signed in as S3USR on the rows of Alta (and Mas): Limpia before and after.
    Private Shared Sub ConDatos(ByVal Mas As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(Usuario)
        Try
            DB.EjecutaQuery(Alta & Mas)
            Prueba(DB, Navegador.Firmado(Usuario))
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario(Usuario)
        End Try
    End Sub

    ' The text the grid Grid shows.
    Private Shared Function Tabla(ByVal N As Navegador, ByVal Grid As String) As String
        Dim Html As String = Regex.Match(N.Html, "<table[^>]*id=""" & Grid & """.*?</table>", RegexOptions.Singleline).Value
        Return Regex.Replace(Web.HttpUtility.HtmlDecode(Regex.Replace(Html, "<[^>]+>", " ")), "\s+", " ")
    End Function

    Private Shared Sub SinError(ByVal N As Navegador)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' doc_DoctosEntrada: from the menu to the list, Nuevo with the receipt type opens the header
    ' page, which adds the document and goes on to its lines; a line is added, changed and given a
    ' distribution, the line's and the document's detail pop-ups show them, then the line and the header
    ' are deleted.
    <Fact>
    Public Sub DocumentoDeEntradaConPartidaYDistribucion()
        If EnOtroDominio() Then Return
        ConDatos("", Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Documentos de entrada")
            SinError(N)
            Assert.Equal("Documentos/doc_DoctosEntrada.aspx", N.Pagina)
            Dim Nuevo As String = N.Destino("cmdNew")
            Assert.StartsWith("doc_IngresoHea.aspx?IDDocumentoIngreso=0&IDBodega=", Nuevo)
            N.Abre("/LORSANIX/Documentos/doc_IngresoHea.aspx?IDDocumentoIngreso=0&IDBodega=1&IDTipoIngreso=9801&NombreTipoIngreso=Ingreso%20S3")
            SinError(N)
            Assert.Equal("3", N.Valor("txtIDCondicionIngreso"))
            N.Llena(N.Nombre("txtDocto"), "S3DI01").Llena(N.Nombre("txtOrigenID"), "S3ORI").Llena(N.Nombre("txtDoctoReferencia"), "FAC-S301")
            N.Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Equal("Documentos/doc_IngresoDet.aspx?IDDocumentoIngreso=S3DI01", N.Pagina)
            Assert.Equal("1 9801 S3ORI FAC-S301 2", DB.ObtienePrimerDato("Select Concat(IDEstadoIngreso, ' ', IDTipoIngreso, ' ', IDOrigen, ' ', DocumentoReferencia, ' ', IDProcedencia) From DocumentoIngreso Where IDDocumentoIngreso = 'S3DI01'"))
            Assert.Equal("1", N.Valor("txtDetalleIngreso"))
            N.Llena(N.Nombre("txtProductoID"), "S3P01").Llena(N.Nombre("txtCantidadPedida"), "25").Llena(N.Nombre("txtLoteProveedor"), "LP1")
            N.Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Equal("S3P01 25 LP1 1", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadPedida, ' ', LoteProveedor, ' ', IDEstadoIngreso) From DetalleIngreso Where IDDocumentoIngreso = 'S3DI01' And IDDetalleIngreso = 1"))
            Assert.Contains("Registros: 1", N.Texto)
            ' The line is picked in the grid and changed.
            N.LigaDelGrid("Seleccionar")
            SinError(N)
            Assert.Equal("25", N.Valor("txtCantidadPedida"))
            N.Llena(N.Nombre("txtCantidadPedida"), "40").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Equal("40", DB.ObtienePrimerDato("Select CantidadPedida + 0 From DetalleIngreso Where IDDocumentoIngreso = 'S3DI01' And IDDetalleIngreso = 1"))
            Dim Lineas As String = N.Pagina
            ' Its detail pop-up and its distribution to destination S3DES.
            ListaYABC.SigueLiga(N, "doc_IngresoDetDetalle.aspx?IDDocumentoIngreso=S3DI01&amp;DetalleID=1&amp;Url=doc_IngresoDet.aspx")
            Assert.Equal("S3P01", N.Valor("txtProductoID"))
            Assert.Equal("LP1", N.Valor("txtLoteProveedor"))
            N.Abre("/LORSANIX/" & Lineas)
            ListaYABC.SigueLiga(N, "doc_IngresoDistribucion.aspx?IDDocumentoIngreso=S3DI01&amp;DetalleID=1&amp;Url=doc_IngresoDet.aspx")
            Assert.Equal("40", N.Valor("txtCantidadPedida"))
            N.Llena(N.Nombre("txtIDDestino"), "S3DES").Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtCantidadPedidaDI"), "15").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Equal("1 15", DB.ObtienePrimerDato("Select Concat(IDBodega, ' ', CantidadPedida + 0) From DistribucionIngreso Where IDDocumentoIngreso = 'S3DI01' And IDDetalleIngreso = 1 And IDDestino = 'S3DES'"))
            Assert.Contains("Destino S3", N.Texto)
            N.LigaDelGrid("Seleccionar")
            N.Clic(N.Nombre("cmdBorrar"))
            SinError(N)
            Assert.Equal("", DB.ObtienePrimerDato("Select IDDestino From DistribucionIngreso Where IDDocumentoIngreso = 'S3DI01'"))
            ' The document's detail pop-up (opened from the dock receiving pages).
            N.Abre("/LORSANIX/Documentos/doc_DoctosEntradaDet.aspx?IDDocumento=S3DI01&Url=ent_DoctosEntradaEnAnden.aspx&BodegaID=1")
            SinError(N)
            Assert.Equal("FAC-S301", N.Valor("txtDoctoReferencia"))
            Assert.StartsWith("ent_DoctosEntradaEnAnden.aspx?BodegaID=1", N.Valor("txtUrl"))
            ' The line and then the header are deleted.
            N.Abre("/LORSANIX/" & Lineas)
            N.LigaDelGrid("Seleccionar").Clic(N.Nombre("cmdBorrar"))
            SinError(N)
            Assert.Equal("", DB.ObtienePrimerDato("Select IDDetalleIngreso From DetalleIngreso Where IDDocumentoIngreso = 'S3DI01'"))
            N.Abre("/LORSANIX/Documentos/doc_DoctosEntrada.aspx")
            ListaYABC.Busca(N, "IDDocumentoIngreso", "S3DI01")
            ListaYABC.SigueLiga(N, "doc_IngresoHea.aspx?IDDocumentoIngreso=S3DI01&amp;IDBodega=1&amp;IDCompania=1&amp;IDTipoIngreso=9801")
            Assert.Equal("FAC-S301", N.Valor("txtDoctoReferencia"))
            N.Clic(N.Nombre("cmdBorrar"))
            SinError(N)
            Assert.Equal("Documentos/doc_DoctosEntrada.aspx", N.Pagina)
            Assert.Equal("", DB.ObtienePrimerDato("Select IDDocumentoIngreso From DocumentoIngreso Where IDDocumentoIngreso = 'S3DI01'"))
        End Sub)
    End Sub

    ' ent_DoctosEntradaEnAnden: from the menu, "Buscar por" offers each field of the documents once.
    <Fact>
    Public Sub DoctosEnAndenBuscaPorCadaCampoUnaVez()
        If EnOtroDominio() Then Return
        ConDatos("", Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Recepción de documentos en andén")
            SinError(N)
            Dim Lista As String = Regex.Match(N.Html, "<select[^>]*ddlBusqueda[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
            Assert.Equal("IDDocumentoIngreso,IDTipoIngreso,TipoIngreso,IDEstadoIngreso,EstadoIngreso,IDOrigen,Origen,DocumentoReferencia",
                String.Join(",", Regex.Matches(Lista, ">([^<]*)</option>").Cast(Of Match)().Select(Function(M) M.Groups(1).Value)))
        End Sub)
    End Sub

    ' doc_IngresoHea: a document whose key is taken is refused with the database's error, and a
    ' start date after the end date is refused before saving; neither leaves the header page.
    <Fact>
    Public Sub DocumentoDeEntradaRepetidoOConFechasInvertidasNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(Documento("S3DI02", 1, "2024-03-05"), Sub(DB, N)
            Dim Alta As String = "/LORSANIX/Documentos/doc_IngresoHea.aspx?IDDocumentoIngreso=0&IDBodega=1&IDTipoIngreso=9801&NombreTipoIngreso=Ingreso%20S3"
            N.Abre(Alta)
            N.Llena(N.Nombre("txtDocto"), "S3DI02").Llena(N.Nombre("txtOrigenID"), "S3ORI").Llena(N.Nombre("txtDoctoReferencia"), "OTRA").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.StartsWith("Documentos/doc_IngresoHea.aspx", N.Pagina)
            Assert.Contains("showErrorScript('Error'", N.Html)
            Assert.Equal("REF-S3DI02", DB.ObtienePrimerDato("Select DocumentoReferencia From DocumentoIngreso Where IDDocumentoIngreso = 'S3DI02'"))
            N.Abre(Alta)
            N.Llena(N.Nombre("txtDocto"), "S3DI03").Llena(N.Nombre("txtOrigenID"), "S3ORI").Llena(N.Nombre("txtFechaInicio"), "10/03/2024").Llena(N.Nombre("txtFechaFin"), "09/03/2024").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("La fecha de inicio debe ser menor o igual a la fecha fin", N.Html)
            Assert.Equal("", DB.ObtienePrimerDato("Select IDDocumentoIngreso From DocumentoIngreso Where IDDocumentoIngreso = 'S3DI03'"))
        End Sub)
    End Sub

    ' doc_IngresoDet: a line without a numeric quantity is refused and not added.
    <Fact>
    Public Sub PartidaSinCantidadNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(Documento("S3DI04", 1, "2024-03-05"), Sub(DB, N)
            N.Abre("/LORSANIX/Documentos/doc_IngresoDet.aspx?IDDocumentoIngreso=S3DI04")
            SinError(N)
            Assert.Equal("2", N.Valor("txtDetalleIngreso"))
            N.Llena(N.Nombre("txtProductoID"), "S3P01").Llena(N.Nombre("txtCantidadPedida"), "").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("La cantidad debe ser num", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleIngreso Where IDDocumentoIngreso = 'S3DI04'"))
        End Sub)
    End Sub

    ' doc_DoctosEntrada: the list searched by document (S3L01 to S3L11), sorted and paged.
    <Fact>
    Public Sub ListaDeDocumentosDeEntradaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= Documento("S3L" & i.ToString("00"), 1, "2024-03-05")
        Next
        ConDatos(Alta, Sub(DB, N)
            N.Abre("/LORSANIX/Documentos/doc_DoctosEntrada.aspx")
            ListaYABC.BuscaOrdenaYPagina(N, "IDDocumentoIngreso", "S3L", "DocumentoReferencia", "S3L")
        End Sub)
    End Sub

    ' Line 1 of document ID received in full (30 of quality A into warehouse 1) by S3USR on Fecha: its
    ' received quantities, the receipt's transaction and the received line.
    Private Shared Function Recibido(ByVal ID As String, ByVal Fecha As String) As String
        Return " Update DetalleIngreso Set CantidadRecibida = 30, CantidadAduana = 30, IDEstadoIngreso = 3 Where IDDocumentoIngreso = '" & ID & "';" &
            " Insert Into TransDetalleIngreso (FechaHora, IDUsuario, IDTipoTransaccion, IDDetalleIngreso, IDDocumentoIngreso, IDProducto, IDCompania, IDEstadoIngreso, CantidadPedida, CantidadRecibida, CantidadAduana, LoteProveedor)" &
            " Values ('" & Fecha & " 10:00:00', 'S3USR', 1, 1, '" & ID & "', 'S3P01', 1, 3, 30, 30, 30, 'LP');" &
            " Insert Into DetalleIngresoRecibido (IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDEstadoCalidad, CantidadRecibida, CantidadAduana) Values ('" & ID & "', 1, 1, 'A', 30, 30);"
    End Function

    ' doc_DoctoEntRecibido: from the menu, the received documents of supplier S3ORI in a date range
    ' show the received document with its quantities, grouped by document and by line; its link opens
    ' doc_IngresoDocRecibido with the received line and its transaction.
    <Fact>
    Public Sub DocumentoRecibidoYSusPartidas()
        If EnOtroDominio() Then Return
        ConDatos(Documento("S3DI05", 3, "2024-03-05") & Recibido("S3DI05", "2024-03-06"), Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Documentos de entrada recibidos")
            SinError(N)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDOrigen"), "S3ORI")
            N.Llena(N.Nombre("txtFechaInicial"), "06/03/2024").Llena(N.Nombre("txtFechaFinal"), "06/03/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
            Assert.Contains("S3DI05 REF-S3DI05 S3ORI Proveedor S3", N.Texto)
            Assert.Contains("Registros: 1", N.Texto)
            N.Llena(N.Nombre("rblOpcion"), "2").Evento(N.Nombre("rblOpcion") & "$1")
            SinError(N)
            Assert.Contains("S3P01 Caja S3", N.Texto)
            ListaYABC.SigueLiga(N, "doc_IngresoDocRecibido.aspx?IDDocumentoIngreso=S3DI05&amp;Url=doc_DoctoEntRecibido.aspx")
            Assert.Equal("9801", N.Valor("txtTipoIngresoID"))
            Assert.True(N.Texto.Contains("S3P01 Caja S3 A"), N.Texto)
            Assert.Contains("S3USR", N.Texto)
            Assert.StartsWith("doc_DoctoEntRecibido.aspx?IDDocumentoIngreso=S3DI05&BodegaID=1", N.Valor("txtUrl"))
        End Sub)
    End Sub

    ' doc_DoctoEntRecibido: a range whose final date is missing or before the initial one is
    ' refused with its message, and a range with no receipt shows no document.
    <Fact>
    Public Sub RangoDeFechasDeRecibidosSeValida()
        If EnOtroDominio() Then Return
        ConDatos(Documento("S3DI05", 3, "2024-03-05") & Recibido("S3DI05", "2024-03-06"), Sub(DB, N)
            N.Abre("/LORSANIX/Documentos/doc_DoctoEntRecibido.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDOrigen"), "S3ORI").Llena(N.Nombre("txtFechaInicial"), "06/03/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("Falta la fecha final", N.Html)
            N.Llena(N.Nombre("txtFechaFinal"), "01/03/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("La fecha inicial debe ser menor o igual a la fecha final", N.Html)
            N.Llena(N.Nombre("txtFechaInicial"), "07/03/2024").Llena(N.Nombre("txtFechaFinal"), "08/03/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
            Assert.DoesNotContain("S3DI05", N.Texto)
        End Sub)
    End Sub

    ' doc_CancelaDoctosEntrada: from the menu, the pending documents of a document date range
    ' (a received one is not offered); the line detail page shows the document's line, and the chosen
    ' document is cancelled with its lines and queued to the interface.
    <Fact>
    Public Sub CancelaDocumentoDeEntradaPorRangoDeFechas()
        If EnOtroDominio() Then Return
        ' Without distribution of lines, the cancellation goes to the interface by the document's own lines.
        ConDatos(Documento("S3DI06", 1, "2024-03-05") & Documento("S3DI07", 3, "2024-03-05") & Documento("S3DI08", 1, "2024-04-01") &
                 " Update ConfiguracionIngreso Set DistribucionIngreso = 'NO' Where IDTipoIngreso = 9801", Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Cancelación de documentos de entrada")
            SinError(N)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtFechaInicial"), "05/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
            Assert.Contains("S3DI06", N.Texto)
            Assert.DoesNotContain("S3DI07", N.Texto)
            Assert.DoesNotContain("S3DI08", N.Texto)
            ListaYABC.SigueLiga(N, "doc_CancelaDoctosEntradaDet.aspx?IDDocumentoIngreso=S3DI06&amp;BodegaID=1&amp;TipoIngresoID=9801&amp;CompaniaID=1")
            Assert.Equal("Ingreso S3", N.Valor("txtNombreTipoIngreso"))
            Assert.Contains("1 S3P01 Caja S3 Por Recibir 30", N.Texto)
            N.Abre("/LORSANIX/Documentos/doc_CancelaDoctosEntrada.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtFechaInicial"), "05/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            Dim Fila As Match = Regex.Match(N.Html, "S3DI06.*?name=""([^""]*chkCancela)""", RegexOptions.Singleline)
            Assert.True(Fila.Success, N.Texto)
            N.Llena(Fila.Groups(1).Value, "on").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("Cancelacion de documentos de entrada completado con exito", N.Html)
            Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoIngreso From DocumentoIngreso Where IDDocumentoIngreso = 'S3DI06'"))
            Assert.Equal("CANCELADO", DB.ObtienePrimerDato("Select Observacion From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'S3DI06'"))
            Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoIngreso From DocumentoIngreso Where IDDocumentoIngreso = 'S3DI08'"))
        End Sub)
    End Sub

    ' doc_CancelaDoctosEntrada: a range with nothing to cancel shows no document, Aceptar with none
    ' chosen asks for one, and a document date range that ends before it starts is refused.
    <Fact>
    Public Sub CancelacionSinDocumentosNoCancelaNada()
        If EnOtroDominio() Then Return
        ConDatos(Documento("S3DI06", 1, "2024-03-05"), Sub(DB, N)
            N.Abre("/LORSANIX/Documentos/doc_CancelaDoctosEntrada.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtFechaInicial"), "01/01/2001").Llena(N.Nombre("txtFechaFinal"), "02/01/2001").Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
            Assert.DoesNotContain("chkCancela", N.Html)
            N.Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("Seleccionar al menos un documento de ingreso", N.Html)
            N.Llena(N.Nombre("txtFechaInicial"), "06/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("El rango inicial de la fecha de documento debe ser menor o igual al rango final", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoIngreso From DocumentoIngreso Where IDDocumentoIngreso = 'S3DI06'"))
        End Sub)
    End Sub

    ' Outbound document S3DS01 of warehouse 1 to S3DES with line 1 of 12 S3P01 loaded on shipment S3EM01
    ' in state Estado (7 closed and above: shipped).
    Private Shared Function Embarcado(ByVal Estado As Integer) As String
        Return " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin, FechaCaducidad)" &
            " Values ('S3DS01', 1, 1, 1, 'S3DES', 1, 'PED-S301', '2024-03-01', '2024-03-01', '2024-03-02', '2025-03-01');" &
            " Insert Into Embarque (IDEmbarque) Values ('S3EM01');" &
            " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque) Values ('S3EM01', 1, " & Estado & ");" &
            " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEstadoCalidad, IDEmbarque, IDDetalleEmbarque, CantidadRequerida, CantidadSurtida, CantidadCargada)" &
            " Values ('S3DS01', 1, 1, 1, 'S3P01', 'A', 'S3EM01', 1, 12, 12, 12);"
    End Function

    ' doc_DoctoEntradaXDevolucion: from the menu, the shipped outbound document is listed; with
    ' receipt type 9801 its page shows its loaded line, and the chosen line (10 of the 12 returned) makes
    ' the return receipt S3DI09 from supplier S3ORI, pending, with that line.
    <Fact>
    Public Sub DocumentoDeEntradaPorDevolucionDeUnaSalidaEmbarcada()
        If EnOtroDominio() Then Return
        ConDatos(Embarcado(7), Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Documento de entrada por devolución")
            SinError(N)
            ListaYABC.Busca(N, "IDDocumentoSalida", "S3DS01")
            Assert.Contains("S3DS01 PED-S301 1", N.Texto)
            ' The document's link goes to its return page with the receipt type chosen on the list.
            Dim Liga As String = Regex.Match(N.Html, "location.href=""(doc_DoctoEntradaXDevolucionDet.aspx\?IDDocumentoSalida=S3DS01&IDBodega=1&IDCompania=1&IDTipoIngreso=)"" \+ document.Form1.txtIDTipoIngreso.value").Groups(1).Value
            Assert.True(Liga <> "", N.Texto)
            N.Abre("/LORSANIX/Documentos/" & Liga & "9801&NombreTipoIngreso=Ingreso%20S3")
            SinError(N)
            Assert.Contains("S3P01 Caja S3", N.Texto)
            Assert.Equal("12", N.Valor("txtCantidad"))
            N.Llena(N.Nombre("txtIDDocumentoIngreso"), "S3DI09").Llena(N.Nombre("txtOrigenID"), "S3ORI")
            N.Llena(N.Nombre("txtCantidad"), "10").Llena(N.Nombre("chkSelecciona"), "on").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("Exito en la generación del documento de ingreso: S3DI09", N.Html)
            Assert.Equal("9801 S3ORI 1", DB.ObtienePrimerDato("Select Concat(IDTipoIngreso, ' ', IDOrigen, ' ', IDEstadoIngreso) From DocumentoIngreso Where IDDocumentoIngreso = 'S3DI09'"))
            Assert.Equal("S3P01 10", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadPedida + 0) From DetalleIngreso Where IDDocumentoIngreso = 'S3DI09' And IDDetalleIngreso = 1"))
        End Sub)
    End Sub

    ' A document still on an open shipment is not offered; a receipt whose number is taken, or
    ' with no line chosen, is not made.
    <Fact>
    Public Sub DevolucionRepetidaOSinPartidaNoSeCrea()
        If EnOtroDominio() Then Return
        ConDatos(Embarcado(6) & Documento("S3DI09", 1, "2024-03-05"), Sub(DB, N)
            N.Abre("/LORSANIX/Documentos/doc_DoctoEntradaXDevolucion.aspx")
            ListaYABC.Busca(N, "IDDocumentoSalida", "S3DS01")
            Assert.DoesNotContain("S3DS01", N.Texto)
            N.Abre("/LORSANIX/Documentos/doc_DoctoEntradaXDevolucionDet.aspx?IDDocumentoSalida=S3DS01&IDBodega=1&IDCompania=1&IDTipoIngreso=9801&NombreTipoIngreso=Ingreso%20S3")
            SinError(N)
            N.Llena(N.Nombre("txtIDDocumentoIngreso"), "S3DI09").Llena(N.Nombre("txtOrigenID"), "S3ORI").Llena(N.Nombre("chkSelecciona"), "on").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("El documento de ingreso ya existe en el sistema", N.Html)
            N.Llena(N.Nombre("txtIDDocumentoIngreso"), "S3DI10").Llena(N.Nombre("chkSelecciona"), "").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("Seleccionar al menos un producto", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleIngreso Where IDDocumentoIngreso Like 'S3DI%'"))
        End Sub)
    End Sub

    ' doc_AnalisisDoctoIngreso: from the menu, with its nine grids shown, the analysis of supplier
    ' S3ORI's receipts gives the received document's quantities (30 asked, 30 received, none left to
    ' receive, 100%), counts it among the received documents, and shows its pallet in the warehouse with its
    ' quantity; the quantities regroup by supplier.
    <Fact>
    Public Sub AnalisisDeLoRecibidoDelProveedor()
        If EnOtroDominio() Then Return
        ' The received line went onto pallet S3CJ01, still in the warehouse.
        ConDatos(Documento("S3DI05", 3, "2024-03-05") & Recibido("S3DI05", "2024-03-06") &
                 " Insert Into Conjunto (IDConjunto, IDContenedor, IDBodega, IDCompania, IDProducto, IDEstadoCalidad, Cantidad, IDDocumentoIngreso, IDDetalleIngreso)" &
                 " Values ('S3CJ01', 'S3CJ01', 1, 1, 'S3P01', 'A', 30, 'S3DI05', 1)", Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Análisis de documento de ingreso")
            SinError(N)
            For Each Grid As String In New String() {"", "1", "2", "3", "4", "5", "6", "7", "8"}
                N.Llena(N.Nombre("chkVisible" & Grid), "on").Evento(N.Nombre("chkVisible" & Grid))
                SinError(N)
            Next
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDOrigen"), "S3ORI").Clic(N.Nombre("cmdAplicaFiltroT"))
            SinError(N)
            Assert.Contains("S3DI05 REF-S3DI05 S3ORI Proveedor S3 30 30 30 30 0 0 0 100 Registros: 1", Tabla(N, "DGDatos"))
            Assert.Contains("S3DI05 REF-S3DI05 S3ORI Proveedor S3 Sin Destino o Multiples Destinos 1 0 0 1 100 Registros: 1", Tabla(N, "DGDatos1"))
            Assert.True(Tabla(N, "DGDatos8").Contains("S3DI05 REF-S3DI05 S3ORI Proveedor S3 1 0 1 0 1"), Tabla(N, "DGDatos8"))
            Assert.True(Tabla(N, "DGDatos7").Contains("S3DI05 REF-S3DI05 S3ORI Proveedor S3 30"), Tabla(N, "DGDatos7"))
            N.Llena(N.Nombre("rblOpcion"), "3").Evento(N.Nombre("rblOpcion") & "$2")
            SinError(N)
            Assert.Contains("S3ORI Proveedor S3 30 30 30 30 0 0 0 100 Registros: 1", Tabla(N, "DGDatos"))
            Assert.DoesNotContain("S3DI05", Tabla(N, "DGDatos"))
        End Sub)
    End Sub

    ' doc_AnalisisDoctoIngreso: with the company box left empty, the pallets in the warehouse
    ' regroup by product.
    <Fact>
    Public Sub AnalisisSinCompaniaAgrupaPorProducto()
        If EnOtroDominio() Then Return
        ConDatos(Documento("S3DI05", 3, "2024-03-05") & Recibido("S3DI05", "2024-03-06") &
                 " Insert Into Conjunto (IDConjunto, IDContenedor, IDBodega, IDCompania, IDProducto, IDEstadoCalidad, Cantidad, IDDocumentoIngreso, IDDetalleIngreso)" &
                 " Values ('S3CJ01', 'S3CJ01', 1, 1, 'S3P01', 'A', 30, 'S3DI05', 1);" &
                 " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario) Values (1, 1, 'S3P01', 1, 'A', 'S3L1', 1, 1, 0, 30)", Sub(DB, N)
            Try
                N.DesdeMenu("men_IndexManejoFisico", "Análisis de documento de ingreso")
                N.Llena(N.Nombre("chkVisible8"), "on").Evento(N.Nombre("chkVisible8"))
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDCompania"), "").Llena(N.Nombre("txtIDOrigen"), "S3ORI").Clic(N.Nombre("cmdAplicaFiltroT"))
                N.Llena(N.Nombre("rblOpcion8"), "5").Evento(N.Nombre("rblOpcion8") & "$4")
                SinError(N)
                Assert.True(Tabla(N, "DGDatos8").Contains("S3P01 Caja S3 1 0 1 0 1"), Tabla(N, "DGDatos8"))
            Finally
                DB.EjecutaQuery("Delete From InventarioBodega Where IDProducto = 'S3P01'")
            End Try
        End Sub)
    End Sub

    Private Const LimpiaK4 As String = "Delete From DetalleIngreso Where IDDocumentoIngreso Like 'K4%'; Delete From DocumentoIngreso Where IDDocumentoIngreso Like 'K4%';" &
        " Delete From TransDetalleIngreso Where IDDocumentoIngreso Like 'K4%'; Delete From DetalleIngresoRecibido Where IDDocumentoIngreso Like 'K4%'"

    ' doc_IngresoHea: a new receipt, with no adjustment made, is kept without adjustment class or reason.
    <Fact>
    Public Sub DocumentoDeEntradaNuevoSinMotivoDeAjuste()
        If EnOtroDominio() Then Return
        ConDatos("", Sub(DB, N)
            Try
                N.Abre("/LORSANIX/Documentos/doc_IngresoHea.aspx?IDDocumentoIngreso=0&IDBodega=1&IDTipoIngreso=9801&NombreTipoIngreso=Ingreso%20S3")
                N.Llena(N.Nombre("txtDocto"), "K4DI03").Llena(N.Nombre("txtOrigenID"), "S3ORI").Llena(N.Nombre("txtDoctoReferencia"), "FAC-K403").Clic(N.Nombre("cmdAceptar"))
                SinError(N)
                Assert.Equal("- -", DB.ObtienePrimerDato("Select Concat(IsNull(IDClaseMotivoAjuste, '-'), ' ', IsNull(IDMotivoAjuste, '-')) From DocumentoIngreso Where IDDocumentoIngreso = 'K4DI03'"))
            Finally
                DB.EjecutaQuery(LimpiaK4)
            End Try
        End Sub)
    End Sub

    ' doc_AnalisisDoctoIngreso: grouped by destination, S3ORI's received documents give only the
    ' one sent to S3DES; the one without a destination stays out of the groups and the totals.
    <Fact>
    Public Sub AnalisisPorDestinoSinLoQueNoTieneDestino()
        If EnOtroDominio() Then Return
        ConDatos(Documento("K4DI01", 3, "2024-03-05") & Recibido("K4DI01", "2024-03-06") & Documento("K4DI02", 3, "2024-03-05") & Recibido("K4DI02", "2024-03-06") &
                 " Update DocumentoIngreso Set IDDestino = 'S3DES' Where IDDocumentoIngreso = 'K4DI02'", Sub(DB, N)
            Try
                N.DesdeMenu("men_IndexManejoFisico", "Análisis de documento de ingreso")
                N.Llena(N.Nombre("chkVisible"), "on").Evento(N.Nombre("chkVisible"))
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDOrigen"), "S3ORI").Clic(N.Nombre("cmdAplicaFiltroT"))
                N.Llena(N.Nombre("rblOpcion"), "4").Evento(N.Nombre("rblOpcion") & "$3")
                SinError(N)
                Assert.Contains(" S3DES Destino S3 30 30 30 30 0 0 0 100 Registros: 1 Total: 30 ", Tabla(N, "DGDatos"))
            Finally
                DB.EjecutaQuery(LimpiaK4)
            End Try
        End Sub)
    End Sub
End Class
