' Drives the radio-frequency hand-held pages through a Navegador signed in as OPERADOR. After each
' step it checks the page reached, its visible text, the session values and the per-user RF
' variables kept on the server. Each test first returns when EnOtroDominio is true, so it then
' passes without touching the site. Menus are moved by typing an option number into a text box and
' clicking its command, and list rows are chosen by passing a row argument to Clic. The
' receipt-document test adds its own rows and deletes them both before and after the run.
Imports Xunit

' RF jobs: sign-in at ra_Index2, the menus of ra_Index and ra_MenuIndex, sign-out.
Public Class RadioTests
    Inherits PruebaEnSitio

    <Fact>
    Public Sub FirmaRFLlevaAlMenuConCompaniaYRol()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
        ' An empty ErrorServidor means the page ran without a server error, so the content checks
        ' that follow read a real page.
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("OPERADOR", N.Usuario)
        Assert.Equal("Radio/ra_Index.aspx", N.Pagina)
        Assert.Contains("9.- Salir del Sistema", N.Texto)
        ' Sign-in must leave a company and a role in the session; only their presence is checked,
        ' not their values.
        Assert.NotNull(N.LeeSesion("Cia"))
        Assert.NotNull(N.LeeSesion("Rol"))
    End Sub

    <Fact>
    Public Sub FirmaRFConPasswordErroneoMuestraElError()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.FirmadoRF("OPERADOR", "Otra2024")
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("", N.Usuario)
        ' A refused password keeps the browser on ra_Index2 with ReturnUrl still pointing at
        ' ra_Index, and no user is signed in.
        Assert.Equal("Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx", N.Pagina)
        Assert.Contains("El password es incorrecto", N.Texto)
        ' Aceptar on the message brings the sign-in form back, and the right password then signs in.
        N.Clic(N.Nombre("cmdErrorAceptar"))
        Assert.Equal("", N.ErrorServidor)
        ' A pattern is used because the rendered control name carries a prefix before txtPassword.
        Assert.Matches("name=""[^""]*txtPassword""", N.Html)
        ' The id typed in lower case still signs in after the earlier refusal, so one wrong
        ' password does not block the user.
        N.Llena(N.Nombre("txtIDUsuario"), "operador").Llena(N.Nombre("txtPassword"), "Lorsanix2024").Clic(N.Nombre("cmdAceptaDatos"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("9.- Salir del Sistema", N.Texto)
    End Sub

    <Fact>
    Public Sub MenuRFNavegaPorNumeroDeOpcion()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
        ' Option 7 replaces the main menu with the replenishment submenu, whose option 9 brings
        ' the main menu back.
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "7").Clic(N.Nombre("cmdAceptaOpcionMain"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("1.- Resurtido Manual", N.Texto)
        Assert.DoesNotContain("9.- Salir del Sistema", N.Texto)
        N.Llena(N.Nombre("txtOpcionMenuResurtido"), "9").Clic(N.Nombre("cmdAceptaOpcionResurtido"))
        Assert.Contains("9.- Salir del Sistema", N.Texto)
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "8").Clic(N.Nombre("cmdAceptaOpcionMain"))
        ' Main option 8 opens the inventory submenu, and its option 1 leaves the menu page for
        ' ra_Inventario.
        N.Llena(N.Nombre("txtOpcionMenuInventario"), "1").Clic(N.Nombre("cmdAceptaOpcionInventario"))
        Assert.Equal("Radio/Inventarios/ra_Inventario.aspx", N.Pagina)
    End Sub

    ' ra_MenuIndex finds its list and title in the Panel's template; a list item raises the list's command.
    <Fact>
    Public Sub MenuIndexRFMuestraSuListaYSubmenus()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
        N.Abre("/LORSANIX/Radio/ra_MenuIndex.aspx")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Menú Principal Radio Frecuencia", N.Texto)
        Assert.Contains("1.- Recibo", N.Texto)
        ' Row argument "0" is the first list item, 1.- Recibo, which opens the receiving submenu.
        N.Clic(N.Nombre("lstMenuPrincipal"), "0")
        Assert.Contains("Menú General del Recibo", N.Texto)
        Assert.Contains("1.- Aduana", N.Texto)
    End Sub

    ' In ra_MenuIndex's picking menu, 99 goes back to the main menu.
    <Fact>
    Public Sub MenuIndexRFRegresaDelSurtidoAlMenuPrincipal()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
        N.Abre("/LORSANIX/Radio/ra_MenuIndex.aspx")
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "2").Clic(N.Nombre("cmdAceptaOpcionMain"))
        Assert.Contains("Menú General de Surtido", N.Texto)
        ' From the picking submenu, 99 goes in the same main option box and returns to the main
        ' menu.
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "99").Clic(N.Nombre("cmdAceptaOpcionMain"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Menú Principal Radio Frecuencia", N.Texto)
    End Sub

    <Fact>
    Public Sub SalirRFCierraLaSesion()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
        ' Option 9 signs out, and the checks that follow look at the page, the session and the
        ' user record.
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "9").Clic(N.Nombre("cmdAceptaOpcionMain"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Radio/ra_LogOut.aspx", N.Pagina)
        Assert.Equal("", N.Usuario)
        Assert.Null(N.LeeSesion("Rol"))
        Dim Usuario As New LORSANIX.Usuario_Class
        ' Usuario_Class is asked directly, so the sign-out is confirmed on the server and not only
        ' in this browser's session.
        Assert.False(Usuario.EstaFirmado("OPERADOR"))
        Assert.Contains("/LORSANIX/Radio/ra_Index2.aspx", N.Html)
    End Sub

    ' RF receipt by document (RF receiving menu 3, option 1): the receipt types of the user's warehouse and company
    ' are an ObjectList whose command reads the chosen type's id as field 1; choosing one moves to the document form.
    <Fact>
    Public Sub DocumentoIngresoRFEligeTipoDeIngresoYPideDocumento()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 2;" &
            " Delete From TipoContenedor Where IDTipoContenedor = 9001; Delete From Etiqueta Where IDEtiqueta = 9001;" &
            " Delete From NivelImpresionEtiqueta Where IDNivelImpresion = 9001"
        ' Running the cleanup before the inserts too means rows left by an aborted run cannot make
        ' the inserts collide.
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (9001, 'Tarima');" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre) Values (9001, 'Etiqueta Ingreso');" &
                " Insert Into NivelImpresionEtiqueta (IDNivelImpresion, Nombre) Values (9001, 'Pallet');" &
                DatosPrueba.ConfiguracionIngreso(2, 9001, 9001, 9001))
            Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
            N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "3").Clic(N.Nombre("cmdAceptaOpcionMain"))
            N.Llena(N.Nombre("txtOpcionMenuRecepcionVer"), "1").Clic(N.Nombre("cmdAceptaOpcionRecepcionVer"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Radio/Ingreso/ra_DocumentoIngreso.aspx", N.Pagina)
            Assert.Contains("Tipo Ingreso 2", N.Texto)
            ' "s0" selects row 0 so its commands show; "c0:Seleccionar" then runs the Seleccionar
            ' command on that row.
            N.Clic(N.Nombre("olTipoIngreso"), "s0")
            Assert.Contains("Seleccionar", N.Texto)
            N.Clic(N.Nombre("olTipoIngreso"), "c0:Seleccionar")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains(N.Nombre("txtIDDocumentoIngreso"), N.Html)
            Dim Variables As New LORSANIX.VariablesRF_Class
            ' The choice is stored per user in VariablesRF, read back here by user name and key.
            Assert.Equal("2", Variables.ObtieneValor("OPERADOR", "IDTipoIngreso"))
            Assert.Equal("3", Variables.ObtieneValor("OPERADOR", "IDCondicionIngreso"))
            Assert.Equal("frmSolDocumentoIngreso", Variables.ObtieneValor("OPERADOR", "FormaActual"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Extraction to production by product/quantity (RF replenishment menu): its first form lists the container
    ' types; choosing one stores the type and asks for the product.
    <Fact>
    Public Sub ExtraccionProduccionAMPEligeTipoDeContenedor()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
        N.Abre("/LORSANIX/Radio/Traspasos/ra_ExtraccionProduccionAMP.aspx")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Tarima", N.Texto)
        ' The container button's postback name has a generated middle part, so the regex finds it;
        ' Match takes the first button, which the next check ties to container type 1.
        N.Evento(System.Text.RegularExpressions.Regex.Match(N.Html, "dlIDTipoContenedor\$\w+\$cmdTipoContenedor").Value)
        Assert.Equal("", N.ErrorServidor)
        Dim Variables As New LORSANIX.VariablesRF_Class
        Assert.Equal("1", Variables.ObtieneValor("OPERADOR", "IDTipoContenedor"))
        Assert.Equal("frmSolicitaProducto", Variables.ObtieneValor("OPERADOR", "FormaActual"))
    End Sub

    ' Substitute replenishment (RF replenishment menu) starts by asking for the station.
    <Fact>
    Public Sub ResurtidoSustitutoPideLaEstacion()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.FirmadoRF("OPERADOR")
        ' The page opens by its address alone because the RF sign-in is already held in the
        ' session.
        N.Abre("/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(N.Nombre("txtIDEstacion"), N.Html)
        Assert.Contains(N.Nombre("cmdAceptaEstacion"), N.Html)
    End Sub
End Class
