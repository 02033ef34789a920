Imports LORSANIX
Imports Xunit

' Receiving jobs at the dock through their pages, as their user S5USR reaches
' them from the physical-handling menu, on a reception of the tests' own (DatosPrueba.RecepcionEnAnden:
' dock 6200, truck reception S5RT1, document S5DI1 with line 1 of 10 units of S5P1, receipt type 6200).
Public Class EntradasTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "S5USR"
    Private Const Menu As String = "men_IndexManejoFisico"
    Private Shared ReadOnly Limpia As String = DatosPrueba.LimpiaRecepcionEnAnden("S5", 6200)
    ' The reception with line 1 of S5DI1 still to receive (its pallet S5CJ1 not made).
    Private Shared ReadOnly PorRecibir As String = DatosPrueba.RecepcionEnAnden("S5", 6200) &
        "; Update DetalleIngreso Set CantidadRecibida = 0 Where IDDocumentoIngreso = 'S5DI1'; Delete From Conjunto Where IDConjunto = 'S5CJ1'"

    Private Shared Sub SinError(ByVal N As Navegador)
        Assert.True(N.ErrorServidor = "", N.Pagina & ": " & N.ErrorServidor)
    End Sub

    ' Associates S5DI1 with the truck reception S5RT1 at dock 6200, as the dock pages do.
    Private Shared Sub AsociaAlAnden()
        Dim Anden As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.DocumentoIngreso)
        Dim Recepcion As String = "S5RT1"
        Anden.AsociaDoctoAAnden("S5DI1", 1, Usuario, 6200, Recepcion)
        Assert.False(Anden.Err, Anden.ErrorStr)
    End Sub

    ' The page of the menu link Texto, with warehouse 1 and dock Anden given and Boton clicked.
    Private Shared Function EnElAnden(ByVal Texto As String, ByVal Boton As String, Optional ByVal Anden As String = "6200", Optional ByVal N As Navegador = Nothing) As Navegador
        If N Is Nothing Then N = Navegador.Firmado(Usuario)
        N.DesdeMenu(Menu, Texto)
        SinError(N)
        N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAnden"), Anden).Clic(N.Nombre(Boton))
        SinError(N)
        Return N
    End Function

    ' The dock-receiving list of dock 6200, reached from the menu, and the receiving page of S5DI1's
    ' line 1 reached through the document's lines.
    Private Shared Function PartidaDesdeElAnden(Optional ByVal N As Navegador = Nothing) As Navegador
        N = EnElAnden("Recepción de documentos en andén", "cmdAplicaFiltro", N:=N)
        Assert.Contains("S5DI1 FAC-S5 6200 Ingreso S5", N.Texto)
        N.Sigue("ent_RecepcionDocto.aspx?IDDocumentoIngreso=S5DI1")
        SinError(N)
        Assert.Contains("S5P1 Caja S5 10", N.Texto)
        N.Sigue("ent_RecepcionPartida.aspx?IDDocto=S5DI1&amp;IDDetalleIngreso=1")
        SinError(N)
        Assert.Equal("S5P1", N.Valor("txtProductoID"))
        Return N
    End Function

    ' The document at dock 6200 is received line by line: its 10 units make a pallet at the
    ' dock's location and the line is received; the document's lines show none pending.
    <Fact>
    Public Sub RecepcionEnAndenRecibeLaPartida()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            AsociaAlAnden()
            Dim N As Navegador = PartidaDesdeElAnden()
            N.Llena(N.Nombre("txtCantidad"), "10").Llena(N.Nombre("txtCajaXConjunto"), "1").Llena(N.Nombre("txtUnidadXCaja"), "10")
            N.Llena(N.Nombre("ddlIDImpresora"), "S5ZEBRA").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("Ingreso de producto terminado con exito", N.Html)
            Assert.Equal("10 6200", DB.ObtienePrimerDato("Select Concat(C.Cantidad, ' ', T.IDUbicacionActual) From Conjunto C Inner Join ConjuntoTarea T On T.IDConjunto = C.IDConjunto Where C.IDDocumentoIngreso = 'S5DI1' And C.IDDetalleIngreso = 1"))
            Assert.Equal("10", DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'S5DI1' And IDDetalleIngreso = 1"))
        End Sub)
    End Sub
    ' A document of total receipt (condition 1) with two lines is received line by line: once
    ' line 1 is received whole and the document is partly received, line 2 is received too.
    <Fact>
    Public Sub IngresoTotalRecibeLaSegundaLinea()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J1USR", DatosPrueba.LimpiaRecepcionEnAnden("J1", 2500), DatosPrueba.RecepcionEnAnden("J1", 2500) &
            " Update ConfiguracionIngreso Set IDNivelImpresion = 1 Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 2500;" &
            " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('J1RT1', 'J1DI2');" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso) Values ('J1DI2', 1, 1, 2500, 1, 2, 'J1PROV', 1);" &
            " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDProducto, IDCompania, CantidadPedida, CantidadRecibida, IDEstadoIngreso) Values ('J1DI2', 1, 'J1P1', 1, 10, 0, 1), ('J1DI2', 2, 'J1P1', 1, 10, 0, 1)",
            Sub(DB)
                For Linea As Integer = 1 To 2
                    Dim Ingreso As New Ingreso_Class
                    Ingreso.CreaIngresoDetalle("J1DI2", Linea, 1, "J1USR", 1, "A", -1, 2500, Nothing, Nothing, Nothing, 0, Nothing, Nothing, Nothing, Nothing, Nothing, 10, 1, 1, Nothing, Nothing, 1, 10)
                    Assert.False(Ingreso.Err, Ingreso.ErrorStr)
                Next
                Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoIngreso From DocumentoIngreso Where IDDocumentoIngreso = 'J1DI2'"))
            End Sub)
    End Sub
    ' The receiving page refuses what the receipt type's configuration does not allow, and
    ' makes no pallet: more than its maximum quantity a reception, and no expiry date where it is asked.
    <Fact>
    Public Sub RecepcionPartidaRechazaLoQueLaConfiguracionNoPermite()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            AsociaAlAnden()
            Dim N As Navegador = Navegador.Firmado(Usuario)
            For Each Caso As String() In {
                New String() {"CantidadMaximaRecepcion = 5", "La cantidad máxima para la recepción del tipo ingreso 6200 es de: 5"},
                New String() {"SolicitaFechaCaducidad = 'SI'", "Debe indicar la fecha de caducidad"}}
                DB.EjecutaQuery("Update ConfiguracionIngreso Set CantidadMaximaRecepcion = 0, SolicitaFechaCaducidad = 'NO' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 6200;" &
                    " Update ConfiguracionIngreso Set " & Caso(0) & " Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 6200")
                PartidaDesdeElAnden(N)
                N.Llena(N.Nombre("txtCantidad"), "10").Llena(N.Nombre("txtCajaXConjunto"), "1").Llena(N.Nombre("txtUnidadXCaja"), "10")
                N.Llena(N.Nombre("ddlIDImpresora"), "S5ZEBRA").Clic(N.Nombre("cmdAceptar"))
                SinError(N)
                Assert.True(N.Html.Contains(Caso(1)), Caso(0))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDDocumentoIngreso = 'S5DI1'"))
            Next
        End Sub)
    End Sub

    ' A dock with no reception shows no documents and says so.
    <Fact>
    Public Sub RecepcionEnAndenSinDocumentosLoDice()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            Dim N As Navegador = EnElAnden("Recepción de documentos en andén", "cmdAplicaFiltro", "6201")
            Assert.Contains("No hay documento(s) asociado(s) al anden seleccionado", N.Html)
            Assert.DoesNotContain("S5DI1", N.Texto)
        End Sub)
    End Sub

    ' The blind-receipt list of warehouse 1, reached from the menu, searched for S5DI1, and the
    ' capture of its lines reached through the document's link.
    Private Shared Function CapturaDesdeLaLista() As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.DesdeMenu(Menu, "Recepción ciega")
        SinError(N)
        N.Llena(N.Nombre("txtIDBodega"), "1").Busca("IDDocumentoIngreso", "S5DI1")
        SinError(N)
        Assert.Contains("S5DI1 FAC-S5 6200 Ingreso S5", N.Texto)
        N.Sigue("ent_CreaIngresoDet.aspx?IDDocumentoIngreso=S5DI1")
        SinError(N)
        Assert.Equal("S5DI1", N.Valor("txtDocto"))
        Return N
    End Function

    ' A line received blind is captured on the document (line 2, 5 units of S5P1 to
    ' receive), and Recibe goes on to dock receiving of the document, where the line waits.
    <Fact>
    Public Sub RecepcionCiegaCapturaLaPartidaYVaARecibir()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            AsociaAlAnden()
            Dim N As Navegador = CapturaDesdeLaLista()
            N.Acepta("txtDetalleIngreso", "2", "txtProductoID", "S5P1", "txtCantidadPedida", "5", "txtLoteProveedor", "S5LP")
            SinError(N)
            Assert.Equal("S5P1 5 1 S5LP", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadPedida, ' ', IDEstadoIngreso, ' ', LoteProveedor) From DetalleIngreso Where IDDocumentoIngreso = 'S5DI1' And IDDetalleIngreso = 2"))
            Assert.Contains("2 Seleccionar S5P1", N.Texto)
            N.Clic(N.Nombre("cmdRecibe"))
            SinError(N)
            Assert.StartsWith("Entradas/ent_RecepcionDocto.aspx?IDDocumentoIngreso=S5DI1", N.Pagina)
            Assert.Contains("S5P1 Caja S5 5", N.Texto)
        End Sub)
    End Sub

    ' A captured line with an expiry date in a wrong format is not added.
    <Fact>
    Public Sub RecepcionCiegaRechazaFechaInvalida()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            AsociaAlAnden()
            Dim N As Navegador = CapturaDesdeLaLista()
            N.Acepta("txtDetalleIngreso", "2", "txtProductoID", "S5P1", "txtCantidadPedida", "5", "txtFechaCaducidad", "31/31/2030")
            SinError(N)
            Assert.Contains("El formato de la fecha de caducidad es incorrecto", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleIngreso Where IDDocumentoIngreso = 'S5DI1' And IDDetalleIngreso = 2"))
        End Sub)
    End Sub

    ' The documents of dock 6200's reception, reached from the menu, the pending ones searched for S5DI1.
    Private Shared Function DocumentosDelAnden() As Navegador
        Dim N As Navegador = EnElAnden("Documentos en andén", "cmdAceptar")
        Assert.Equal("S5RT1", N.Valor("txtIDRecepcion"))
        N.Busca("IDDocumentoIngreso", "S5DI1")
        SinError(N)
        Return N
    End Function

    ' The pending document S5DI1 is associated with the truck reception at dock 6200 and
    ' dissociated again: the reception's documents hold it, then no more.
    <Fact>
    Public Sub DoctosEnAndenAsociaYDesasocia()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            Dim N As Navegador = DocumentosDelAnden()
            Assert.Contains("S5DI1 FAC-S5", N.Texto)
            N.Llena(N.Nombre("chkAsocia"), "on").Clic(N.Nombre("cmdAsocia"))
            SinError(N)
            Assert.Equal("S5RT1", DB.ObtienePrimerDato("Select IDRecepcionTransporte From RecepcionDoctoIngreso Where IDDocumentoIngreso = 'S5DI1'"))
            Assert.Contains("S5DI1", N.Texto)
            N.Llena(N.Nombre("chkAsocia"), "").Llena(N.Nombre("chkDesasocia"), "on").Clic(N.Nombre("cmdDesasocia"))
            SinError(N)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RecepcionDoctoIngreso Where IDDocumentoIngreso = 'S5DI1'"))
        End Sub)
    End Sub

    ' Dissociating the last pending document from a real truck's reception (transport type
    ' 1) leaves that reception in place (reception W4RT1 at dock 1600, user W4USR).
    <Fact>
    Public Sub DoctosEnAndenDesasociaSinBorrarLaRecepcionDelCamion()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("W4USR", DatosPrueba.LimpiaRecepcionEnAnden("W4", 1600), DatosPrueba.RecepcionEnAnden("W4", 1600) &
            "; Update RecepcionTransporte Set IDTipoTransporte = 1 Where IDRecepcionTransporte = 'W4RT1';" &
            " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('W4RT1', 'W4DI1')", Sub(DB)
            Dim Anden As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.DocumentoIngreso)
            Anden.DesasociaDoctoAAnden("W4DI1", 1, "W4USR", 1600, "W4RT1")
            Assert.False(Anden.Err, Anden.ErrorStr)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RecepcionDoctoIngreso Where IDDocumentoIngreso = 'W4DI1'"))
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From RecepcionTransporte Where IDRecepcionTransporte = 'W4RT1'"))
        End Sub)
    End Sub

    ' Associating or dissociating with no document ticked asks for one and changes nothing.
    <Fact>
    Public Sub DoctosEnAndenSinDocumentoMarcadoLoPide()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            Dim N As Navegador = DocumentosDelAnden()
            For Each Boton As String In {"cmdAsocia", "cmdDesasocia"}
                N.Clic(N.Nombre(Boton))
                SinError(N)
                Assert.Contains("Seleccionar al menos un documento de ingreso", N.Html)
            Next
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RecepcionDoctoIngreso Where IDDocumentoIngreso = 'S5DI1'"))
        End Sub)
    End Sub

    ' The pre-receipt page of S5DI1 (pre-receipt on for its receipt type, 10 units imported on line
    ' 1), reached from the list of dock 6200's documents, the document searched.
    Private Shared Function PreingresoDesdeElAnden(ByVal DB As DBNew_Class) As Navegador
        DB.EjecutaQuery("Update ConfiguracionIngreso Set PreIngreso = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 6200;" &
            " Update DetalleIngreso Set CantidadImportada = 10 Where IDDocumentoIngreso = 'S5DI1'")
        AsociaAlAnden()
        Dim N As Navegador = EnElAnden("Preingreso", "cmdAplicaFiltro")
        Assert.Contains("S5DI1 FAC-S5 6200 Ingreso S5", N.Texto)
        N.Sigue("ent_PreingresoDoctoIngreso.aspx?IDDocumentoIngreso=S5DI1")
        SinError(N)
        N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtBusqueda"), "S5DI1").Clic(N.Nombre("cmdAplicaFiltro"))
        SinError(N)
        Assert.Contains("1 S5P1 Caja S5", N.Texto)
        Return N
    End Function

    ' pre-receiving 3 units of line 1 takes 3 folios of the line and prints their labels
    ' (with the receipt configuration of type 1, the one the page prints with, made when missing).
    <Fact>
    Public Sub PreingresoRegistraLosFolios()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            Dim TipoUno As Boolean = DB.ObtienePrimerDato("Select Count(*) From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1") = "0"
            Try
                If TipoUno Then DB.EjecutaQuery(DatosPrueba.ConfiguracionIngreso(1, 1, 2, 6200, "NO"))
                Dim N As Navegador = PreingresoDesdeElAnden(DB)
                N.Llena(N.Nombre("txtCantidad"), "3").Llena(N.Nombre("ddlIDImpresora"), "S5ZEBRA").Clic(N.Nombre("cmdAceptar"))
                SinError(N)
                Assert.Equal("3", DB.ObtienePrimerDato("Select Count(*) From Preingreso Where IDDocumentoIngreso = 'S5DI1' And IDDetalleIngreso = 1"))
                Assert.Equal("3", N.Valor("txtEtiquetasImpresas"))
            Finally
                If TipoUno Then DB.EjecutaQuery("Delete From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1")
                IO.File.Delete(Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta") & "S5ZEBRA" & Usuario & "Conjunto00.txt")
            End Try
        End Sub)
    End Sub

    ' More labels than the line's imported units, or a quantity that is not a number, are
    ' refused and take no folio.
    <Fact>
    Public Sub PreingresoRechazaCantidadesQueNoCaben()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            Dim N As Navegador = PreingresoDesdeElAnden(DB)
            For Each Caso As String() In {New String() {"11", "Excede el numero de etiquetas."}, New String() {"dos", "La cantidad debe ser numerica."}}
                N.Llena(N.Nombre("txtCantidad"), Caso(0)).Llena(N.Nombre("ddlIDImpresora"), "S5ZEBRA").Clic(N.Nombre("cmdAceptar"))
                SinError(N)
                Assert.Contains(Caso(1), N.Html)
            Next
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Preingreso Where IDDocumentoIngreso = 'S5DI1'"))
        End Sub)
    End Sub

    ' The reception with S5DI1 received whole at dock 6200 (its line's 10 units received and through
    ' customs, the reception in received state), as the receiving pages leave it.
    Private Shared ReadOnly Recibida As String = DatosPrueba.RecepcionEnAnden("S5", 6200) &
        "; Update DocumentoIngreso Set IDEstadoIngreso = 3 Where IDDocumentoIngreso = 'S5DI1';" &
        " Update DetalleIngreso Set CantidadAduana = 10, IDEstadoIngreso = 3 Where IDDocumentoIngreso = 'S5DI1';" &
        " Update RecepcionTransporte Set IDEstadoRecepcion = 3 Where IDRecepcionTransporte = 'S5RT1';" &
        " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('S5RT1', 'S5DI1');" &
        " Insert Into RecepcionDetIngreso (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('S5RT1', 'S5DI1', 1, 10, 10, 10)"

    ' The acknowledgement page of dock 6200, reached from the menu.
    Private Shared Function AcuseDelAnden() As Navegador
        Dim N As Navegador = EnElAnden("Acuse de recibo", "cmdAplicaFiltro")
        Assert.Contains("S5DI1 FAC-S5 S5PROV 6200 Ingreso S5", N.Texto)
        Return N
    End Function

    ' The acknowledgement of the reception at dock 6200 shows the received line; closing it
    ' with the dock released writes the document to the interface table and goes back to the
    ' acknowledgement page.
    <Fact>
    Public Sub AcuseReciboCierraLaRecepcion()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Recibida, Sub(DB)
            Dim N As Navegador = AcuseDelAnden()
            N.Clic(N.Nombre("cmdAcuse"))
            SinError(N)
            Assert.StartsWith("Entradas/ent_ReporteAcuseRecibo.aspx?IDRecepcion=S5RT1", N.Pagina)
            Assert.Contains("S5RT1 S5DI1 1 FAC-S5 S5PROV Proveedor S5 S5P1 Caja S5", N.Texto)
            N.Llena(N.Nombre("txtLibera"), "SI").Clic(N.Nombre("cmdCerrar"))
            SinError(N)
            Assert.Equal("Entradas/ent_AcuseRecibo.aspx?Libera=SI", N.Pagina)
            Assert.Equal("1 S5PROV FAC-S5", DB.ObtienePrimerDato("Select Concat(IDEstadoInterfaz, ' ', IDOrigen, ' ', DocumentoReferencia) From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'S5DI1'"))
        End Sub)
    End Sub

    ' The acknowledgement page, with no saved column view, offers each of its 20 columns once to
    ' the view's configuration.
    <Fact>
    Public Sub AcuseReciboOfreceCadaColumnaUnaVez()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Recibida, Sub(DB)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre("/LORSANIX/Entradas/ent_ReporteAcuseRecibo.aspx?IDRecepcion=S5RT1")
            SinError(N)
            Assert.Equal(String.Join(",", Enumerable.Range(0, 20)), N.Valor("txtPosiciones"))
        End Sub)
    End Sub

    ' A reception whose documents are all still to receive has no acknowledgement.
    <Fact>
    Public Sub AcuseReciboSinDocumentoRecibidoLoDice()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir & "; Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('S5RT1', 'S5DI1')", Sub(DB)
            Dim N As Navegador = AcuseDelAnden()
            N.Clic(N.Nombre("cmdAcuse"))
            SinError(N)
            Assert.Contains("Debe existir al menos un documento de ingreso recibido parcial o total", N.Html)
        End Sub)
    End Sub

    ' The reception's auxiliary notes and temperatures, from the acknowledgement's pop-up: a
    ' temperature that is not a number is refused, numbers are kept on the reception.
    <Fact>
    Public Sub AcuseReciboObservacionesGuardaTemperaturas()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Recibida, Sub(DB)
            Dim N As Navegador = AcuseDelAnden()
            Assert.Contains("return _ingresaObservacionTransporte('S5RT1')", N.Html)
            N.Abre("/LORSANIX/Entradas/ent_AcuseReciboObservaciones.aspx?IDRecepcionTransporte=S5RT1")
            SinError(N)
            N.Acepta("txtTemperaturaIngreso", "frio", "txtObservacion", "Sin danos")
            Assert.Contains("El campo Temp Ingreso debe de ser numerico.", N.Html)
            N.Acepta("txtTemperaturaIngreso", "4.5", "txtTemperaturaSalida", "6", "txtObservacion", "Sin danos")
            SinError(N)
            Assert.Contains("Informacion agregada.", N.Html)
            Assert.Equal("4.5 6 Sin danos", DB.ObtienePrimerDato("Select Concat(TemperaturaIngreso, ' ', TemperaturaSalida, ' ', Observacion) From RecepcionTransporte Where IDRecepcionTransporte = 'S5RT1'"))
        End Sub)
    End Sub

    ' The reception closed and acknowledged: its line in the history of receptions and its entry
    ' transaction (37) in the history of the reception's transactions.
    Private Shared ReadOnly Acusada As String = Recibida &
        "; Insert Into HistRecepcionDetIngreso (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('S5RT1', 'S5DI1', 1, 10, 10, 10);" &
        " Insert Into HistTransRecepcionTransporte (FechaHora, IDUsuario, IDTipoTransaccion, IDRecepcionTransporte, IDBodega, IDCompania, IDTipoRecepcion, IDSubtipoRecepcion, IDEstadoRecepcion, IDEstadoOperacion, IDAnden) Values ('2024-03-05 10:00:00', 'S5USR', 37, 'S5RT1', 1, 1, 1, -1, 3, 1, 6200)"

    ' The acknowledgement of S5DI1 reprinted from the document list, for all its receipts,
    ' shows its received line; its transactions report opens from the same row.
    <Fact>
    Public Sub ReimpresionAcuseReciboPorDocumento()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Acusada, Sub(DB)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.DesdeMenu(Menu, "Reimpresión de acuses de recibo")
            SinError(N)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("rblTipo"), "1").Busca("IDDocumentoIngreso", "S5DI1")
            SinError(N)
            Assert.Contains("S5DI1 Transacciones FAC-S5 6200 Ingreso S5", N.Texto)
            N.Sigue("ent_ReporteAcuseReciboXDocto.aspx?IDDocumento=S5DI1&amp;Tipo=1")
            SinError(N)
            Assert.Contains("S5DI1 FAC-S5 S5PROV Proveedor S5 1 S5P1 Caja S5", N.Texto)
            N.Abre("/LORSANIX/Entradas/ent_ReimpresionAcuseRecibo.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Busca("IDDocumentoIngreso", "S5DI1")
            N.Sigue("ent_ReporteAcuseReciboXDoctoTrans.aspx?IDDocumento=S5DI1")
            SinError(N)
        End Sub)
    End Sub

    ' The acknowledgement of the current reception S5RT1 reprinted from the list of
    ' receptions, as a page (no PDF), shows the document's line.
    <Fact>
    Public Sub ReimpresionAcuseReciboPorRecepcion()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Acusada, Sub(DB)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre("/LORSANIX/Entradas/ent_ReimpresionAcuseReciboRecepcion.aspx")
            SinError(N)
            N.Llena(N.Nombre("txtIDBodega"), "1").Busca("IDRecepcionTransporte", "S5RT1")
            SinError(N)
            Assert.Contains("S5RT1", N.Texto)
            N.Sigue("ent_ReporteAcuseReciboXRecepcion.aspx?IDRecepcion=S5RT1&amp;Tipo=Vigente&amp;PDF=False")
            SinError(N)
            Assert.Contains("S5DI1", N.Texto)
            Assert.Contains("S5P1", N.Texto)
        End Sub)
    End Sub

    ' The reprint of reception S5RT1, with no saved column view, offers each of its 17 columns once
    ' to the view's configuration.
    <Fact>
    Public Sub ReimpresionAcusePorRecepcionOfreceCadaColumnaUnaVez()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Acusada, Sub(DB)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre("/LORSANIX/Entradas/ent_ReporteAcuseReciboXRecepcion.aspx?IDRecepcion=S5RT1&Tipo=Vigente")
            SinError(N)
            Assert.Equal(String.Join(",", Enumerable.Range(0, 17)), N.Valor("txtPosiciones"))
        End Sub)
    End Sub
End Class
