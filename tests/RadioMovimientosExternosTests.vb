' Tests that sign in as an RF user, drive hand-held pages through a browser-like Navegador, and
' then read what those pages left outside the forms: label text files in the folder named by the
' strRutaEtiqueta setting, or export rows and log entries in the database. Each test returns at
' once when EnOtroDominio() is true. Otherwise it builds the shared fixture with CreaTarima, adds
' its own rows, and drives the page. In its Finally block it deletes everything again, so the next
' test starts from the same fixed H7 key range. The label tests also delete their output file
' before and after the run.
Imports System.Configuration
Imports System.IO
Imports Xunit

' RF jobs whose work reaches an outside system (HOSTS.md): label files in the spool folder
' strRutaEtiqueta (H12) and rows of the interface database strConnInterfaz (H2). Each test signs in
' as the RF user, drives the hand-held forms, and checks what the outside side received.
Public Class RadioMovimientosExternosTests
    Inherits PruebaEnSitio

    ' The rows the RF moves need, all in this class's key range: product H7P1 with its catalogues and
    ' storage criteria, free locations 9801 and 9802 (general storage) in nave 9801, and pallet H7C1
    ' of 10 pieces in 9801 received with document H7DI1, whose receipt type 9801 prints pallet labels
    ' with template 9801.
    Private Const LimpiaTarima As String = "Delete From MovimientoInternoExportacion Where IDProducto Like 'H7%';" &
        " Delete From DoctoMovtoInternoExportacion Where IDDocumentoMovimientoInterno In (Select IDDocumentoMovimientoInterno From TransConjunto Where IDProducto Like 'H7%');" &
        " Delete From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno In (Select IDDocumentoMovimientoInterno From TransConjunto Where IDProducto Like 'H7%');" &
        " Delete From TransConjunto Where IDProducto Like 'H7%'; Delete From HistTransConjunto Where IDProducto Like 'H7%';" &
        " Delete From Conjunto Where IDConjunto Like 'H7%' Or IDProducto Like 'H7%';" &
        " Delete From DocumentoIngreso Where IDDocumentoIngreso = 'H7DI1'; Delete From Origen Where IDOrigen = 'H7O1'; Delete From TipoIngreso Where IDTipoIngreso = 9801;" &
        " Delete From ConfiguracionIngreso Where IDTipoIngreso = 9801; Delete From ConfiguracionUbicacion Where IDTipoIngreso = 9801; Delete From Etiqueta Where IDEtiqueta = 9801; Delete From DetalleEtiqueta Where IDEtiqueta = 9801;" &
        " Delete From InventarioBodega Where IDProducto Like 'H7%'; Delete From Producto Where IDProducto Like 'H7%';" &
        " Delete From CriterioSurtido Where IDProducto Like 'H7%'; Delete From CriterioAlmacenaje Where IDProducto Like 'H7%';" &
        " Delete From RangoDefinicionAlmacenaje Where IDDefinicionAlmacenaje = 9801;" &
        " Delete From TipoProducto Where IDTipoProducto = 9801; Delete From LineaVenta Where IDLineaVenta = 9801;" &
        " Delete From UnidadProducto Where IDUnidadProducto = 'H7U'; Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 9801;" &
        " Delete From Caducidad Where IDCaducidad = 9801; Delete From UnidadCubicacion Where IDUnidadCubicacion = 9801;" &
        " Delete From Nave Where IDNave = 9801; Delete From Area Where IDNave = 9801; Delete From Sector Where IDNave = 9801;" &
        " Delete From Pasillo Where IDNave = 9801; Delete From Lado Where IDNave = 9801; Delete From Ubicacion Where IDUbicacion In (9801, 9802);" &
        " Delete From Volumen Where IDVolumen = 9801; Delete From GrupoUbicacion Where IDGrupoUbicacion = 9801"

    ''' <summary>
    ''' Builds the fixture every test starts from. LimpiaTarima runs first, so rows left by an
    ''' interrupted earlier run cannot clash with the fixed keys inserted next. In LimpiaTarima, the
    ''' export and document deletes that select through TransConjunto come before TransConjunto
    ''' itself is emptied; otherwise those subqueries would find nothing and leave rows behind.
    ''' </summary>
    Private Shared Sub CreaTarima(ByVal DB As DBNew_Class)
        DB.EjecutaQuery(LimpiaTarima)
        ' Parents are inserted before the rows that name them. The catalogues come before
        ' Producto, and the nave, area, sector, pasillo and lado come before the two Ubicacion
        ' rows. TipoIngreso, Etiqueta, Origen and DocumentoIngreso come before the Conjunto that
        ' points at them. The storage range covers PosX 1 to 2 at PosY 1, which matches locations
        ' 9801 (PosX 1) and 9802 (PosX 2). The pallet holds CajaXConjunto 10 × UnidadXCaja 1 = 10
        ' pieces. InventarioBodega agrees, with Inventario 10 and Asignado 0. The
        ' ConfiguracionIngreso row comes from DatosPrueba as SQL text, followed by a separator.
        DB.EjecutaQuery("Insert Into TipoProducto (IDTipoProducto, Nombre) Values (9801, 'Terminado');" &
            " Insert Into LineaVenta (IDLineaVenta, Nombre) Values (9801, 'Linea H7');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('H7U', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, Nombre) Values (9801, 'Rack');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (9801, 0, 0);" &
            " Insert Into UnidadCubicacion (IDUnidadCubicacion, Nombre) Values (9801, 'Caja');" &
            " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
            " Values (1, 'H7P1', 9801, 9801, 'H7U', 9801, 9801, 9801, 'Jabon H7', 1, 1, 'NO', 'NO');" &
            " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, IDTipoLote," &
            " AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion," &
            " PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga)" &
            " Values (1, 'H7P1', 'SI', 'NO', 'NO', 'NO', 'SI', 'NO', 'LoteInterno', 'SI', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
            " Values (1, 1, 1, 2, 'H7P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');" &
            " Insert Into RangoDefinicionAlmacenaje (IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
            " Values (1, 1, 9801, 'A', 9801, 1, 1, 'H7', 1, 1, 2, 1, 1, 1);" &
            " Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 9801, 'Nave H7');" &
            " Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 9801, 1, 'Area H7');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 9801, 1, 1, 'Sector H7');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 9801, 1, 1, 'H7', 'Pasillo H7');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 9801, 1, 1, 'H7', 1);" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (9801, 1);" &
            " Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (9801, 'Grupo H7');" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 9801, 9801, 1, 1, 'H7', 1, 1, 9801, 9801, 1, 2, 1, 1, 1, 10, 'H7-01');" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 9802, 9801, 1, 1, 'H7', 1, 1, 9801, 9801, 1, 2, 1, 2, 1, 10, 'H7-02');" &
            " Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (9801, 'Ingreso H7');" &
            " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9801, 'Pallet H7', 8, '.txt');" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9801, 1, 'IDConjunto', 'SI', '^FD');" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9801, 2, 'Cantidad', 'NO', '^FQ');" &
            DatosPrueba.ConfiguracionIngreso(9801, 1, 2, 9801, "NO") & ";" &
            " Insert Into ConfiguracionUbicacion (IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad)" &
            " Values (1, 1, 9801, 1, 1, 'A', 1, 1, 1), (1, 1, 9801, 1, 2, 'A', 1, 1, 1);" &
            " Insert Into Origen (IDOrigen, IDCompania, Nombre) Values ('H7O1', 1, 'Proveedor H7');" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, FechaDocumento)" &
            " Values ('H7DI1', 1, 1, 9801, 3, 2, 'H7O1', 3, '2026-01-05');" &
            " Insert Into Conjunto (IDConjunto, Contador, Peso, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, IDTipoContenedor, UnidadXCaja, CajaXConjunto, LoteInterno, IDUnidadMedida, FechaCaducidad, IDDocumentoIngreso, IDDetalleIngreso)" &
            " Values ('H7C1', 1, 10, 1, 'H7P1', 1, 9801, 'A', 10, 1, 1, 10, 'H7L1', 'PZA', '2030-01-31', 'H7DI1', 1);" &
            " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)" &
            " Values (1, 1, 'H7P1', 1, 'A', 'H7L1', 10, 1, 0, 10)")
    End Sub

    ''' <summary>
    ''' Builds the full path of a label file in the spool folder. The setting and the file name are
    ''' joined with no separator, so the configured value must end with a path separator for the
    ''' file to land inside the folder. A missing setting yields Nothing, which &amp; treats as
    ''' empty, leaving just the bare file name.
    ''' </summary>
    Private Shared Function Etiqueta(ByVal Archivo As String) As String
        Return ConfigurationSettings.AppSettings("strRutaEtiqueta") & Archivo
    End Function

    ' ra_EtiquetaProducto (H12): the product's label, from its product configuration's template,
    ' goes to the spool folder with as many copies as the user asked for.
    <Fact>
    Public Sub EtiquetaProductoDejaLasCopiasEnLaCola()
        ' Skips the test entirely, with no database or file work, when EnOtroDominio() reports
        ' true.
        If EnOtroDominio() Then Return
        ' The expected file name begins with the same user name that signs in below.
        Dim Archivo As String = Etiqueta("OPERADORProducto98410.txt")
        Dim DB As New DBNew_Class
        ' LimpiaTarima ends without a semicolon, so the appended statements start with "; ". They
        ' remove the product configuration and label template 9841, which only this test inserts.
        Dim Limpia As String = LimpiaTarima & "; Delete From ConfiguracionProducto Where IDProducto = 'H7P1';" &
            " Delete From Etiqueta Where IDEtiqueta = 9841; Delete From DetalleEtiqueta Where IDEtiqueta = 9841"
        ' The file is deleted first, so the file read at the end can only hold what this run
        ' wrote. File.Delete does not throw when the file is absent.
        File.Delete(Archivo)
        Try
            CreaTarima(DB)
            ' Links product H7P1 to label template 9841. That template has two fields: IDProducto
            ' with prefix ^FD and NombreProducto with prefix ^FN.
            DB.EjecutaQuery("Insert Into ConfiguracionProducto (IDBodega, IDCompania, IDProducto, IDEtiqueta) Values (1, 1, 'H7P1', 9841);" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9841, 'Producto H7', 6, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9841, 1, 'IDProducto', 'SI', '^FD');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9841, 2, 'NombreProducto', 'NO', '^FN')")
            ' Signs in as OPERADOR; every later page request goes through this Navegador.
            Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
            N.Abre("/LORSANIX/Radio/Utilerias/ra_EtiquetaProducto.aspx")
            N.Llena(N.Nombre("txtProductoID"), "H7P1").Clic(N.Nombre("cmdAceptaProducto"))
            SinError(N)
            Muestra(N, "Jabon H7")
            ' Asks for 2 copies after the product step has shown the product name "Jabon H7".
            N.Llena(N.Nombre("txtEtiquetas"), "2").Clic(N.Nombre("cmdAceptaEtiquetas"))
            SinError(N)
            Muestra(N, "Impresion de etiqueta terminada con exito")
            ' Each copy contributes the template's two field lines, each line being its prefix
            ' followed by the value and a CrLf. Two copies give four lines: ^FDH7P1, ^FNJabon H7,
            ' ^FDH7P1, ^FNJabon H7. Any extra or missing copy changes the whole string.
            Assert.Equal("^FDH7P1" & vbCrLf & "^FNJabon H7" & vbCrLf & "^FDH7P1" & vbCrLf & "^FNJabon H7" & vbCrLf, File.ReadAllText(Archivo))
        Finally
            ' Cleanup runs whether the test passed or failed, and the label file is removed after
            ' the rows.
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
    ' ra_ControlCalidad (H2): moving 4 of the pallet's 10 pieces to quarantine writes the internal
    ' movement document, and the interface exports it to MovimientoInternoExportacion with a log entry.
    <Fact>
    Public Sub ControlCalidadExportaElMovimientoALaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Adds the removal of quality-control reason 9832 to the shared cleanup, again after a ";
        ' " separator.
        Dim Limpia As String = LimpiaTarima & "; Delete From MotivoControlCalidad Where IDMotivoControlCalidad = 9832"
        ' Counts the log rows before the page runs. The final check only needs the count to have
        ' grown, so rows written by earlier runs do not matter.
        Dim Bitacora As String = DB.ObtienePrimerDato("Select Count(*) From BitacoraInterfaz")
        Try
            CreaTarima(DB)
            DB.EjecutaQuery("Insert Into MotivoControlCalidad (IDMotivoControlCalidad, Nombre) Values (9832, 'Muestreo H7')")
            Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
            N.Abre("/LORSANIX/Radio/MovimientoInterno/ra_ControlCalidad.aspx")
            N.Llena("txtConjunto", "H7C1").Clic("cmdAceptarConjunto")
            Muestra(N, "Jabon H7")
            ' Moves 4 of the pallet's 10 pieces.
            N.Llena("txtCantidad", "4").Clic("cmdAceptarCantidad")
            ' The quality states are rendered as a list of postback controls. The regex takes the
            ' control name inside dlEstadoCalidad whose tag text starts with "Q ", and that name
            ' is raised as the event. The lookahead [^>]*> keeps the match within the same tag, so
            ' the name and the text "Q " must belong to one element.
            N.Evento(System.Text.RegularExpressions.Regex.Match(N.Html, "dlEstadoCalidad\$\w+\$cmdEstadoCalidad(?=[^>]*>Q )").Value)
            ' Uses the same technique to pick the reason whose tag text starts with "Muestreo H7",
            ' which is reason 9832 inserted above.
            N.Evento(System.Text.RegularExpressions.Regex.Match(N.Html, "dlMotivoCalidad\$\w+\$cmdMotivoCalidad(?=[^>]*>Muestreo H7)").Value)
            ' The confirmation text names both the quantity 4 and the pallet H7C1 before the move
            ' is accepted.
            Muestra(N, "la cantidad de 4 del pallet H7C1")
            N.Clic("cmdAceptarConfirma")
            SinError(N)
            Muestra(N, "Control de calidad completado con exito")
            ' Takes the newest exported movement document for H7P1. The page must show that same
            ' number, which ties the on-screen document to the exported row.
            Dim Documento As String = DB.ObtienePrimerDato("Select Max(IDDocumentoMovimientoInterno) From MovimientoInternoExportacion Where IDProducto = 'H7P1'")
            Muestra(N, Documento)
            ' The exported quarantine row must carry exactly the 4 pieces moved, not the pallet's
            ' full 10.
            Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From MovimientoInternoExportacion Where IDProducto = 'H7P1' And IDEstadoCalidad = 'Q'"))
            Assert.Equal("9832", DB.ObtienePrimerDato("Select IDMotivoControlCalidad From MovimientoInternoExportacion Where IDProducto = 'H7P1' And IDEstadoCalidad = 'Q'"))
            ' Compares with the count taken before the page ran. Both values are converted with
            ' CInt, so a growth of at least one log row passes.
            Assert.True(CInt(DB.ObtienePrimerDato("Select Count(*) From BitacoraInterfaz")) > CInt(Bitacora))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
    ' ra_AjusteDePallet (H2): taking 3 pieces off the pallet with a reason writes the internal
    ' movement document, and the interface exports it to the host's tables with the reason and quantity.
    <Fact>
    Public Sub AjusteDePalletExportaElMovimientoALaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Adjustment reason 9831 is the only extra row this test adds to the fixture.
        Dim Limpia As String = LimpiaTarima & "; Delete From MotivoAjuste Where IDMotivoAjuste = 9831"
        Try
            CreaTarima(DB)
            DB.EjecutaQuery("Insert Into MotivoAjuste (IDMotivoAjuste, IDClaseMotivoAjuste, Nombre) Values (9831, 1, 'Merma H7')")
            Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
            N.Abre("/LORSANIX/Radio/MovimientoInterno/ra_AjusteDePallet.aspx")
            ' The pallet step must lead to a page offering "Ajuste a Menos" before the adjustment
            ' type link is followed.
            N.Llena("txtPallet", "H7C1").Clic("cmdAceptarPallet")
            Muestra(N, "Ajuste a Menos")
            ' Opens the link whose URL carries IDTipoAjuste=3 rather than clicking a control.
            ' Groups(1) is the href value without the quotes.
            N.Abre(System.Text.RegularExpressions.Regex.Match(N.Html, "href=""([^""]*IDTipoAjuste=3)""").Groups(1).Value)
            Muestra(N, "Jabon H7")
            N.Llena("txtCantidad", "3").Clic("cmdAceptarCantidad")
            ' The reason link's href is HTML-encoded in the page, so HtmlDecode turns entities
            ' such as &amp; between query parameters back into the URL before it is opened. The
            ' link chosen is the one for reason 9831.
            N.Abre(System.Web.HttpUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Match(N.Html, "href=""([^""]*IDMotivoAjuste=9831)""").Groups(1).Value))
            ' The confirmation shows the arithmetic on the 10-piece pallet: taking away 3 leaves
            ' 10 − 3 = 7.
            Muestra(N, "a menos 3 dando como cantidad resultante 7")
            N.Clic("cmdAceptarConfirma")
            SinError(N)
            Muestra(N, "Ajuste completado con exito con el documento interno")
            ' The document number the page reports must match the one in the export row for H7P1.
            Dim Documento As String = DB.ObtienePrimerDato("Select IDDocumentoMovimientoInterno From MovimientoInternoExportacion Where IDProducto = 'H7P1'")
            Muestra(N, Documento)
            ' The export records the 3 pieces removed and reason 9831, not the resulting quantity.
            Assert.Equal("3", DB.ObtienePrimerDato("Select Cantidad From MovimientoInternoExportacion Where IDProducto = 'H7P1'"))
            Assert.Equal("9831", DB.ObtienePrimerDato("Select IDMotivoAjuste From MovimientoInternoExportacion Where IDProducto = 'H7P1'"))
            ' The pallet row itself now holds the remaining 7 pieces.
            Assert.Equal("7", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'H7C1'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
    ' ra_TraspasosPiezaCalidad (H2): moving the location's 10 pieces to another location in
    ' quarantine moves the pallet and runs the interface for its quality movement document, which logs
    ' it in BitacoraInterfaz. (The page runs the interface before it commits the movement, so the export
    ' finds no rows yet.)
    <Fact>
    Public Sub TraspasoPiezaCalidadCorreLaInterfazDelMovimiento()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Try
            CreaTarima(DB)
            Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
            N.Abre("/LORSANIX/Radio/Traspasos/ra_TraspasosPiezaCalidad.aspx")
            ' Starts at location 9801, where CreaTarima placed pallet H7C1.
            N.Llena("txtIDUbicacion", "9801").Clic("cmdAceptarUbicacion")
            N.Llena("txtProducto", "H7P1").Clic("cmdAceptarProducto")
            ' Asks for all 10 pieces at the location, which is the pallet's whole quantity.
            N.Llena("txtCantidad", "10").Clic("cmdAceptarCantidad")
            N.Llena("txtIDEstadoCalidad", "Q").Clic("cmdAceptaCalidad")
            ' Sends the pieces to 9802 in state Q. Both locations share the same nave, area,
            ' sector, pasillo and lado and have capacity 10.
            N.Llena("txtIDUbicacionDestino", "9802").Clic("cmdAcptarUbicacionDestino")
            SinError(N)
            Muestra(N, "Traspaso")
            ' Moving the full 10 pieces moves the pallet row itself: its location becomes 9802 and
            ' its quality state becomes Q.
            Assert.Equal("9802", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'H7C1'"))
            Assert.Equal("Q", DB.ObtienePrimerDato("Select IDEstadoCalidad From Conjunto Where IDConjunto = 'H7C1'"))
            Dim Documento As String = DB.ObtienePrimerDato("Select Max(IDDocumentoMovimientoInterno) From TransConjunto Where IDConjunto = 'H7C1'")
            ' The log must hold exactly one interface entry of type 4 whose message is the fixed
            ' prefix followed by the newest movement document of H7C1. Both a missing entry and a
            ' duplicate fail the count of "1".
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From BitacoraInterfaz Where IDTipoInterfaz = 4 And Mensaje = '---> Documento Movimiento Interno: " & Documento & "'"))
        Finally
            ' This test adds no rows beyond the fixture, so LimpiaTarima alone clears it. The log
            ' row checked above is left in BitacoraInterfaz.
            DB.EjecutaQuery(LimpiaTarima)
        End Try
    End Sub
    ' ra_ExtraccionProduccionAMP (H12): the pallet collected for production goes to the container
    ' type's start location; distributing it creates a container whose label, from the container type's
    ' template, goes to the spool folder.
    <Fact>
    Public Sub ExtraccionProduccionImprimeLaEtiquetaDelContenedor()
        If EnOtroDominio() Then Return
        ' Like the product label, the expected file name starts with the signed-in user name.
        Dim Archivo As String = Etiqueta("OPERADORContenedor98270.txt")
        Dim DB As New DBNew_Class
        ' Limpia covers only the container-type rows and does not include LimpiaTarima. For that
        ' reason the Finally block runs both cleanups.
        Dim Limpia As String = "Delete From TipoContenedor Where IDTipoContenedor = 9827; Delete From ConfiguracionContenedor Where IDTipoContenedor = 9827;" &
            " Delete From Contenedor Where IDTipoContenedor = 9827; Delete From Etiqueta Where IDEtiqueta = 9827; Delete From DetalleEtiqueta Where IDEtiqueta = 9827"
        File.Delete(Archivo)
        Try
            CreaTarima(DB)
            ' Runs after CreaTarima and before the inserts, so container rows left by an earlier
            ' run cannot collide with the type 9827 rows inserted next.
            DB.EjecutaQuery(Limpia)
            ' Container type 9827 has start and end location 9802, receipt type 9801, origin H7O1,
            ' and product H7P1 in state A. Its configuration uses label template 9827, whose
            ' fields are IDContenedor with prefix ^FD and NombreTipoContenedor with prefix ^FT.
            DB.EjecutaQuery("Insert Into TipoContenedor (IDTipoContenedor, Nombre, UnidadPorCaja, CajaXContenedor, IDUbicacionInicial, IDUbicacionFinal, IDMotivoAjuste, IDClaseMotivoAjuste, IDTipoIngreso, IDOrigen, IDProducto, IDEstadoCalidad)" &
                " Values (9827, 'Caja H7', 1, 10, 9802, 9802, 1, 1, 9801, 'H7O1', 'H7P1', 'A');" &
                " Insert Into ConfiguracionContenedor (IDBodega, IDCompania, IDTipoContenedor, IDEtiqueta, MezclarOrigen, MezclarDestino, MezclarEstadoCalidad, AsociaArmadoCompleto) Values (1, 1, 9827, 9827, 'SI', 'SI', 'SI', 'SI');" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9827, 'Contenedor H7', 7, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9827, 1, 'IDContenedor', 'SI', '^FD');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9827, 2, 'NombreTipoContenedor', 'NO', '^FT')")
            Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
            N.Abre("/LORSANIX/Radio/Traspasos/ra_ExtraccionProduccionAMP.aspx")
            ' Picks the container type by the list entry whose tag text is exactly "Caja H7",
            ' using the same regex-to-postback technique as the quality test.
            N.Evento(System.Text.RegularExpressions.Regex.Match(N.Html, "dlIDTipoContenedor\$\w+\$cmdTipoContenedor(?=[^>]*>Caja H7<)").Value)
            N.Llena("txtProducto", "H7P1").Clic("cmdAceptarProducto")
            N.Llena("txtCantidad", "10").Clic("cmdAceptarCantidad")
            ' The page must show 9801, the location where CreaTarima put pallet H7C1, before the
            ' user scans that location.
            Muestra(N, "9801")
            N.Llena("txtIDUbicacion", "9801").Clic("cmdAceptarUbicacion")
            N.Llena("TxtPallet", "H7C1").Clic("cmdAceptarPallet")
            ' The test matches this text exactly as the page spells it.
            Muestra(N, "Poductos recolectados")
            N.Clic("cmdAceptarMensaje")
            ' Distributing is the step that moves the pallet and creates the container whose label
            ' is printed.
            N.Clic("cmdDistribuir")
            SinError(N)
            ' After distribution, the pallet sits at 9802, the start location of container type
            ' 9827.
            Assert.Equal("9802", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'H7C1'"))
            Dim Contenedor As String = DB.ObtienePrimerDato("Select IDContenedor From Contenedor Where IDTipoContenedor = 9827")
            ' The container id is read back from the database because the page generates it. The
            ' label is one copy: the ^FD line with that id, then the ^FT line with the type name,
            ' each ending in CrLf.
            Assert.Equal("^FD" & Contenedor & vbCrLf & "^FTCaja H7" & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(LimpiaTarima)
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
    ' ra_ResurtidoSustituto (H2): the user, resumed at the destination of the replenishment of
    ' product H8P1, confirms pallet H7C1 of its substitute H7P1; the page receives the converted quantity
    ' of H8P1 there and exports the receipt document, then the adjustment of H7C1 to zero.
    <Fact>
    Public Sub ResurtidoSustitutoExportaElIngresoYElAjusteALaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Saves the company's current receipt type for product conversion, because the test
        ' overwrites it below and the Finally block writes it back.
        Dim TipoIngreso As String = DB.ObtienePrimerDato("Select ProductoConversionTipoIngreso From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1")
        ' Documents and export headers are selected through DetalleIngreso, so they are deleted
        ' before DetalleIngreso itself. This list runs both before the inserts and in Finally. It
        ' also clears OPERADOR's VariablesRF rows, so the state inserted later starts from none.
        Dim Limpia As String = "Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso In (Select IDDocumentoIngreso From DetalleIngreso Where IDProducto = 'H8P1');" &
            " Delete From DetalleIngresoExportacion Where IDProducto = 'H8P1'; Delete From DocumentoIngreso Where IDDocumentoIngreso In (Select IDDocumentoIngreso From DetalleIngreso Where IDProducto = 'H8P1');" &
            " Delete From DetalleIngreso Where IDProducto = 'H8P1'; Delete From TransConjunto Where IDProducto = 'H8P1'; Delete From Conjunto Where IDProducto = 'H8P1';" &
            " Delete From InventarioBodega Where IDProducto = 'H8P1'; Delete From CriterioAlmacenaje Where IDProducto = 'H8P1'; Delete From CriterioSurtido Where IDProducto = 'H8P1'; Delete From Producto Where IDProducto = 'H8P1'; Delete From UnidadProducto Where IDUnidadProducto = '9850'; Delete From Armado Where IDArmado = 9850;" &
            " Delete From ProductoConversion Where IDProductoDestino = 'H8P1'; Delete From ConjuntoTarea Where IDConjunto = 'H7C1'; Delete From VariablesRF Where IDUsuario = 'OPERADOR';" &
            " Delete From VariablesPC Where IDUsuario = 'OPERADOR' And NombreVariable = 'Documento'"
        Try
            CreaTarima(DB)
            DB.EjecutaQuery(Limpia)
            ' Adds substitute H8P1 with its own unit, assembly, criteria and a conversion from
            ' H7P1 with factor '*' and Cantidad 2. For the 10-piece pallet this gives 10 × 2 = 20
            ' pieces of H8P1. It also adds a task taking H7C1 from 9801 to 9802 for OPERADOR, and
            ' points the conversion receipt type at 9801.
            DB.EjecutaQuery("Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
                " Values (1, 'H8P1', 9801, 9801, '9850', 9801, 9801, 9801, 'Jabon H8', 1, 1, 'NO', 'NO');" &
                " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('9850', 'PZA', 'PZA', 1, 1);" &
                " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (9850, 1, 'H8P1', 20, 1, 1);" &
                " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, IDTipoLote," &
                " AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion," &
                " PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga)" &
                " Values (1, 'H8P1', 'SI', 'NO', 'NO', 'NO', 'SI', 'NO', 'LoteInterno', 'SI', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
                " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
                " Values (1, 1, 1, 2, 'H8P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');" &
                " Insert Into ProductoConversion (IDCompania, IDBodega, IDProductoOrigen, IDProductoDestino, FactorConversion, Cantidad) Values (1, 1, 'H7P1', 'H8P1', '*', 2);" &
                " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDUbicacionFinal, IDEstadoTarea, CantidadTransito, IDUsuario) Values ('H7C1', 6, 1, 9801, 9802, 4, 0, 'OPERADOR');" &
                " Update ConfiguracionBodegaCompania Set ProductoConversionTipoIngreso = 9801 Where IDBodega = 1 And IDCompania = 1")
            Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
            ' These rows are written after signing in and before the page is opened, so the page
            ' loads at the confirm-location form with the substitute product list and pallet H7C1
            ' already set.
            DB.EjecutaQuery("Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('OPERADOR', 'URL', '/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('OPERADOR', 'FormaActual', 'frmConfirmaUbicacion');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('OPERADOR', 'IDBodega', '1');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('OPERADOR', 'IDRol', '1');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('OPERADOR', 'ArregloProductoSustituto', '0,9802,H8P1|');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('OPERADOR', 'ArregloPalletSustituto', 'H7C1')")
            N.Abre("/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx")
            ' H7-02 is the name of location 9802, the destination held in the inserted state.
            Muestra(N, "H7-02")
            N.Llena(N.Nombre("txtLocalidadConfirma2"), "9802").Clic(N.Nombre("cmdAceptaUbicacionFinal"))
            Muestra(N, "Jabon H7")
            ' Confirming the pallet triggers the receipt of H8P1 and the adjustment of H7C1.
            N.Clic(N.Nombre("cmdAConfirmaPalletF"))
            SinError(N)
            Muestra(N, "Proceso terminado correctamente.")
            ' The receipt document is found through the H8P1 detail line, since the page creates
            ' it. It is then inserted directly into the queries that follow.
            Dim Documento As String = DB.ObtienePrimerDato("Select IDDocumentoIngreso From DetalleIngreso Where IDProducto = 'H8P1'")
            ' The exported receipt carries type 9801, the value set in ConfiguracionBodegaCompania
            ' above, and origin H7O1.
            Assert.Equal("9801", DB.ObtienePrimerDato("Select IDTipoIngreso From DocumentoIngresoExportacion Where IDDocumentoIngreso = '" & Documento & "'"))
            Assert.Equal("H7O1", DB.ObtienePrimerDato("Select IDOrigen From DocumentoIngresoExportacion Where IDDocumentoIngreso = '" & Documento & "'"))
            ' The received quantity is the converted one: 10 pieces of H7P1 × 2 = 20 of H8P1.
            Assert.Equal("20", DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngresoExportacion Where IDDocumentoIngreso = '" & Documento & "' And IDProducto = 'H8P1'"))
            ' The pallet's adjustment to zero exports its full 10 pieces of H7P1.
            Assert.Equal("10", DB.ObtienePrimerDato("Select Cantidad From MovimientoInternoExportacion Where IDProducto = 'H7P1'"))
        Finally
            ' Writes back the saved value. An empty saved value becomes SQL Null, and any other
            ' value is written unquoted. This runs before LimpiaTarima removes receipt type 9801,
            ' so by then the setting no longer holds 9801.
            DB.EjecutaQuery("Update ConfiguracionBodegaCompania Set ProductoConversionTipoIngreso = " & If(TipoIngreso = "", "Null", TipoIngreso) & " Where IDBodega = 1 And IDCompania = 1")
            DB.EjecutaQuery(Limpia)
            DB.EjecutaQuery(LimpiaTarima)
        End Try
    End Sub
End Class
