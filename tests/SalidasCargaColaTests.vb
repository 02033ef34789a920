Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of truck loading, the loading queue, the outbound documents' priority and the shipment
' report, each from its line in the physical-handling menu, on the small shipment of DatosSalida
' with prefix T7 and number 5700: user T7USR, shipment T7EMB/1 at dock 5700 of warehouse 1,
' document T7DS (destination T7D) asking 10 of T7P, pallet T7C1 (10 pieces) in location 5701.
Public Class SalidasCargaColaTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T7USR"
    Private Const Menu As String = "men_IndexManejoFisico"

    Private Shared ReadOnly Limpia As String = DatosSalida.BorraEmbarque("T7", 5700, Usuario) &
        "; Delete From CargaEmbarque Where IDDestino = 'T7D'"

    ' Writes the shipment and the rows Extra, runs Prueba with user T7USR signed in, and removes
    ' them all however it ends.
    Private Shared Sub Corre(ByVal Extra As String, ByVal Prueba As Action(Of Navegador, DBNew_Class))
        Dim DB As New DBNew_Class
        Try
            DB.EjecutaQuery(Limpia)
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery(DatosSalida.Embarque("T7", 5700, Usuario) & If(Extra = "", "", ";" & Extra)))
            Prueba(Navegador.Firmado(Usuario), DB)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The posted names of the text boxes or check boxes Id of a grid's rows, in row order.
    Private Shared Function DelGrid(ByVal N As Navegador, ByVal Id As String) As List(Of String)
        Dim Nombres As New List(Of String)
        For Each M As Match In Regex.Matches(N.Html, "name=""([^""]*\$" & Id & ")""")
            Nombres.Add(M.Groups(1).Value)
        Next
        Return Nombres
    End Function

    ' Shipment T7EMB/1 loaded by truck (CargaCamion SI), picked (state 5, picking 6), and master
    ' label T7M1 holding the 10 of T7P picked from pallet T7C1, still to load (record state 5); the
    ' pallet's task. Detail T7EMB/2 is loaded on the floor.
    Private Const PorCargar As String =
        "Update DetalleEmbarque Set IDEstadoEmbarque = 5, IDEstadoSurtido = 6, IDEstadoCarga = 1, CargaCamion = 'SI' Where IDEmbarque = 'T7EMB';" &
        " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDTipoAgrupacion, IDBodega, IDAnden, AplicaSurtidoConsolidado, CargaCamion) Values ('T7EMB', 2, 5, 1, 1, 5700, 'NO', 'NO');" &
        " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDUsuario, IDEmbarque, IDDetalleEmbarque, IDBodega," &
        " CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDEstadoCalidad, UnidadXCaja, CajaXConjunto, AsignaExistencias, SurtidoInterno, IDAnden, IDConjunto)" &
        " Values ('T7DS', 1, 0, '2024-03-05 10:00:00', 1, 'T7P', 'T7USR', 'T7EMB', 1, 1, 10, 5, 'T7M1', 'A', 5, 2, 'NO', 'NO', 5700, 'T7C1');" &
        " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea) Values ('T7C1', 2, 1, 5701, 4)"

    ' Opens the shortages page from the menu, lists dock 5700 of warehouse 1 (sorted by dock),
    ' follows shipment T7EMB to its detail page and shows master label T7M1 there (its Consultar
    ' button), sorted by product name.
    Private Shared Function EtiquetaPorCargar(ByVal N As Navegador) As Navegador
        N.DesdeMenu(Menu, "Registro de faltantes de carga de camión")
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAnden"), "5700").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("IDDetalleEmbarque=1", N.Html)
        Assert.DoesNotContain("IDDetalleEmbarque=2", N.Html)
        N.LigaDelGrid("IDAnden")
        Assert.Equal("", N.ErrorServidor)
        N.Sigue("IDEmbarque=T7EMB&amp;IDDetalleEmbarque=1")
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("5700", N.Valor("txtIDAnden"))
        N.Abre("/LORSANIX/" & N.Pagina & "&EtiquetaMaestra=T7M1")
        Assert.Equal("", N.ErrorServidor)
        N.LigaDelGrid("NombreProducto")
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The truck-loaded detail at dock 5700 is listed (the floor-loaded one is not); on its
    ' detail page master label T7M1 shows T7P with 10 picked, and registering it loaded as zero
    ' closes the picking record, takes the pallet's 10 out (adjustment 13, its task back to 1) and
    ' leaves the detail ready to close (load state 3); the product leaves the list. The dock look-up
    ' of warehouse 1 offers dock 5700.
    <Fact>
    Public Sub FaltanteDeCargaRegistraEtiquetaEnCero()
        If EnOtroDominio() Then Return
        Corre(PorCargar,
            Sub(N, DB)
                EtiquetaPorCargar(N)
                Assert.Contains("<td>T7P</td><td>Aceite</td><td>10</td><td>0</td>", N.Html)
                N.Llena(DelGrid(N, "chkCargaCero")(0), "on").Clic(N.Nombre("cmdRegistraCargaCero"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Exito en el proceso", N.Html)
                Assert.DoesNotContain("<td>T7P</td>", N.Html)
                Assert.Equal("7", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'T7M1'"))
                Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(Cantidad) From TransConjunto Where IDConjunto = 'T7C1' And IDTipoTransaccion = 13"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoTarea From ConjuntoTarea Where IDConjunto = 'T7C1'"))
                Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoCarga From DetalleEmbarque Where IDEmbarque = 'T7EMB' And IDDetalleEmbarque = 1"))
                N.DesdeMenu(Menu, "Registro de faltantes de carga de camión").Abre(N.Ventana("cmdAnden", "txtIDBodega", "1"))
                Assert.Contains("5700|Anden T7", N.Selecciones())
            End Sub)
    End Sub

    ' With no product ticked the page asks for one; when the picked pallet is gone the zero
    ' load fails and nothing of it stays (the picking record is still to load).
    <Fact>
    Public Sub FaltanteDeCargaPideProductoYNoDejaNadaSiFalla()
        If EnOtroDominio() Then Return
        Corre(PorCargar,
            Sub(N, DB)
                EtiquetaPorCargar(N).Clic(N.Nombre("cmdRegistraCargaCero"))
                Assert.Contains("Seleccionar al menos un producto", N.Html)
                DB.EjecutaQuery("Delete From Conjunto Where IDConjunto = 'T7C1'")
                N.Llena(DelGrid(N, "chkCargaCero")(0), "on").Clic(N.Nombre("cmdRegistraCargaCero"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Ocurrio un error al registrar la carga a cero", N.Html)
                Assert.Equal("5", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'T7M1'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoCarga From DetalleEmbarque Where IDEmbarque = 'T7EMB' And IDDetalleEmbarque = 1"))
            End Sub)
    End Sub

    ' Master labels of destination T7D in warehouse 1 at location 5701: T7M1 (no priority) and T7M2
    ' (priority 5) waiting to be loaded, T7M3 loaded by T7USR on 05/03/2024.
    Private Const EnCola As String =
        "Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, FechaHora, IDBodega, IDDestino, IDUbicacion, Prioridad, IDUsuario, IDEmbarque) Values" &
        " ('T7M1', 1, '2024-03-05 08:00:00', 1, 'T7D', 5701, NULL, NULL, 'T7EMB'), ('T7M2', 1, '2024-03-05 09:00:00', 1, 'T7D', 5701, 5, NULL, 'T7EMB')," &
        " ('T7M3', 2, '2024-03-05 11:00:00', 1, 'T7D', 5701, NULL, 'T7USR', 'T7EMB')"

    ' The queue of destination T7D lists T7M2 (priority 5) before T7M1 (none); giving T7M1
    ' priority 1 saves it and puts it first; the loaded history of 05/03/2024 shows T7M3 and its user.
    <Fact>
    Public Sub ColaDeCargaPrioridadEHistorico()
        If EnOtroDominio() Then Return
        Corre(EnCola,
            Sub(N, DB)
                N.DesdeMenu(Menu, "Carga de embarque por destino")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDDestino"), "T7D").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Tienda Norte", N.Valor("txtNombreDestino"))
                Assert.True(N.Html.IndexOf("T7M2") < N.Html.IndexOf("T7M1"), N.Html)
                Assert.Equal("5", N.Valor(DelGrid(N, "txtPrioridad")(0)))
                N.Llena(DelGrid(N, "txtPrioridad")(1), "1").Clic(N.Nombre("cmdModificar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("1", DB.ObtienePrimerDato("Select Prioridad From CargaEmbarque Where EtiquetaMaestra = 'T7M1'"))
                Assert.Equal("5", DB.ObtienePrimerDato("Select Prioridad From CargaEmbarque Where EtiquetaMaestra = 'T7M2'"))
                Assert.True(N.Html.IndexOf("T7M1") < N.Html.IndexOf("T7M2"), N.Html)
                Assert.DoesNotContain("T7M3", N.Html)

                N.Llena(N.Nombre("rblOpcionConsulta"), "Historico").Evento("rblOpcionConsulta$1")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtFechaInicial"), "05/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("<td>T7M3</td><td>5701</td>", N.Html)
                Assert.Contains("<td>T7USR</td>", N.Html)
                Assert.DoesNotContain("T7M1", N.Html)
            End Sub)
    End Sub

    ' The queue asks for a numeric warehouse and a destination, the history for dates.
    <Fact>
    Public Sub ColaDeCargaPideBodegaDestinoYFechas()
        If EnOtroDominio() Then Return
        Corre(EnCola,
            Sub(N, DB)
                N.DesdeMenu(Menu, "Carga de embarque por destino")
                N.Llena(N.Nombre("txtIDBodega"), "B1").Llena(N.Nombre("txtIDDestino"), "T7D").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("La bodega debe ser numerica", N.Html)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDDestino"), "").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("Debe indicar un IDDestino", N.Html)
                Assert.DoesNotContain("T7M1", N.Html)
                N.Llena(N.Nombre("txtIDDestino"), "T7D").Llena(N.Nombre("rblOpcionConsulta"), "Historico").Evento("rblOpcionConsulta$1")
                N.Llena(N.Nombre("txtFechaInicial"), "32/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Error en el formato de fechas", N.Html)
                Assert.DoesNotContain("T7M3", N.Html)
            End Sub)
    End Sub

    ' Document T7DS out of its shipment (its line with no shipment) and current: from yesterday to
    ' tomorrow.
    Private Shared Function PorEmbarcar() As String
        Return "Update DetalleSalida Set IDEmbarque = NULL, IDDetalleEmbarque = NULL Where IDDocumentoSalida = 'T7DS';" &
            " Update DocumentoSalida Set FechaInicio = '" & Today.AddDays(-1).ToString("yyyy-MM-dd") & "', FechaFin = '" & Today.AddDays(1).ToString("yyyy-MM-dd") & "'" &
            " Where IDDocumentoSalida = 'T7DS'"
    End Function

    ' Lists warehouse 1's documents to ship searched by T7DS.
    Private Shared Function Documentos(ByVal N As Navegador) As Navegador
        N.DesdeMenu(Menu, "Calificación de documentos de salida")
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtBodegaID"), "1").Busca("IDDocumentoSalida", "T7DS")
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Document T7DS, to be shipped, is listed with no priority; giving it priority 2 saves it
    ' and the list shows it with its total priority (2 and its destination's 3).
    <Fact>
    Public Sub CalificaPrioridadDelDocumento()
        If EnOtroDominio() Then Return
        Corre(PorEmbarcar(),
            Sub(N, DB)
                Documentos(N)
                Assert.Contains("<td>T7DS</td>", N.Html)
                Assert.Equal("", N.Valor(DelGrid(N, "txtPrioridad")(0)))
                N.Llena(DelGrid(N, "txtPrioridad")(0), "2").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDPrioridad From DocumentoSalida Where IDDocumentoSalida = 'T7DS'"))
                Assert.Equal("2", N.Valor(DelGrid(N, "txtPrioridad")(0)))
                Assert.Contains("<td>T7DS</td><td>2</td>", N.Html)
                Assert.Contains("<td>3</td><td>5</td>", N.Html)
            End Sub)
    End Sub

    ' Accepting before a warehouse is given does nothing; a priority that is not a number
    ' leaves the document as it was; a document already in a shipment is not offered.
    <Fact>
    Public Sub CalificaIgnoraPrioridadNoNumericaYDocumentosEmbarcados()
        If EnOtroDominio() Then Return
        Corre(PorEmbarcar(),
            Sub(N, DB)
                N.DesdeMenu(Menu, "Calificación de documentos de salida").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Documentos(N)
                N.Llena(DelGrid(N, "txtPrioridad")(0), "A").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDPrioridad From DocumentoSalida Where IDDocumentoSalida = 'T7DS'"))
                DB.EjecutaQuery("Update DetalleSalida Set IDEmbarque = 'T7EMB', IDDetalleEmbarque = 1 Where IDDocumentoSalida = 'T7DS'")
                N.Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("<td>T7DS</td>", N.Html)
            End Sub)
    End Sub

    ' A search by reference with an apostrophe (PED-O'BRIEN, given to T7DS) lists T7DS.
    <Fact>
    Public Sub CalificaBuscaReferenciaConApostrofe()
        If EnOtroDominio() Then Return
        Corre(PorEmbarcar() & "; Update DocumentoSalida Set DocumentoReferencia = 'PED-O''BRIEN' Where IDDocumentoSalida = 'T7DS'",
            Sub(N, DB)
                N.DesdeMenu(Menu, "Calificación de documentos de salida")
                N.Llena(N.Nombre("txtBodegaID"), "1").Busca("DocumentoReferencia", "PED-O'BRIEN")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("<td>T7DS</td>", N.Html)
            End Sub)
    End Sub

    ' The shipment report of warehouse 1 in state 2 (the fixture's) shows T7EMB/1 with its dock
    ' and the 10 assigned to it, and counts the rows in its footer; in state 3 it leaves it out. The
    ' state look-up offers state 2.
    <Fact>
    Public Sub ReporteDeEmbarquesPorBodegaYEstado()
        If EnOtroDominio() Then Return
        Corre("",
            Sub(N, DB)
                N.DesdeMenu(Menu, "Reporte de embarques")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("1", N.Valor("txtIDCompania"))
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEstadoEmbarque"), "2").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.NotEqual("", N.Valor("txtNombreEstadoEmbarque"))
                Assert.Matches("<td>T7EMB</td><td>1</td>(<td>[^<]*</td>){3}<td>5700</td><td>Anden T7</td>(<td>[^<]*</td>){5}<td>10</td>", N.Html)
                Assert.Matches("<td>Registros:</td><td>[1-9][0-9]*</td>", N.Html)
                N.Llena(N.Nombre("txtIDEstadoEmbarque"), "3").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("<td>T7EMB</td>", N.Html)
                N.Abre(N.Ventana("cmdEstadoEmbarque"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("2|" & DB.ObtienePrimerDato("Select Nombre From EstadoEmbarque Where IDEstadoEmbarque = 2"), N.Selecciones())
            End Sub)
    End Sub
End Class
