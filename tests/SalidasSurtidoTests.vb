Imports System.Text.RegularExpressions
Imports Xunit

' Picking and closing jobs (SAL-06 to SAL-10) through their pages, from the menus, on the shipment of
' DatosSalida (prefix T5, numbers 5500/5501, user T5USR): document T5DS of 10 T5P on shipment T5EMB/1
' at dock 5500, all assigned from pallet T5C1 in location 5501 of warehouse 1.
Public Class SalidasSurtidoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T5USR"
    Private Shared ReadOnly Limpia As String = DatosSalida.BorraEmbarque("T5", 5500, Usuario)

    ' Runs Prueba on the fixture's shipment, the output type's picking settings changed by Ajuste,
    ' with the rows Filas (removed by Quita); all removed however it ends.
    Private Shared Sub ConEmbarque(ByVal Ajuste As String, ByVal Prueba As Action(Of DBNew_Class), Optional ByVal Filas As String = "", Optional ByVal Quita As String = "")
        Dim DB As New DBNew_Class
        Try
            DB.EjecutaQuery(Limpia & ";" & Quita)
            DB.EjecutaQuery(DatosSalida.Embarque("T5", 5500, Usuario) & ";" & Filas)
            DB.EjecutaQuery("Update ConfiguracionSurtido Set " & Ajuste & " Where IDTipoSalida = 5500")
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia & ";" & Quita)
        End Try
    End Sub

    ' The last message the page shows.
    Private Shared Function Aviso(ByVal N As Navegador) As String
        Return Regex.Match(N.Html, "<script[^>]*>[\s\S]{0,3000}?</script>", RegexOptions.RightToLeft).Value
    End Function

    Private Shared Function Estado(ByVal DB As DBNew_Class) As String
        Return DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'T5EMB' And IDDetalleEmbarque = 1")
    End Function

    ' The shipment picked (state 6): its line picked in full and the pick registered.
    Private Shared Sub Surtido(ByVal DB As DBNew_Class)
        Assert.Equal("6", Estado(DB))
        Assert.Equal("10|1", DB.ObtienePrimerDato("Select Concat(CantidadSurtida, '|', (Select Count(*) From RegistroSurtido Where IDEmbarque = 'T5EMB')) From DetalleSalida Where IDDocumentoSalida = 'T5DS'"))
    End Sub

    ' The page of document T5DS from the Manejo físico menu's list Lista, its filter fields Campos
    ' (id, value, ...) filled and applied, sorted by document; the page shows Visto.
    Private Shared Function DocumentoDesdeElMenu(ByVal Lista As String, ByVal Detalle As String, ByVal Visto As String, ByVal ParamArray Campos As String()) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", Lista)
        Assert.Equal("", N.ErrorServidor)
        For i As Integer = 0 To Campos.Length - 1 Step 2
            N.Llena(N.Nombre(Campos(i)), Campos(i + 1))
        Next
        N.Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        N.LigaDelGrid("IDDocumentoSalida")
        Assert.Equal("", N.ErrorServidor)
        N.Sigue(Detalle & ".aspx?IDDocumentoSalida=T5DS")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(Visto, N.Html)
        Return N
    End Function

    ' Document T5DS searched in warehouse 1 on the list of documents to pick.
    Private Shared Function Documento() As Navegador
        Return DocumentoDesdeElMenu("Surtido de documento de salida", "sld_SurtidoDocumentoSalidaDet", "T5EMB",
                                    "txtBodegaID", "1", "ddlBusqueda", "IDDocumentoSalida", "txtBusqueda", "T5DS")
    End Function

    ' SAL-06's pick: on the document's page, at the shipment's dock, Aceptar releases and picks the
    ' shipment (release and picking on for the output type).
    Private Shared Sub Surte(ByVal DB As DBNew_Class)
        Dim N As Navegador = Documento()
        Assert.Equal("5500", N.Valor("txtAndenID"))
        N.Clic(N.Nombre("cmdAceptar"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.True(N.Html.Contains("Liberacion del embarque T5EMB completado con exito"), Aviso(N))
        Surtido(DB)
    End Sub

    ' Document T5DS on the list of documents assigned to forklift 5500.
    Private Shared Function Producto() As Navegador
        Return DocumentoDesdeElMenu("Surtido de producto seleccionado", "sld_SurtidoProductoSeleccionadoDet", "Montacargas T5",
                                    "txtBodegaID", "1", "txtIDEquipo", "5500")
    End Function

    ' SAL-06: from the menu's list of documents to pick, the document's page releases its planned
    ' shipment at its dock and picks pallet T5C1 in one step (release and picking on for the output
    ' type): the shipment is picked (state 6), its line picked in full and the pick registered.
    <Fact>
    Public Sub SurtidoDeDocumentoDesdeElMenu()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Surte(DB)
            End Sub)
    End Sub

    ' SAL-06: without a dock the planned shipment is not released ("Falta el anden") and stays planned.
    <Fact>
    Public Sub SurtidoDeDocumentoSinAndenNoLibera()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Dim N As Navegador = Documento()
                N.Llena(N.Nombre("txtAndenID"), "").Clic(N.Nombre("cmdAceptar"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("Falta el anden", N.Html)
                Assert.Equal("2", Estado(DB))
            End Sub)
    End Sub

    ' Forklift 5500 (type 5500) with document T5DS assigned to it.
    Private Const Equipo As String = "Insert Into TipoEquipo (IDTipoEquipo, Nombre) Values (5500, 'Montacargas T5');" &
        " Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroContenedores) Values (5500, 5500, 1, 'Montacargas T5', 1);" &
        " Insert Into EquipoDoctoSalida (IDEquipo, IDDocumentoSalida) Values (5500, 'T5DS')"

    Private Const SinEquipo As String = "Delete From Equipo Where IDEquipo = 5500; Delete From EquipoDoctoSalida Where IDEquipo = 5500; Delete From TipoEquipo Where IDTipoEquipo = 5500"

    ' SAL-07: from the menu's list of documents of a forklift, accepting the checked line releases the
    ' document's planned shipment and picks it (state 6, the line picked in full).
    <Fact>
    Public Sub SurtidoDeProductoSeleccionadoDesdeElMenu()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Dim N As Navegador = Producto()
                N.Llena(N.Nombre("ckbSurtir"), "on").Clic(N.Nombre("cmdAceptar"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Surtido(DB)
            End Sub, Equipo, SinEquipo)
    End Sub

    ' SAL-07: with no line checked nothing is picked ("Seleccionar al menos un producto").
    <Fact>
    Public Sub SurtidoDeProductoSinSeleccionNoSurte()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Dim N As Navegador = Producto()
                N.Clic(N.Nombre("cmdAceptar"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("Seleccionar al menos un producto", N.Html)
                Assert.Equal("2", Estado(DB))
            End Sub, Equipo, SinEquipo)
    End Sub

    ' The shipment as shipment building leaves it: not closed automatically (the fixture leaves the
    ' flag empty).
    Private Const Manual As String = "Update DetalleEmbarque Set CierraEmbarqueAutomatico = 'NO' Where IDEmbarque = 'T5EMB'"

    ' The list of shipments ready to close, from the Transporte menu (Embarques, Cierre de embarques),
    ' for warehouse 1.
    Private Shared Function PorCerrar() As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.Abre("/LORSANIX/Menu/men_IndexTransporte.aspx").ClicImagen(N.Nombre("ImgEmbarque"))
        N.ClicImagen(N.Nombre("ImgCierreEmbarque"))
        Assert.Contains("sld_CierreEmbarques.aspx", N.Pagina)
        N.Llena(N.Nombre("txtBodegaID"), "1").Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The shipment's notes pop-up of the closing page: note "Caja sellada" and the exit temperature
    ' Temperatura, accepted.
    Private Shared Sub Notas(ByVal N As Navegador, ByVal Temperatura As String)
        N.Abre("/LORSANIX/Salidas/sld_AcuseSalidaObservaciones.aspx?IDEmbarque=T5EMB")
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtNota1"), "Caja sellada").Llena(N.Nombre("txtTemperaturaSalida"), Temperatura).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' SAL-08: the picked shipment is listed ready to close; its closing page opens its notes and
    ' temperatures (saved on the document) and closes it (state 7): it leaves the list.
    <Fact>
    Public Sub CierreDeEmbarqueDesdeElMenu()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Surte(DB)
                Dim N As Navegador = PorCerrar()
                N.Sigue("sld_CierreSurtido.aspx?embarqueID=T5EMB&amp;detalleEmbarqueID=1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("T5DS", N.Texto)
                Assert.Contains("_ingresaObservacionEmbarque('T5EMB')", Web.HttpUtility.HtmlDecode(N.Html))
                Dim Cierre As String = "/LORSANIX/" & N.Pagina
                Notas(N, "4")
                Assert.Contains("Informacion agregada.", N.Html)
                Assert.Equal("Caja sellada|4", DB.ObtienePrimerDato("Select Concat(Nota1, '|', Nota3) From DocumentoSalida Where IDDocumentoSalida = 'T5DS'"))
                N.Abre(Cierre)
                N.Clic(N.Nombre("cmdCierre"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.True(N.Html.Contains("Cierre completado con exito"), Aviso(N))
                Assert.Equal("7", Estado(DB))
                Assert.DoesNotContain("T5EMB", PorCerrar().Html)
            End Sub, Manual)
    End Sub

    ' SAL-08: a shipment not yet picked is not listed to close; a temperature that is not a number is
    ' refused and the document's notes stay as they were.
    <Fact>
    Public Sub CierreDeEmbarqueSinSurtirYTemperaturaNoNumerica()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Assert.DoesNotContain("T5EMB", PorCerrar().Html)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                Notas(N, "frio")
                Assert.Contains("El campo Temp Salida debe de ser numerico.", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select Coalesce(Nota1, '') From DocumentoSalida Where IDDocumentoSalida = 'T5DS'"))
            End Sub, Manual)
    End Sub

    ' The list of remission shipments to close (Manejo físico menu) for warehouse 1, shipment T5EMB and
    ' dock Anden.
    Private Shared Function Remisiones(ByVal N As Navegador, ByVal Anden As String) As Navegador
        N.DesdeMenu("men_IndexManejoFisico", "Cierre de embarques de remisión")
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtBodegaID"), "1").Llena(N.Nombre("txtIDEmbarque"), "T5EMB").Llena(N.Nombre("txtIDAnden"), Anden).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' SAL-09: a shipment whose pick was registered on the web (SAL-06) is not offered on the list of
    ' remission shipments; its remission closing page (as the list's link opens it) detaches its
    ' document, removes the shipment and goes back to the list.
    <Fact>
    Public Sub CierreDeRemisionDesdeElMenu()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Surte(DB)
                Dim N As Navegador = Remisiones(Navegador.Firmado(Usuario), "5500")
                Assert.Contains("Registros: 0", N.Texto)
                N.Abre("/LORSANIX/Salidas/sld_CierreSurtidoRemisionII.aspx?embarqueID=T5EMB&detalleEmbarqueID=1&tipoEmbarqueID=1&BodegaID=1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("T5DS", N.Texto)
                N.Clic(N.Nombre("cmdCierre"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("sld_CierraEmbarqueRemision.aspx", N.Pagina)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleEmbarque Where IDEmbarque = 'T5EMB'"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleSalida Where IDEmbarque = 'T5EMB'"))
            End Sub, Manual)
    End Sub

    ' SAL-09: a dock that is not a number is refused on the list ("El Anden debe ser númerico.").
    <Fact>
    Public Sub RemisionesConAndenNoNumerico()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = Remisiones(Navegador.Firmado(Usuario), "A1")
                Assert.Contains("El Anden debe ser númerico.", N.Html)
                Assert.Equal("", N.Valor("txtIDAnden"))
            End Sub)
    End Sub

    ' SAL-10: closing picking by transfer stops at the licence check of its list, reached from the menu
    ' (no licence installed), and of the document's page its links open: nothing is listed, no
    ' transfer is written and the document keeps its shipment.
    <Fact>
    Public Sub CierrePorTraspasoSeDetieneEnLaLicencia()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI'",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Cierre de surtido por traspaso")
                Assert.Contains("sld_CierreSurtidoPorTraspaso.Page_Load", N.ErrorServidor)
                Assert.DoesNotContain("T5DS", N.Html)
                N.Abre("/LORSANIX/Salidas/sld_CierreSurtidoPorTraspasoDetalle.aspx?IDDocumentoSalida=T5DS")
                Assert.Contains("sld_CierreSurtidoPorTraspasoDetalle.Page_Load", N.ErrorServidor)
                Assert.DoesNotContain("cmdAceptar", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleConjuntoTraspaso Where IDDocumentoSalida = 'T5DS'"))
                Assert.Equal("T5EMB", DB.ObtienePrimerDato("Select IDEmbarque From DetalleSalida Where IDDocumentoSalida = 'T5DS'"))
            End Sub)
    End Sub
End Class
