' Drives the warehouse web pages through a signed-in browser session against a live database, for
' jobs whose result leaves the page as rows in the export interface tables or as a label file in
' the spool folder. Each test builds its SQL fixture from the DatosMovimiento helpers plus its own
' inserts. It runs its cleanup string once before seeding, so leftovers of an aborted run can't
' collide with the fixed keys, and runs the same string again in Finally. The page is then filled
' and clicked through Navegador and checked for an empty server error and its success message.
' Last, the database rows or the spool file are compared with exact expected values, and label
' tests delete the expected file before and after so only a file written by this run can satisfy
' the read.
Imports System.Configuration
Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Movement, container and inventory jobs with an outside need (HOSTS.md H2 interface tables, H12 label
' spool), each run through its page as a user clicks it. Rows in the key range 9400-9499 / 'D7...',
' warehouse 9400 where the page lets the user pick it; each test removes its rows after.
Public Class MovimientosExternosTests
    Inherits PruebaEnSitio

    ''' <summary>
    ''' Spool folder path from the strRutaEtiqueta app setting. File names are appended to it by
    ''' plain concatenation, so the setting has to end in a path separator for the expected files to
    ''' be found inside the folder.
    ''' </summary>
    Private ReadOnly Etiquetas As String = ConfigurationSettings.AppSettings("strRutaEtiqueta")

    ' The fixtures of DatosMovimiento for warehouse 9400, prefix 'D7' and user D7ADMIN.
    Private Shared Function Bodega() As String
        ' Warehouse-only fixture, used by the label tests that need no pallet. It is cleared with
        ' BorraBodega, whose arguments must match these so the delete removes what was inserted.
        Return DatosMovimiento.Bodega(9400, "D7", "D7ADMIN")
    End Function

    Private Shared Function BorraBodega() As String
        Return DatosMovimiento.BorraBodega(9400, "D7", "D7ADMIN")
    End Function

    Private Shared Function Tarima() As String
        ' Pallet fixture with D7T1 holding 6 pieces of D7P1, as the assertions below assume (6 + 4
        ' = 10 after the adjustment, 6 - 2 = 4 after the split). Pair it with BorraTarima.
        Return DatosMovimiento.Tarima(9400, "D7", "D7ADMIN")
    End Function

    Private Shared Function BorraTarima() As String
        Return DatosMovimiento.BorraTarima(9400, "D7", "D7ADMIN")
    End Function

    ' mi_Ajustes (H2): adjusting pallet D7T1 up by 4 pieces makes an internal movement document
    ' that is exported to the interface tables (header and one line with the 4 pieces).
    <Fact>
    Public Sub AjusteDeTarimaSeExportaALaInterfaz()
        ' Returns before touching the database or the site when EnOtroDominio is true, and xUnit
        ' then reports the test as passed with no assertions run.
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' One cleanup string serves both the pre-seed run and the Finally run, keeping the two
        ' identical. Reason 9400 is the only row this test adds besides the pallet fixture.
        Dim Limpia As String = "Delete From MotivoAjuste Where IDMotivoAjuste = 9400;" & BorraTarima()
        DB.EjecutaQuery(Limpia)
        Try
            ' Reason 9400 of class 1 must match the values typed into the form below
            ' (ddlClaseMotivoAjuste 1, txtIDMotivoAjuste 9400).
            DB.EjecutaQuery(Tarima() & " Insert Into MotivoAjuste (IDMotivoAjuste, IDClaseMotivoAjuste, Nombre) Values (9400, 1, 'Conteo D7')")
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            N.Abre("/LORSANIX/MovimientoInterno/mi_Ajustes.aspx")
            ' The filter posts back with warehouse 9400 so the grid lists the fixture pallet, and
            ' the Contains check stops the test early if the fixture did not load.
            N.Llena(N.Nombre("txtIDBodega"), "9400").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("D7T1", N.Texto)
            ' Ticks the row checkbox and picks adjustment type 1. With quantity 4 this is expected
            ' to raise the pallet from its 6 fixture pieces to 10.
            N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("rblTipoAjuste"), "1").Llena(N.Nombre("txtCantidad"), "4")
            N.Llena(N.Nombre("ddlClaseMotivoAjuste"), "1").Llena(N.Nombre("txtIDMotivoAjuste"), "9400").Clic(N.Nombre("cmdAjustar"))
            ' The server error is asserted before the message, so an exception on the page fails
            ' with its own text rather than as a missing message.
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Ajuste completado con exito con el documento interno: D7M1", N.Html)
            Assert.Equal("10", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'D7T1'"))
            ' D7M1 is the internal document number the page reports. The export header is looked
            ' up by it and must carry warehouse 9400.
            Assert.Equal("9400", DB.ObtienePrimerDato("Select IDBodega From DoctoMovtoInternoExportacion Where IDDocumentoMovimientoInterno = 'D7M1'"))
            ' Concat folds product, quantity and reason into one string, so a single first-value
            ' read checks the exported line: D7P1, the 4 pieces added, reason 9400.
            Assert.Equal("D7P1 4 9400", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', Cantidad, ' ', IDMotivoAjuste) From MovimientoInternoExportacion Where IDDocumentoMovimientoInterno = 'D7M1'"))
        Finally
            ' Runs even when an assertion fails, so the fixed keys are free for the next run.
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' mi_ModificaConjunto (H2): changing pallet D7T1's container type makes an internal movement
    ' document whose lines (out of the old type, into the new one) are exported to the interface tables.
    <Fact>
    Public Sub CambioDeContenedorDeTarimaSeExportaALaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Container type 9400 is created for the change and removed together with the pallet
        ' fixture.
        Dim Limpia As String = "Delete From TipoContenedor Where IDTipoContenedor = 9400;" & BorraTarima()
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(Tarima() & " Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (9400, 'Caja D7')")
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            ' This page takes the warehouse from the query string, so the grid is listed on open
            ' without applying a filter.
            N.Abre("/LORSANIX/MovimientoInterno/mi_ModificaConjunto.aspx?IDBodega=9400")
            Assert.Contains("D7T1", N.Texto)
            ' Typing 9400 into txtIDTipoContenedor moves the ticked pallet to the new container
            ' type inserted above.
            N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtIDTipoContenedor"), "9400").Clic(N.Nombre("cmdEditar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Edicion completado con exito", N.Html)
            Assert.Equal("9400", DB.ObtienePrimerDato("Select IDTipoContenedor From Conjunto Where IDConjunto = 'D7T1'"))
            ' The header's observation is built from the pallet ID, here D7T1.
            Assert.Equal("Ajuste por edición de pallet: D7T1", DB.ObtienePrimerDato("Select Observacion From DoctoMovtoInternoExportacion Where IDDocumentoMovimientoInterno = 'D7M1'"))
            Dim Lineas As New List(Of String)
            ' Rows are limited to D7P1 and ordered by transaction type, so the joined text has a
            ' fixed order whatever the insert order was.
            For Each Linea As DataRow In DB.ObtienConsulta("Select IDTipoTransaccion, Cantidad From MovimientoInternoExportacion Where IDDocumentoMovimientoInterno = 'D7M1' And IDProducto = 'D7P1' Order By IDTipoTransaccion").Tables(0).Rows
                Lineas.Add(Linea(0) & " " & Linea(1))
            Next
            ' Three exported lines, each for all 6 pieces, with transaction types 65, 69 and 70 in
            ' ascending order.
            Assert.Equal("65 6, 69 6, 70 6", String.Join(", ", Lineas))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Receipt type 1 of warehouse 9400 prints pallet labels (level 2, pallet) with template 9402 (pairs
    ' of field and prefix).
    Private Shared Function EtiquetaConjunto(ByVal ParamArray Lineas As String()) As String
        ' The leading space lets the result be appended straight after another SQL string. The
        ' column and value lists are positional, so adding or removing a column means changing the
        ' value at the same position or the insert fails. Warehouse 9400, company 1, receipt type
        ' 1 and print level 2 are the keys the label tests rely on, and the tests choose
        ' ddlNivelImpresion 2 to match. IDEtiqueta 9402 points at the template that Plantilla
        ' builds from the field and prefix pairs in Lineas.
        Return " " & "Insert Into ConfiguracionIngreso (IDBodega, IDCompania, IDTipoIngreso, IDEstadoCalidad, IDTipoContenedor, IDNivelImpresion, IDCondicionIngreso, " &
            "IDEtiqueta, AplicaModuloCitas, AplicaModuloPatios, CapturaDoctoEnLinea, TomarIDDoctoOriginal, PorcentajeReciboAdicional, GeneraConjuntoEnAduana, " &
            "SolicitaEstadoCalidad, SolicitaTipoContenedor, SolicitaArmado, SolicitaLoteFabricante, SolicitaLoteProveedor, SolicitaFacturaOriginal, " &
            "SolicitaFechaFactura, SolicitaFechaCaducidad, SolicitaObservacion, MostrarDatosVerificacion, VerificacionAutomatica, VerificaEstadoCalidad, " &
            "VerificaLoteFabricante, VerificaLoteProveedor, VerificaLoteInterno, VerificaArmado, VerificaProducto, VerificaFechaCaducidad, UbicacionAutomatica, " &
            "ConfirmacionAutomatica, PesarProducto, DistribucionIngreso, NuevoLoteArmadoCompleto, NuevoLoteArmadoIncompleto, AplicaPreVerificacion, DiasCaducidad, " &
            "IngresoConPesos, VerificacionConCajas, LoteDeterminaConjunto, TipoLoteDeterminaConjunto, VerificaFechaFabricacion, AplicaMotivoAjuste, " &
            "VerificaCantidad, AplicaControlCalidad, ControlCalidadPorcentaje, ControlCalidadIDEstadoCalidad, EnviarAlerta, FactorCaducidad, AplicaFactorCaducidad," &
            " PreIngreso, DesgloseFactura, SolicitaLoteProveedorDetalle, SolicitaLoteFabricanteDetalle, SolicitaFechaCaducidadDetalle, " &
            "SolicitaEstadoCalidadDetalle, SolicitaCantidadDetalle, CantidadMaximaRecepcion, SolicitaPeso, VerificaPeso, ValidaFacturaHist, SolicitaPedimento, " &
            "SolicitaFechaPedimento, ValidaMes, SolicitaManiobra, RecepcionUnitaria, VerificaCantidadAux, SolicitaCantidadAux, IDTipoIngresoImportacion, " &
            "IDTipoIngresoExportacion, ReciboCompleto, MuestraProductoRecepcionXPallet, ValidaLoteRecepcion, IDUbicacionDefault, VerificaReciboPC, FactorIngreso, " &
            "AplicaFactorIngreso) Values (9400, 1, 1, 'A', 1, 2, 3, 9402, 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', " &
            "'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, " &
            "'A', 'SI', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', " &
            "0, 'NO', 0, 'NO');" &
            Plantilla(9402, 8, Lineas)
    End Function

    ' mi_DivisionConjunto (H12): splitting 2 pieces off pallet D7T1 makes pallet D7T2 and writes
    ' its pallet label to the spool folder.
    <Fact>
    Public Sub DivisionDeTarimaDejaLaEtiquetaEnLaCola()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Expected spool file for this user. It is deleted before and after, so a file left by an
        ' earlier run can't make the read below pass.
        Dim Archivo As String = Etiquetas & "D7ADMINConjunto94020.txt"
        ' Besides the pallet fixture, this clears the receipt configuration, both sequences and
        ' any lot whose ID starts with D7, which covers the D7N prefix of the lot sequence.
        Dim Limpia As String = "Delete From ConfiguracionIngreso Where IDBodega = 9400; Delete From SecuenciaConjunto Where IDBodega = 9400;" &
            " Delete From SecuenciaLote Where IDBodega = 9400; Delete From Lote Where IDLote Like 'D7%';" & BorraTarima()
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' The pallet sequence stands at 1 with prefix D7T, so the pallet made by the split is
            ' expected as D7T2, while the lot sequence starts at 0 with prefix D7N. The template
            ' prints the new pallet's ID, product and quantity.
            DB.EjecutaQuery(Tarima() & EtiquetaConjunto("IDConjunto", "^FD", "IDProducto", "^FP", "Cantidad", "^FQ") &
                " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9400, 1, 9400, 1, '2024-01-01', 'D7T', 0);" &
                " Insert Into SecuenciaLote (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9400, 1, 9400, 0, '2024-01-01', 'D7N', 0)")
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            N.Abre("/LORSANIX/MovimientoInterno/mi_DivisionConjunto.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "9400").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("D7T1", N.Texto)
            ' Pulls the name of the first Seleccionar button in the DGDatos grid out of the HTML
            ' and posts it with its value. After the filter on warehouse 9400, the row listed is
            ' pallet D7T1's.
            N.Clic(Regex.Match(N.Html, "name=""(DGDatos\$[^""]+)"" value=""Seleccionar""").Groups(1).Value, "Seleccionar")
            ' Print level 2 is the level set in the configuration row written by EtiquetaConjunto.
            N.Llena(N.Nombre("txtCantidad"), "2").Llena(N.Nombre("ddlNivelImpresion"), "2").Clic(N.Nombre("cmdDividir"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Division de pallet completado con exito", N.Html)
            ' 6 - 2: the original pallet keeps 4, and the new D7T2 holds the 2 pieces split off.
            Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'D7T1'"))
            Assert.Equal("2", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'D7T2'"))
            ' Each template pair becomes one line, the prefix followed by the new pallet's value
            ' (D7T2, D7P1, 2) and ended by CRLF, with one more CRLF closing the file.
            Assert.Equal("^FDD7T2" & vbCrLf & "^FPD7P1" & vbCrLf & "^FQ2" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub

    ' mi_ModificaArmado (H12): giving pallet D7T1 the product's build of 3 boxes of 4 stores it
    ' and writes the pallet's new label to the spool folder.
    <Fact>
    Public Sub CambioDeArmadoDejaLaEtiquetaEnLaCola()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Same file name as in the split test. Both tests delete it before and after, so neither
        ' can read the other's output.
        Dim Archivo As String = Etiquetas & "D7ADMINConjunto94020.txt"
        Dim Limpia As String = "Delete From ConfiguracionIngreso Where IDBodega = 9400; Delete From Armado Where IDArmado = 9400;" & BorraTarima()
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' The template prints the pallet ID, boxes per pallet and units per box. Build 9400 of
            ' D7P1 gives 3 boxes of 4, and those are the values the label and the pallet row are
            ' expected to show.
            DB.EjecutaQuery(Tarima() & EtiquetaConjunto("IDConjunto", "^FD", "CajaXConjunto", "^FC", "UnidadXCaja", "^FU") &
                " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto, PesoContenedor, LargoContenedor, AnchoContenedor, AltoContenedor, VolumenContenedor, TiempoCarga, TiempoDescarga)" &
                " Values (9400, 1, 'D7P1', 3, 4, 1, 0, 0, 0, 0, 0, 0, 0)")
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            N.Abre("/LORSANIX/MovimientoInterno/mi_ModificaArmado.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "9400").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("D7T1", N.Texto)
            ' Same first-Seleccionar lookup as in the split test.
            N.Clic(Regex.Match(N.Html, "name=""(DGDatos\$[^""]+)"" value=""Seleccionar""").Groups(1).Value, "Seleccionar")
            ' No build is chosen on the form. The assertions expect the values of build 9400, the
            ' only Armado row this test inserts for D7P1.
            N.Llena(N.Nombre("ddlNivelImpresion"), "2").Clic(N.Nombre("cmdModificar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Modificacion de armado del pallet completado con exito", N.Html)
            Assert.Equal("3 4", DB.ObtienePrimerDato("Select Concat(CajaXConjunto, ' ', UnidadXCaja) From Conjunto Where IDConjunto = 'D7T1'"))
            ' Lines in template order: ^FD with D7T1, ^FC with 3, ^FU with 4, then the closing
            ' blank line.
            Assert.Equal("^FDD7T1" & vbCrLf & "^FC3" & vbCrLf & "^FU4" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub

    ' mi_ControlCalidad (H2): putting pallet D7T1 in quarantine makes an internal movement
    ' document exported to the interface tables with the pallet's 6 pieces and the new quality state.
    <Fact>
    Public Sub ControlCalidadSeExportaALaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Reason 9400 has to exist because the form types it into txtIDMotivoControlCalidad.
        Dim Limpia As String = "Delete From MotivoControlCalidad Where IDMotivoControlCalidad = 9400;" & BorraTarima()
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(Tarima() & " Insert Into MotivoControlCalidad (IDMotivoControlCalidad, Nombre) Values (9400, 'Muestreo D7')")
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            N.Abre("/LORSANIX/MovimientoInterno/mi_ControlCalidad.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "9400").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("D7T1", N.Texto)
            ' No quantity is typed here, and the exported line below is expected to carry the
            ' pallet's full 6 pieces.
            N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtIDEstadoCalidad"), "Q").Llena(N.Nombre("txtIDMotivoControlCalidad"), "9400").Llena(N.Nombre("ddlNivelImpresion"), "1")
            N.Clic(N.Nombre("cmdControlCalidad"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Control de calidad completado con exito con el (los) documento(s): D7M1", N.Html)
            Assert.Equal("Q", DB.ObtienePrimerDato("Select IDEstadoCalidad From Conjunto Where IDConjunto = 'D7T1'"))
            Assert.Equal("9400", DB.ObtienePrimerDato("Select IDBodega From DoctoMovtoInternoExportacion Where IDDocumentoMovimientoInterno = 'D7M1'"))
            ' A count of 1 checks that exactly one exported line has reason 9400, state Q and
            ' quantity 6 together.
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From MovimientoInternoExportacion Where IDDocumentoMovimientoInterno = 'D7M1' And IDMotivoControlCalidad = 9400 And IDEstadoCalidad = 'Q' And Cantidad = 6"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Rep_InventarioMecalux (H2): pallet D7T1, in shrinkage (ME) while an open outbound line
    ' asks for 5 pieces of its product, is listed; accepting it returns it to approved stock with an
    ' internal movement document exported to the interface tables.
    <Fact>
    Public Sub InventarioMecaluxRegresaCalidadYSeExportaALaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' The cleanup also covers the outbound line D7DS1 and build 9401 that this test adds.
        Dim Limpia As String = "Delete From DetalleSalida Where IDDocumentoSalida = 'D7DS1'; Delete From Armado Where IDArmado = 9401;" & BorraTarima()
        DB.EjecutaQuery(Limpia)
        Try
            ' Puts D7T1 in state ME and adds a warehouse stock row for D7P1 in ME with 6 pieces.
            ' It also logs an earlier transaction of the pallet in state A, adds build 9401 (2
            ' boxes of 5) and adds outbound line D7DS1 requiring 5 pieces of D7P1. The report is
            ' expected to list the pallet under these conditions.
            DB.EjecutaQuery(Tarima() & " Update Conjunto Set IDEstadoCalidad = 'ME' Where IDConjunto = 'D7T1';" &
                " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)" &
                " Values (9400, 1, 'D7P1', -1, 'ME', 'GENERICO', -1, -1, 0, 6);" &
                " Insert Into TransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDCompania, IDProducto, IDBodega, Cantidad, IDEstadoCalidad) Values ('D7T1', '2024-01-02', 'D7ADMIN', 1, 1, 'D7P1', 9400, 6, 'A');" &
                " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (9401, 1, 'D7P1', 2, 5, 1);" &
                " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadImportada, CantidadRequerida) Values ('D7DS1', 1, 0, 1, 'D7P1', 5, 5)")
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            N.Abre("/LORSANIX/Reportes/Rep_InventarioMecalux.aspx")
            ' No warehouse is typed on this report, and applying the filter as it stands has to
            ' list D7T1.
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("D7T1", N.Texto)
            ' Singleline lets the lazy pattern run across lines from the text D7T1 to the first
            ' chkAsig checkbox after it. The box ticked therefore belongs to that pallet's row
            ' rather than to the first row of the grid.
            N.Llena(Regex.Match(N.Html, "D7T1.*?name=""(DGDatos\$[^""]+\$chkAsig)""", RegexOptions.Singleline).Groups(1).Value, "on").Clic(N.Nombre("btnAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Traspaso Interno Estado de Calidad completado con éxito con el (los) documento(s): D7M1", N.Html)
            Assert.Equal("A", DB.ObtienePrimerDato("Select IDEstadoCalidad From Conjunto Where IDConjunto = 'D7T1'"))
            ' One exported line returns the pallet's 6 pieces to state A.
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From MovimientoInternoExportacion Where IDDocumentoMovimientoInterno = 'D7M1' And IDEstadoCalidad = 'A' And Cantidad = 6"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' inv_CierreInventarioCiclico (H2): closing the cyclic count of location 9400, where 4 pieces
    ' of D7P1 were counted against 6 in the system, takes 2 pieces off pallet D7T1 with an internal
    ' movement document exported to the interface tables.
    <Fact>
    Public Sub CierreInventarioCiclicoSeExportaALaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Clears the receipt configuration, the product's count configuration and the location
        ' count rows, both counted and system, before and after the test.
        Dim Limpia As String = "Delete From ConfiguracionIngreso Where IDBodega = 9400; Delete From UbicacionInventario Where IDBodega = 9400;" &
            " Delete From ConfiguracionInventario Where IDCompania = 1 And IDProducto = 'D7P1';" &
            " Delete From UbicacionProductoInventario Where IDBodega = 9400; Delete From UbicacionProductoInventarioSis Where IDBodega = 9400;" & BorraTarima()
        DB.EjecutaQuery(Limpia)
        Try
            ' The counted row holds 4 and the system row holds 6 for the same location, product,
            ' lots, expiry and build, so closing is expected to take 6 - 4 = 2 pieces off D7T1.
            DB.EjecutaQuery(Tarima() & EtiquetaConjunto("IDConjunto", "^FD") &
                " Insert Into ConfiguracionInventario (IDCompania, IDProducto, IDTipoInventario, SolicitaEstadoCalidad, SolicitaTipoContenedor, SolicitaLoteFabricante, SolicitaLoteProveedor," &
                " SolicitaArmado, SolicitaFechaCaducidad, SolicitaFechaReanalisis, InventarioPorPieza, SegundoConteo) Values (1, 'D7P1', 2, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
                " Insert Into UbicacionInventario (IDBodega, IDUbicacion, IDEstadoInventario) Values (9400, 9400, 10);" &
                " Insert Into UbicacionProductoInventario (IDBodega, IDUbicacion, IDCompania, IDProducto, FechaCaducidad, LoteProveedor, LoteFabricante, IDEstadoInventario, Cantidad, CajaXConjunto, UnidadXCaja)" &
                " Values (9400, 9400, 1, 'D7P1', '2030-01-01', 'LP1', 'LF1', 10, 4, '2', '5');" &
                " Insert Into UbicacionProductoInventarioSis (IDBodega, IDUbicacion, IDCompania, IDProducto, IDEstadoInventario, Cantidad, LoteProveedor, LoteFabricante, FechaCaducidad, CajaXConjunto, UnidadXCaja)" &
                " Values (9400, 9400, 1, 'D7P1', 10, 6, 'LP1', 'LF1', '2030-01-01', 2, 5)")
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            ' The page takes warehouse, receipt type and origin from the query string, and the
            ' text check confirms that the warehouse fixture's name shows.
            N.Abre("/LORSANIX/Inventario/inv_CierreInventarioCiclico.aspx?IDBodega=9400&IDTipoIngreso=1&IDOrigen=D7O")
            Assert.Contains("Bodega D7", N.Texto)
            N.Llena(N.Nombre("chkAsig"), "on").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Cierre de inventario ciclico completado con exito", N.Html)
            Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'D7T1'"))
            ' The exported line carries the 2-piece difference.
            Assert.Equal("D7P1 2", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', Cantidad) From MovimientoInternoExportacion Where IDDocumentoMovimientoInterno = 'D7M1'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' con_EtiquetaContenedor (H12): two new containers of warehouse 9400 take 'D7' numbers from
    ' the container sequence, are stored, and their labels go to the spool folder in one file.
    <Fact>
    Public Sub EtiquetaContenedorDejaLasEtiquetasEnLaCola()
        If EnOtroDominio() Then Return
        ' Spool file for this user's container labels.
        Dim Archivo As String = Etiquetas & "D7ADMINContenedor94000.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From SecuenciaContenedor Where IDBodega = 9400; Delete From ConfiguracionContenedor Where IDBodega = 9400;" &
            " Delete From Contenedor Where IDBodega = 9400;" & BorraBodega()
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' The container sequence stands at 0 with prefix D7, so the two labels are expected to
            ' take D71 and D72. Container type 1 is tied to template 9400, which writes a ^XA
            ' line, the container ID and the type name for each label.
            DB.EjecutaQuery(Bodega() & " Insert Into SecuenciaContenedor (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9400, 1, 9400, 0, '2024-01-01', 'D7', 0);" &
                " Insert Into ConfiguracionContenedor (IDBodega, IDCompania, IDTipoContenedor, IDEtiqueta, MezclarOrigen, MezclarDestino, MezclarEstadoCalidad, AsociaArmadoCompleto) Values (9400, 1, 1, 9400, 'NO', 'NO', 'NO', 'NO');" &
                Plantilla(9400, 7, Nothing, "^XA", "IDContenedor", "^FD", "NombreTipoContenedor", "^FT"))
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            ' Opens the page by its link text in the physical-handling menu rather than by URL.
            N.DesdeMenu("men_IndexManejoFisico", "Etiquetas de contenedor")
            N.Llena(N.Nombre("txtIDBodega"), "9400").Llena(N.Nombre("txtIDTipoContenedor"), "1").Llena(N.Nombre("txtNumeroEtiquetas"), "2").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Generacion de etiqueta de contenedor completado con exito", N.Html)
            ' Both generated containers must be stored under warehouse 9400.
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From Contenedor Where IDBodega = 9400 And IDContenedor In ('D71', 'D72')"))
            ' Three lines per label, D71 first and then D72, with Tarima as the name of container
            ' type 1, and one closing blank line after the last label.
            Assert.Equal("^XA" & vbCrLf & "^FDD71" & vbCrLf & "^FTTarima" & vbCrLf & "^XA" & vbCrLf & "^FDD72" & vbCrLf & "^FTTarima" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub

    ' inv_EtiquetaInventarioInicial (H12): count labels of warehouse 9400 carry the next pallet
    ' numbers of its pallet sequence and go to the spool folder.
    <Fact>
    Public Sub EtiquetaInventarioInicialDejaLasEtiquetasEnLaCola()
        If EnOtroDominio() Then Return
        ' Spool file for this user's count labels.
        Dim Archivo As String = Etiquetas & "D7ADMINInventario94010.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From SecuenciaConjunto Where IDBodega = 9400; Delete From ConfiguracionInventarioEtiq Where IDBodega = 9400;" & BorraBodega()
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' The pallet sequence stands at 40 with prefix D7, so the two labels are expected as
            ' D741 and D742. Count type 1 of warehouse 9400 uses template 9401, which prints the
            ' pallet ID and the count type's name.
            DB.EjecutaQuery(Bodega() & " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9400, 1, 9400, 40, '2024-01-01', 'D7', 0);" &
                " Insert Into ConfiguracionInventarioEtiq (IDBodega, IDCompania, IDTipoInventario, IDEtiqueta) Values (9400, 1, 1, 9401);" &
                Plantilla(9401, 1, "IDConjunto", "^FD", "NombreTipoInventario", "^FT"))
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            N.Abre("/LORSANIX/Inventario/inv_EtiquetaInventarioInicial.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "9400").Llena(N.Nombre("txtNumeroEtiquetas"), "2").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Generacion de etiqueta de inventario inicial completado con exito", N.Html)
            ' Two lines per label, with the name of count type 1 read as Inicial, then the closing
            ' blank line.
            Assert.Equal("^FDD741" & vbCrLf & "^FTInicial" & vbCrLf & "^FDD742" & vbCrLf & "^FTInicial" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
End Class
