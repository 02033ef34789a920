Imports System.Text.RegularExpressions
Imports Xunit

' Shipment loading jobs through their pages, as user T6USR reaches them from the
' physical-handling menu, on the small shipment of DatosSalida (prefix T6, numbers 5600 and 5601):
' released and picked with the program's own pages before the loading pages read it.
Public Class SalidasCargaTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T6USR"
    Private Const Menu As String = "/LORSANIX/Menu/men_IndexManejoFisico.aspx"
    Private Shared ReadOnly Limpia As String = DatosSalida.BorraEmbarque("T6", 5600, Usuario)

    ' The shipment T6EMB/1 of DatosSalida with its alerts off, released and picked on the web (state
    ' 6: picked, loading), or closed too (state 7) when Cierra. Its document line is sub-line 1, as the
    ' program numbers them, and its pallet T6C1 is its own container.
    Private Shared Sub EmbarqueSurtido(ByVal DB As DBNew_Class, ByVal Cierra As Boolean)
        DB.EjecutaQuery(Limpia)
        DB.EjecutaQuery(DatosSalida.Embarque("T6", 5600, Usuario))
        DB.EjecutaQuery("Update DetalleSalida Set IDSubDetalleSalida = 1 Where IDDocumentoSalida = 'T6DS'; Update DetalleAsignaExistencia Set IDSubDetalleSalida = 1 Where IDDocumentoSalida = 'T6DS';" &
            " Update Conjunto Set IDContenedor = 'T6C1' Where IDConjunto = 'T6C1'")
        DB.EjecutaQuery("Update ConfiguracionSurtido Set EnviarAlerta = 'NO', SurtidoEmbarque = 'SI', CierreEmbarque = '" & If(Cierra, "SI", "NO") & "' Where IDTipoSalida = 5600")
        DatosSalida.Libera("T6", Usuario)
        DatosSalida.Surte("T6", Usuario, Sub() Return)
        Assert.Equal(If(Cierra, "7", "6"), DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'T6EMB' And IDDetalleEmbarque = 1"))
    End Sub

    ' The address of the menu's link whose text is Texto.
    Private Shared Function Liga(ByVal N As Navegador, ByVal Texto As String) As String
        N.Abre(Menu)
        Dim M As Match = Regex.Match(N.Html, "<a href=""([^""]+)"">" & Regex.Escape(Texto) & "</a>")
        Assert.True(M.Success, N.Texto)
        Return Web.HttpUtility.HtmlDecode(M.Groups(1).Value)
    End Function

    ' The text of the grid's footer row (Registros, count, Total, total).
    Private Shared Function Pie(ByVal N As Navegador) As String
        Dim Filas As MatchCollection = Regex.Matches(N.Html, "<tr[^>]*>[\s\S]*?</tr>")
        Return Regex.Replace(Web.HttpUtility.HtmlDecode(Regex.Replace(Filas(Filas.Count - 1).Value, "<[^>]+>", " ")), "\s+", " ").Trim()
    End Function

    ' Opens the loading guide Pagina (by pallet set or by container) of shipment Embarque/1 as the
    ' closing page opens it, and checks it shows the row starting with Fila and, in its footer, one
    ' row and the total Total.
    Private Shared Sub Guia(ByVal N As Navegador, ByVal Pagina As String, ByVal Embarque As String, ByVal Fila As String, ByVal Total As String)
        N.Abre("/LORSANIX/Salidas/" & Pagina & ".aspx?IDEmbarque=" & Embarque & "&IDDetalleEmbarque=1&Vista=SI")
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Contains(Fila, N.Html)
        Assert.Equal("Registros: 1 Total: " & Total, Pie(N))
    End Sub

    ' The loading guide of the picked shipment, from the menu's page with the shipment the
    ' closing page passes: by pallet set the pallet T6C1 picked for document T6DS with its quantity
    ' and total; by container the same pallet as its own container.
    <Fact>
    Public Sub GuiaDeEmbarquePorConjuntoYPorContenedor()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Try
            EmbarqueSurtido(DB, False)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            Assert.Equal("/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx", Liga(N, "Guía de embarque por conjunto"))
            Guia(N, "sld_ReporteGuiaEmbarqueXConjunto", "T6EMB", "<td>T6C1</td><td>T6DS</td><td>1</td>", "10")
            Assert.Contains("Anden T6", N.Html)
            Guia(N, "sld_ReporteGuiaEmbarquexContenedor", "T6EMB", "<td>T6C1</td><td>T6DS</td><td>T6REF</td>", "10")
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Once the shipment is closed the guide reads the pallets from the history; a shipment
    ' detail that does not exist shows the page's error and no rows.
    <Fact>
    Public Sub GuiaDeEmbarqueCerradoYDetalleInexistente()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Try
            EmbarqueSurtido(DB, True)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            Guia(N, "sld_ReporteGuiaEmbarqueXConjunto", "T6EMB", "<td>T6C1</td><td>T6DS</td><td>1</td>", "10")
            N.Abre("/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx?IDEmbarque=T6EMB&IDDetalleEmbarque=2&Vista=SI")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.DoesNotContain("T6C1", N.Html)
            Assert.Contains("Falta información en la entidad DetalleEmbarque", DatosSalida.Aviso(N))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
    ' The yard of warehouse 5650 (DatosMovimiento's pallet fixture): pallet T6T1 (6 of
    ' T6P1) in container T6K1 at yard location 5650, free dock 1 at location 5651, output type 5650,
    ' destination T6DC, and the warehouse's shipment, outbound document, master label and pallet
    ' sequences.
    Private Shared ReadOnly Patio As String = DatosMovimiento.Tarima(5650, "T6", Nothing) &
        " Update Ubicacion Set IDUsoUbicacion = 5 Where IDBodega = 5650; Update Conjunto Set IDContenedor = 'T6K1' Where IDConjunto = 'T6T1';" &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (5650, 5651, 5650, 1, 1, 'P1', 1, 1, 5650, 5650, 2, 1, 1, 2, 1, 10, 'ANDEN-T6');" &
        " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, PesoMaximo, VolumenMaximo, CargaPiso) Values (5650, 1, 4, 1, 2, 1, 'Anden T6', 1000, 1000, 'NO');" &
        " Insert Into UbicacionAnden (IDBodega, IDUbicacion, IDAnden) Values (5650, 5651, 1);" &
        " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (5650, 'Salida T6'); Insert Into Destino (IDDestino, IDCompania, Nombre, RazonSocial) Values ('T6DC', 1, 'Cliente T6', 'Cliente T6');" &
        " Insert Into SecuenciaEmbarque (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (5650, 1, 5650, 0, '2024-01-01', 'T6E', 0);" &
        " Insert Into SecuenciaDocumentoSalida (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (5650, 1, 5650, 0, '2024-01-01', 'T6S', 0);" &
        " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (5650, 1, 5650, 0, '2024-01-01', 'T6N', 0);" &
        " Insert Into SecuenciaEtiquetaMaestra (IDBodega, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (5650, 1, 0, '2024-01-01', 'T6M', 0)"

    ' Removes the yard of Patio and what container picking made in warehouse 5650.
    Private Shared ReadOnly BorraPatio As String = DatosMovimiento.BorraTarima(5650, "T6", Nothing) &
        " Delete From Anden Where IDBodega = 5650; Delete From UbicacionAnden Where IDBodega = 5650; Delete From TipoSalida Where IDTipoSalida = 5650; Delete From Destino Where IDDestino = 'T6DC';" &
        " Delete From SecuenciaEmbarque Where IDBodega = 5650; Delete From SecuenciaDocumentoSalida Where IDBodega = 5650; Delete From SecuenciaConjunto Where IDBodega = 5650;" &
        " Delete From SecuenciaEtiquetaMaestra Where IDBodega = 5650; Delete From EtiquetaMaestra Where IDBodega = 5650; Delete From ConjuntoTarea Where IDBodega = 5650;" &
        " Delete From RegistroSurtido Where IDEmbarque In (Select IDEmbarque From Embarque Where IDBodega = 5650); Delete From DetalleSalida Where IDDocumentoSalida In (Select IDDocumentoSalida From DocumentoSalida Where IDBodega = 5650);" &
        " Delete From DocumentoSalida Where IDBodega = 5650; Delete From DetalleEmbarque Where IDBodega = 5650; Delete From Embarque Where IDBodega = 5650"

    ' From the menu's container picking, the yard of warehouse 5650 filtered, container T6K1 chosen
    ' with the movement Movimiento (0 whole container, 1 in units, 2 into storage) and applied.
    Private Shared Function EligeContenedor(ByVal Movimiento As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.Abre(Liga(N, "Surtido de contenedores"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), "5650").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Contains("<td>T6T1</td><td>T6P1</td>", N.Html)
        N.LigaDelGrid("T6K1")
        Assert.Equal("T6T1", N.Valor("txtIDConjuntoASurtir"))
        N.Llena(N.Nombre("rblTipoMovimiento"), Movimiento).Clic(N.Nombre("cmdAplicaMovimiento"))
        Return N
    End Function

    ' Container T6K1 picked in units on the web with plates and dock 1: a shipment in state 6
    ' (picked, loading) with its outbound document, the pallet taken to the dock under a new master
    ' label, the dock occupied and the yard empty; the loading guide by container shows it.
    <Fact>
    Public Sub SurtidoDeContenedorHastaLaGuia()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraPatio, Patio,
            Sub(DB)
                Dim N As Navegador = EligeContenedor("1")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("Salidas/sld_SurtidoContenedorSC.aspx?IDConjunto=T6T1&IDTipoEmbarque=1", N.Pagina)
                Assert.Equal("6", N.Valor("txtCantidad"))
                N.Acepta("txtIDTipoSalida", "5650", "txtIDDestino", "T6DC", "txtDoctoReferencia", "T6REF", "txtPlacas", "T6PLACA", "txtIDAnden", "1")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.True(N.Pagina = "Salidas/sld_SurtidoContenedor.aspx", DatosSalida.Aviso(N))
                Assert.DoesNotContain("T6T1", N.Html)
                Dim Embarque As String = DB.ObtienePrimerDato("Select IDEmbarque From Embarque Where IDBodega = 5650")
                Assert.Equal("6|T6K1,T6REF,T6PLACA|1", DB.ObtienePrimerDato("Select Concat(IDEstadoEmbarque, '|', Observacion, '|', IDAnden) From DetalleEmbarque Where IDEmbarque = '" & Embarque & "'"))
                Assert.Equal("T6REF|5650|T6DC|6", DB.ObtienePrimerDato("Select Concat(DS.DocumentoReferencia, '|', DS.IDTipoSalida, '|', DS.IDDestino, '|', D.CantidadSurtida) From DocumentoSalida DS Join DetalleSalida D On D.IDDocumentoSalida = DS.IDDocumentoSalida Where D.IDEmbarque = '" & Embarque & "'"))
                Dim Etiqueta As String = DB.ObtienePrimerDato("Select EtiquetaMaestra From EtiquetaMaestra Where IDBodega = 5650")
                Assert.StartsWith("T6M", Etiqueta)
                Assert.Equal("5651|" & Etiqueta & "|8|9", DB.ObtienePrimerDato("Select Concat(C.IDUbicacion, '|', C.EtiquetaMaestra, '|', T.IDTipoTarea, '|', T.IDEstadoTarea) From Conjunto C Join ConjuntoTarea T On T.IDConjunto = C.IDConjunto Where C.IDConjunto = 'T6T1'"))
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoAnden From Anden Where IDBodega = 5650 And IDAnden = 1"))
                Guia(N, "sld_ReporteGuiaEmbarquexContenedor", Embarque, "<td>T6K1</td>", "6")
            End Sub)
    End Sub

    ' Picking 4 of the 6 in units splits the pallet: a new pallet of 4 (from the warehouse's
    ' pallet sequence) goes to dock 1 and T6T1 keeps 2 in the yard; picking the rest as a whole
    ' container (no dock, quantity fixed) makes a shipment of type 2 with no dock and leaves the yard
    ' list empty.
    <Fact>
    Public Sub SurtidoParcialYContenedorCompleto()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraPatio, Patio,
            Sub(DB)
                Dim N As Navegador = EligeContenedor("1")
                N.Acepta("txtCantidad", "4", "txtIDTipoSalida", "5650", "txtIDDestino", "T6DC", "txtDoctoReferencia", "T6REF", "txtIDAnden", "1")
                Assert.True(N.Pagina = "Salidas/sld_SurtidoContenedor.aspx", DatosSalida.Aviso(N))
                Assert.Equal("4|5651|T6T1", DB.ObtienePrimerDato("Select Concat(Cantidad, '|', IDUbicacion, '|', ConjuntoOrigen) From Conjunto Where IDConjunto = 'T6N1'"))
                Assert.Equal("2|5650", DB.ObtienePrimerDato("Select Concat(Cantidad, '|', IDUbicacion) From Conjunto Where IDConjunto = 'T6T1'"))
                N = EligeContenedor("0")
                Assert.Equal("Salidas/sld_SurtidoContenedorSC.aspx?IDConjunto=T6T1&IDTipoEmbarque=2", N.Pagina)
                Assert.Equal("2", N.Valor("txtCantidad"))
                N.Acepta("txtIDTipoSalida", "5650", "txtIDDestino", "T6DC", "txtDoctoReferencia", "T6REF2")
                Assert.True(N.Pagina = "Salidas/sld_SurtidoContenedor.aspx", DatosSalida.Aviso(N))
                Assert.DoesNotContain("T6T1", N.Html)
                Assert.Equal("2|0|6|2", DB.ObtienePrimerDato("Select Concat(E.IDTipoEmbarque, '|', Coalesce(D.IDAnden, 0), '|', D.IDEstadoEmbarque, '|', R.CantidadSurtida) From Embarque E Join DetalleEmbarque D On D.IDEmbarque = E.IDEmbarque" &
                    " Join RegistroSurtido R On R.IDEmbarque = E.IDEmbarque Where E.IDBodega = 5650 And D.Observacion = 'T6K1,T6REF2'"))
            End Sub)
    End Sub

    ' A pallet already reserved for picking (a task row of type 5) picked whole in units
    ' goes to dock 1 under the new master label, as one with no task row does.
    <Fact>
    Public Sub SurtidoDeContenedorConTareaPrevia()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraPatio, Patio,
            Sub(DB)
                DB.EjecutaQuery("Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, CantidadTransito) Values ('T6T1', 5, 5650, 5650, 4, 0)")
                Dim N As Navegador = EligeContenedor("1")
                N.Acepta("txtIDTipoSalida", "5650", "txtIDDestino", "T6DC", "txtDoctoReferencia", "T6REF", "txtIDAnden", "1")
                Assert.True(N.Pagina = "Salidas/sld_SurtidoContenedor.aspx", DatosSalida.Aviso(N))
                Dim Etiqueta As String = DB.ObtienePrimerDato("Select EtiquetaMaestra From EtiquetaMaestra Where IDBodega = 5650")
                Assert.Equal("5651|" & Etiqueta & "|8|9", DB.ObtienePrimerDato("Select Concat(C.IDUbicacion, '|', C.EtiquetaMaestra, '|', T.IDTipoTarea, '|', T.IDEstadoTarea) From Conjunto C Join ConjuntoTarea T On T.IDConjunto = C.IDConjunto Where C.IDConjunto = 'T6T1'"))
            End Sub)
    End Sub

    ' Asking for 8 from the pallet of 6 picks the whole pallet: the outbound line keeps the 8
    ' required and records the 6 picked, as the pick record does.
    <Fact>
    Public Sub SurtidoDeContenedorMayorQueElPallet()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraPatio, Patio,
            Sub(DB)
                Dim N As Navegador = EligeContenedor("1")
                N.Acepta("txtCantidad", "8", "txtIDTipoSalida", "5650", "txtIDDestino", "T6DC", "txtDoctoReferencia", "T6REF", "txtIDAnden", "1")
                Assert.True(N.Pagina = "Salidas/sld_SurtidoContenedor.aspx", DatosSalida.Aviso(N))
                Assert.Equal("8|6|6", DB.ObtienePrimerDato("Select Concat(D.CantidadRequerida, '|', D.CantidadSurtida, '|', R.CantidadSurtida) From DetalleSalida D Join RegistroSurtido R On R.IDDocumentoSalida = D.IDDocumentoSalida" &
                    " Join DocumentoSalida DS On DS.IDDocumentoSalida = D.IDDocumentoSalida Where DS.IDBodega = 5650"))
            End Sub)
    End Sub

    ' With container T6K1 chosen, filtering again with the warehouse left blank says the
    ' warehouse must be a number and leaves no pallet chosen to move.
    <Fact>
    Public Sub SurtidoDeContenedorPideBodegaNumerica()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraPatio, Patio,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre(Liga(N, "Surtido de contenedores"))
                N.Llena(N.Nombre("txtIDBodega"), "5650").Clic(N.Nombre("cmdAplicaFiltro"))
                N.LigaDelGrid("T6K1")
                N.Llena(N.Nombre("txtIDBodega"), "").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("La bodega debe ser numerica", DatosSalida.Aviso(N))
                Assert.Equal("", N.Valor("txtIDConjuntoASurtir"))
            End Sub)
    End Sub

    ' A dock that does not exist, one that is occupied, or one with no location stops the pick on
    ' its page with nothing made; moving the container into storage goes to
    ' sld_SurtidoContenedorIA, a page the sources lack (not written).
    <Fact>
    Public Sub SurtidoDeContenedorConAndenNoValido()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraPatio, Patio,
            Sub(DB)
                Dim N As Navegador = EligeContenedor("1")
                N.Acepta("txtIDTipoSalida", "5650", "txtIDDestino", "T6DC", "txtDoctoReferencia", "T6REF", "txtIDAnden", "9")
                Assert.Contains("No existe el anden", DatosSalida.Aviso(N))
                DB.EjecutaQuery("Update Anden Set IDEstadoAnden = 2 Where IDBodega = 5650 And IDAnden = 1")
                N.Acepta("txtIDAnden", "1")
                Assert.Contains("El anden indicado se encuentra ocupado", DatosSalida.Aviso(N))
                DB.EjecutaQuery("Update Anden Set IDEstadoAnden = 1 Where IDBodega = 5650 And IDAnden = 1; Delete From UbicacionAnden Where IDBodega = 5650")
                N.Acepta("txtIDAnden", "1")
                Assert.Contains("No existe ubicacion definida para el anden", DatosSalida.Aviso(N))
                Assert.Equal("0|6|5650", DB.ObtienePrimerDato("Select Concat((Select Count(*) From Embarque Where IDBodega = 5650), '|', Cantidad, '|', IDUbicacion) From Conjunto Where IDConjunto = 'T6T1'"))
                N = EligeContenedor("2")
                Assert.Equal("Salidas/sld_SurtidoContenedorIA.aspx?IDConjunto=T6T1", N.Pagina)
                Assert.Contains("does not exist", N.ErrorServidor)
            End Sub)
    End Sub
    ' Outbound documents T601 to T611 of warehouse 1 (output type 5610, destination T6D13), each with
    ' a line of T6P13 on the closed shipment T6E13/1 (state 7), and T6A01 on the shipment T6E14/1 still
    ' being picked (state 5).
    Private Shared ReadOnly Documentos As String =
        DatosPrueba.Filas("DocumentoSalida", "IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin", 1, 11,
                          Function(n) "'T6" & n.ToString("00") & "', 1, 1, 5610, 'T6D13', 1, 'T6R" & n.ToString("00") & "', '2024-03-05', '2024-03-05', '2024-03-06'") &
        DatosPrueba.Filas("DetalleSalida", "IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida, CantidadSurtida, IDEmbarque, IDDetalleEmbarque", 1, 11,
                          Function(n) "'T6" & n.ToString("00") & "', 1, 1, 1, 'T6P13', 10, 10, 'T6E13', 1") &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin) Values ('T6A01', 1, 1, 5610, 'T6D13', 1, 'T6RA', '2024-03-05', '2024-03-05', '2024-03-06');" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida, IDEmbarque, IDDetalleEmbarque) Values ('T6A01', 1, 1, 1, 'T6P13', 10, 'T6E14', 1);" &
        " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega, IDAnden) Values ('T6E13', 1, 7, 1, 5610), ('T6E14', 1, 5, 1, 5610);" &
        " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (5610, 'Salida T6'); Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('T6D13', 1, 'Tienda T6');" &
        " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'T6P13', 'Caja T6')"
    Private Const BorraDocumentos As String = "Delete From DetalleSalida Where IDDocumentoSalida Like 'T6%'; Delete From DocumentoSalida Where IDDocumentoSalida Like 'T6%';" &
        " Delete From DetalleEmbarque Where IDEmbarque In ('T6E13', 'T6E14'); Delete From TipoSalida Where IDTipoSalida = 5610; Delete From Destino Where IDDestino = 'T6D13';" &
        " Delete From Producto Where IDCompania = 1 And IDProducto = 'T6P13'"

    ' From the menu, the outbound documents of warehouse 1 whose shipment is closed, searched
    ' by reference, sorted and paged (T6A01, still being picked, is not among them); a document's link
    ' opens its label page with its line and its shipment.
    <Fact>
    Public Sub EtiquetasDeSalidaDeDocumentosCerrados()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraDocumentos, Documentos,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Etiquetas de salida")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                N.Llena(N.Nombre("txtBodegaID"), "1")
                ListaYABC.BuscaOrdenaYPagina(N, "IDDestino", "T6D13", "DocumentoReferencia", "T6")
                Assert.DoesNotContain("T6A01", N.Texto)
                ListaYABC.Busca(N, "DocumentoReferencia", "T6R07")
                Assert.Contains("Registros: 1", N.Texto)
                ListaYABC.SigueLiga(N, "IDDocumentoSalida=T607")
                Assert.Contains("<td>1</td><td>1</td><td>T6P13</td><td>Caja T6</td><td>10</td><td>10</td>", N.Html)
                Assert.Contains("<option selected=""selected"" value=""T6E13"">", N.Html)
            End Sub)
    End Sub

    ' A label date that is not a date is refused and the document is left as it was.
    <Fact>
    Public Sub EtiquetaDeSalidaConFechaNoValida()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraDocumentos, Documentos,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Salidas/sld_EtiquetaSalidaDet.aspx?IDDocumentoSalida=T601")
                Assert.True(N.Pagina.StartsWith("Salidas/sld_EtiquetaSalidaDet.aspx"), N.Pagina & N.ErrorServidor)
                N.Acepta("txtFactura", "FAC-T6", "txtFecha", "5 de marzo")
                Assert.True(DatosSalida.Aviso(N).Contains("El formato de la fecha es incorrecto"), N.ErrorServidor & N.Texto)
                Assert.Equal("T6R01", DB.ObtienePrimerDato("Select DocumentoReferencia From DocumentoSalida Where IDDocumentoSalida = 'T601'"))
            End Sub)
    End Sub
    ' Fills a blank-label page (truck-load or packing) with warehouse Bodega and Numero labels, a
    ' truck-load page with master label type 1 too, and accepts: the message the page shows.
    Private Shared Function EtiquetasEnBlanco(ByVal N As Navegador, ByVal Bodega As String, ByVal Numero As String) As String
        If N.Html.Contains("txtIDTipoEtiquetaMaestra") Then N.Llena(N.Nombre("txtIDTipoEtiquetaMaestra"), "1")
        N.Acepta("txtIDBodega", Bodega, "txtNumeroEtiquetas", Numero)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Return DatosSalida.Aviso(N)
    End Function

    ' From the menu, the truck-load and the packing label pages show the user's company; for
    ' warehouse 5660, which has no warehouse configuration, neither makes a label.
    <Fact>
    Public Sub EtiquetasEnBlancoSinConfiguracionDeBodega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, DatosMovimiento.BorraBodega(5660, "T6", Nothing), DatosMovimiento.Bodega(5660, "T6", Nothing),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                For Each Pagina As String In New String() {"Etiquetas de carga de camión", "Etiquetas de empaque"}
                    N.DesdeMenu("men_IndexManejoFisico", Pagina)
                    Assert.Equal("1", N.Valor("txtIDCompania"))
                    Assert.Contains("Falta información en la entidad ConfiguracionBodega", EtiquetasEnBlanco(N, "5660", "2"))
                Next
                Assert.Equal("0", DB.ObtienePrimerDato("Select (Select Count(*) From EtiquetaMaestra Where IDBodega = 5660) + (Select Count(*) From EtiquetaEmpaque Where IDBodega = 5660)"))
            End Sub)
    End Sub

    ' Asking for no labels is refused on both pages.
    <Fact>
    Public Sub EtiquetasEnBlancoSinNumero()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                For Each Pagina As String In New String() {"sld_EtiquetaCargaCamion", "sld_EtiquetaEmpaque"}
                    N.Abre("/LORSANIX/Salidas/" & Pagina & ".aspx")
                    Assert.Contains("Falta el NumeroEtiquetas", EtiquetasEnBlanco(N, "1", "0"))
                Next
            End Sub)
    End Sub
    ' Shipments of warehouse 1 at dock 5670 (named Anden T6): T6M01/1 and T6M02/1 consolidated and
    ' released (state 4), T6M02 with master labels T6ML1 and T6ML2 (loading sequence 2 and 1);
    ' T6M03/1 not consolidated and T6M04/1 closed (state 7).
    Private Const Maestras As String = "Insert Into Anden (IDBodega, IDAnden, Nombre) Values (1, 5670, 'Anden T6');" &
        " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque) Values ('T6M01', 1, 1, 1), ('T6M02', 1, 1, 1), ('T6M03', 1, 1, 1), ('T6M04', 1, 1, 1);" &
        " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDTipoAgrupacion, IDBodega, IDAnden, AplicaSurtidoConsolidado) Values" &
        " ('T6M01', 1, 4, 1, 1, 5670, 'SI'), ('T6M02', 1, 4, 1, 1, 5670, 'SI'), ('T6M03', 1, 4, 1, 1, 5670, 'NO'), ('T6M04', 1, 7, 1, 1, 5670, 'SI');" &
        " Insert Into DetalleTareaSurtido (IDTarea, IDBodega, IDCompania, IDEmbarque, IDDetalleEmbarque, EtiquetaMaestra, SecuenciaCarga) Values (5671, 1, 1, 'T6M02', 1, 'T6ML1', 2), (5672, 1, 1, 'T6M02', 1, 'T6ML2', 1)"
    Private Const BorraMaestras As String = "Delete From Anden Where IDBodega = 1 And IDAnden = 5670; Delete From Embarque Where IDEmbarque Like 'T6M0%';" &
        " Delete From DetalleEmbarque Where IDEmbarque Like 'T6M0%'; Delete From DetalleTareaSurtido Where IDEmbarque Like 'T6M0%'"

    ' From the menu, with the warehouse left blank the dock 5670 lists nothing; with warehouse 1,
    ' the consolidated shipments being picked at that dock (not the one picked without
    ' consolidation, nor the closed one), sorted by shipment; T6M02's link opens its master labels,
    ' sorted by loading sequence, and Regresar goes back to the dock's list.
    <Fact>
    Public Sub EtiquetasMaestrasPorEmbarqueDelAnden()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraMaestras, Maestras,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Etiquetas maestras por embarque")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDAnden"), "5670").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.DoesNotContain("T6M01", N.Html)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAnden"), "5670").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Contains(">T6M01</a>", N.Html)
                Assert.DoesNotContain("T6M03", N.Html)
                Assert.DoesNotContain("T6M04", N.Html)
                N.Ordena("IDEmbarque", "T6M01", "T6M02")
                ListaYABC.SigueLiga(N, "IDEmbarque=T6M02&amp;IDDetalleEmbarque=1")
                Assert.Contains("Registros: 2", N.Texto)
                Assert.True(N.Html.IndexOf("T6ML1") < N.Html.IndexOf("T6ML2"))
                N.LigaDelGrid("SecuenciaCarga")
                Assert.True(N.Html.IndexOf("T6ML2") < N.Html.IndexOf("T6ML1"))
                N.Abre(N.Destino("cmdRegresar"))
                Assert.Equal("5670", N.Valor("txtIDAnden"))
                Assert.Contains(">T6M02</a>", N.Html)
            End Sub)
    End Sub

    ' Printing with no master label ticked asks for one and writes no label file.
    <Fact>
    Public Sub EtiquetasMaestrasSinSeleccion()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, BorraMaestras, Maestras,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarqueDet.aspx?IDBodega=1&IDAnden=5670&IDEmbarque=T6M02&IDDetalleEmbarque=1")
                N.Clic(N.Nombre("cmdImprimirEtiqueta"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("Seleccionar al menos una etiqueta", DatosSalida.Aviso(N))
                Assert.False(IO.File.Exists(System.Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta") & Usuario & "CargaCamion00.txt"))
            End Sub)
    End Sub
End Class
