Imports System.Text.RegularExpressions
Imports Xunit

' Surtido y cierre por sus páginas, desde los menús, sobre el embarque de
' DatosSalida (prefijo T5, números 5500/5501, usuario T5USR): documento T5DS de 10 T5P en el embarque
' T5EMB/1 del andén 5500, asignado todo del pallet T5C1 en la ubicación 5501 de la bodega 1.
Public Class SalidasSurtidoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T5USR"
    Private Shared ReadOnly Limpia As String = DatosSalida.BorraEmbarque("T5", 5500, Usuario)

    ' Corre Prueba sobre el embarque del fixture, con la configuración de surtido del tipo de salida
    ' cambiada por Ajuste y las filas Filas (que borra Quita); todo se borra al terminar.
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

    ' El último mensaje que muestra la página.
    Private Shared Function Aviso(ByVal N As Navegador) As String
        Return Regex.Match(N.Html, "<script[^>]*>[\s\S]{0,3000}?</script>", RegexOptions.RightToLeft).Value
    End Function

    Private Shared Function Estado(ByVal DB As DBNew_Class) As String
        Return DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'T5EMB' And IDDetalleEmbarque = 1")
    End Function

    ' El embarque surtido (estado 6): su partida surtida completa y el surtido registrado.
    Private Shared Sub Surtido(ByVal DB As DBNew_Class)
        Assert.Equal("6", Estado(DB))
        Assert.Equal("10|1", DB.ObtienePrimerDato("Select Concat(CantidadSurtida, '|', (Select Count(*) From RegistroSurtido Where IDEmbarque = 'T5EMB')) From DetalleSalida Where IDDocumentoSalida = 'T5DS'"))
    End Sub

    ' La página del documento T5DS desde la lista Lista del menú de Manejo físico, con sus campos de
    ' filtro Campos (id, valor, ...) llenos y aplicados, ordenada por documento; la página muestra Visto.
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

    ' El documento T5DS buscado en la bodega 1 en la lista de documentos por surtir.
    Private Shared Function Documento() As Navegador
        Return DocumentoDesdeElMenu("Surtido de documento de salida", "sld_SurtidoDocumentoSalidaDet", "T5EMB",
                                    "txtBodegaID", "1", "ddlBusqueda", "IDDocumentoSalida", "txtBusqueda", "T5DS")
    End Function

    ' El surtido: en la página del documento, con el andén del embarque, Aceptar libera y
    ' surte el embarque (liberación y surtido activos para el tipo de salida).
    Private Shared Sub Surte(ByVal DB As DBNew_Class)
        Dim N As Navegador = Documento()
        Assert.Equal("5500", N.Valor("txtAndenID"))
        N.Clic(N.Nombre("cmdAceptar"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.True(N.Html.Contains("Liberacion del embarque T5EMB completado con exito"), Aviso(N))
        Surtido(DB)
    End Sub

    ' El documento T5DS en la lista de documentos asignados al montacargas 5500.
    Private Shared Function Producto() As Navegador
        Return DocumentoDesdeElMenu("Surtido de producto seleccionado", "sld_SurtidoProductoSeleccionadoDet", "Montacargas T5",
                                    "txtBodegaID", "1", "txtIDEquipo", "5500")
    End Function

    ' Desde la lista de documentos por surtir del menú, la página del documento libera su
    ' embarque programado en su andén y surte el pallet T5C1 en un paso (liberación y surtido activos
    ' para el tipo de salida): el embarque queda surtido (estado 6) y el surtido registrado.
    <Fact>
    Public Sub SurtidoDeDocumentoDesdeElMenu()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Surte(DB)
            End Sub)
    End Sub

    ' Sin andén el embarque programado no se libera ("Falta el anden") y sigue programado.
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

    ' En la lista de documentos por surtir, una bodega que no es número se rechaza con su
    ' mensaje, sin error de la página.
    <Fact>
    Public Sub ListaDeDocumentosConBodegaNoNumerica()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Surtido de documento de salida")
                N.Llena(N.Nombre("txtBodegaID"), "A").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("La bodega debe ser numerica", N.Html)
            End Sub)
    End Sub

    ' La programación del surtido del detalle T5EMB/1 con 16 piezas asignadas (conjuntos de 2 cajas
    ' de 5): una tarea de conjunto (10), una de cajas (5) y una de piezas sueltas (1), cada una
    ' desglosada contra la partida de T5DS.
    <Fact>
    Public Sub PreparacionDeSurtidoConPiezasSueltas()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'NO'",
            Sub(DB)
                Dim Preparacion As New PreparacionSurtido_Class
                Preparacion.IDEmbarque = "T5EMB" : Preparacion.IDDetalleEmbarque = 1
                Preparacion.PreparaSurtido()
                Assert.False(Preparacion.Err, Preparacion.ErrorStr)
                Assert.Equal("3|16", DB.ObtienePrimerDato("Select Concat(Count(*), '|', Sum(CantidadRequerida)) From DesgloseDetalleTareaSurtido Where IDDocumentoSalida = 'T5DS'"))
            End Sub, "Update DetalleSalida Set CantidadRequerida = 16, CantidadAsignada = 16 Where IDDocumentoSalida = 'T5DS'")
    End Sub

    ' El montacargas 5500 (tipo 5500) con el documento T5DS asignado.
    Private Const Equipo As String = "Insert Into TipoEquipo (IDTipoEquipo, Nombre) Values (5500, 'Montacargas T5');" &
        " Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroContenedores) Values (5500, 5500, 1, 'Montacargas T5', 1);" &
        " Insert Into EquipoDoctoSalida (IDEquipo, IDDocumentoSalida) Values (5500, 'T5DS')"

    Private Const SinEquipo As String = "Delete From Equipo Where IDEquipo = 5500; Delete From EquipoDoctoSalida Where IDEquipo = 5500; Delete From TipoEquipo Where IDTipoEquipo = 5500"

    ' Desde la lista de documentos de un montacargas del menú, aceptar la partida marcada libera
    ' el embarque programado del documento y lo surte (estado 6, la partida surtida completa).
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

    ' Con cierre activo y el camión sin cargar, surtir la partida marcada deja el embarque
    ' surtido (estado 6), por cargar, y libera el montacargas de su documento.
    <Fact>
    Public Sub SurtidoDeProductoSeleccionadoConCierreLiberaElMontacargas()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI', CierreEmbarque = 'SI'",
            Sub(DB)
                Dim N As Navegador = Producto()
                N.Llena(N.Nombre("ckbSurtir"), "on").Clic(N.Nombre("cmdAceptar"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Surtido(DB)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From EquipoDoctoSalida Where IDEquipo = 5500"))
            End Sub, Equipo & "; Update DetalleEmbarque Set CargaCamion = 'SI' Where IDEmbarque = 'T5EMB'", SinEquipo)
    End Sub

    ' Sin partida marcada no se surte nada ("Seleccionar al menos un producto").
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

    ' El embarque como lo deja el armado de embarques: sin cierre automático (el fixture deja vacío el
    ' indicador).
    Private Const Manual As String = "Update DetalleEmbarque Set CierraEmbarqueAutomatico = 'NO' Where IDEmbarque = 'T5EMB'"

    ' La lista de embarques por cerrar, desde el menú de Transporte (Embarques, Cierre de embarques),
    ' de la bodega 1.
    Private Shared Function PorCerrar() As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.Abre("/LORSANIX/Menu/men_IndexTransporte.aspx").ClicImagen(N.Nombre("ImgEmbarque"))
        N.ClicImagen(N.Nombre("ImgCierreEmbarque"))
        Assert.Contains("sld_CierreEmbarques.aspx", N.Pagina)
        N.Llena(N.Nombre("txtBodegaID"), "1").Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' La ventana de observaciones del embarque de la página de cierre: nota "Caja sellada" y la
    ' temperatura de salida Temperatura, aceptadas.
    Private Shared Sub Notas(ByVal N As Navegador, ByVal Temperatura As String)
        N.Abre("/LORSANIX/Salidas/sld_AcuseSalidaObservaciones.aspx?IDEmbarque=T5EMB")
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtNota1"), "Caja sellada").Llena(N.Nombre("txtTemperaturaSalida"), Temperatura).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' La unidad de transporte 5500, asignada (estado 2) al embarque surtido.
    Private Const Unidad As String = "Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (5500, 1, 'Tipo T5');" &
        " Insert Into LineaTransporte (IDLineaTransporte, Nombre) Values (5500, 'Linea T5');" &
        " Insert Into UnidadTransporte (IDUnidadTransporte, IDTipoTransporte, IDEstadoUnidadTransporte, IDLineaTransporte, IDClaseUnidadTransporte, Nombre, Placas, Refrigerador)" &
        " Values (5500, 5500, 2, 5500, 8, 'Unidad T5', 'T5-1', 'NO'); Update DetalleEmbarque Set IDTipoTransporte = 5500, IDUnidadTransporte = 5500 Where IDEmbarque = 'T5EMB'"

    Private Const SinUnidad As String = "Delete From TipoTransporte Where IDTipoTransporte = 5500; Delete From LineaTransporte Where IDLineaTransporte = 5500; Delete From UnidadTransporte Where IDUnidadTransporte = 5500"

    ' El embarque surtido aparece por cerrar; su página de cierre abre sus observaciones y
    ' temperaturas (guardadas en el documento) y, quitada su unidad de transporte, lo cierra (estado 7)
    ' y libera la unidad (estado 1): sale de la lista.
    <Fact>
    Public Sub CierreDeEmbarqueDesdeElMenu()
        If EnOtroDominio() Then Return
        ConEmbarque("LiberacionEmbarque = 'SI', SurtidoEmbarque = 'SI'",
            Sub(DB)
                Surte(DB)
                DB.EjecutaQuery(Unidad)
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
                Assert.Equal("5500", N.Valor("txtUnidadID"))
                N.Llena(N.Nombre("txtUnidadID"), "").Clic(N.Nombre("cmdCierre"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.True(N.Html.Contains("Cierre completado con exito"), Aviso(N))
                Assert.Equal("7", Estado(DB))
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoUnidadTransporte From UnidadTransporte Where IDUnidadTransporte = 5500"))
                Assert.DoesNotContain("T5EMB", PorCerrar().Html)
            End Sub, Manual, SinUnidad)
    End Sub

    ' Un embarque sin surtir no aparece por cerrar; una temperatura que no es número se rechaza
    ' y las notas del documento quedan como estaban.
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

    ' La lista de embarques por cerrar abierta para la bodega 2 (como la abre Regresar de la
    ' página de cierre) se queda en la bodega 2.
    <Fact>
    Public Sub PorCerrarConservaLaBodega()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.Firmado().Abre("/LORSANIX/Salidas/sld_CierreEmbarques.aspx?BodegaID=2")
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("2", N.Valor("txtBodegaID"))
    End Sub

    ' La lista de embarques de remisión por cerrar (menú de Manejo físico) de la bodega 1, el embarque
    ' T5EMB y el andén Anden.
    Private Shared Function Remisiones(ByVal N As Navegador, ByVal Anden As String) As Navegador
        N.DesdeMenu("men_IndexManejoFisico", "Cierre de embarques de remisión")
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtBodegaID"), "1").Llena(N.Nombre("txtIDEmbarque"), "T5EMB").Llena(N.Nombre("txtIDAnden"), Anden).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Un embarque con surtido registrado en web no aparece en la lista de embarques de
    ' remisión; su página de cierre de remisión (como la abre la liga de la lista) desliga su documento,
    ' borra el embarque y regresa a la lista.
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

    ' La lista rechaza un andén que no es número ("El Anden debe ser númerico.").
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

    ' El cierre de surtido por traspaso se detiene en la revisión de licencia de su lista,
    ' desde el menú (sin licencia instalada), y en la de la página del documento que abren sus ligas:
    ' no se lista nada, no se escribe traspaso y el documento conserva su embarque.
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
