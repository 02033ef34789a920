Imports System.Text.RegularExpressions
Imports Xunit

' Outbound document jobs through their pages, as user S4USR (the shipped documents,
' the cross-dock and the remission as T1USR): each test makes its own rows (keys starting S4, numbers
' 6100-6199; T1 and 5100-5199) and removes them after.
Public Class DocumentosSalidaTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "S4USR"

    ' Output type 6100 of warehouse 1/company 1 (its picking set-up: quality A), destination S4D and
    ' product S4P; the documents S4DS.. made on the pages go with their lines.
    Private Const Limpia As String = "Delete From TipoSalida Where IDTipoSalida = 6100; Delete From ConfiguracionSurtido Where IDTipoSalida = 6100; Delete From Etiqueta Where IDEtiqueta = 6100;" &
        " Delete From Destino Where IDDestino = 'S4D'; Delete From Producto Where IDCompania = 1 And IDProducto = 'S4P';" &
        " Delete From Conjunto Where IDConjunto Like 'S4C%'; Delete From DetalleSalida Where IDDocumentoSalida Like 'S4DS%'; Delete From DocumentoSalida Where IDDocumentoSalida Like 'S4DS%'"
    Private Shared ReadOnly Datos As String = "Insert Into TipoSalida (IDTipoSalida, Nombre) Values (6100, 'Salida S4');" &
        " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (6100, 'Salida S4', 5, '.txt');" & DatosPrueba.ConfiguracionSurtido(6100, 6100) & ";" &
        " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('S4D', 1, 'Tienda S4');" &
        " Insert Into Producto (IDCompania, IDProducto, Nombre, Volumen) Values (1, 'S4P', 'Caja S4', 0.5)"

    ' doc_DoctosSalida: from the menu, a new outbound document (doc_SalidaHea) goes on to its
    ' lines (doc_SalidaDet), where a line is added, changed and deleted; the header is changed and
    ' deleted from the list's link.
    <Fact>
    Public Sub DocumentoDeSalidaConPartidas()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos,
            Sub(DB)
                Dim N As Navegador = ListaYABC.DesdeElMenu(Usuario, "Documentos de salida", "Documentos/doc_DoctosSalida", "men_IndexManejoFisico")
                N.Abre("/LORSANIX/Documentos/doc_SalidaHea.aspx?IDDocumentoSalida=0&IDBodega=1")
                Assert.Equal("", N.ErrorServidor)
                N.Acepta("txtDocto", "S4DS01", "txtTipoSalidaID", "6100", "txtDestinoID", "S4D", "txtTipoBackOrderID", "1", "txtDoctoReferencia", "S4REF")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Documentos/doc_SalidaDet.aspx", N.Pagina.Split("?"c)(0))
                Assert.Equal("1 6100 S4D S4REF", DB.ObtienePrimerDato("Select Concat(IDBodega, ' ', IDTipoSalida, ' ', IDDestino, ' ', DocumentoReferencia) From DocumentoSalida Where IDDocumentoSalida = 'S4DS01'"))
                N.Acepta("txtProductoID", "S4P", "txtCantidadRequerida", "10", "ddlTipoLote", "Ninguno")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("S4P 10 A 1", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRequerida, ' ', IDEstadoCalidad, ' ', IDEstadoAsignacion) From DetalleSalida Where IDDocumentoSalida = 'S4DS01' And IDDetalleSalida = 1"))
                ' The line chosen in the grid is changed; its detail page shows it.
                N.LigaDelGrid("Seleccionar")
                N.Acepta("txtCantidadRequerida", "12")
                Assert.Contains("Información modificada", N.Html)
                Assert.Equal("12", DB.ObtienePrimerDato("Select CantidadRequerida From DetalleSalida Where IDDocumentoSalida = 'S4DS01' And IDDetalleSalida = 1"))
                Dim Lineas As String = N.Pagina
                N.Sigue("doc_SalidaDetDetalle.aspx")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("S4P 12", N.Valor("txtProductoID") & " " & N.Valor("txtCantidadRequerida"))
                N.Abre("/LORSANIX/" & Lineas)
                N.LigaDelGrid("Seleccionar").Clic(N.Nombre("cmdBorrar"))
                Assert.Contains("Información eliminada", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDProducto From DetalleSalida Where IDDocumentoSalida = 'S4DS01'"))
                ' The header, from the list's link: changed, then deleted (back to the list).
                N.Abre("/LORSANIX/Documentos/doc_DoctosSalida.aspx").Busca("IDDocumentoSalida", "S4DS01").Sigue("IDDocumentoSalida=S4DS01")
                Assert.Equal("S4REF", N.Valor("txtDoctoReferencia"))
                N.Acepta("txtDoctoReferencia", "S4REF2")
                Assert.Contains("Información modificada", N.Html)
                Assert.Equal("S4REF2", DB.ObtienePrimerDato("Select DocumentoReferencia From DocumentoSalida Where IDDocumentoSalida = 'S4DS01'"))
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("Documentos/doc_DoctosSalida.aspx", N.Pagina)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDDocumentoSalida From DocumentoSalida Where IDDocumentoSalida = 'S4DS01'"))
            End Sub)
    End Sub

    ' doc_SalidaHea, doc_SalidaDet: a start date after the end date, or a lot type with no lot,
    ' are refused and nothing is written.
    <Fact>
    Public Sub FechasYLoteSeValidan()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos & "; Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, FechaDocumento, FechaInicio, FechaFin)" &
                          " Values ('S4DS02', 1, 1, 6100, 'S4D', 1, '2024-03-05', '2024-03-05', '2024-03-06')",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Documentos/doc_SalidaHea.aspx?IDDocumentoSalida=0&IDBodega=1&IDTipoSalida=6100")
                N.Acepta("txtDocto", "S4DS03", "txtDestinoID", "S4D", "txtTipoBackOrderID", "1", "txtFechaInicio", "10/03/2024", "txtFechaFin", "09/03/2024")
                Assert.Contains("La fecha de inicio debe ser menor o igual a la fecha fin", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDDocumentoSalida From DocumentoSalida Where IDDocumentoSalida = 'S4DS03'"))
                N.Abre("/LORSANIX/Documentos/doc_SalidaDet.aspx?IDDocumentoSalida=S4DS02")
                N.Acepta("txtProductoID", "S4P", "txtCantidadRequerida", "5", "ddlTipoLote", "LoteProveedor", "txtLote", "")
                Assert.Contains("Falta valor en Lote", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleSalida Where IDDocumentoSalida = 'S4DS02'"))
            End Sub)
    End Sub

    ' doc_SalidaDetInventario: the stock pop-up shows the product's stock by lot; the quantity
    ' typed on a row becomes a line of the document with that lot; with none typed nothing is added.
    <Fact>
    Public Sub InventarioDisponibleAgregaPartida()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos & "; Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, FechaDocumento, FechaInicio, FechaFin)" &
                          " Values ('S4DS04', 1, 1, 6100, 'S4D', 1, '2024-03-05', '2024-03-05', '2024-03-06');" &
                          " Insert Into Conjunto (IDConjunto, IDContenedor, IDBodega, IDCompania, IDProducto, Cantidad, IDEstadoCalidad, LoteProveedor, IDTipoContenedor, IDUnidadMedida)" &
                          " Values ('S4C1', 'S4C1', 1, 1, 'S4P', 30, 'A', 'S4LP', 1, 'PZA')",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Documentos/doc_SalidaDet.aspx?IDDocumentoSalida=S4DS04").Llena(N.Nombre("txtProductoID"), "S4P")
                N.Abre(N.Ventana("cmdInventarioDisponible", "txtProductoID", "S4P"))
                Assert.True(N.ErrorServidor = "", N.Pagina & Left(N.ErrorServidor, 1500))
                Assert.Contains("S4LP A", N.Texto)
                N.Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("Seleccionar al menos un registro", N.Html)
                N.Llena(N.Nombre("txtCantidad"), "8").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("Información agregada", N.Html)
                Assert.Equal("S4P 8 S4LP LoteProveedor 1", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRequerida, ' ', Lote, ' ', IDTipoLote, ' ', IDTipoContenedor) From DetalleSalida Where IDDocumentoSalida = 'S4DS04'"))
            End Sub)
    End Sub

    ' Output type 6108 that makes documents from pallets (automatic document, shipment building and
    ' distribution on; type 6100 does not), client S4CD and container S4C08: one pallet of 12
    ' S4P in location 6108, received with document S4DI08.
    Private Shared Function DatosPallet() As String
        Return Datos & "; Insert Into TipoSalida (IDTipoSalida, Nombre, Fraccionar) Values (6108, 'Salida pallet S4', 'NO');" &
            DatosPrueba.ConfiguracionSurtido(6108, 6100, CreaDocumentoAutomatico:="SI", ArmadoEmbarque:="SI", DistribucionSalida:="SI") & ";" &
            " Insert Into ClienteDestino (IDClienteDestino, IDCompania, Nombre) Values ('S4CD', 1, 'Cliente S4');" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDSector, IDPasillo, IDLado, PosX, PosY, IDUsoUbicacion, NombreUbicacion) Values (1, 6108, 1, 'S4', 1, 1, 1, 1, 'S4-UB-08');" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDCondicionIngreso) Values ('S4DI08', 1, 1, 1, 3, 1);" &
            " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida) Values ('S4DI08', 1, 1, 'S4P', 12);" &
            " Insert Into Conjunto (IDConjunto, IDContenedor, IDBodega, IDCompania, IDProducto, IDDocumentoIngreso, IDDetalleIngreso, IDUbicacion, Cantidad, IDEstadoCalidad, LoteInterno, IDTipoContenedor, IDUnidadMedida)" &
            " Values ('S4C08', 'S4C08', 1, 1, 'S4P', 'S4DI08', 1, 6108, 12, 'A', 'S4L08', 1, 'PZA')"
    End Function

    Private Const LimpiaPallet As String = Limpia & "; Delete From TipoSalida Where IDTipoSalida = 6108; Delete From ConfiguracionSurtido Where IDTipoSalida = 6108;" &
        " Delete From ClienteDestino Where IDClienteDestino = 'S4CD'; Delete From Ubicacion Where IDBodega = 1 And IDUbicacion = 6108;" &
        " Delete From DocumentoIngreso Where IDDocumentoIngreso = 'S4DI08'; Delete From DetalleIngreso Where IDDocumentoIngreso = 'S4DI08'"

    ' doc_SalidaPalletXDestino searched by container S4C08 (the container row shown), with Marca
    ' ticked or not, the type Tipo, destination S4D, client S4CD and document Documento: Genera salida.
    Private Shared Function GeneraSalida(ByVal Marca As String, ByVal Tipo As String, ByVal Documento As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.Abre("/LORSANIX/Documentos/doc_SalidaPalletXDestino.aspx")
        N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDContenedor"), "S4C08").Clic(N.Nombre("cmdAceptar"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Contains("S4C08 S4P", N.Texto)
        N.Llena(N.Nombre("Checkbox2"), Marca).Llena(N.Nombre("txtIDTipoSalida"), Tipo).Llena(N.Nombre("txtIDDestinoSalida"), "S4D")
        N.Llena(N.Nombre("txtClienteDestinoID"), "S4CD").Llena(N.Nombre("txtIDDocumentoSalida"), Documento).Clic(N.Nombre("cmdGeneraSalida"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Return N
    End Function

    ' The shipment made for the document Documento (found through its line) is removed with it.
    Private Shared Sub QuitaEmbarque(ByVal DB As DBNew_Class, Optional ByVal Documento As String = "S4DS08")
        Dim Embarque As String = DB.ObtienePrimerDato("Select IDEmbarque From DetalleSalida Where IDDocumentoSalida = '" & Documento & "'")
        If Embarque <> "" Then DB.EjecutaQuery("Delete From DetalleEmbarque Where IDEmbarque = '" & Embarque & "'; Delete From Embarque Where IDEmbarque = '" & Embarque & "'")
    End Sub

    ' The cross-dock's own rows (user T1USR, keys starting T1): on the pallet rows of DatosPallet, pallets
    ' T1C01 (12 S4P for destination S4D) and T1C02 (5 S4P for destination T1D2) received with S4DI08 at
    ' location 6108, destination S4D in zone 5100 (a shipment takes only documents of a zoned
    ' destination), and shipment T1E01 (warehouse 1, shipment type 1, picked 05/03/2024) with its
    ' detail 1 just created.
    Private Const UsuarioCruce As String = "T1USR"
    Private Shared Function DatosCruce() As String
        Return DatosPallet() & "; Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('T1D2', 1, 'Tienda T1');" &
            " Insert Into Zona (IDZona, Nombre) Values (5100, 'Zona T1'); Update Destino Set IDZona = 5100 Where IDDestino = 'S4D';" &
            " Insert Into Conjunto (IDConjunto, IDContenedor, IDBodega, IDCompania, IDProducto, IDDocumentoIngreso, IDDetalleIngreso, IDUbicacion, Cantidad, IDEstadoCalidad, LoteInterno, IDTipoContenedor, IDUnidadMedida, IDDestino)" &
            " Values ('T1C01', 'T1C01', 1, 1, 'S4P', 'S4DI08', 1, 6108, 12, 'A', 'T1L01', 1, 'PZA', 'S4D'), ('T1C02', 'T1C02', 1, 1, 'S4P', 'S4DI08', 1, 6108, 5, 'A', 'T1L02', 1, 'PZA', 'T1D2');" &
            " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque, FechaSurtido, FechaEntrega) Values ('T1E01', 1, 1, 1, '2024-03-05 10:00:00', '2024-03-06 10:00:00');" &
            " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega) Values ('T1E01', 1, 1, 1)"
    End Function

    Private Const LimpiaCruce As String = LimpiaPallet & "; Delete From Conjunto Where IDConjunto Like 'T1C%'; Delete From Destino Where IDDestino = 'T1D2'; Delete From Zona Where IDZona = 5100;" &
        " Delete From DetalleSalida Where IDDocumentoSalida Like 'T1DS%'; Delete From DocumentoSalida Where IDDocumentoSalida Like 'T1DS%';" &
        " Delete From DetalleEmbarque Where IDEmbarque = 'T1E01'; Delete From Embarque Where IDEmbarque = 'T1E01'"

    ' The page Pagina of pallets (warehouse 1) searched by container Pallet (its row shown); with Marca
    ' ticked or not, output type Tipo, destination S4D and document Documento: Genera salida.
    Private Shared Function SalidaDePallet(ByVal Pagina As String, ByVal Pallet As String, ByVal Marca As String, ByVal Tipo As String, ByVal Documento As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(UsuarioCruce)
        N.Abre(Pagina)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDContenedor"), Pallet).Clic(N.Nombre("cmdAceptar"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Contains(Pallet & " S4DI08 S4P", N.Texto)
        N.Llena(N.Nombre("Checkbox2"), Marca).Llena(N.Nombre("txtIDTipoSalida"), Tipo).Llena(N.Nombre("txtIDDestinoSalida"), "S4D")
        Return N.Llena(N.Nombre("txtIDDocumentoSalida"), Documento).Clic(N.Nombre("cmdGeneraSalida1"))
    End Function

    ' doc_DoctoCruceAnden opened for shipment T1E01's detail 1, as the shipment detail's Cruce de andén
    ' button opens it (done, the page goes on to that shipment detail).
    Private Const Cruce As String = "/LORSANIX/Documentos/doc_DoctoCruceAnden.aspx?IDEmbarque=T1E01&IDDetalleEmbarque=1"

    ' doc_DoctoCruceAnden: the menu's Cruce de andén line names the page, which opens only for a
    ' shipment detail; pallet T1C01 received for S4D becomes outbound document T1DS01 with a line of
    ' its 12 units on shipment T1E01's detail 1, now scheduled, and the page goes back to that
    ' shipment detail (sld_ArmaEmbarqueDet).
    <Fact>
    Public Sub CruceDeAndenAgregaDocumentoAlEmbarque()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioCruce, LimpiaCruce, DatosCruce(),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioCruce).Abre("/LORSANIX/Menu/men_IndexManejoFisico.aspx")
                Assert.Contains("<a href=""/LORSANIX/Documentos/doc_DoctoCruceAnden.aspx"">Cruce de andén</a>", N.Html)
                N = SalidaDePallet(Cruce, "T1C01", "on", "6108", "T1DS01")
                Assert.StartsWith("Salidas/sld_ArmaEmbarqueDet.aspx?EmbarqueID=T1E01&DetalleEmbarqueID=1&BodegaID=1&TipoEmbarqueID=1&Actualiza=SI", N.Pagina)
                Assert.Equal("6108 S4D 1", DB.ObtienePrimerDato("Select Concat(IDTipoSalida, ' ', IDDestino, ' ', IDTipoBackOrder) From DocumentoSalida Where IDDocumentoSalida = 'T1DS01'"))
                Assert.Equal("S4P 12 T1L01 T1E01 1", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRequerida, ' ', Lote, ' ', IDEmbarque, ' ', IDDetalleEmbarque) From DetalleSalida Where IDDocumentoSalida = 'T1DS01'"))
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'T1E01' And IDDetalleEmbarque = 1"))
            End Sub)
    End Sub

    ' A pallet of another destination, a pallet already on an outbound document (T1DS02 holds
    ' T1C01's lot) or an output type that does not make documents from pallets: refused, no document is
    ' made and the shipment detail stays as it was.
    <Fact>
    Public Sub CruceDeAndenOtroDestinoPalletUsadoOTipoQueNoLoAcepta()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioCruce, LimpiaCruce, DatosCruce() & "; Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('T1DS02', 1, 1, 6100, 'S4D');" &
                          " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida, Lote) Values ('T1DS02', 1, 1, 1, 'S4P', 12, 'T1L01')",
            Sub(DB)
                Assert.Contains("El pallet/contenedor T1C02 pertenece al destino T1D2 que es diferente al destino del documento de salida a crear que es S4D", SalidaDePallet(Cruce, "T1C02", "on", "6108", "T1DS01").Html)
                Assert.Contains("El pallet T1C01 ya esta asociado al documento de salida T1DS02", SalidaDePallet(Cruce, "T1C01", "on", "6108", "T1DS01").Html)
                Assert.Contains("El tipo de salida no acepta crear un documento de salida apartir de un pallet/contenedor", SalidaDePallet(Cruce, "T1C01", "on", "6100", "T1DS01").Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDDocumentoSalida From DocumentoSalida Where IDDocumentoSalida = 'T1DS01'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'T1E01' And IDDetalleEmbarque = 1"))
            End Sub)
    End Sub

    ' The shipped outbound document T1DS01: pallet T1C01 taken by the cross-dock onto shipment T1E01
    ' (picked 05/03/2024), its product S4P of type and sales line 5100 (the inquiry reads both).
    Private Shared Function Embarcado(ByVal DB As DBNew_Class) As Navegador
        DB.EjecutaQuery("Insert Into TipoProducto (IDTipoProducto, Nombre) Values (5100, 'Tipo T1'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (5100, 'Linea T1');" &
                        " Update Producto Set IDTipoProducto = 5100, IDLineaVenta = 5100 Where IDCompania = 1 And IDProducto = 'S4P'")
        Dim N As Navegador = SalidaDePallet(Cruce, "T1C01", "on", "6108", "T1DS01")
        Assert.Equal("T1E01", DB.ObtienePrimerDato("Select IDEmbarque From DetalleSalida Where IDDocumentoSalida = 'T1DS01'"))
        Return N
    End Function

    Private Const LimpiaEmbarcado As String = LimpiaCruce & "; Delete From TipoProducto Where IDTipoProducto = 5100; Delete From LineaVenta Where IDLineaVenta = 5100"

    ' doc_DoctoSalEmbarcado: warehouse 1, destination S4D, the dates Inicial to Final: Aplicar filtro.
    Private Shared Function Embarcados(ByVal N As Navegador, ByVal Inicial As String, ByVal Final As String) As Navegador
        N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDDestino"), "S4D").Llena(N.Nombre("txtFechaInicial"), Inicial).Llena(N.Nombre("txtFechaFinal"), Final)
        Return N.Clic(N.Nombre("cmdAplicaFiltro"))
    End Function

    ' doc_DoctoSalEmbarcado: from the menu, the documents shipped to S4D on 05/03/2024 show
    ' T1DS01 with its 12 units, by document, by line and by destination; with "Con cantidad surtida"
    ' (nothing picked yet) it is not shown.
    <Fact>
    Public Sub DocumentoEmbarcadoPorFechaYAgrupado()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioCruce, LimpiaEmbarcado, DatosCruce(),
            Sub(DB)
                Embarcado(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioCruce).DesdeMenu("men_IndexManejoFisico", "Documentos de salida embarcados")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Embarcados(N, "05/03/2024", "05/03/2024")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.True(N.Texto.Contains("T1DS01 T1DS01 Sin Origen S4D Tienda S4 0 12 0 0 0"), N.Texto)
                Assert.Contains("Registros: 1", N.Texto)
                N.Llena(N.Nombre("rblOpcion"), "2").Evento(N.Nombre("rblOpcion") & "$1")
                Assert.True(N.Texto.Contains("T1DS01 T1DS01 1 Sin Origen S4D Tienda S4 S4P Caja S4 T1E01 1 0 12"), N.Texto)
                N.Llena(N.Nombre("rblOpcion"), "4").Evento(N.Nombre("rblOpcion") & "$3")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.True(N.Texto.Contains("S4D Tienda S4 0 12"), N.Texto)
                N.Llena(N.Nombre("rblOpcion1"), "1").Evento(N.Nombre("rblOpcion1") & "$1")
                Assert.DoesNotContain("showErrorScript", N.Html)
                Assert.DoesNotContain("Tienda S4 0 12", N.Texto)
            End Sub)
    End Sub

    ' A range whose final date is missing or before the initial one is refused with its
    ' message; a range without the shipment's pick date does not show its document.
    <Fact>
    Public Sub RangoDeFechasDeEmbarcadosSeValida()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioCruce, LimpiaEmbarcado, DatosCruce(),
            Sub(DB)
                Embarcado(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioCruce).Abre("/LORSANIX/Documentos/doc_DoctoSalEmbarcado.aspx")
                Assert.Contains("Falta la fecha final", Embarcados(N, "05/03/2024", "").Html)
                Assert.Contains("La fecha inicial debe ser menor o igual a la fecha final", Embarcados(N, "05/03/2024", "04/03/2024").Html)
                Embarcados(N, "06/03/2024", "07/03/2024")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.DoesNotContain("T1DS01", N.Texto)
            End Sub)
    End Sub

    ' On the cross-dock's rows, dock location 5100 (use 3, Anden) holding pallets T1C03 (7 S4P for S4D)
    ' and T1C04 (3 S4P for T1D2): the pallets a remission takes.
    Private Shared Function DatosRemision() As String
        Return DatosCruce() & "; Insert Into Ubicacion (IDBodega, IDUbicacion, IDSector, IDPasillo, IDLado, PosX, PosY, IDUsoUbicacion, NombreUbicacion) Values (1, 5100, 1, 'T1', 1, 1, 1, 3, 'T1-AN-01');" &
            " Insert Into Conjunto (IDConjunto, IDContenedor, IDBodega, IDCompania, IDProducto, IDDocumentoIngreso, IDDetalleIngreso, IDUbicacion, Cantidad, IDEstadoCalidad, LoteInterno, IDTipoContenedor, IDUnidadMedida, IDDestino)" &
            " Values ('T1C03', 'T1C03', 1, 1, 'S4P', 'S4DI08', 1, 5100, 7, 'A', 'T1L03', 1, 'PZA', 'S4D'), ('T1C04', 'T1C04', 1, 1, 'S4P', 'S4DI08', 1, 5100, 3, 'A', 'T1L04', 1, 'PZA', 'T1D2')"
    End Function

    Private Const LimpiaRemision As String = LimpiaCruce & "; Delete From Ubicacion Where IDBodega = 1 And IDUbicacion = 5100"

    Private Const Remision As String = "/LORSANIX/Documentos/doc_SalidaPalletXDestinoRemision.aspx"

    ' doc_SalidaPalletXDestinoRemision: only the pallets at a dock are offered (T1C03, T1C04, not
    ' S4C08 nor T1C01 in a storage location); the ticked T1C03 becomes outbound document T1DS03 for S4D
    ' with a line of its 7 units, put on a new shipment (output type 6108 builds shipments).
    <Fact>
    Public Sub RemisionDePalletEnAnden()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioCruce, LimpiaRemision, DatosRemision(),
            Sub(DB)
                Try
                    Dim N As Navegador = Navegador.Firmado(UsuarioCruce).Abre(Remision)
                    N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDProducto"), "S4P").Clic(N.Nombre("cmdAceptar"))
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Assert.True(N.Texto.Contains("T1C03 S4DI08 S4P Caja S4 7 5100 S4D") AndAlso N.Texto.Contains("T1C04"), N.Texto)
                    Assert.DoesNotContain("S4C08", N.Texto)
                    Assert.DoesNotContain("T1C01", N.Texto)
                    N = SalidaDePallet(Remision, "T1C03", "on", "6108", "T1DS03")
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Dim Embarque As String = DB.ObtienePrimerDato("Select IDEmbarque From DetalleSalida Where IDDocumentoSalida = 'T1DS03'")
                    Assert.NotEqual("", Embarque)
                    Assert.Contains("Exito en la liberacion del embarque: " & Embarque, N.Html)
                    Assert.Equal("6108 S4D", DB.ObtienePrimerDato("Select Concat(IDTipoSalida, ' ', IDDestino) From DocumentoSalida Where IDDocumentoSalida = 'T1DS03'"))
                    Assert.Equal("S4P 7 T1L03 1", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRequerida, ' ', Lote, ' ', IDDetalleEmbarque) From DetalleSalida Where IDDocumentoSalida = 'T1DS03'"))
                    Assert.Equal("1 1", DB.ObtienePrimerDato("Select Concat(IDBodega, ' ', IDTipoEmbarque) From Embarque Where IDEmbarque = '" & Embarque & "'"))
                Finally
                    QuitaEmbarque(DB, "T1DS03")
                End Try
            End Sub)
    End Sub

    ' doc_SalidaPalletXDestinoRemision: nothing ticked, or a pallet of another destination:
    ' refused, no document is made.
    <Fact>
    Public Sub RemisionSinMarcaUOtroDestino()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioCruce, LimpiaRemision, DatosRemision(),
            Sub(DB)
                Assert.Contains("Seleccionar al menos un pallet/contenedor", SalidaDePallet(Remision, "T1C03", "", "6108", "T1DS03").Html)
                Assert.Contains("El pallet/contenedor T1C04 pertenece al destino T1D2 que es diferente al destino del documento de salida a crear que es S4D", SalidaDePallet(Remision, "T1C04", "on", "6108", "T1DS03").Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDDocumentoSalida From DocumentoSalida Where IDDocumentoSalida = 'T1DS03'"))
            End Sub)
    End Sub

    ' doc_SalidaPalletXDestinoRemision, doc_SalidaPalletXDestino: with output type 6108 set to
    ' build no shipment, the ticked pallet still becomes its outbound document (T1DS03 of T1C03's 7
    ' units, T1DS01 of T1C01's 12) and the page shows no server error.
    <Fact>
    Public Sub SalidaDePalletSinArmadoDeEmbarque()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioCruce, LimpiaRemision, DatosRemision() & "; Update ConfiguracionSurtido Set ArmadoEmbarque = 'NO' Where IDTipoSalida = 6108",
            Sub(DB)
                Dim N As Navegador = SalidaDePallet(Remision, "T1C03", "on", "6108", "T1DS03")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("S4P 7", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRequerida) From DetalleSalida Where IDDocumentoSalida = 'T1DS03'"))
                N = Navegador.Firmado(UsuarioCruce).Abre("/LORSANIX/Documentos/doc_SalidaPalletXDestino.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDContenedor"), "T1C01").Clic(N.Nombre("cmdAceptar"))
                N.Llena(N.Nombre("Checkbox2"), "on").Llena(N.Nombre("txtIDTipoSalida"), "6108").Llena(N.Nombre("txtIDDestinoSalida"), "S4D")
                N.Llena(N.Nombre("txtClienteDestinoID"), "S4CD").Llena(N.Nombre("txtIDDocumentoSalida"), "T1DS01").Clic(N.Nombre("cmdGeneraSalida"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("S4P 12", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRequerida) From DetalleSalida Where IDDocumentoSalida = 'T1DS01'"))
            End Sub)
    End Sub

    ' doc_SalidaPalletXDestino: from the menu, the container's content opens (doc_DetalleContenedorSalida);
    ' the ticked container becomes outbound document S4DS08 for destination S4D with a line of its 12
    ' units, on a shipment.
    <Fact>
    Public Sub SalidaDePalletPorDestino()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaPallet, DatosPallet(),
            Sub(DB)
                Try
                    Dim N As Navegador = ListaYABC.DesdeElMenu(Usuario, "Documento de salida de pallet/contenedor", "Documentos/doc_SalidaPalletXDestino", "men_IndexManejoFisico")
                    N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDContenedor"), "S4C08").Clic(N.Nombre("cmdAceptar"))
                    N.Sigue("doc_DetalleContenedorSalida.aspx?IDContenedor=S4C08")
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("S4C08 S4P Caja S4 12 A S4L08", N.Texto)
                    N = GeneraSalida("on", "6108", "S4DS08")
                    Assert.Contains("S4DS08", N.Html)
                    Assert.Equal("6108 S4D S4CD", DB.ObtienePrimerDato("Select Concat(IDTipoSalida, ' ', IDDestino, ' ', IDClienteDestino) From DocumentoSalida Where IDDocumentoSalida = 'S4DS08'"))
                    Assert.Equal("S4P 12", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRequerida) From DetalleSalida Where IDDocumentoSalida = 'S4DS08'"))
                    Assert.NotEqual("", DB.ObtienePrimerDato("Select IDEmbarque From DetalleSalida Where IDDocumentoSalida = 'S4DS08'"))
                Finally
                    QuitaEmbarque(DB)
                End Try
            End Sub)
    End Sub

    ' Nothing ticked, a document id already taken, or an output type that does not make
    ' documents from pallets: refused, no document is made.
    <Fact>
    Public Sub SalidaDePalletSinMarcaRepetidaOTipoQueNoLaAcepta()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaPallet, DatosPallet() & "; Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('S4DS09', 1, 1, 6100, 'S4D')",
            Sub(DB)
                Assert.Contains("Seleccionar al menos un pallet/contenedor", GeneraSalida("", "6108", "S4DS08").Html)
                Assert.Contains("El documento de salida ya existe en el sistema", GeneraSalida("on", "6108", "S4DS09").Html)
                Assert.Contains("El tipo de salida no acepta crear un documento de salida apartir de un pallet/contenedor", GeneraSalida("on", "6100", "S4DS08").Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDDocumentoSalida From DocumentoSalida Where IDDocumentoSalida = 'S4DS08'"))
            End Sub)
    End Sub

    ' doc_SalidaPalletXDestino: container S4C08 held for destination S4X, ticked for a document to
    ' S4D, is refused with its message and no document is made.
    <Fact>
    Public Sub SalidaDePalletDeOtroDestinoSeRechaza()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaPallet, DatosPallet() & "; Update Conjunto Set IDDestino = 'S4X' Where IDConjunto = 'S4C08'",
            Sub(DB)
                Try
                    Assert.Contains("El pallet/contenedor S4C08 pertenece al destino S4X que es diferente al destino del documento de salida a crear que es S4D", GeneraSalida("on", "6108", "S4DS08").Html)
                    Assert.Equal("", DB.ObtienePrimerDato("Select IDDocumentoSalida From DocumentoSalida Where IDDocumentoSalida = 'S4DS08'"))
                Finally
                    QuitaEmbarque(DB)
                End Try
            End Sub)
    End Sub
End Class
