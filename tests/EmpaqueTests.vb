' Drives the packing pages end to end, each through a navigator signed in as a test user, opened
' from the physical-handling menu or by direct URL, then checks the page's HTML and text and the
' database rows the page should have changed or left alone. Most tests build fixtures with
' ConCajas, which turns a small box table into matching insert and delete scripts and passes them,
' with the test body, to DatosPrueba.Corre. The Z4 test instead uses a separate warehouse and
' company setup held in EmpaqueZ4 and LimpiaEmpaqueZ4. Every test returns at once when
' EnOtroDominio is true, and tests that write label or spool files delete them first and again in
' a Finally.
Imports System.IO
Imports Xunit

' Packing jobs from the physical-handling menu, each run through its pages as a
' user of its own (T8USR) on boxes of its own (DatosSalida.CajaEmpacada, ids T8..., numbers 4100-4199).
Public Class EmpaqueTests
    Inherits PruebaEnSitio

    ''' <summary>
    ''' Used for sign-in and as the Corre user, and it also appears in the spool file name and in
    ''' the VariablesPC key the tests check, so changing it changes those expected values.
    ''' </summary>
    Private Const Usuario As String = "T8USR"

    ' Runs Prueba with the boxes Cajas (number, picking state, weight) made and removed again.
    Private Shared Sub ConCajas(ByVal Cajas As Object(,), ByVal Prueba As Action(Of DBNew_Class), Optional ByVal Datos As String = "", Optional ByVal Limpia As String = "")
        ' The caller's extra SQL comes first in both scripts, so a fixture such as a scale or
        ' template row is inserted before the boxes and deleted before their rows; with empty
        ' Datos and Limpia, each script starts directly with the first box's statement.
        Dim Altas As String = Datos, Bajas As String = Limpia
        ' Cajas has one row per box: column 0 the box number, column 1 the picking state and
        ' column 2 the weight as text; GetLength(0) counts the rows, so {{4101, 4, "8.5"}, {4102,
        ' 3, "NULL"}} gives two passes.
        For i As Integer = 0 To Cajas.GetLength(0) - 1
            ' A ";" is added only once the script already has text; the weight travels as text so
            ' the tests can pass "NULL" for a box with no weight.
            Altas &= If(Altas = "", "", ";") & DatosSalida.CajaEmpacada("T8", CInt(Cajas(i, 0)), CInt(Cajas(i, 1)), CStr(Cajas(i, 2)))
            ' Each insert gets a delete keyed by the same "T8" prefix and box number, so the
            ' delete script stays in step with the insert script.
            Bajas &= If(Bajas = "", "", ";") & DatosSalida.BorraCajaEmpacada("T8", CInt(Cajas(i, 0)))
        Next
        ' The delete script is passed before the insert script, which is the argument order Corre
        ' takes here and in the Z4 test.
        DatosPrueba.Corre(Usuario, Bajas, Altas, Prueba)
    End Sub

    ' emp_EmpaqueListoCierre: from the menu, the weighed box T8EE4101 of warehouse 1 (picked, in
    ' packing) is listed and, ticked, marked ready for closing (state 7); the box with no weight is not listed.
    <Fact>
    Public Sub ListoCierreMarcaLaCajaPesada()
        ' When EnOtroDominio is true the test returns without any assertion and is reported as
        ' passed.
        If EnOtroDominio() Then Return
        ' 4101 is in state 4 with weight 8.5, so it qualifies; 4102 is in state 3 with no weight,
        ' so it must stay hidden and unchanged.
        ConCajas({{4101, 4, "8.5"}, {4102, 3, "NULL"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Empaque listo para cierre")
                ' Opened from the menu, the warehouse filter already holds 1, which is the
                ' warehouse the boxes are created in.
                Assert.Equal("1", N.Valor("txtIDBodega"))
                N.Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("T8EE4101", N.Texto)
                Assert.Contains("Libro T8", N.Texto)
                Assert.DoesNotContain("T8EE4102", N.Texto)
                ' Llena returns the navigator, so the click chains onto it; "on" is the value a
                ' ticked check box posts for the row of T8EE4101.
                N.Llena(N.Casilla("T8EE4101"), "on").Clic(N.Nombre("btnListoCierre"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Exito en el proceso de Empaque Listo Cierre", N.Html)
                ' Once the box has moved to state 7 it no longer meets the listing filter, so it
                ' leaves the list on the same response.
                Assert.DoesNotContain("T8EE4101", N.Texto)
                Assert.Equal("7", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'T8EE4101'"))
                ' The unweighed box keeps state 3, showing that the action touched only the ticked
                ' row.
                Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'T8EE4102'"))
            End Sub)
    End Sub

    ' With no row ticked the page asks for one and marks nothing.
    <Fact>
    Public Sub ListoCierreSinSeleccion()
        If EnOtroDominio() Then Return
        ConCajas({{4103, 4, "2"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                ' Opened by URL rather than from the menu, so this test does not depend on the
                ' menu link or on the prefilled warehouse.
                N.Abre("/LORSANIX/Empaque/emp_EmpaqueListoCierre.aspx")
                N.Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Contains("T8EE4103", N.Texto)
                ' No check box has been filled before this click, which is the empty-selection
                ' case.
                N.Clic(N.Nombre("btnListoCierre"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Debe seleccionar al menos un documento de salida", N.Html)
                ' The listed box stays in state 4, so the validation stopped the page before
                ' anything was written.
                Assert.Equal("4", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'T8EE4103'"))
            End Sub)
    End Sub

    ' emp_EmpaqueBascula: from the menu, undoing packed box T8EE4121 puts its picking row back
    ' in picking (state 2, master label the box, no packing label), records the unpacking on its pallet
    ' (transaction 76) and in the box's history.
    <Fact>
    Public Sub BasculaDeshaceElEmpaque()
        If EnOtroDominio() Then Return
        ' State 7 with weight 3.5 is a closed, weighed box, the form the undo action starts from.
        ConCajas({{4121, 7, "3.5"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Empaque con báscula")
                Assert.Equal("", N.ErrorServidor)
                ' Only the packing label is typed; no scale is chosen for undoing.
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8EE4121").Clic(N.Nombre("cmdDeshacerEmpaque"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Exito en deshacer la etiqueta de empaque T8EE4121", N.Html)
                ' IfNull turns a missing packing label into an empty segment, so "2|T8EE4121|"
                ' reads: state 2, master label T8EE4121, packing label cleared; the row is found
                ' by its shipment T8EMB4121 instead of by label.
                Assert.Equal("2|T8EE4121|", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', EtiquetaMaestra, '|', IfNull(EtiquetaEmpaque, '')) From RegistroSurtido Where IDEmbarque = 'T8EMB4121'"))
                ' The pallet T8C4121 is the box's own pallet, so its transaction type must be 76
                ' after the undo.
                Assert.Equal("76", DB.ObtienePrimerDato("Select IDTipoTransaccion From TransConjunto Where IDConjunto = 'T8C4121'"))
                Assert.Equal("DESEMPAQUE", DB.ObtienePrimerDato("Select TipoRegistro From HistEtiquetaEmpaque Where EtiquetaEmpaque = 'T8EE4121'"))
            End Sub)
    End Sub

    ' With scale 4124 chosen, Aplica filtro shows its reading and the lines of box T8EE4124
    ' waiting to be weighed (state 4).
    <Fact>
    Public Sub BasculaListaLaCajaYSuPeso()
        If EnOtroDominio() Then Return
        ' A box waiting in state 4 with no weight; Datos also adds scale 4124 in warehouse 1 with
        ' a stored reading of 6.75.
        ConCajas({{4124, 4, "NULL"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Empaque/emp_EmpaqueBascula.aspx")
                ' cmdBasculas is clicked before ddlBascula is set, and the test keeps that order
                ' so that the value 4124 can be chosen in the next step.
                N.Clic(N.Nombre("cmdBasculas"))
                N.Llena(N.Nombre("ddlBascula"), "4124").Llena(N.Nombre("txtEtiquetaEmpaque"), "T8EE4124").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                ' The scale's stored 6.75 is shown with the unit attached, as "6.75KG".
                Assert.Equal("6.75KG", N.Valor("txtPeso"))
                Assert.Contains("T8P4124", N.Texto)
                Assert.Contains("T8DS4124", N.Texto)
            End Sub,
            "Insert Into Bascula (IDBodega, IDBascula, Nombre, Peso, RegistraPesoCero) Values (1, 4124, 'BASC T8', 6.75, 'NO')",
            "Delete From Bascula Where IDBodega = 1 And IDBascula = 4124")
    End Sub

    ' Weighing needs the detail label chosen (with the box label type it records nothing), and a
    ' box already packed (its picking row closed, state 7) is not found for packing.
    <Fact>
    Public Sub BasculaSinEtiquetaDetalleOCajaYaEmpacada()
        If EnOtroDominio() Then Return
        ' Box 4122 is already closed in state 7 and has no weight; Datos adds scale 4122 and a
        ' detail-type template 4122 with label type 12.
        ConCajas({{4122, 7, "NULL"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Empaque/emp_EmpaqueBascula.aspx")
                N.Clic(N.Nombre("cmdBasculas"))
                ' The label type is left at its default, so the page finds no valid template and
                ' must not record the scale's 2.5.
                N.Llena(N.Nombre("ddlBascula"), "4122").Llena(N.Nombre("txtEtiquetaEmpaque"), "T8EE4122").Clic(N.Nombre("cmdEmpaque"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("No se encintró IDEtiqueta válido.", N.Html)
                ' IfNull makes a missing weight read as empty, so this proves nothing was written.
                Assert.Equal("", DB.ObtienePrimerDato("Select IfNull(Peso, '') From EtiquetaEmpaque Where EtiquetaEmpaque = 'T8EE4122'"))
                ' With the detail type and template 4122 chosen, the check moves on to the box
                ' itself, which is refused because it is closed.
                N.Llena(N.Nombre("ddlTipoEtiqueta"), "Etiqueta Detalle").Llena(N.Nombre("ddlIDEtiquetaEmpaqueDetalle"), "4122").Clic(N.Nombre("cmdEmpaque"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("No se encuentra la Etiqueta Empaque", N.Html)
                ' The picking row keeps state 7, so neither refused attempt changed it.
                Assert.Equal("7", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'T8EE4122'"))
            End Sub,
            "Insert Into Bascula (IDBodega, IDBascula, Nombre, Peso, RegistraPesoCero) Values (1, 4122, 'BASC T8', 2.5, 'NO');" &
            " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension, LineasDetalle) Values (4122, 'Detalle T8', 12, '.txt', 5)",
            "Delete From Bascula Where IDBodega = 1 And IDBascula = 4122; Delete From Etiqueta Where IDEtiqueta = 4122")
    End Sub

    ' emp_ReimprimirEtiquetaEmpaqueXContenedor: from the menu, the shipment's boxes are listed;
    ' reprinting with none ticked reprints nothing and says so.
    <Fact>
    Public Sub ReimpresionSinSeleccion()
        If EnOtroDominio() Then Return
        ' State 7 with weight 3.2 makes a packed box whose shipment T8EMB4171 is used as the
        ' filter.
        ConCajas({{4171, 7, "3.2"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Reimpresión de etiquetas de empaque")
                ' The field named after the packing label is filled with the shipment id, and the
                ' shipment's boxes come back.
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8EMB4171").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("T8EE4171", N.Texto)
                N.Clic(N.Nombre("cmdReimprimeEtiquetas"))
                Assert.Equal("", N.ErrorServidor)
                ' Nothing was ticked, so no success text may appear; the error script embedded in
                ' the page is how the refusal shows.
                Assert.DoesNotContain("Exito en el proceso de Reimpresion", N.Html)
                Assert.Contains("showErrorScript", N.Html)
            End Sub)
    End Sub

    ' emp_ImpresionEmpXContenedor, ImpresionEmpaquePDF: from the menu the packed shipment is
    ' listed; a shipment with no packing list gets no PDF (the page stays, no redirect).
    <Fact>
    Public Sub ListaDeEmpaqueDesdeElMenu()
        If EnOtroDominio() Then Return
        ' Datos adds shipment T8EMB4161 in warehouse 1 with a picking date so that the listing can
        ' find it.
        ConCajas({{4161, 3, "7.5"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Impresión de empaque por contenedor")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtFiltro"), "T8EMB4161").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                ' The list links each shipment to the PDF page, with the shipment id in the query
                ' string.
                Assert.Contains("ImpresionEmpaquePDF.aspx?IDDoctoSalida=T8EMB4161", N.Html)
                ' T8NOHAY has no rows, so no packing list can be built for it.
                N.Abre("/LORSANIX/Empaque/ImpresionEmpaquePDF.aspx?IDDoctoSalida=T8NOHAY")
                Assert.Equal("", N.ErrorServidor)
                ' Pagina still being the PDF page shows that no redirect took place for the
                ' missing shipment.
                Assert.StartsWith("Empaque/ImpresionEmpaquePDF.aspx", N.Pagina)
            End Sub,
            "Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque, FechaSurtido) Values ('T8EMB4161', 1, 1, 1, '2024-03-05')",
            "Delete From Embarque Where IDEmbarque = 'T8EMB4161'")
    End Sub

    ' ImpresionEtiquetaEnvioPDF: the menu's page, given a tracking number, sends the browser to
    ' the carrier's label PDF; slashes in the number are dropped from the file name.
    <Fact>
    Public Sub EtiquetaDeEnvioDesdeElMenu()
        If EnOtroDominio() Then Return
        ' The label is written under the web application's root, in the Etiquetas/EtiquetaFedex
        ' folder the page redirects into; this test needs no database rows, so it handles the user
        ' directly rather than through Corre.
        Dim Pdf As String = Path.Combine(Web.HttpRuntime.AppDomainAppPath, "Etiquetas", "EtiquetaFedex", "T8G4181.pdf")
        Directory.CreateDirectory(Path.GetDirectoryName(Pdf))
        ' Only the redirect target is checked later, so the file's content is never read back.
        File.WriteAllText(Pdf, "%PDF-1.4 guia T8G4181")
        Try
            ' Everything after the file is written sits in the Try, so the file and the user are
            ' removed even when an assertion fails.
            DatosPrueba.CreaUsuario(Usuario)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre("/LORSANIX/Menu/men_IndexManejoFisico.aspx")
            ' The link is taken from the menu's own HTML; if the anchor is absent the group value
            ' is empty and the next assertion fails.
            Dim Liga As String = Text.RegularExpressions.Regex.Match(N.Html, "<a href=""([^""]+)"">Etiqueta de envío</a>").Groups(1).Value
            Assert.Equal("/LORSANIX/Empaque/ImpresionEtiquetaEnvioPDF.aspx", Liga)
            N.Abre(Liga & "?Guia=T8G4181")
            ' The tracking number becomes the file name, T8G4181 giving T8G4181.pdf in the carrier
            ' folder.
            Assert.Equal("Etiquetas/EtiquetaFedex/T8G4181.pdf", N.Pagina)
            N.Abre(Liga & "?Guia=../T8G4181")
            ' "../T8G4181" loses its slash and becomes "..T8G4181", so the target remains a file
            ' name within that folder, and the redirect happens even though no such file was
            ' written.
            Assert.Equal("Etiquetas/EtiquetaFedex/..T8G4181.pdf", N.Pagina)
        Finally
            ' File.Delete does not throw when the file is absent, so this cleanup is harmless
            ' after an early failure.
            File.Delete(Pdf)
            DatosPrueba.BorraUsuario(Usuario)
        End Try
    End Sub
    ' emp_EmpaqueSurtido: from the menu, the picked line of master label T8EE4131 is shown; a box
    ' label the warehouse does not have, and the label of a box already closed (T8EE4132, state 7),
    ' are refused and nothing is packed; printing labels asks how many.
    <Fact>
    Public Sub EmpaqueSurtidoRechazaCajaInexistenteOCerrada()
        If EnOtroDominio() Then Return
        ' 4131 is in state 2 (picked, to be packed); 4132 is closed in state 7 with weight 1, so
        ' its label stands for a closed box.
        ConCajas({{4131, 2, "NULL"}, {4132, 7, "1"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Empaque de surtido")
                Assert.Equal("", N.ErrorServidor)
                ' The picked line is found by warehouse and master label before any packing is
                ' tried.
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtEtiquetaMaestra"), "T8EE4131").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Libro T8", N.Texto)
                ' Checkbox2 is ticked on each attempt, so the refusals come from the label checks
                ' and not from a missing selection.
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8NOHAY").Llena(N.Nombre("Checkbox2"), "on").Clic(N.Nombre("cmdEmpaque"))
                Assert.Contains("La etiqueta de empaque T8NOHAY no existe para la bodega 1", N.Html)
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8EE4132").Llena(N.Nombre("Checkbox2"), "on").Clic(N.Nombre("cmdEmpaque"))
                Assert.Contains("La etiqueta de empaque se encuentra cerrada", N.Html)
                ' Clearing the label count and printing checks the required-count message on the
                ' same page.
                N.Llena(N.Nombre("txtNumeroEtiquetas"), "").Clic(N.Nombre("cmdImprimeEtiquetas"))
                Assert.Contains("Indicar el numero de etiquetas a imprimir.", N.Html)
                ' The picking row of shipment T8EMB4131 keeps state 2 after all three refusals.
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where IDEmbarque = 'T8EMB4131'"))
            End Sub)
    End Sub

    ' Packing more than was picked is refused; the picked line keeps its 6 and nothing goes
    ' into the box.
    <Fact>
    Public Sub EmpaqueSurtidoRechazaCantidadMayorALaSurtida()
        If EnOtroDominio() Then Return
        ' Datos adds an open packing label T8EE4134 on the same shipment, so the target box is
        ' valid and only the quantity can be refused.
        ConCajas({{4133, 2, "NULL"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Empaque/emp_EmpaqueSurtido.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtEtiquetaMaestra"), "T8EE4133").Clic(N.Nombre("cmdAplicaFiltro"))
                ' 9 is more than the 6 picked on the line, so the page must reject the packing.
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8EE4134").Llena(N.Nombre("txtCantidad"), "9").Llena(N.Nombre("Checkbox2"), "on").Clic(N.Nombre("cmdEmpaque"))
                Assert.Equal("", N.ErrorServidor)
                ' The picked quantity stays at 6, so the line was neither split nor reduced.
                Assert.Equal("6", DB.ObtienePrimerDato("Select CantidadSurtida From RegistroSurtido Where EtiquetaMaestra = 'T8EE4133'"))
                ' No picking row carries T8EE4134 as master label, the form a packed line takes,
                ' so nothing went into the box.
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RegistroSurtido Where EtiquetaMaestra = 'T8EE4134'"))
            End Sub,
            "Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, Peso, CantidadEmpaque) Values ('T8EE4134', 1, 'T8EMB4133', NULL, 1)",
            "Delete From EtiquetaEmpaque Where EtiquetaEmpaque = 'T8EE4134'; Delete From TransConjunto Where IDConjunto = 'T8EE4133'")
    End Sub

    ' emp_ImpresionEmpaqueDetalle: from the menu, packed box T8EE4151 (no line left in picking)
    ' shows its lines and prints its detail label (template 4151, the box and its products) to the spool
    ' under the chosen printer T8ZEBRA.
    <Fact>
    Public Sub EtiquetaDetalleDeLaCaja()
        If EnOtroDominio() Then Return
        ' The spool file is named from the configured label folder, the printer name, the user,
        ' "EmpaqueDetalle" and the box label, giving
        ' <strRutaEtiqueta>T8ZEBRAT8USREmpaqueDetalleT8EE4151.txt; it is deleted first so a file
        ' from an earlier run cannot satisfy the check.
        Dim Archivo As String = Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta") & "T8ZEBRA" & Usuario & "EmpaqueDetalleT8EE4151.txt"
        File.Delete(Archivo)
        ' Datos adds printer T8ZEBRA (id 4151), template 4151 of type 12 and its two rows:
        ' EtiquetaMaestra with prefix ^FE, and IDProducto with prefix ^FX as detail 1.
        ConCajas({{4151, 7, "4.5"}},
            Sub(DB)
                Try
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    N.DesdeMenu("men_IndexManejoFisico", "Impresión de etiqueta de empaque detalle")
                    Assert.Equal("", N.ErrorServidor)
                    N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8EE4151").Clic(N.Nombre("cmdAplicaFiltro"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("Libro T8", N.Texto)
                    ' The template is typed by id while the printer is chosen by its name, and
                    ' that name is what ends up in the file name.
                    N.Llena(N.Nombre("txtIDEtiquetaEmpaque"), "4151").Llena(N.Nombre("ddlIDImpresora"), "T8ZEBRA").Clic(N.Nombre("cmdImprimir"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("Impresión de etiqueta detalle realizado correctamente.", N.Html)
                    ' Each template row writes its prefix followed by the field's value: ^FE
                    ' followed by the box's master label T8EE4151, then ^FX followed by product
                    ' T8P4151, each ending in CR LF.
                    Assert.Equal("^FET8EE4151" & vbCrLf & "^FXT8P4151" & vbCrLf, File.ReadAllText(Archivo))
                Finally
                    ' The Finally sits inside the test body, so the spool file is removed before
                    ' Corre's cleanup, pass or fail.
                    File.Delete(Archivo)
                End Try
            End Sub,
            "Insert Into Impresora (IDBodega, IDImpresora, Nombre) Values (1, 4151, 'T8ZEBRA');" &
            " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension, LineasDetalle) Values (4151, 'Detalle T8', 12, '.txt', 5);" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (4151, 1, 'EtiquetaMaestra', 'SI', '^FE');" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor, Detalle, DetalleNum) Values (4151, 2, 'IDProducto', 'NO', '^FX', 'SI', 1)",
            "Delete From Impresora Where IDBodega = 1 And IDImpresora = 4151; Delete From Etiqueta Where IDEtiqueta = 4151; Delete From DetalleEtiqueta Where IDEtiqueta = 4151")
    End Sub

    ' A box label no picking row carries shows nothing to print, and printing with no template
    ' chosen asks for one.
    <Fact>
    Public Sub EtiquetaDetalleSinCajaOSinPlantilla()
        If EnOtroDominio() Then Return
        ' A closed box is needed so that there are lines to list once the real label is entered.
        ConCajas({{4152, 7, "4.5"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Empaque/emp_ImpresionEmpaqueDetalle.aspx")
                ' T8NOHAY matches no picking row, which is the empty-result case.
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8NOHAY").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Contains("No Existen registros para la Etiqueta de Empaque.", N.Html)
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8EE4152").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Contains("Libro T8", N.Texto)
                ' No template id has been entered, so printing is refused before anything is
                ' written.
                N.Clic(N.Nombre("cmdImprimir"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Selecciona un IDEtiqueta válido.", N.Html)
            End Sub)
    End Sub
    ' emp_EmpaqueXcontenedor2: from the menu, scanning master label T8EE4111 starts packing its
    ' shipment T8EMB4111 for its destination; the same label again, a label of another shipment
    ' (T8EE4112) and a label with nothing to pack are each refused with their reason.
    <Fact>
    Public Sub EmpaqueXContenedorEscaneaEtiquetasMaestras()
        If EnOtroDominio() Then Return
        ' Both boxes are in state 2, and each has its own shipment, so 4112 can serve as the
        ' "other shipment" label.
        ConCajas({{4111, 2, "NULL"}, {4112, 2, "NULL"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Empaque por contenedor")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtEtiquetaMaestraEscaneo"), "T8EE4111").Clic(N.Nombre("cmdEtiqMaestraEscaneo"))
                Assert.Equal("", N.ErrorServidor)
                ' The first scan fixes the working shipment from the label's picking rows.
                Assert.Equal("T8EMB4111", N.Valor("txtIDEmbarque"))
                ' The accepted label is added as an option of the scanned-labels list; the
                ' destination value T8D4111 is the one for packing.
                Assert.Contains("<option value=""T8EE4111"">T8EE4111</option>", N.Html)
                Assert.Contains("value=""T8D4111""", N.Html)
                ' The shipment is also stored per user in VariablesPC, under the page's path
                ' followed by ".IDEmbarque".
                Assert.Equal("T8EMB4111", DB.ObtienePrimerDato("Select Valor From VariablesPC Where IDUsuario = '" & Usuario & "' And NombreVariable = '/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDEmbarque'"))
                ' Each case holds a label and the message expected for it: the same label scanned
                ' twice, a label of another shipment and an unknown label.
                For Each Caso As String() In {New String() {"T8EE4111", "La EtiquetaMaestra ya fue agregada anteriormente."},
                                              New String() {"T8EE4112", "La EtiquetaMaestra no corresponde al presente IDEmbarque."},
                                              New String() {"T8NOHAY", "La EtiquetaMaestra no contiene registros para empacar."}}
                    N.Llena(N.Nombre("txtEtiquetaMaestraEscaneo"), Caso(0)).Clic(N.Nombre("cmdEtiqMaestraEscaneo"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Caso(1), N.Html)
                Next
                ' The label of the other shipment never joins the list, so refusals add no option.
                Assert.DoesNotContain(">T8EE4112</option>", N.Html)
            End Sub)
    End Sub
    ' Warehouse 1400 of company 1400 (packing of several units a scan allowed) with its packing-label
    ' set-up (template 1400, ConfiguracionBodegaCompania.IDEtiquetaEmpaque, sequence SecuenciaEmpaque
    ' prefix Z4); user Z4USR works there. Master label Z4EM of shipment Z4EMB holds the picked lines of
    ' Z4DS (destination Z4D): 4 of Z4P1 (pallet Z4C1) and 3 of Z4P2 (pallet Z4C2).
    Private Const EmpaqueZ4 As String =
        " Update UsuarioBodegaCompania Set IDBodega = 1400, IDCompania = 1400 Where IDUsuario = 'Z4USR';" &
        " Insert Into Compania (IDCompania, NMonico, Nombre, RazonSocial) Values (1400, 'Z4', 'Compania Z4', 'Compania Z4');" &
        " Insert Into ConfiguracionCompania (IDCompania, IDTipoCubicacionEmbarque, IDTipoCubicacionEmpaque, AsignaExistencias, AsignaSustitutos, EmpacaConjunto, EmpacaCaja, EmpacaPieza, ValidaArmado," &
        " ValidaCapacidadUbicacion, ConsolidadoSurtido, IDEtiquetaProducto, MultipleEmpaque, EmpacaFraccion, EdicionTraspaso, VinculadoTMS, TipoRotacion, EmpaqueMultipleDoctoSalida, SolicitaEstacionOrigen," &
        " SolicitaTipoEmpaque, RellenaPS, ActualizaCamposProductoInterfaz, longitudconjunto, vistavisible, IDSubProyecto)" &
        " Select 1400, IDTipoCubicacionEmbarque, IDTipoCubicacionEmpaque, AsignaExistencias, AsignaSustitutos, EmpacaConjunto, EmpacaCaja, EmpacaPieza, ValidaArmado," &
        " ValidaCapacidadUbicacion, ConsolidadoSurtido, IDEtiquetaProducto, 'SI', EmpacaFraccion, EdicionTraspaso, VinculadoTMS, TipoRotacion, EmpaqueMultipleDoctoSalida, SolicitaEstacionOrigen," &
        " SolicitaTipoEmpaque, RellenaPS, ActualizaCamposProductoInterfaz, longitudconjunto, vistavisible, IDSubProyecto From ConfiguracionCompania Where IDCompania = 1;" &
        " Insert Into Bodega (IDBodega, NMonico, Nombre, RazonSocial) Values (1400, 'BODZ4', 'Bodega Z4', 'Bodega Z4'); Insert Into BodegaCompania (IDBodega, IDCompania) Values (1400, 1400);" &
        " Insert Into Impresora (IDBodega, IDImpresora, Nombre) Values (1400, 1400, 'Z4ZEBRA');" &
        " Insert Into ConfiguracionBodegaCompania Select 1400, 1400, IDSurtidoSeleccion, 1400, ProductoConversionTipoIngreso, 1400, InventarioInicialAUnConteo, CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral, CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia, DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual, CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1;" &
        " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (1400, 'Empaque Z4', 3, '.txt');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (1400, 1, 'EtiquetaMaestra', 'SI', '^FE');" &
        " Insert Into SecuenciaEmpaque (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (1400, 1400, 1, 0, '2024-01-01', 'Z4', 0);" &
        " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (1400, 'Salida Z4'); Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, ConfirmaProductoEmpaque) Values (1400, 1400, 1400, 'NO');" &
        " Insert Into Zona (IDZona, Nombre, Nmonico) Values (1400, 'Zona Z4', 'Z4'); Insert Into Destino (IDDestino, IDCompania, IDZona, Nombre) Values ('Z4D', 1400, 1400, 'Tienda Z4');" &
        " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque) Values ('Z4EMB', 1400, 1400, 1);" &
        " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDTipoAgrupacion, IDBodega, IDAnden, CargaCamion) Values ('Z4EMB', 1, 5, 1, 1400, 1, 'NO');" &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('Z4DS', 1400, 1400, 1400, 'Z4D');" &
        " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values (1400, 1, 'Tipo Z4'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (1400, 'Linea Z4');" &
        " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('1400', 'PZA', 'PZA', 1, 1);" &
        " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values (1400, 1, 'Almacenaje Z4'); Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (1400, 30, 60);" &
        " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, EAN13, SeEmpaca, Etiqueta, ProductoActivo)" &
        " Values (1400, 'Z4P1', 1400, 1400, '1400', 1400, 1400, 1, 'Libro Z4 uno', '7500000001401', 'SI', 'NO', 'ACTIVO'), (1400, 'Z4P2', 1400, 1400, '1400', 1400, 1400, 1, 'Libro Z4 dos', '7500000001402', 'SI', 'NO', 'ACTIVO');" &
        " Insert Into Conjunto (IDConjunto, IDBodega, IDCompania, IDProducto, Cantidad, UnidadXCaja, IDTipoContenedor) Values ('Z4C1', 1400, 1400, 'Z4P1', 4, 4, 1), ('Z4C2', 1400, 1400, 'Z4P2', 3, 3, 1);" &
        " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDConjunto)" &
        " Values ('Z4DS', 1, 0, '2024-03-05 10:00:00', 1400, 'Z4P1', 'Z4EMB', 1, 1400, 1, 4, 2, 'Z4EM', 'Z4C1'), ('Z4DS', 2, 0, '2024-03-05 10:00:00', 1400, 'Z4P2', 'Z4EMB', 1, 1400, 1, 3, 2, 'Z4EM', 'Z4C2')"
    ''' <summary>
    ''' Removes every row keyed by 1400 or the Z4 ids, plus rows the packing page itself creates:
    ''' boxes by warehouse or shipment, pallet transactions by the Z4 prefix and box history by
    ''' shipment, so each run starts with no Z4 box.
    ''' </summary>
    Private Const LimpiaEmpaqueZ4 As String =
        "Delete From Compania Where IDCompania = 1400; Delete From ConfiguracionCompania Where IDCompania = 1400; Delete From Bodega Where IDBodega = 1400; Delete From BodegaCompania Where IDBodega = 1400; Delete From Impresora Where IDBodega = 1400;" &
        " Delete From ConfiguracionBodegaCompania Where IDBodega = 1400; Delete From Etiqueta Where IDEtiqueta = 1400; Delete From DetalleEtiqueta Where IDEtiqueta = 1400; Delete From SecuenciaEmpaque Where IDBodega = 1400;" &
        " Delete From TipoSalida Where IDTipoSalida = 1400; Delete From ConfiguracionSurtido Where IDBodega = 1400; Delete From Zona Where IDZona = 1400; Delete From Destino Where IDDestino = 'Z4D';" &
        " Delete From Embarque Where IDEmbarque = 'Z4EMB'; Delete From DetalleEmbarque Where IDEmbarque = 'Z4EMB'; Delete From DocumentoSalida Where IDDocumentoSalida = 'Z4DS';" &
        " Delete From TipoProducto Where IDTipoProducto = 1400; Delete From LineaVenta Where IDLineaVenta = 1400; Delete From UnidadProducto Where IDUnidadProducto = '1400';" &
        " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 1400; Delete From Caducidad Where IDCaducidad = 1400; Delete From Producto Where IDCompania = 1400;" &
        " Delete From Conjunto Where IDConjunto Like 'Z4%'; Delete From TransConjunto Where IDConjunto Like 'Z4%'; Delete From RegistroSurtido Where IDEmbarque = 'Z4EMB';" &
        " Delete From EtiquetaEmpaque Where IDBodega = 1400 Or IDEmbarque = 'Z4EMB'; Delete From HistEtiquetaEmpaque Where IDEmbarque = 'Z4EMB'"

    ' The picking rows of Z4EMB by line: state|master label|packing label|quantity, separated by ";".
    Private Shared Function SurtidoZ4(ByVal DB As DBNew_Class) As String
        ' Builds one text per picking row so a single assertion covers both lines and their order.
        Dim Filas As New List(Of String)
        For Each R As DataRow In DB.ObtienConsulta("Select Concat(IDEstadoRegistroSurtido, '|', EtiquetaMaestra, '|', EtiquetaEmpaque, '|', CantidadSurtida) From RegistroSurtido Where IDEmbarque = 'Z4EMB' Order By IDDetalleSalida").Tables(0).Rows
            Filas.Add(CStr(R(0)))
        Next
        ' With no rows the result is the empty string.
        Return String.Join(";", Filas)
    End Function

    ' From the menu, user Z4USR scans master label Z4EM, packs 4 of Z4P1 and 3 of Z4P2 (quantity*product)
    ' into a new box, whose label the warehouse's sequence makes, and closes it: both picking rows carry the
    ' box label (the master label kept as their packing label) and are closed (state 7), and the box is
    ' numbered 1 of its destination and logged closed.
    <Fact>
    Public Sub EmpaqueXContenedorEmpacaEnCajaNuevaYLaCierra()
        If EnOtroDominio() Then Return
        ' The printed label file name is the printer name followed by "Empaque00.txt", in the
        ' configured label folder.
        Dim Etiqueta As String = Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta") & "Z4ZEBRAEmpaque00.txt"
        File.Delete(Etiqueta)
        Try
            ' Z4USR works in warehouse 1400, which EmpaqueZ4 creates together with the shipment
            ' and the picked lines.
            DatosPrueba.Corre("Z4USR", LimpiaEmpaqueZ4, EmpaqueZ4,
                Sub(DB)
                    Dim N As Navegador = Navegador.Firmado("Z4USR")
                    N.DesdeMenu("men_IndexManejoFisico", "Empaque por contenedor")
                    ' The warehouse has to be 1400 because the master label's rows live there.
                    N.Llena(N.Nombre("txtIDBodega"), "1400").Llena(N.Nombre("txtEtiquetaMaestraEscaneo"), "Z4EM").Clic(N.Nombre("cmdEtiqMaestraEscaneo"))
                    Assert.Equal("Z4EMB", N.Valor("txtIDEmbarque"))
                    ' "4*Z4P1" means quantity 4 of product Z4P1; packing the first product creates
                    ' the box.
                    N.Llena(N.Nombre("txtIDTipoContenedor"), "1").Llena(N.Nombre("txtIDProducto"), "4*Z4P1").Clic(N.Nombre("cmdAplicaFiltro"))
                    Assert.Equal("", N.ErrorServidor)
                    ' Cleanup removes any earlier warehouse 1400 box, so the only one left is the
                    ' box just made, and its label carries the sequence prefix Z4.
                    Dim Caja As String = DB.ObtienePrimerDato("Select EtiquetaEmpaque From EtiquetaEmpaque Where IDBodega = 1400")
                    Assert.StartsWith("Z4", Caja)
                    Assert.Equal(Caja, N.Valor("txtEtiquetaEmpaque"))
                    N.Llena(N.Nombre("txtIDProducto"), "3*Z4P2").Clic(N.Nombre("cmdAplicaFiltro"))
                    Assert.Equal("", N.ErrorServidor)
                    ' After both products, each row's master label field holds the box label and
                    ' its packing label field holds Z4EM, in state 3 with the quantities 4 and 3.
                    Assert.Equal("3|" & Caja & "|Z4EM|4;3|" & Caja & "|Z4EM|3", SurtidoZ4(DB))
                    ' Closing needs a printer, and its name Z4ZEBRA decides the label file that is
                    ' checked below.
                    N.Llena(N.Nombre("ddlIDImpresora"), "Z4ZEBRA").Clic(N.Nombre("cmdEmpaque"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("Empaque realizado correctamente.", N.Html)
                    ' Closing moves both rows from state 3 to state 7 and leaves labels and
                    ' quantities as they were.
                    Assert.Equal("7|" & Caja & "|Z4EM|4;7|" & Caja & "|Z4EM|3", SurtidoZ4(DB))
                    ' The box belongs to Z4EMB with CantidadEmpaque 1 and IDTipoEmpaque 1.
                    Assert.Equal("Z4EMB|1|1", DB.ObtienePrimerDato("Select Concat(IDEmbarque, '|', CantidadEmpaque, '|', IDTipoEmpaque) From EtiquetaEmpaque Where EtiquetaEmpaque = '" & Caja & "'"))
                    ' Only the history row with a positive caja carries the box number, which must
                    ' be 1.
                    Assert.Equal("1", DB.ObtienePrimerDato("Select caja From HistEtiquetaEmpaque Where EtiquetaEmpaque = '" & Caja & "' And caja > 0"))
                    ' The printed file must include this exact fragment with the box label inside
                    ' it.
                    Assert.Contains("^FD>:EV>" & Caja & ">69^FS", File.ReadAllText(Etiqueta))
                End Sub)
        Finally
            ' Wraps the whole Corre call, so the label file is removed after Corre's cleanup, pass
            ' or fail.
            File.Delete(Etiqueta)
        End Try
    End Sub
    ' emp_ImpresionEmpaque: from the menu, a box label no picking row carries lists nothing and
    ' the page says so.
    <Fact>
    Public Sub ImpresionEmpaqueSinCaja()
        If EnOtroDominio() Then Return
        ' Both scripts are empty, so Corre only provides the user and the connection.
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.DesdeMenu("men_IndexManejoFisico", "Impresión de empaque")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8NOHAY").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("No Existen registros para la Etiqueta de Empaque.", N.Html)
                ' With no rows the record count line is absent.
                Assert.DoesNotContain("Registros:", N.Texto)
            End Sub)
    End Sub
    ' Unpacking product T8P4114 from box T8CAJA4114 (4 packed of master label T8EE4114, 6 more
    ' still to pack) puts its picking row back under the master label in picking (state 2), and the
    ' product shows nothing packed; with no product typed the page asks for one.
    <Fact>
    Public Sub EmpaqueXContenedorDesempaca()
        If EnOtroDominio() Then Return
        ' Datos adds detail 2 of the same shipment in packed form: 4 picked, state 3, master label
        ' field T8CAJA4114 and packing label field T8EE4114; Limpia is left empty.
        ConCajas({{4114, 2, "NULL"}},
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx")
                N.Llena(N.Nombre("txtEtiquetaMaestraEscaneo"), "T8EE4114").Clic(N.Nombre("cmdEtiqMaestraEscaneo"))
                ' Before unpacking, the product row shows 10 and the 4 already packed.
                Assert.Contains("T8P4114 Libro T8 10 4 40", N.Texto)
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "T8CAJA4114").Clic(N.Nombre("cmdDesempaca"))
                ' Only the box label is given, so the page asks for the product and unpacks
                ' nothing.
                Assert.Contains("Indique el producto a desempacar.", N.Html)
                N.Llena(N.Nombre("txtDesempacaProducto"), "T8P4114").Clic(N.Nombre("cmdDesempaca"))
                Assert.Equal("", N.ErrorServidor)
                ' The packed row is back in state 2 under master label T8EE4114, with its packing
                ' label emptied.
                Assert.Equal("2|T8EE4114|", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', EtiquetaMaestra, '|', IfNull(EtiquetaEmpaque, '')) From RegistroSurtido Where IDEmbarque = 'T8EMB4114' And IDDetalleSalida = 2"))
                ' The same product row now shows 0 packed.
                Assert.Contains("T8P4114 Libro T8 10 0 0", N.Texto)
            End Sub,
            "Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, EtiquetaEmpaque, IDConjunto)" &
            " Values ('T8DS4114', 2, 0, '2024-03-05 10:00:00', 1, 'T8P4114', 'T8EMB4114', 1, 1, 1, 4, 3, 'T8CAJA4114', 'T8EE4114', 'T8C4114')")
    End Sub
End Class
