Imports Xunit

' Receiving jobs from the physical-handling menu, each run through its pages as a
' user of its own (S6USR) on the receiving tests' reception (RecepcionPrueba) in its own copy: document
' S6DI1 (receipt type 6300, product S6P1, supplier S6PROV) with pallet S6CJ1 at dock 6300.
Public Class EntradasUbicacionTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "S6USR"

    ' The reception's rows and the test's user, removed again however Prueba ends.
    Private Shared Sub ConRecepcion(ByVal Datos As String, ByVal Prueba As Action(Of DBNew_Class))
        DatosPrueba.Corre(Usuario, LimpiaRecepcion("S6", "63"), Recepcion("S6", "63") & If(Datos = "", "", ";" & Datos), Prueba)
    End Sub

    ' Destination S6DEST (zone 6300) and the route of destination S6DEST (route 6300, comparative value 250: a cubic unit weighs 250) and
    ' its rate: 500 for 100 kg between 0 and 1000 kg; the product weighs 12 and measures 0.05 a unit.
    Private Const Destino As String = "Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial, CalleNumero, CodigoPostal, RFC)" &
        " Values ('S6DEST', 1, 1, 1, 6300, 'Destino S6', 'Destino S6 SA', 'Calle S6 1', '06300', 'RFCS6');"
    Private Const Ruta As String = Destino &
        " Insert Into Ruta (IDRuta, IDTipoRuta, Nombre) Values (6300, 1, 'Ruta S6');" &
        " Insert Into RutaDestino (IDRuta, IDDestino, Secuencia, Kilometros, ValorComparativo) Values (6300, 'S6DEST', 1, 10, 250);" &
        " Insert Into CostoRuta (IDCostoRuta, IDRuta, Costo, Peso, PesoInicial, PesoFinal) Values (6300, 6300, 500, 100, 0, 1000);" &
        " Update Producto Set Peso = 12, Volumen = 0.05 Where IDCompania = 1 And IDProducto = 'S6P1';" &
        " Update DocumentoIngreso Set IDDestino = 'S6DEST' Where IDDocumentoIngreso = 'S6DI1';" &
        " Update DetalleIngreso Set CantidadAduana = 10 Where IDDocumentoIngreso = 'S6DI1';" &
        " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('S6RT1', 'S6DI1');" &
        " Insert Into RecepcionDetIngreso (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('S6RT1', 'S6DI1', 1, 10, 10, 10)"
    Private Const LimpiaRuta As String = "Delete From Destino Where IDDestino = 'S6DEST'; Delete From Ruta Where IDRuta = 6300;" &
        " Delete From RutaDestino Where IDRuta = 6300; Delete From CostoRuta Where IDCostoRuta = 6300"

    ' ent_ImpresionCargoRuta, ent_ReporteCargoRuta: from the menu, the warehouse's documents
    ' searched by document; its link opens the charge sheet of its current reception: 10 units of 12 kg
    ' and 0.05 m3 weigh 120, by volume 125: the rate's 500 a 100 kg gives 625.
    <Fact>
    Public Sub CargoRutaCobraElPesoMayor()
        If EnOtroDominio() Then Return
        ConRecepcion(LimpiaRuta & ";" & Ruta,
            Sub(DB)
                Try
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    N.DesdeMenu("men_IndexManejoFisico", "Impresión de cargo de ruta")
                    Assert.Equal("", N.ErrorServidor)
                    N.Llena(N.Nombre("txtIDBodega"), "1").Busca("IDDocumentoIngreso", "S6DI1")
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("FAC-S6", N.Texto)
                    N.Sigue("ent_ReporteCargoRuta.aspx?IDDocumento=S6DI1")
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("<option selected=""selected"" value=""S6RT1"">", N.Html)
                    Assert.Equal("120", N.Valor("txtTotalPeso"))
                    Assert.Equal("125", N.Valor("txtPesoEstimado"))
                    Assert.Equal("625", N.Valor("txtImporteTotal"))
                    Assert.Contains("Calle S6 1", N.Html)
                Finally
                    DB.EjecutaQuery(LimpiaRuta)
                End Try
            End Sub)
    End Sub

    ' A document whose destination has no route gets no charge, and the sheet says so.
    <Fact>
    Public Sub CargoRutaSinRutaDelDestino()
        If EnOtroDominio() Then Return
        ConRecepcion(LimpiaRuta & ";" & Ruta & "; Delete From RutaDestino Where IDRuta = 6300",
            Sub(DB)
                Try
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    N.Abre("/LORSANIX/Entradas/ent_ReporteCargoRuta.aspx?IDDocumento=S6DI1")
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("Falta información en la entidad RutaDestino para el Destino S6DEST", N.Html)
                    Assert.Equal("", N.Valor("txtImporteTotal"))
                Finally
                    DB.EjecutaQuery(LimpiaRuta)
                End Try
            End Sub)
    End Sub

    ' A second pallet of the document's line: S6CJ2, 5 units.
    Private Const SegundoPallet As String = "Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDDocumentoIngreso, IDDetalleIngreso, CajaXConjunto, UnidadXCaja, IDUnidadMedida, LoteInterno)" &
        " Values ('S6CJ2', 1, 'S6P1', 1, 'A', 5, 1, 'S6DI1', 1, 1, 5, 'PZA', 'S6L2')"

    ' ent_ReimpresionConjunto: from the menu, the document's pallets filtered by warehouse and
    ' document and sorted by pallet; printing with no pallet ticked asks for one and writes no label.
    <Fact>
    Public Sub ReimpresionConjuntoPideUnPallet()
        If EnOtroDominio() Then Return
        ConRecepcion(SegundoPallet,
            Sub(DB)
                EtiquetaEnCola("S6ZEBRAS6USRConjunto00.txt")
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Reimpresión de etiquetas de pallet")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "S6DI1").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                N.Ordena("IDConjunto", "S6CJ1", "S6CJ2")
                N.Llena(N.Nombre("ddlIDImpresora"), "S6ZEBRA").Clic(N.Nombre("cmdImprimir"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Seleccionar al menos un pallet", N.Html)
                Assert.Equal("", EtiquetaEnCola("S6ZEBRAS6USRConjunto00.txt"))
            End Sub)
    End Sub

    ' The document received and its pallet S6CJ1 at dock 6300 waiting for verification (task 1).
    Private Shared ReadOnly PorVerificar As String = DatosPrueba.PalletPorVerificar("S6", 6300)

    ' ent_VerificacionProducto: from the menu (pre-verification, with no choice saved), the
    ' document's pallet waiting for verification is listed; cancelling it removes the pallet and its task.
    <Fact>
    Public Sub VerificacionCancelaElPallet()
        If EnOtroDominio() Then Return
        ConRecepcion(PorVerificar,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Verificación de producto")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Preverificación de producto", N.Texto)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "S6DI1").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("S6CJ1", N.Texto)
                N.Clic(N.Nombre("cmdCancela"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Cancelacion de pallet terminado con exito", N.Html)
                Assert.Equal("0 0", DB.ObtienePrimerDato("Select Concat((Select Count(*) From Conjunto Where IDConjunto = 'S6CJ1'), ' ', (Select Count(*) From ConjuntoTarea Where IDConjunto = 'S6CJ1'))"))
            End Sub)
    End Sub

    ' ent_VerificaConjunto: a pallet not waiting for verification is refused, and the dock is
    ' not released while the document has a pallet to verify.
    <Fact>
    Public Sub VerificaConjuntoNoLiberaConPalletsPendientes()
        If EnOtroDominio() Then Return
        ConRecepcion(PorVerificar & "; " & SegundoPallet,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Recepcion/ent_VerificaConjunto.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "S6DI1").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("S6CJ1", N.Texto)
                N.Llena(N.Nombre("txtIDConjunto"), "S6CJ2").Evento("txtIDConjunto")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("El pallet no esta pendiente de este proceso", N.Html)
                N.Clic(N.Nombre("cmdLiberaAnden"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Existe(n) pallet(s) del documento S6DI1 que no se han preverificado o verificado", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'S6DI1'"))
            End Sub)
    End Sub

    ' ent_VerificaConjunto: a document id with an apostrophe (S6DI'2) lists its pallet S6CJ9, which
    ' has no verification task, among the pallets already verified.
    <Fact>
    Public Sub VerificaConjuntoListaDocumentoConApostrofo()
        If EnOtroDominio() Then Return
        ConRecepcion("Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDDocumentoIngreso, IDDetalleIngreso, CajaXConjunto, UnidadXCaja, IDUnidadMedida, LoteInterno)" &
            " Values ('S6CJ9', 1, 'S6P1', 1, 'A', 5, 1, 'S6DI''2', 1, 1, 5, 'PZA', 'S6L9')",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Recepcion/ent_VerificaConjunto.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "S6DI'2").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("S6CJ9", N.Texto)
            End Sub)
    End Sub

    ' Storage location 6301 (rack, free) in the reception's aisle, for the weighed product S6P1.
    Private Shared ReadOnly Rack As String = Criterio("S6") &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (1, 6301, 6300, 1, 1, 'P1', 1, 1, 6300, 6300, 1, 2, 1, 2, 1, 100, 'RACK-S6')"

    ' Fills the direct entry of 10 (or Cantidad) units of S6P1 from S6PROV into location 6301 with
    ' receipt type 6300 and no destination, and clicks Ingreso.
    Private Shared Sub PideIngreso(ByVal N As Navegador, Optional ByVal Cantidad As String = "10")
        N.Llena(N.Nombre("txtIDUbicacion"), "6301").Llena(N.Nombre("txtIDTipoIngreso"), "6300").Llena(N.Nombre("txtIDOrigen"), "S6PROV")
        N.Llena(N.Nombre("txtIDDestino"), "").Llena(N.Nombre("txtIDProducto"), "S6P1").Llena(N.Nombre("txtCantidad"), Cantidad).Clic(N.Nombre("cmdIngreso1"))
    End Sub

    ' ent_IngresoUbicacion, ent_IngresoUbicacionRecepcionPartida: from the menu, 10 units of
    ' S6P1 asked for location 6301 open the entry window; accepting it there (1 box of 10) makes the
    ' receipt document and its pallet in the location, which the first page then lists.
    <Fact>
    Public Sub IngresoUbicacionDejaElPalletEnLaUbicacion()
        If EnOtroDominio() Then Return
        ConRecepcion(Rack,
            Sub(DB)
                EtiquetaEnCola("S6USRIngreso63000.txt")
                Try
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    N.DesdeMenu("men_IndexManejoFisico", "Ingreso de producto a una ubicación")
                    Assert.Equal("", N.ErrorServidor)
                    PideIngreso(N)
                    Assert.Equal("", N.ErrorServidor)
                    Dim Ventana As String = Text.RegularExpressions.Regex.Match(N.Html, "window\.open\(""([^""]*ent_IngresoUbicacionRecepcionPartida\.aspx[^""]*)""").Groups(1).Value
                    Assert.Contains("IDUbicacion=6301&IDTipoIngreso=6300&IDOrigen=S6PROV&Cantidad=10", Ventana)
                    N.Abre(Ventana)
                    Assert.Equal("", N.ErrorServidor)
                    N.Llena(N.Nombre("txtCajaXConjunto"), "1").Llena(N.Nombre("txtUnidadXCaja"), "10").Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    Dim Documento As String = DB.ObtienePrimerDato("Select IDDocumentoIngreso From Conjunto Where IDBodega = 1 And IDUbicacion = 6301 And IDProducto = 'S6P1' And Cantidad = 10")
                    Assert.NotEqual("", Documento)
                    Assert.Contains("con el documento ingreso " & Documento & " completado con exito", N.Html)
                    Dim Bandera As String = "Select Valor From VariablesPC Where IDUsuario = 'S6USR' And NombreVariable = '/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx.Ingreso'"
                    Assert.Equal("SI", DB.ObtienePrimerDato(Bandera))
                    ' The entry flags the first page (Ingreso): its next postback starts it over.
                    N.DesdeMenu("men_IndexManejoFisico", "Ingreso de producto a una ubicación").Clic(N.Nombre("cmdAplicaFiltro"))
                    Assert.Equal("NO", DB.ObtienePrimerDato(Bandera))
                    N.Llena(N.Nombre("txtIDUbicacion"), "6301").Clic(N.Nombre("cmdAplicaFiltro"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Documento & " S6P1 Caja S6 A 10", N.Texto)
                Finally
                    EtiquetaEnCola("S6USRIngreso63000.txt")
                End Try
            End Sub)
    End Sub

    ' ent_IngresoUbicacionRecepcionPartida: 5 units of J1P1 entered into location 2501 in boxes
    ' of 2.5, one box a pallet, make two full pallets of 2.5 each, so the stock holds all 5.
    <Fact>
    Public Sub IngresoUbicacionConCajaFraccionariaGuardaTodaLaCantidad()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J1USR", LimpiaRecepcion("J1", "25"), Recepcion("J1", "25") & ";" & Criterio("J1") &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 2501, 2500, 1, 1, 'P1', 1, 1, 2500, 2500, 1, 2, 1, 2, 1, 100, 'RACK-J1');" &
            " Insert Into VariablesPC (IDUsuario, NombreVariable, Valor) Values ('J1USR', 'IDProducto', 'J1P1')",
            Sub(DB)
                Try
                    Dim N As Navegador = Navegador.Firmado("J1USR")
                    N.Abre("/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx?IDBodega=1&IDCompania=1&IDUbicacion=2501&IDTipoIngreso=2500&IDOrigen=J1PROV&Cantidad=5&IDDestino=&IDClaseMotivoAjuste=&IDMotivoAjuste=")
                    Assert.Equal("", N.ErrorServidor)
                    N.Llena(N.Nombre("txtCajaXConjunto"), "1").Llena(N.Nombre("txtUnidadXCaja"), "2.5").Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDBodega = 1 And IDUbicacion = 2501 And IDProducto = 'J1P1'"))
                    Assert.Equal("5", DB.ObtienePrimerDato("Select Sum(Inventario) From InventarioBodega Where IDBodega = 1 And IDCompania = 1 And IDProducto = 'J1P1'"))
                Finally
                    EtiquetaEnCola("J1USRIngreso25000.txt")
                    DB.EjecutaQuery("Delete From VariablesPC Where IDUsuario = 'J1USR'")
                End Try
            End Sub)
    End Sub

    ' ent_IngresoUbicacion: a quantity that is not a number, and (with the receipt type asking
    ' for an adjustment reason) an entry with no reason, open no entry window.
    <Fact>
    Public Sub IngresoUbicacionPideCantidadYMotivo()
        If EnOtroDominio() Then Return
        ConRecepcion(Rack,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Entradas/ent_IngresoUbicacion.aspx")
                PideIngreso(N, "diez")
                Assert.Contains("La cantidad debe ser mayor a cero", N.Html)
                DB.EjecutaQuery("Update ConfiguracionIngreso Set AplicaMotivoAjuste = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 6300")
                PideIngreso(N)
                Assert.Contains("No se ha especificado el IDMotivoAjuste", N.Html)
                Assert.DoesNotContain("ent_IngresoUbicacionRecepcionPartida.aspx?", N.Html)
            End Sub)
    End Sub

    ' ent_PesoProducto: from the menu, two weights of the weighed product S6P1 make the list
    ' and its total; the ticked first one is removed from both; printing with none ticked asks for one.
    <Fact>
    Public Sub PesoProductoListaYBorraPesos()
        If EnOtroDominio() Then Return
        ConRecepcion(Criterio("S6"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Peso de productos")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtProductoID"), "S6P1")
                N.Llena(N.Nombre("txtPeso"), "12.5").Clic(N.Nombre("cmdAceptar"))
                N.Llena(N.Nombre("txtPeso"), "7").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("1 12.5 2 7 Total registros: 2 Total peso: 19.5", N.Texto)
                N.Llena(N.Nombre("chkSelecciona"), "on").Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("2 7 Total registros: 1 Total peso: 7", N.Texto)
                N.Clic(N.Nombre("cmdImprimir"))
                Assert.Contains("Seleccionar al menos un peso del producto", N.Html)
            End Sub)
    End Sub

    ' A product that is not weighed takes no weight.
    <Fact>
    Public Sub PesoProductoRechazaProductoQueNoSePesa()
        If EnOtroDominio() Then Return
        ConRecepcion(Criterio("S6").Replace("'SI'", "'NO'"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Entradas/ent_PesoProducto.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtProductoID"), "S6P1").Llena(N.Nombre("txtPeso"), "12.5").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("El producto seleccionado no se pesa", N.Html)
                Assert.Equal("0", N.Valor("txtPesoTotal"))
            End Sub)
    End Sub

    ' After a removal the next weight gets a number of its own, even when it equals the weight
    ' left in the list; printing it on accept with no warehouse asks for the warehouse.
    <Fact>
    Public Sub PesoProductoNumeraTrasBorrarYPideBodegaAlImprimir()
        If EnOtroDominio() Then Return
        ConRecepcion(Criterio("S6"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Entradas/ent_PesoProducto.aspx")
                N.Llena(N.Nombre("txtProductoID"), "S6P1").Llena(N.Nombre("txtPeso"), "12.5").Clic(N.Nombre("cmdAceptar"))
                N.Llena(N.Nombre("txtPeso"), "7").Clic(N.Nombre("cmdAceptar"))
                N.Llena(N.Nombre("chkSelecciona"), "on").Clic(N.Nombre("cmdBorrar"))
                N.Llena(N.Nombre("txtPeso"), "7").Llena(N.Nombre("chAceptarImprimir"), "on").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("2 7 3 7 Total registros: 2 Total peso: 14", N.Texto)
                Assert.Contains("Falta el IDBodega", N.Html)
            End Sub)
    End Sub

    ' Packing labels S6EMP1 (box 1) and S6EMP2 (box 2) of shipment S6EMB1, picked (state 5) for the
    ' outbound document S6DS1 to destination S6DEST.
    Private Const Empaques As String = Destino &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('S6DS1', 1, 1, 1, 'S6DEST');" &
        " Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, Peso, CantidadEmpaque) Values ('S6EMP1', 1, 'S6EMB1', 5, 1), ('S6EMP2', 1, 'S6EMB1', 7, 2);" &
        " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDCompania, IDProducto, IDEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra)" &
        " Values ('S6DS1', 1, 1, 'S6P1', 'S6EMB1', 1, 5, 5, 'S6EMP1'), ('S6DS1', 2, 1, 'S6P1', 'S6EMB1', 1, 5, 5, 'S6EMP2')"
    Private Const LimpiaEmpaques As String = "Delete From Destino Where IDDestino = 'S6DEST'; Delete From DocumentoSalida Where IDDocumentoSalida = 'S6DS1';" &
        " Delete From EtiquetaEmpaque Where IDEmbarque = 'S6EMB1'; Delete From RegistroSurtido Where IDEmbarque = 'S6EMB1'; Delete From HistEtiquetaEmpaque Where IDEmbarque = 'S6EMB1'"

    ' ent_EtiquetaEmpaqueEdicion: from the menu, the shipment's packing labels load with their
    ' box numbers; box 3 for the first one is saved to the label and its history.
    <Fact>
    Public Sub EtiquetaEmpaqueGuardaLaCaja()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaques, Empaques,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Edición de etiquetas de empaque")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEmbarque"), "S6EMB1").Clic(N.Nombre("cmdCargaGrid"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("S6DS1 1 General Destino S6 S6EMP1 5 1", N.Texto)
                Assert.Equal("1", N.Valor("txtCaja"))
                N.Llena(N.Nombre("txtCaja"), "3").Clic(N.Nombre("cmdGuardar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Proceso terminado correctamente. 1 cajas fueron actualizadas.", N.Html)
                Assert.Equal("3 2", DB.ObtienePrimerDato("Select Concat((Select CantidadEmpaque From EtiquetaEmpaque Where EtiquetaEmpaque = 'S6EMP1'), ' ', (Select CantidadEmpaque From EtiquetaEmpaque Where EtiquetaEmpaque = 'S6EMP2'))"))
                Assert.Equal("S6USR 3 UPDATE", DB.ObtienePrimerDato("Select Concat(IDUsuario, ' ', caja, ' ', TipoRegistro) From HistEtiquetaEmpaque Where IDEmbarque = 'S6EMB1' And EtiquetaEmpaque = 'S6EMP1'"))
            End Sub)
    End Sub

    ' With no shipment nothing loads; a box left empty, or no box changed, saves nothing.
    <Fact>
    Public Sub EtiquetaEmpaquePideEmbarqueYCajas()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaques, Empaques,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Entradas/ent_EtiquetaEmpaqueEdicion.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdCargaGrid"))
                Assert.Contains("Debe indicar el IDEmbarque", N.Html)
                N.Llena(N.Nombre("txtIDEmbarque"), "S6EMB1").Clic(N.Nombre("cmdCargaGrid"))
                N.Llena(N.Nombre("txtCaja"), "").Clic(N.Nombre("cmdGuardar"))
                Assert.Contains("Debe indicar un numero de caja para todos los registros.", N.Html)
                N.Clic(N.Nombre("cmdCargaGrid")).Clic(N.Nombre("cmdGuardar"))
                Assert.Contains("Ningun dato fue afectado.", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From HistEtiquetaEmpaque Where IDEmbarque = 'S6EMB1'"))
            End Sub)
    End Sub

    ' A label with no box number yet loads with an empty box (listed first), and the box
    ' typed for it is saved.
    <Fact>
    Public Sub EtiquetaEmpaqueSinCajaSeCaptura()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaques, Empaques & "; Update EtiquetaEmpaque Set CantidadEmpaque = Null Where EtiquetaEmpaque = 'S6EMP2'",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Entradas/ent_EtiquetaEmpaqueEdicion.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEmbarque"), "S6EMB1").Clic(N.Nombre("cmdCargaGrid"))
                Assert.Equal("", N.Valor("txtCaja"))
                N.Llena(N.Nombre("txtCaja"), "4").Clic(N.Nombre("cmdGuardar"))
                Assert.Contains("Proceso terminado correctamente. 1 cajas fueron actualizadas.", N.Html)
                Assert.Equal("1 4", DB.ObtienePrimerDato("Select Concat((Select CantidadEmpaque From EtiquetaEmpaque Where EtiquetaEmpaque = 'S6EMP1'), ' ', (Select CantidadEmpaque From EtiquetaEmpaque Where EtiquetaEmpaque = 'S6EMP2'))"))
            End Sub)
    End Sub

    ' The received pallet S6CJ1 at dock 6300 waiting for a location (task 2), with rack 6301 free.
    Private Shared ReadOnly PorUbicar As String = Rack &
        "; Update Conjunto Set IDUbicacion = 6300, IDRecepcionTransporte = 'S6RT1', FechaCaducidad = '2099-12-31' Where IDConjunto = 'S6CJ1';" &
        " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, CantidadTransito) Values ('S6CJ1', 2, 1, 6300, 4, 0)"

    ' ent_AsignacionUbicacion, ent_ConfirmacionUbicacion: from the menu, the pallet waiting
    ' for a location is listed; the ticked pallet gets the receipt type's default location 6301;
    ' confirming it there puts it away.
    <Fact>
    Public Sub AsignacionYConfirmacionDeUbicacion()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & "; Update ConfiguracionIngreso Set IDUbicacionDefault = 6301 Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 6300",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Asignación de ubicación")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "S6DI1").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("S6CJ1", N.Texto)
                N.Llena(N.Nombre("chkSelecciona"), "on").Clic(N.Nombre("cmdAsignaUbicacion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Asignacion de ubicacion completado con exito", N.Html)
                Assert.DoesNotContain("S6CJ1", N.Texto)
                Assert.Equal("3 6300 6301", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDUbicacionActual, ' ', IDUbicacionFinal) From ConjuntoTarea Where IDConjunto = 'S6CJ1'"))
                N.Abre("/LORSANIX/Entradas/ent_ConfirmacionUbicacion.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "S6DI1").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("S6CJ1", N.Texto)
                N.Llena(N.Nombre("chkSelecciona"), "on").Clic(N.Nombre("cmdConfirmaUbicacion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Confirmacion de ubicacion completado con exito", N.Html)
                Assert.Equal("6301 0", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', (Select Count(*) From ConjuntoTarea Where IDConjunto = 'S6CJ1')) From Conjunto Where IDConjunto = 'S6CJ1'"))
            End Sub)
    End Sub

    ' ent_AsignacionUbicacion: with no pallet ticked nothing is assigned; with no default
    ' location and no location rule for its receipt type, container, assembly and quality, the pallet
    ' gets none and keeps waiting.
    <Fact>
    Public Sub AsignacionSinPalletOSinReglaDeUbicacion()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Entradas/ent_AsignacionUbicacion.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "S6DI1").Clic(N.Nombre("cmdAplicaFiltro"))
                N.Clic(N.Nombre("cmdAsignaUbicacion"))
                Assert.Contains("Seleccionar al menos un pallet", N.Html)
                N.Llena(N.Nombre("chkSelecciona"), "on").Clic(N.Nombre("cmdAsignaUbicacion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Falta información en la entidad ConfiguracionUbicacion para el IDBodega 1 IDCompania 1 IDTipoIngreso 6300 IDTipoContenedor 1 IDEstadoArmado 1 IDEstadoCalidad A", N.Html)
                Assert.Equal("2 6300", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDUbicacionActual) From ConjuntoTarea Where IDConjunto = 'S6CJ1'"))
            End Sub)
    End Sub
End Class
