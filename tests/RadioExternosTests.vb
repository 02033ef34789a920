' End-to-end tests for RF pages: each one drives a Navegador through a page's forms and then
' checks page text, database rows or text files that the site wrote. Every test returns at once
' when EnOtroDominio is true. Otherwise it seeds its own rows through DBNew_Class, signs in a
' freshly built RF user with FirmaRF, clicks and fills the page's controls, and asserts on the
' outcome. Its Finally block always deletes the rows, the user and any file it produced, and puts
' back any shared setting it changed. CreaPallet supplies the pallet fixture that three of the
' tests share. QuitaPallet and QuitaOperador are the delete scripts used both before seeding and
' in cleanup.
Imports System.Configuration
Imports System.IO
Imports Xunit

' RF jobs with an outside need (HOSTS.md): each test signs in as the RF user, walks the page's forms
' with its own rows, and checks what the label spool folder (H12) or the interface tables (H2) received.
Public Class RadioExternosTests
    Inherits PruebaEnSitio

    ' The tests' own RF user, a copy of the seeded OPERADOR (same role, warehouse and password), so that
    ' its RF variables are its own.
    Private Const QuitaOperador As String = "Delete From Usuario Where IDUsuario = 'G7OPERADOR'; Delete From UsuarioRol Where IDUsuario = 'G7OPERADOR';" &
        " Delete From UsuarioBodegaCompania Where IDUsuario = 'G7OPERADOR'; Delete From PermisoBodega Where IDUsuario = 'G7OPERADOR';" &
        " Delete From VariablesRF Where IDUsuario = 'G7OPERADOR'; Delete From Sesion Where IDUsuario = 'G7OPERADOR'"

    ' The RF user, new and with no task pending, signs in at ra_Index2.
    Private Shared Function FirmaRF() As Navegador
        ' FirmaRF rebuilds the user on every call. QuitaOperador runs first, so a G7OPERADOR left
        ' behind by an interrupted run, along with its VariablesRF and Sesion rows, cannot carry
        ' an old task or form into the new test.
        Dim DB As New DBNew_Class
        ' Because this wipes VariablesRF for the user, tests that set RF variables must insert
        ' them after FirmaRF returns, or they would be erased here.
        DB.EjecutaQuery(QuitaOperador)
        ' Copying from OPERADOR keeps the roles, expiry date and password in step with the seeded
        ' user. Only the state is fixed at 1, and the warehouse and company links are pinned to
        ' warehouse 1 and company 1 as non-supervisor.
        DB.EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Select 'G7OPERADOR', 1, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'OPERADOR';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Select 'G7OPERADOR', IDRol From UsuarioRol Where IDUsuario = 'OPERADOR';" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('G7OPERADOR', 1, 1, 'NO');" &
            " Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('G7OPERADOR', 1)")
        ' Navegador.FirmadoRF takes only the user id, and the navigator it returns is what each
        ' test drives from here on.
        Return Navegador.FirmadoRF("G7OPERADOR")
    End Function

    ' One pallet G7C1 of 10 pieces of product G7P at location 9701 of warehouse 1 (company 1, approved).
    Private Const QuitaPallet As String = "Delete From Nave Where IDBodega = 1 And IDNave = 9701; Delete From Area Where IDBodega = 1 And IDNave = 9701;" &
        " Delete From Sector Where IDBodega = 1 And IDNave = 9701; Delete From Pasillo Where IDBodega = 1 And IDNave = 9701;" &
        " Delete From Lado Where IDBodega = 1 And IDNave = 9701; Delete From Ubicacion Where IDBodega = 1 And IDUbicacion In (9701, 9702);" &
        " Delete From Volumen Where IDVolumen = 9701; Delete From GrupoUbicacion Where IDGrupoUbicacion = 9701;" &
        " Delete From ConjuntoTarea Where IDConjunto In (Select IDConjunto From Conjunto Where IDProducto = 'G7P');" &
        " Delete From Producto Where IDCompania = 1 And IDProducto = 'G7P'; Delete From TipoProducto Where IDTipoProducto = 9701;" &
        " Delete From LineaVenta Where IDLineaVenta = 9701; Delete From UnidadProducto Where IDUnidadProducto = 9701;" &
        " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 9701; Delete From Caducidad Where IDCaducidad = 9701;" &
        " Delete From UnidadCubicacion Where IDUnidadCubicacion = 9701; Delete From Armado Where IDArmado = 9701; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = 'G7P';" &
        " Delete From InventarioBodega Where IDProducto = 'G7P'; Delete From Conjunto Where IDProducto = 'G7P'; Delete From DocumentoIngreso Where IDDocumentoIngreso = 'G7DI1';" &
        " Delete From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno In (Select IDDocumentoMovimientoInterno From TransConjunto Where IDProducto = 'G7P');" &
        " Delete From TransConjunto Where IDProducto = 'G7P'; Delete From HistTransConjunto Where IDProducto = 'G7P';" &
        " Delete From ConjuntoTarea Where IDConjunto Like 'G7%'; Delete From MovimientoInternoExportacion Where IDProducto = 'G7P';" &
        " Delete From Lote Where IDProducto = 'G7P'; Delete From TransDetalleIngreso Where IDProducto = 'G7P'"

    ''' <summary>
    ''' CreaPallet builds the full chain a location needs (Nave, Area, Sector, Pasillo, Lado,
    ''' Ubicacion) and a product whose lookup rows all use id 9701. It then adds the stock:
    ''' InventarioBodega holds 10 and pallet G7C1 holds 10 at location 9701. The pallet's figures
    ''' agree with each other: CajaXConjunto 10 times UnidadXCaja 1 gives Cantidad 10.
    ''' </summary>
    Private Shared Sub CreaPallet()
        Dim DB As New DBNew_Class
        ' QuitaPallet also removes what the pages create for G7P, such as movement documents,
        ' TransConjunto, export rows and Lote rows. The inserts below therefore start with no rows
        ' from an earlier run.
        DB.EjecutaQuery(QuitaPallet)
        ' The location 9701 gets capacity 10, so the 10-piece pallet fills it. Every
        ' CriterioSurtido flag is 'NO' and both of its percentages are 0, so picking applies none
        ' of those rules to G7P.
        DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 9701, 'Nave G7');" &
            " Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 9701, 1, 'Area G7');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 9701, 1, 1, 'Sector G7');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 9701, 1, 1, 'G7', 'Pasillo G7');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 9701, 1, 1, 'G7', 1);" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (9701, 1);" &
            " Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (9701, 'Grupo G7');" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 9701, 9701, 1, 1, 'G7', 1, 1, 9701, 9701, 1, 1, 2, 1, 1, 10, 'G7-01-01');" &
            " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values (9701, 1, 'Tipo G7');" &
            " Insert Into LineaVenta (IDLineaVenta, Nombre) Values (9701, 'Linea G7');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values (9701, 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values (9701, 1, 'Almacenaje G7');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (9701, 0, 0);" &
            " Insert Into UnidadCubicacion (IDUnidadCubicacion, Nombre) Values (9701, 'Cubicacion G7');" &
            " Insert Into Producto (IDCompania, IDProducto, Nombre, Volumen, Peso, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, SeEmpaca, Etiqueta, ProductoActivo)" &
            " Values (1, 'G7P', 'Jabon G7', 1, 1, 9701, 9701, 9701, 9701, 9701, 9701, 'NO', 'NO', 'SI');" &
            " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja) Values (9701, 1, 'G7P', 10, 1);" &
            " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, AplicaArmado, ArmadoObligatorio," &
            " AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion, PorcentajeSurtidoAdicional, SurtidoConCajas," &
            " SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga)" &
            " Values (1, 'G7P', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario) Values (1, 1, 'G7P', -1, 'A', 'GENERICO', -1, -1, 0, 10);" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso) Values ('G7DI1', 1, 1, 1);" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, IDTipoContenedor, UnidadXCaja, CajaXConjunto, IDUnidadMedida, LoteInterno, IDDocumentoIngreso, IDDetalleIngreso)" &
            " Values ('G7C1', 1, 'G7P', 1, 9701, 'A', 10, 1, 1, 10, 'PZA', 'G7L1', 'G7DI1', 1)")
    End Sub

    ' ra_ConsultaEtiquetaEmpaque: the packing labels scanned for a shipment, on closing, go to the
    ' label spool folder as the shipment's packing list.
    <Fact>
    Public Sub ConsultaEtiquetaEmpaqueDejaLaListaDeEmpaqueEnLaCola()
        ' A test that returns here ends without any assertion, so xUnit reports it as passed.
        If EnOtroDominio() Then Return
        ' The setting is concatenated directly with the file name, so the configured folder path
        ' has to end with its separator.
        Dim Archivo As String = ConfigurationSettings.AppSettings("strRutaEtiqueta") & "Empaque00.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From RegistroSurtido Where IDEmbarque = 'G7EMB24'; Delete From EtiquetaEmpaque Where IDEmbarque = 'G7EMB24'"
        DB.EjecutaQuery(Limpia)
        ' File.Delete does nothing when the file is absent. Removing it first means that
        ' ReadAllText below can only read what this run wrote; if the page wrote nothing,
        ' ReadAllText throws and the test fails.
        File.Delete(Archivo)
        Try
            ' One picking record and one packing label, both for 8 pieces, give the shipment
            ' exactly one label to scan.
            DB.EjecutaQuery("Insert Into RegistroSurtido (IDEmbarque, IDBodega, IDCompania, EtiquetaMaestra, CantidadSurtida) Values ('G7EMB24', 1, 1, 'G7EE24', 8);" &
                " Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, CantidadEmpaque) Values ('G7EE24', 1, 'G7EMB24', 8)")
            Dim N As Navegador = FirmaRF()
            N.Abre("/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaEmpaque.aspx")
            Assert.Equal("", N.ErrorServidor)
            ' Llena returns the navigator, so each fill can be chained straight into the click
            ' that submits it.
            N.Llena(N.Nombre("txtIDEmbarque"), "G7EMB24").Clic(N.Nombre("cmdAceptaEmbarque"))
            N.Llena(N.Nombre("txtEtiquetaEmpaque"), "G7EE24").Clic(N.Nombre("cmdAceptarEtiquetaEmpaque"))
            Assert.Equal("", N.ErrorServidor)
            N.Clic(N.Nombre("cmdCerrarEtiquetaEmpaque"))
            Assert.Equal("", N.ErrorServidor)
            Dim Lista As String = File.ReadAllText(Archivo)
            Assert.Contains(" Embarque:G7EMB24", Lista)
            ' The label line is a space plus G7EE24, then 11 spaces, then one more space, which
            ' makes 19 characters. After it comes "8" right-aligned in 30 columns, that is 29
            ' spaces and then the 8.
            Assert.Contains(" G7EE24" & Space(11) & " " & "8".PadLeft(30), Lista)
            ' The total is 1 because the shipment has the single label seeded above.
            Assert.Contains(" TOTAL EMPAQUES : 1", Lista)
        Finally
            ' The Finally block runs even when an assertion throws, so the seeded rows, the RF
            ' user and the spool file never outlive the test.
            DB.EjecutaQuery(Limpia & ";" & QuitaOperador)
            File.Delete(Archivo)
        End Try
    End Sub

    ' ra_CargaEmbarque: a master label of the destination, loaded, is sent to the interface DB (H2)
    ' as a DetalleCargaExportacion row of the destination's load, pending export.
    <Fact>
    Public Sub CargaEmbarqueExportaLaEtiquetaCargada()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Limpia is run before seeding as well as in Finally, so rows left by an interrupted run
        ' do not change the counts asserted below.
        Dim Limpia As String = "Delete From CargaEmbarque Where IDDestino = 'G7D20'; Delete From Destino Where IDDestino = 'G7D20';" &
            " Delete From Zona Where IDZona = 9720; Delete From DetalleCargaExportacion Where IDCarga = 'G7CAR20'"
        DB.EjecutaQuery(Limpia)
        Try
            ' Of the three labels for destination G7D20, only G7EM20A is already in state 2 and
            ' carries IDEmbarque G7CAR20. G7EM20B and G7EM20C start in state 1 with no shipment
            ' and no user.
            DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre) Values (9720, 'Zona G7');" &
                " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('G7D20', 1, 4, 3, 9720, 'Tienda G7', 'Tienda G7');" &
                " Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, IDBodega, IDDestino, IDEmbarque) Values ('G7EM20A', 2, 1, 'G7D20', 'G7CAR20');" &
                " Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, IDBodega, IDDestino) Values ('G7EM20B', 1, 1, 'G7D20');" &
                " Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, IDBodega, IDDestino) Values ('G7EM20C', 1, 1, 'G7D20')")
            Dim N As Navegador = FirmaRF()
            N.Abre("/LORSANIX/Radio/Carga/ra_CargaEmbarque.aspx")
            Assert.Equal("", N.ErrorServidor)
            ' The destination's name must appear before a label can be scanned; a wrong
            ' destination would leave "Tienda G7" off the page.
            N.Llena(N.Nombre("txtIDDestino"), "G7D20").Clic(N.Nombre("cmdAceptaDestino"))
            Assert.Contains("Tienda G7", N.Texto)
            N.Llena(N.Nombre("txtEtiquetaMaestra"), "G7EM20B").Clic(N.Nombre("cmdAceptaEtiqueta"))
            Assert.Equal("", N.ErrorServidor)
            ' After G7EM20B is loaded, G7EM20C is the destination's only label still in state 1,
            ' so it is the one the page should still list.
            Assert.Contains("G7EM20C", N.Texto)
            ' The expected IDCarga is the IDEmbarque seeded on G7EM20A. A count of exactly 1 means
            ' the scan wrote one row, pending export in state 1 and with a timestamp.
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleCargaExportacion Where IDCarga = 'G7CAR20' And EtiquetaMaestra = 'G7EM20B' And IDEstadoInterfaz = 1 And DateTime Is Not Null"))
            ' This checks that the scan updated the CargaEmbarque row itself: state moved from 1
            ' to 2, the shipment taken over from G7EM20A, and the signing-in user recorded.
            Assert.Equal("G7CAR20", DB.ObtienePrimerDato("Select IDEmbarque From CargaEmbarque Where EtiquetaMaestra = 'G7EM20B' And IDEstadoCarga = 2 And IDUsuario = 'G7OPERADOR'"))
        Finally
            ' DetalleCargaExportacion rows are removed by IDCarga, which also covers the row the
            ' page inserted.
            DB.EjecutaQuery(Limpia & ";" & QuitaOperador)
        End Try
    End Sub

    ' ra_SurtidoAjuste: a pick of 4 from a pallet at a location adjusts the pallet down and sends
    ' the internal-movement document to the interface DB (H2) as a MovimientoInternoExportacion row.
    <Fact>
    Public Sub SurtidoAjusteExportaElMovimientoInterno()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Try
            ' CreaPallet runs inside Try, so QuitaPallet in Finally also cleans up if the fixture
            ' fails halfway.
            CreaPallet()
            Dim N As Navegador = FirmaRF()
            N.Abre("/LORSANIX/Radio/SalidaManual/ra_SurtidoAjuste.aspx")
            Assert.Equal("", N.ErrorServidor)
            ' Location 9701 holds only pallet G7C1 of product G7P, so the product list shows a
            ' single product, Jabon G7.
            N.Llena(N.Nombre("txtUbicacionID"), "9701").Clic(N.Nombre("cmdAceptaUbicacion"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Jabon G7", N.Texto)
            ' The product list is selected and then given its command. The page has to answer by
            ' listing the pallets of that product, which the G7C1 check confirms.
            N.Clic(N.Nombre("olProductos"), "s0")
            N.Clic(N.Nombre("olProductos"), "c0:Surtir")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("G7C1", N.Texto)
            N.Clic(N.Nombre("olConjuntos"), "s0")
            N.Clic(N.Nombre("olConjuntos"), "c0:Registrar")
            Assert.Equal("", N.ErrorServidor)
            ' Picking 4 out of the pallet's 10 should leave 6 on it and export a movement of 4.
            N.Llena(N.Nombre("txtCantidad"), "4").Clic(N.Nombre("cmdAceptaSurtido"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Exito en el surtido del producto", N.Texto)
            ' 10 pieces seeded minus the 4 picked gives 6.
            Assert.Equal("6", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'G7C1'"))
            ' Only export rows in interface state 1 count here. QuitaPallet deletes every
            ' MovimientoInternoExportacion row of G7P, so no earlier run can add one.
            Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From MovimientoInternoExportacion Where IDProducto = 'G7P' And IDBodega = 1 And IDEstadoInterfaz = 1"))
        Finally
            ' QuitaPallet removes the pallet together with the movement documents found through
            ' its TransConjunto rows, and QuitaOperador removes the user.
            DB.EjecutaQuery(QuitaPallet & ";" & QuitaOperador)
        End Try
    End Sub

    ' ra_EmpaqueSurtido: printing a packing label takes a new packing number, records it and leaves
    ' the label, from the company's packing template, in the label spool folder.
    <Fact>
    Public Sub EmpaqueSurtidoImprimeLaEtiquetaDeEmpaque()
        If EnOtroDominio() Then Return
        ' The spool file name starts with the RF user's id, so it is fixed for G7OPERADOR.
        Dim Archivo As String = ConfigurationSettings.AppSettings("strRutaEtiqueta") & "G7OPERADOREmpaque97230.txt"
        Dim DB As New DBNew_Class
        ' The current packing template of warehouse 1 and company 1 is read before it is
        ' overwritten, so Finally can put it back.
        Dim Plantilla As String = DB.ObtienePrimerDato("Select IDEtiquetaEmpaque From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1")
        Dim Limpia As String = "Delete From Etiqueta Where IDEtiqueta = 9723; Delete From DetalleEtiqueta Where IDEtiqueta = 9723"
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' Template 9723 has two detail rows. Row 1 has no field and writes its Valor followed
            ' by a line break. Row 2 writes its Valor together with the EtiquetaMaestra field,
            ' also followed by a line break.
            DB.EjecutaQuery("Update ConfiguracionBodegaCompania Set IDEtiquetaEmpaque = 9723 Where IDBodega = 1 And IDCompania = 1;" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9723, 'Empaque G7', 3, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9723, 1, NULL, 'SI', '^XA');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9723, 2, 'EtiquetaMaestra', 'SI', '^FD')")
            Dim N As Navegador = FirmaRF()
            N.Abre("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido.aspx")
            Assert.Equal("", N.ErrorServidor)
            ' One click both takes a new packing number and writes the label file; nothing is
            ' filled in before it.
            N.Clic(N.Nombre("cmdImprimeEtiEmpaque"))
            Assert.Equal("", N.ErrorServidor)
            ' The whole file must match: the first Valor, a CRLF, the second Valor, then P and
            ' digits, then two CRLFs. Group 1 captures the number. When the file does not match,
            ' the group's Value is "", and the next assertion fails.
            Dim Folio As String = System.Text.RegularExpressions.Regex.Match(File.ReadAllText(Archivo), "^\^XA\r\n\^FD(P\d+)\r\n\r\n$").Groups(1).Value
            Assert.NotEqual("", Folio)
            ' The number read from the file must also exist as an EtiquetaEmpaque row of warehouse
            ' 1, which shows the page recorded what it printed.
            Assert.Equal("1", DB.ObtienePrimerDato("Select IDBodega From EtiquetaEmpaque Where EtiquetaEmpaque = '" & Folio & "'"))
            ' The number is only known after the page runs, so its row is deleted here instead of
            ' by Limpia.
            DB.EjecutaQuery("Delete From EtiquetaEmpaque Where EtiquetaEmpaque = '" & Folio & "'")
        Finally
            ' The saved template id is restored before Limpia deletes template 9723, so the
            ' configuration stops pointing at it.
            DB.EjecutaQuery("Update ConfiguracionBodegaCompania Set IDEtiquetaEmpaque = " & Plantilla & " Where IDBodega = 1 And IDCompania = 1")
            DB.EjecutaQuery(Limpia & ";" & QuitaOperador)
            File.Delete(Archivo)
        End Try
    End Sub

    ' ra_EmpaqueSurtido2 (H12): with the packing-list module on (ModuloPackingList), closing the
    ' user's pending packing label sends its packing list to the packing-list printer's folder.
    <Fact>
    Public Sub EmpaqueSurtidoCierraLaEtiquetaEnLaListaDeEmpaque()
        If EnOtroDominio() Then Return
        ' This file goes to the folder named by strPrintPackingList, not to the label spool folder
        ' used by the other tests.
        Dim Archivo As String = ConfigurationSettings.AppSettings("strPrintPackingList") & "G7OPERADOREmpaque01.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From RegistroSurtido Where EtiquetaMaestra = 'G8EE50'; Delete From CargaEmbarque Where EtiquetaMaestra = 'G8EE50';" &
            " Delete From DocumentoSalida Where IDDocumentoSalida = 'G8DS50'; Delete From Destino Where IDDestino = 'G8D50';" &
            " Delete From Conjunto Where IDConjunto = 'G8C50'; Delete From Producto Where IDCompania = 1 And IDProducto = 'G8P'"
        ' Modulo stays Nothing until the setting is changed, so Finally only restores a value that
        ' was actually replaced.
        Dim Modulo As String = Nothing
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' Conjunto G8C50 holds 6 pieces as 3 boxes of 2. The picking record for the same 6
            ' pieces is in state 3, belongs to G7OPERADOR and carries packing label G8EE50.
            DB.EjecutaQuery("Insert Into Producto (IDCompania, IDProducto, Nombre, EAN13, Peso) Values (1, 'G8P', 'Jabon G8', '7501234567501', 1);" &
                " Insert Into Destino (IDDestino, IDCompania, Nombre, RazonSocial) Values ('G8D50', 1, 'Tienda G8', 'Tienda G8');" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDDestino) Values ('G8DS50', 1, 1, 'G8D50');" &
                " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, Cantidad, UnidadXCaja, CajaXConjunto) Values ('G8C50', 1, 'G8P', 1, 6, 2, 3);" &
                " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDUsuario, IDEmbarque, IDDetalleEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDConjunto, FechaHoraSurtido)" &
                " Values ('G8DS50', 1, 0, 1, 'G8P', 'G7OPERADOR', 'G8EMB50', 1, 1, 6, 3, 'G8EE50', 'G8C50', Now())")
            Dim N As Navegador = FirmaRF()
            ' FormaActual is written after FirmaRF, because FirmaRF clears the user's RF
            ' variables.
            DB.EjecutaQuery("Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'FormaActual', 'frmSolicitaCantidadProducto')")
            N.Abre("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido2.aspx")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("G8EE50", N.Texto)
            ' Ajuste returns the setting's previous value, which Finally writes back. The module
            ' is switched on after the page has shown the label and before the close click.
            Modulo = DatosPrueba.Ajuste("ModuloPackingList", "SI")
            N.Clic(N.Nombre("cmdCerrarEtiqueta"))
            Assert.Equal("", N.ErrorServidor)
            Dim Lista As String = File.ReadAllText(Archivo)
            Assert.Contains("*********LISTA DE EMPAQUE / PACKING LIST *************", Lista)
            Assert.Contains("Destino:   Tienda G8" & vbCrLf & "Empaque:   G8EE50" & vbCrLf & "Usuario:   G7OPERADOR", Lista)
            Assert.Contains("Documento de Salida: G8DS50", Lista)
            ' Each row is built from fixed-width columns: product 12 wide, the EAN13 16 wide, the
            ' name 24 wide, then 6, 2 and 3 right-aligned in 8, 7 and 10 columns. Those three
            ' numbers are the seeded picked quantity, UnidadXCaja and CajaXConjunto.
            Assert.Contains("G8P".PadRight(12) & "7501234567501".PadRight(16) & "Jabon G8".PadRight(24) & "6".PadLeft(8) & "2".PadLeft(7) & "3".PadLeft(10), Lista)
        Finally
            ' Nothing is restored if the test failed before Ajuste was called, because then the
            ' setting was never touched.
            If Modulo IsNot Nothing Then DatosPrueba.Ajuste("ModuloPackingList", Modulo)
            DB.EjecutaQuery(Limpia & ";" & QuitaOperador)
            File.Delete(Archivo)
        End Try
    End Sub

    ' ra_Surtido: a picker who left the picking task at the dock confirmation (the page resumes the
    ' user's form) confirms the dock; the picked goods are placed there and the master label's picking
    ' list goes to the label spool folder.
    <Fact>
    Public Sub SurtidoConfirmaAndenYDejaLaListaDeSurtido()
        If EnOtroDominio() Then Return
        ' The user's file in the label spool folder has the same name as the one the packing-list
        ' test writes to its own folder.
        Dim Archivo As String = ConfigurationSettings.AppSettings("strRutaEtiqueta") & "G7OPERADOREmpaque01.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From RegistroSurtido Where EtiquetaMaestra = 'G7EM13'; Delete From DetalleEmbarque Where IDEmbarque = 'G7EMB13';" &
            " Delete From Embarque Where IDEmbarque = 'G7EMB13'; Delete From Anden Where IDBodega = 1 And IDAnden = 9713;" &
            " Delete From DocumentoSalida Where IDDocumentoSalida = 'G7DS13'; Delete From DetalleSalida Where IDDocumentoSalida = 'G7DS13'; Delete From Destino Where IDDestino = 'G7D13'; Delete From Zona Where IDZona = 9713;" &
            " Delete From TipoSalida Where IDTipoSalida = 9713; Delete From ConfiguracionSurtido Where IDTipoSalida = 9713;" &
            " Delete From TransConjunto Where IDDocumentoSalida = 'G7DS13'; Delete From CargaEmbarque Where EtiquetaMaestra = 'G7EM13';" &
            " Delete From DetalleTareaSurtido Where IDTarea = 'G7T13'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' This test's picking record and task point at pallet G7C1 and location 9701, both of
            ' which come from CreaPallet.
            CreaPallet()
            ' The rows agree on one pick of 4 pieces of G7P from G7C1 for document G7DS13,
            ' shipment G7EMB13 and dock 9713, under master label G7EM13. Task G7T13 is in state 5
            ' and belongs to G7OPERADOR. ConfiguracionSurtido turns on both packing and the
            ' picking-list print for exit type 9713.
            DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre) Values (9713, 'Zona G7');" &
                " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('G7D13', 1, 4, 3, 9713, 'Tienda G7', 'Tienda G7');" &
                " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9713, 'Salida G7');" &
                " Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, Empaque, ImprimirListaSurtido) Values (1, 1, 9713, 'SI', 'SI');" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('G7DS13', 1, 1, 9713, 'G7D13');" &
                " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, CantidadRequerida, CantidadSurtida) Values ('G7DS13', 1, 0, 1, 'G7P', 'G7EMB13', 1, 4, 4);" &
                " Insert Into Anden (IDBodega, IDAnden, Nombre, IDEstadoAnden, IDBloqueo) Values (1, 9713, 'Anden G7', 1, 1);" &
                " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania) Values ('G7EMB13', 1, 1);" &
                " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, IDEstadoEmbarque, IDTipoAgrupacion, IDEstadoSurtido) Values ('G7EMB13', 1, 1, 9713, 4, 1, 1);" &
                " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDUsuario, IDEquipo, IDEmbarque, IDDetalleEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDConjunto)" &
                " Values ('G7DS13', 1, 0, 1, 'G7P', 'G7OPERADOR', 1, 'G7EMB13', 1, 1, 4, 1, 'G7EM13', 'G7C1');" &
                " Insert Into DetalleTareaSurtido (IDTarea, IDBodega, IDCompania, IDTipoMovimiento, IDEstadoTarea, IDProducto, IDEstadoCalidad, IDTipoContenedor, Lote, IDTipoLote, UnidadXCaja, CajaXConjunto, CantidadRequerida, CantidadPresurtida, CantidadSurtida," &
                " IDUsuario, IDEquipo, IDDocumentoSalida, IDEmbarque, IDDetalleEmbarque, SecuenciaCarga, IDConjunto, IDUbicacionOrigen, IDUbicacionDestino, IDAnden, AplicaSurtidoConsolidado, EtiquetaMaestra)" &
                " Values ('G7T13', 1, 1, 2, 5, 'G7P', 'A', 1, 'G7L1', 'L', 1, 10, 4, 0, 4, 'G7OPERADOR', 1, 'G7DS13', 'G7EMB13', 1, 1, 'G7C1', 9701, 9701, 9713, 'NO', 'G7EM13');" &
                " Insert Into TransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDDocumentoSalida, IDCompania, IDProducto, IDBodega, Cantidad) Values ('G7C1', Now(), 'G7OPERADOR', 5, 'G7DS13', 1, 'G7P', 1, 4)")
            Dim N As Navegador = FirmaRF()
            ' These variables put the user back at the dock confirmation of ra_Surtido. Their
            ' dock, task and master label values must match the seeded rows, or the page would
            ' resume a task that does not exist.
            DB.EjecutaQuery("Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'URL', '/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'FormaActual', 'frmConfirmacionAnden');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'IDBodega', '1');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'IDRol', '1');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'IDEquipo', '1');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'TipoDestino', 'Anden');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'IDAnden', '9713');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'IDTarea', 'G7T13');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'EtiquetaMaestra', 'G7EM13')")
            ' The page is opened directly at the stored URL with tipoEmb=Doc, without walking
            ' through the earlier forms.
            N.Abre("/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Doc")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("etiqueta maestra G7EM13", N.Texto)
            ' Entering 9713, the dock stored in IDAnden, confirms it. After that no picking task
            ' of this user remains, and the following check relies on that.
            N.Llena(N.Nombre("txtAndenConf"), "9713").Clic(N.Nombre("cmdConfirmaAnden"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("no hay tareas de surtido", N.Texto)
            ' The record started in state 1 with no dock. Finding it in state 2 with IDAnden 9713
            ' shows the confirmation wrote both values.
            Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'G7EM13' And IDAnden = 9713"))
            Dim Lista As String = File.ReadAllText(Archivo)
            Assert.Contains("Cliente: G7D13 Tienda G7" & vbCrLf & "Etiqueta Maestra:    G7EM13" & vbCrLf & "Documento(s) Salida: G7DS13" & vbCrLf & "Usuario: G7OPERADOR" & vbCrLf & "Anden: 9713", Lista)
            ' Each line of the list is the product padded to 14 and the name padded to 55, each
            ' followed by a space, then the picked quantity 4 right-aligned in 6 columns.
            Assert.Contains("G7P".PadRight(14) & " " & "Jabon G7".PadRight(55) & " " & "4".PadLeft(6), Lista)
        Finally
            ' Limpia runs before QuitaPallet because its rows reference G7C1 and G7P, and
            ' QuitaOperador runs last.
            DB.EjecutaQuery(Limpia & ";" & QuitaPallet & ";" & QuitaOperador)
            File.Delete(Archivo)
        End Try
    End Sub

    ' ra_Surtido (H14): for a GALVAREL company the dock form offers the sorter's view; it lists
    ' the sorter's rows of the dock's latest shipment, from the interface database's own Embarque,
    ' by product (its DUN14 is the sorter's barcode).
    <Fact>
    Public Sub SurtidoMuestraLaVistaDelSorterDelAnden()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' The second DBNew_Class points at the interface connection because TipoDB is set to
        ' strConnInterfaz before it runs any query.
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        ' The company's current sub-project is read before it is overwritten, and Finally writes
        ' it back.
        Dim SubProyecto As String = Common_Class.ObtieneSubProyecto("1")
        Dim Limpia As String = "Delete From DetalleEmbarque Where IDEmbarque = 'EMB9004'; Delete From Embarque Where IDEmbarque = 'EMB9004';" &
            " Delete From Anden Where IDBodega = 1 And IDAnden = 9004; Delete From Producto Where IDCompania = 1 And IDProducto = 'P9004'"
        DB.EjecutaQuery(Limpia)
        Interfaz.EjecutaQuery("Delete From Embarque Where IDEmbarque = 'EMB9004'")
        Try
            ' Shipment EMB9004 is the only shipment given a DetalleEmbarque at dock 9004, so it is
            ' the dock's latest shipment.
            DB.EjecutaQuery("Update ConfiguracionCompania Set IDSubProyecto = 'GALVAREL' Where IDCompania = 1;" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre, DUN14) Values (1, 'P9004', 'Caja sorter', '17501234569004');" &
                " Insert Into Anden (IDBodega, IDAnden, Nombre, IDEstadoAnden, IDBloqueo) Values (1, 9004, 'Anden sorter', 1, 1);" &
                " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania) Values ('EMB9004', 1, 1);" &
                " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, IDEstadoEmbarque, IDTipoAgrupacion, IDEstadoSurtido) Values ('EMB9004', 1, 1, 9004, 4, 1, 1)")
            ' The interface row has the same shipment id and dock, and its CodigoDeBarras equals
            ' P9004's DUN14, which is how the page can tie it to that product. Its quantities are
            ' 12 required, 8 picked, 5 at the sorter and 2 confirmed.
            Interfaz.EjecutaQuery("Insert Into Embarque (FechaHora, IDEmbarque, PrioridadEmbarque, IDAnden, CodigoDeBarras, CantidadRequerida, IDEstadoInterfaz, CantidadSurtida, CantidadSorter, CantidadConfirmada)" &
                " Values (GETDATE(), 'EMB9004', 1, 9004, '17501234569004', 12, 3, 8, 5, 2)")
            Dim N As Navegador = FirmaRF()
            ' No form beyond frmSeleccionAnden is set, so the page starts at dock selection, and
            ' cmdVistaSorter is offered there.
            DB.EjecutaQuery("Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'URL', '/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'FormaActual', 'frmSeleccionAnden');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'IDBodega', '1');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'IDRol', '1');" &
                " Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('G7OPERADOR', 'IDEquipo', '1')")
            N.Abre("/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Doc")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtAndenID"), "9004").Clic(N.Nombre("cmdVistaSorter"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("P9004", N.Texto)
            ' The page stores the chosen shipment in the user's IDEmbarque RF variable, and that
            ' variable must name EMB9004.
            Assert.Equal("EMB9004", DB.ObtienePrimerDato("Select Valor From VariablesRF Where IDUsuario = 'G7OPERADOR' And NombreVariable = 'IDEmbarque'"))
        Finally
            ' Restoring the sub-project comes first, so company 1 is back to its own value before
            ' the rows are deleted.
            DB.EjecutaQuery("Update ConfiguracionCompania Set IDSubProyecto = '" & SubProyecto & "' Where IDCompania = 1")
            DB.EjecutaQuery(Limpia & ";" & QuitaOperador)
            ' The interface database has its own Embarque table, which the main Limpia script
            ' never reaches, so it is cleaned separately.
            Interfaz.EjecutaQuery("Delete From Embarque Where IDEmbarque = 'EMB9004'")
        End Try
    End Sub

    ' ra_IngresoDoctoIngreso: receiving a document's line at the dock (dock, document, line, data)
    ' creates the pallet and, with the receipt type's print level, queues its label for the automatic
    ' label printing (ImpresionEtiquetas, read by no code of the program).
    <Fact>
    Public Sub IngresoDoctoIngresoEncolaLaEtiquetaDelPallet()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Anden Where IDBodega = 1 And IDAnden = 9706; Delete From UbicacionAnden Where IDBodega = 1 And IDAnden = 9706;" &
            " Delete From TipoTransporte Where IDTipoTransporte = 9706; Delete From ArmadoOrigen Where IDArmado = 9701; Delete From RecepcionTransporte Where IDRecepcionTransporte = 'G7RT6';" &
            " Delete From RecepcionDoctoIngreso Where IDRecepcionTransporte = 'G7RT6'; Delete From TipoIngreso Where IDTipoIngreso = 9706;" &
            " Delete From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 9706; Delete From Origen Where IDOrigen = 'G7O6';" &
            " Delete From DocumentoIngreso Where IDDocumentoIngreso = 'G7DI6'; Delete From DetalleIngreso Where IDDocumentoIngreso = 'G7DI6';" &
            " Delete From ImpresionEtiquetas Where Referencia = 'G7DI6'; Delete From Etiqueta Where IDEtiqueta = 9706"
        DB.EjecutaQuery(Limpia)
        Try
            CreaPallet()
            ' Dock 9706 is tied to location 9701 through UbicacionAnden. The transport reception
            ' at that dock carries document G7DI6, whose single line asks for 10 of G7P with 0
            ' received so far. ArmadoOrigen links the product's Armado 9701 to the document's
            ' origin.
            DB.EjecutaQuery("Insert Into Anden (IDBodega, IDAnden, Nombre, IDEstadoAnden, IDBloqueo) Values (1, 9706, 'Anden G7', 1, 1);" &
                " Insert Into UbicacionAnden (IDBodega, IDUbicacion, IDAnden) Values (1, 9701, 9706);" &
                " Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (9706, 2, 'Caja G7');" &
                " Insert Into RecepcionTransporte (IDRecepcionTransporte, IDBodega, IDCompania, IDTipoRecepcion, IDSubtipoRecepcion, IDEstadoRecepcion, IDEstadoOperacion, IDTipoTransporte, IDAnden)" &
                " Values ('G7RT6', 1, 1, 1, -1, 3, 2, 9706, 9706);" &
                " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('G7RT6', 'G7DI6');" &
                " Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (9706, 'Ingreso G7');" &
                " Insert Into Origen (IDOrigen, IDCompania, Nombre) Values ('G7O6', 1, 'Proveedor G7');" &
                " Insert Into ArmadoOrigen (IDArmado, IDOrigen) Values (9701, 'G7O6');" &
                " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso) Values ('G7DI6', 1, 1, 9706, 1, 2, 'G7O6', 3);" &
                " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDProducto, IDCompania, CantidadPedida, CantidadRecibida, IDEstadoIngreso) Values ('G7DI6', 1, 'G7P', 1, 10, 0, 1);" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9706, 'Pallet G7', 2, '.txt')")
            ' DatosPrueba.ConfiguracionIngreso builds the ConfiguracionIngreso row for receipt
            ' type 9706 and company 1. Limpia deletes that same row.
            DB.EjecutaQuery(DatosPrueba.ConfiguracionIngreso(9706, 1, 2, 9706))
            Dim N As Navegador = FirmaRF()
            N.Abre("/LORSANIX/Radio/Ingreso/ra_IngresoDoctoIngreso.aspx")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDAnden"), "9706").Clic(N.Nombre("cmdAceptaAnden"))
            Assert.Contains("G7DI6", N.Texto)
            N.Clic(N.Nombre("olDocumentoIngreso"), "s0")
            N.Clic(N.Nombre("olDocumentoIngreso"), "c0:Seleccionar")
            Assert.Contains("Jabon G7", N.Texto)
            N.Clic(N.Nombre("olDetalleIngreso"), "s0")
            N.Clic(N.Nombre("olDetalleIngreso"), "c0:Seleccionar")
            Assert.Equal("", N.ErrorServidor)
            ' Receiving all 10 pieces in quality state A should make the page create one pallet of
            ' 10.
            N.Llena(N.Nombre("txtCantidad"), "10").Llena(N.Nombre("txtIDEstadoCalidad"), "A").Clic(N.Nombre("cmdAceptaDatos"))
            Assert.Equal("", N.ErrorServidor)
            ' Pallet G7C1 from CreaPallet belongs to document G7DI1, so matching on G7DI6 and
            ' quantity 10 finds only the pallet this receipt created.
            Dim Pallet As String = DB.ObtienePrimerDato("Select IDConjunto From Conjunto Where IDProducto = 'G7P' And IDDocumentoIngreso = 'G7DI6' And Cantidad = 10")
            Assert.NotNull(Pallet)
            ' The queued row's Valor is a comma followed by the new pallet id. Exactly one row
            ' must match the document line, label type 2, print state 1, the user, print level 2
            ' and 10 pieces.
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From ImpresionEtiquetas Where Referencia = 'G7DI6' And IDDetalleIngreso = 1 And Valor = '," & Pallet & "'" &
                " And IDTipoEtiqueta = 2 And IDEstadoImpresion = 1 And IDUsuario = 'G7OPERADOR' And IDNivelImpresionEtiqueta = 2 And Cantidad = 10"))
        Finally
            ' The pallet created by the page is removed by QuitaPallet, because it deletes every
            ' Conjunto of G7P. Limpia deletes the queued label rows by Referencia.
            DB.EjecutaQuery(Limpia & ";" & QuitaPallet & ";" & QuitaOperador)
        End Try
    End Sub
End Class
