Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of the printers, containers, container types, storage definitions and the generic
' catalogues chosen by ?Entidad=: each list reached from its area menu, listed, searched, sorted and
' paged, and its rows added, changed and deleted through the _ABC page where the sources have one.
' Rows of their own: ids 7900-7999 and "Q9...".
Public Class CatalogosGenericosTests
    Inherits PruebaEnSitio

    ' The tests sign in as their own user (DatosPrueba.CreaUsuario), whose session no sign-in of ADMIN
    ' closes; DatosPrueba.Corre writes it with a test's rows and removes both.
    Private Const Usuario As String = "Q9ADMIN"

    Private Shared Function Cuenta(ByVal Sql As String) As String
        Return New DBNew_Class().ObtienePrimerDato("Select Count(*) " & Sql)
    End Function

    Private Shared Function Dato(ByVal Sql As String) As String
        Return New DBNew_Class().ObtienePrimerDato(Sql)
    End Function

    ' The list page reached as its users reach it: the area menu's link, followed.
    Private Shared Function DesdeMenu(ByVal Menu As String, ByVal Texto As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu(Menu, Texto)
        Assert.True(N.ErrorServidor = "" AndAlso N.Texto.Contains("Registros:"), Texto & " " & N.ErrorServidor)
        Return N
    End Function

    ' The search on Campo = Valor leaves Quedan rows (more than ten); with paging on, the first page
    ' shows ten of them and the pager's next page the rest.
    Private Shared Sub BuscaYPagina(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Quedan As Integer)
        Assert.Equal("", N.Busca(Campo, Valor).ErrorServidor)
        Assert.Contains("Registros: " & Quedan, N.Texto)
        N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Registros: 10", N.Texto)
        Assert.Equal("", N.LigaDelGrid(">").ErrorServidor)
        Assert.Contains("Registros: " & (Quedan - 10), N.Texto)
    End Sub

    ' The list Lista, searched on Campo = Valor, shows the Modificar link to Edita; the link is followed.
    Private Shared Sub SigueModificar(ByVal N As Navegador, ByVal Lista As String, ByVal Campo As String, ByVal Valor As String, ByVal Edita As String)
        N.Abre("/LORSANIX/Catalogos/" & Lista)
        Assert.Equal("", N.Busca(Campo, Valor).ErrorServidor)
        Assert.Contains(Edita.Replace("&", "&amp;"), N.Html)
        N.Abre(Edita)
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' Alta (the address the list's button goes to) adds the row of Campos (pairs of field and value).
    Private Shared Sub AgregaPorAlta(ByVal N As Navegador, ByVal Alta As String, ByVal ParamArray Campos As String())
        N.Abre(Alta)
        Assert.Equal("", N.ErrorServidor)
        N.Acepta(Campos)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Información agregada", N.Html)
    End Sub

    ' Alta does not add a second row of key Clave: the key's error is shown and the stored name
    ' (Consulta) stays Queda.
    Private Shared Sub NoSeRepite(ByVal N As Navegador, ByVal Alta As String, ByVal Clave As String, ByVal Consulta As String, ByVal Queda As String)
        N.Abre(Alta)
        N.Llena(N.Nombre("txtID"), Clave).Llena(N.Nombre("txtNombre"), "Q9 repetido").Clic(N.Nombre("cmdAceptar"))
        Assert.Contains("El registro que intenta agregar ya existe en el sistema.", N.Html)
        Assert.Equal(Queda, Dato(Consulta))
    End Sub

    ' The row named Antes (Fila: its From ... Where), found in the list Lista by Campo = Clave, is
    ' renamed to Nuevo through its Modificar link (Edita), back on the list, and then deleted there.
    Private Shared Sub RenombraYBorra(ByVal N As Navegador, ByVal Lista As String, ByVal Campo As String, ByVal Clave As String,
                                      ByVal Edita As String, ByVal Antes As String, ByVal Nuevo As String, ByVal Fila As String)
        SigueModificar(N, Lista, Campo, Clave, Edita)
        Assert.Equal(Antes, N.Valor("txtNombre"))
        N.Llena(N.Nombre("txtNombre"), Nuevo).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Catalogos/" & Lista, N.Pagina)
        Assert.Equal(Nuevo, Dato("Select Nombre " & Fila))

        N.Abre(Edita).Clic(N.Nombre("cmdBorrar"))
        Assert.Equal("Catalogos/" & Lista, N.Pagina)
        Assert.Equal("0", Cuenta(Fila))
    End Sub

    Private Const LimpiaImpresorasQ9 As String = "Delete From Impresora Where IDImpresora Between 7900 And 7999"

    ' Printers of warehouse 1, from the catalogue menu: listed, paged, searched by name and
    ' sorted; printer 7910 renamed through its Modificar link and deleted.
    <Fact>
    Public Sub ImpresorasSeListanModificanYBorran()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaImpresorasQ9, Filas("Impresora", "IDBodega, IDImpresora, Nombre, Puerto, DireccionIP", 7900, 7910,
                                          Function(n) "1, " & n & ", 'Impresora Q9 " & n & "', 'P" & n & "', '10.0.0." & (n - 7900) & "'"),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Impresoras")
                N.Ordena("IDImpresora", "IDImpresora=7910""", "IDImpresora=7900""")
                BuscaYPagina(N, "Nombre", "Impresora Q9", 11)

                Dim Edita As String = "Impresora_ABC.aspx?IDBodega=1&IDImpresora=7910"
                SigueModificar(N, "Impresora.aspx", "IDImpresora", "7910", Edita)
                Assert.Equal("P7910", N.Valor("txtPuerto"))
                N.Llena(N.Nombre("txtNombre"), "Impresora Q9 d'Anden").Llena(N.Nombre("txtPuerto"), "9100").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Catalogos/Impresora.aspx", N.Pagina)
                Assert.Equal("Impresora Q9 dAnden|9100", Dato("Select Concat(Nombre, '|', Puerto) From Impresora Where IDBodega = 1 And IDImpresora = 7910"))

                N.Abre(Edita).Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("Catalogos/Impresora.aspx", N.Pagina)
                Assert.Equal("0", Cuenta("From Impresora Where IDImpresora = 7910"))
            End Sub)
    End Sub

    ' Alta adds the printer; the page has no warehouse field,
    ' so the printer is stored under warehouse 0, which no warehouse's list shows. The same number
    ' is not added twice (the key's error is shown).
    <Fact>
    Public Sub ImpresoraSeAgregaSinBodegaYNoSeRepite()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaImpresorasQ9, "Insert Into Impresora (IDBodega, IDImpresora, Nombre, Puerto, DireccionIP) Values (1, 7900, 'Impresora Q9 7900', 'P7900', '10.0.0.0')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Impresoras")
                Dim Alta As String = N.Destino("cmdAlta")
                AgregaPorAlta(N, Alta, "txtID", "7950", "txtNombre", "Impresora Q9 alta", "txtPuerto", "9100", "txtDireccionIP", "10.0.0.50")
                Assert.Equal("0", Dato("Select IDBodega From Impresora Where IDImpresora = 7950"))
                N.Abre("/LORSANIX/Catalogos/Impresora.aspx")
                Assert.Contains("Impresora Q9 7900", N.Html)
                Assert.DoesNotContain("Impresora Q9 alta", N.Html)

                NoSeRepite(N, Alta, "7950", "Select Nombre From Impresora Where IDImpresora = 7950", "Impresora Q9 alta")
            End Sub)
    End Sub

    ' Container types 7900 (A) and 7901 (B) and containers Q9C00 to Q9C10 of type A and Q9C11 of
    ' type B, in warehouse 1 and company 1.
    Private Shared Function ContenedoresQ9() As String
        Return "Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (7900, 'Tipo Q9 A'), (7901, 'Tipo Q9 B');" &
            Filas("Contenedor", "IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre", 0, 11,
                  Function(n) "'Q9C" & n.ToString("00") & "', 1, 1, " & If(n < 11, 7900, 7901) & ", 'Contenedor Q9 " & n.ToString("00") & "'")
    End Function
    Private Const LimpiaContenedoresQ9 As String = "Delete From Contenedor Where IDContenedor Like 'Q9%'; Delete From TipoContenedor Where IDTipoContenedor Between 7900 And 7999"

    ' Containers, from the catalogue menu: listed, paged, searched by container-type
    ' number (the one of B) and by type name (only A's eleven), and sorted by IDContenedor.
    ' Its add/edit page is not in the sources: Alta goes nowhere.
    <Fact>
    Public Sub ContenedoresSeListanBuscanYOrdenan()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaContenedoresQ9, ContenedoresQ9(),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Contenedores")
                N.Ordena("IDContenedor", "Q9C10", "Q9C00")
                Assert.Equal("", N.Busca("IDTipoContenedor", "7901").ErrorServidor)
                Assert.Contains("Registros: 1", N.Texto)
                Assert.Contains("Q9C11", N.Html)
                BuscaYPagina(N, "TipoContenedor", "Tipo Q9 A", 11)
                Assert.DoesNotContain("Q9C11", N.Html)
                Assert.DoesNotContain("onclick", Regex.Match(N.Html, "<input[^>]*id=""cmdAlta""[^>]*>").Value)
            End Sub)
    End Sub

    Private Const LimpiaTiposQ9 As String = "Delete From TipoContenedor Where IDTipoContenedor Between 7900 And 7999"

    ' Container types, from the catalogue menu: listed, paged and searched by name; type
    ' 7911 added through Alta with its adjustment-reason class, renamed through its Modificar link
    ' and deleted.
    <Fact>
    Public Sub TiposDeContenedorSeListanAgreganModificanYBorran()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaTiposQ9, Filas("TipoContenedor", "IDTipoContenedor, Nombre", 7900, 7910, Function(n) n & ", 'Tipo Q9 " & n & "'"),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Tipos de contenedor")
                BuscaYPagina(N, "Nombre", "Tipo Q9", 11)

                AgregaPorAlta(N, N.Destino("cmdAlta"), "txtID", "7911", "txtNombre", "Tipo Q9 alta", "txtUnidadPorCaja", "12",
                              "txtCajaXContenedor", "40", "ddlClaseMotivoAjuste", "2")
                Assert.Equal("Tipo Q9 alta|12|40|2", Dato("Select Concat(Nombre, '|', UnidadPorCaja, '|', CajaXContenedor, '|', IDClaseMotivoAjuste) From TipoContenedor Where IDTipoContenedor = 7911"))
                RenombraYBorra(N, "TipoContenedor.aspx", "IDTipoContenedor", "7911", "TipoContenedor_ABC.aspx?IDTipoContenedor=7911",
                               "Tipo Q9 alta", "Tipo Q9 cambiado", "From TipoContenedor Where IDTipoContenedor = 7911")
            End Sub)
    End Sub

    ' A type number already used is not added again (the key's error is shown and the row
    ' keeps its name); a search that finds no type shows the page's own message.
    <Fact>
    Public Sub TipoDeContenedorRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaTiposQ9, "Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (7900, 'Tipo Q9 7900')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Tipos de contenedor")
                Assert.Equal("", N.Busca("Nombre", "Q9 ninguno").ErrorServidor)
                Assert.Contains("Falta información en la entidad TipoContenedor", N.Html)

                NoSeRepite(N, N.Destino("cmdAlta"), "7900", "Select Nombre From TipoContenedor Where IDTipoContenedor = 7900", "Tipo Q9 7900")
            End Sub)
    End Sub

    ' Container types searched by name and then sorted by name keep the rows found, in the
    ' name's order.
    <Fact>
    Public Sub TiposDeContenedorBuscadosSeOrdenan()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaTiposQ9, "Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (7900, 'Tipo Q9 B'), (7901, 'Tipo Q9 A')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Tipos de contenedor")
                Assert.Equal("", N.Busca("Nombre", "Tipo Q9").ErrorServidor)
                Assert.Equal("", N.LigaDelGrid("Nombre").ErrorServidor)
                Assert.Contains("Registros: 2", N.Texto)
                Assert.True(N.Html.IndexOf("Tipo Q9 A") < N.Html.IndexOf("Tipo Q9 B"))
            End Sub)
    End Sub

    Private Const LimpiaDefinicionesQ9 As String = "Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje Between 7900 And 7999;" &
        " Delete From ClaseDefinicionAlmacenaje Where IDClaseDefinicionAlmacenaje Between 7900 And 7999"

    ' Storage definitions 7900 to 7910 of the test's class 7900, from the catalogue menu:
    ' listed, paged, searched by class name and sorted by name. Its add/edit page is not in the
    ' sources: Alta goes nowhere.
    <Fact>
    Public Sub DefinicionesDeAlmacenajeSeListanBuscanYOrdenan()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaDefinicionesQ9, "Insert Into ClaseDefinicionAlmacenaje (IDClaseDefinicionAlmacenaje, Nombre) Values (7900, 'Clase Q9');" &
                Filas("DefinicionAlmacenaje", "IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre", 7900, 7910, Function(n) n & ", 7900, 'Definicion Q9 " & n & "'"),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Definiciones de almacenaje")
                N.Ordena("Nombre", "Definicion Q9 7900", "Definicion Q9 7910")
                BuscaYPagina(N, "ClaseDefinicionAlmacenaje", "Clase Q9", 11)
                Assert.DoesNotContain("onclick", Regex.Match(N.Html, "<input[^>]*id=""cmdAlta""[^>]*>").Value)
            End Sub)
    End Sub

    ' A generic catalogue (Pagina: EntidadABC or EntidadABCStr) reached by the menu's link Texto, its
    ' rows of the test named Nombre...: sorted by key (Primero, the highest, first, as the list opens
    ' sorted up by it), searched by name (eleven rows) and paged; the row of key Clave added
    ' through Alta, renamed through its Modificar link and deleted (Fila: its From ... Where).
    Private Shared Sub RecorreCatalogoGenerico(ByVal Pagina As String, ByVal Texto As String, ByVal Entidad As String, ByVal Primero As String,
                                               ByVal Ultimo As String, ByVal Nombre As String, ByVal Clave As String, ByVal Fila As String)
        Dim N As Navegador = DesdeMenu("men_IndexCatalogo", Texto)
        Assert.Equal("Catalogos/" & Pagina & ".aspx?Entidad=" & Entidad, N.Pagina)
        N.Ordena("Identificador", "Identificador=" & Primero & """", "Identificador=" & Ultimo & """")
        BuscaYPagina(N, "Nombre", Nombre, 11)
        AgregaPorAlta(N, N.Destino("cmdAlta"), "txtID", Clave, "txtNombre", Nombre & " alta")
        Assert.Equal(Nombre & " alta", Dato("Select Nombre " & Fila))
        RenombraYBorra(N, Pagina & ".aspx?Entidad=" & Entidad, "Identificador", Clave, Pagina & "_ABC.aspx?Entidad=" & Entidad & "&Identificador=" & Clave,
                       Nombre & " alta", Nombre & " cambiado", Fila)
    End Sub

    Private Const LimpiaFamiliasQ9 As String = "Delete From FamiliaProducto Where IDFamiliaProducto Between 7900 And 7999"

    ' Product families (EntidadABC.aspx?Entidad=FamiliaProducto), from the catalogue menu:
    ' listed, paged, searched by name and sorted by number; family 7911 added through Alta, renamed
    ' through its Modificar link and deleted, each step back on the same catalogue.
    <Fact>
    Public Sub CatalogoNumericoSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaFamiliasQ9, Filas("FamiliaProducto", "IDFamiliaProducto, Nombre", 7900, 7910, Function(n) n & ", 'Familia Q9 " & n & "'"),
            Sub(DB)
                RecorreCatalogoGenerico("EntidadABC", "Familia de productos", "FamiliaProducto", "7910", "7900", "Familia Q9", "7911",
                                        "From FamiliaProducto Where IDFamiliaProducto = 7911")
            End Sub)
    End Sub

    ' A generic catalogue, on its first visit, offers each field of "Buscar por" once.
    <Fact>
    Public Sub CatalogoNumericoBuscaPorCadaCampoUnaVez()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaFamiliasQ9, "Insert Into FamiliaProducto (IDFamiliaProducto, Nombre) Values (7900, 'Familia Q9 7900')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Familia de productos")
                Dim Lista As String = Regex.Match(N.Html, "<select[^>]*ddlBusqueda[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
                Assert.Equal("Identificador,Nombre", String.Join(",", Regex.Matches(Lista, ">([^<]*)</option>").Cast(Of Match)().Select(Function(M) M.Groups(1).Value)))
            End Sub)
    End Sub

    ' A number already in the catalogue is not added again (the key's error is shown); an
    ' ?Entidad= the pages do not handle has no permission and goes to the access-denied page.
    <Fact>
    Public Sub CatalogoNumericoRepetidoOEntidadDesconocida()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaFamiliasQ9, "Insert Into FamiliaProducto (IDFamiliaProducto, Nombre) Values (7900, 'Familia Q9 7900')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Familia de productos")
                NoSeRepite(N, N.Destino("cmdAlta"), "7900", "Select Nombre From FamiliaProducto Where IDFamiliaProducto = 7900", "Familia Q9 7900")

                For Each Pagina As String In {"EntidadABC.aspx?Entidad=Q9X", "EntidadABC_ABC.aspx?Entidad=Q9X&Identificador=0"}
                    N.Abre("/LORSANIX/Catalogos/" & Pagina)
                    Assert.Equal("Personal/prs_InvalidAccess.aspx", N.Pagina)
                Next
            End Sub)
    End Sub

    ' Alta with the number left empty shows its message and adds nothing.
    <Fact>
    Public Sub CatalogoNumericoSinNumeroNoSeAgrega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "Delete From FamiliaProducto Where Nombre Like 'Familia K5%'", "Insert Into FamiliaProducto (IDFamiliaProducto, Nombre) Values (6000, 'Familia K5 6000')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Familia de productos")
                N.Abre(N.Destino("cmdAlta")).Acepta("txtID", "", "txtNombre", "Familia K5")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("El identificador debe ser un número válido", N.Html)
                Assert.Equal("0", Cuenta("From FamiliaProducto Where Nombre = 'Familia K5'"))
            End Sub)
    End Sub

    Private Const LimpiaCentrosQ9 As String = "Delete From CentroCosto Where IDCentroCosto Like 'Q9%'"

    ' Cost centres (EntidadABCStr.aspx?Entidad=CentroCosto), from the catalogue menu:
    ' listed, paged, searched by name and sorted by key; centre Q9CC11 added through Alta, renamed
    ' through its Modificar link and deleted; a key already used is not added again (the key's
    ' error is shown and the row keeps its name).
    <Fact>
    Public Sub CatalogoDeClaveTextoSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaCentrosQ9, Filas("CentroCosto", "IDCentroCosto, Nombre", 0, 10, Function(n) "'Q9CC" & n.ToString("00") & "', 'Centro Q9 " & n.ToString("00") & "'"),
            Sub(DB)
                RecorreCatalogoGenerico("EntidadABCStr", "Centros de Costo", "CentroCosto", "Q9CC10", "Q9CC00", "Centro Q9", "Q9CC11",
                                        "From CentroCosto Where IDCentroCosto = 'Q9CC11'")

                NoSeRepite(Navegador.Firmado(Usuario), "/LORSANIX/Catalogos/EntidadABCStr_ABC.aspx?Entidad=CentroCosto&Identificador=0", "Q9CC00",
                           "Select Nombre From CentroCosto Where IDCentroCosto = 'Q9CC00'", "Centro Q9 00")
            End Sub)
    End Sub

    ' The task states (EntidadC.aspx?Entidad=EstadoTarea), from the system menu: its
    ' fourteen rows sorted by number (first descending, as the list opens sorted by it), searched by
    ' number and paged; an ?Entidad= the page does not handle goes to the access-denied page.
    <Fact>
    Public Sub TablaDelSistemaSeListaOrdenaYBusca()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexSistema", "Estados de tarea")
                Assert.Contains("Estados de tarea", N.Texto)
                Assert.Contains("Registros: 14", N.Texto)
                N.Ordena("Identificador", "Proceso Manual", "Por Procesar Por Cola De Peticiones")
                Assert.Equal("", N.Busca("Identificador", "12").ErrorServidor)
                Assert.Contains("Registros: 1", N.Texto)
                Assert.Contains("Proceso Manual", N.Texto)
                Assert.Equal("", N.Busca("Identificador", "").ErrorServidor)
                N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
                Assert.Contains("Registros: 10", N.Texto)
                Assert.Equal("", N.LigaDelGrid(">").ErrorServidor)
                Assert.Contains("Registros: 4", N.Texto)

                N.Abre("/LORSANIX/Catalogos/EntidadC.aspx?Entidad=Q9X")
                Assert.Equal("Personal/prs_InvalidAccess.aspx", N.Pagina)
            End Sub)
    End Sub
End Class
