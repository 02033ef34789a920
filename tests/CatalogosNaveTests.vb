Imports System.Text.RegularExpressions
Imports Xunit

' CAT jobs of the warehouse layout (buildings, areas, sectors, aisles and their sides) and of the
' yard bays and equipment per warehouse-company: each list reached from its area menu, listed,
' searched, sorted and paged, and its rows added, changed and deleted through the _ABC page.
' Rows of their own under warehouse 1 and company 1: ids 7600-7699 and "Q6...".
Public Class CatalogosNaveTests
    Inherits PruebaEnSitio

    ' A user of the test's own with ADMIN's role, password and warehouse-company (ADMIN's session is
    ' closed by any other sign-in of ADMIN); Limpia also drops its sessions and saved page choices.
    Private Const UsuarioQ6 As String = "Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno)" &
        " Select 'Q6ADMIN', IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'ADMIN';" &
        " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('Q6ADMIN', 1);" &
        " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('Q6ADMIN', 1, 1, 'SI')"
    Private Const LimpiaUsuarioQ6 As String = "Delete From UsuarioBodegaCompania Where IDUsuario = 'Q6ADMIN'; Delete From UsuarioRol Where IDUsuario = 'Q6ADMIN';" &
        " Delete From Usuario Where IDUsuario = 'Q6ADMIN'; Delete From Sesion Where IDUsuario = 'Q6ADMIN'; Delete From VariablesPC Where IDUsuario = 'Q6ADMIN'"

    ' Clears the rows of a test (Limpia), then writes its user and its rows (Datos).
    Private Shared Sub Prepara(ByVal Limpia As String, ByVal Datos As String)
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(LimpiaUsuarioQ6 & "; " & Limpia)
        DB.EjecutaQuery(UsuarioQ6 & "; " & Datos)
    End Sub

    Private Shared Sub Limpia(ByVal Sql As String)
        Call New DBNew_Class().EjecutaQuery(LimpiaUsuarioQ6 & "; " & Sql)
    End Sub

    ' The list page reached as its users reach it: the area menu's link, followed.
    Private Shared Function DesdeMenu(ByVal Menu As String, ByVal Texto As String) As Navegador
        Dim N As Navegador = Navegador.Firmado("Q6ADMIN")
        N.Abre("/LORSANIX/Menu/" & Menu & ".aspx")
        Dim M As Match = Regex.Match(N.Html, "<a href=""([^""]+)"">" & Texto & "</a>")
        Assert.True(M.Success, Texto)
        N.Abre(M.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Registros:", N.Texto)
        Return N
    End Function

    ' The address a button without a server handler goes to (its onclick's location.href).
    Private Shared Function Destino(ByVal N As Navegador, ByVal Id As String) As String
        Dim M As Match = Regex.Match(N.Html, "<input[^>]*id=""" & Id & """[^>]*onclick=""location.href=&#39;([^""]+)&#39;""")
        Assert.True(M.Success, Id)
        Return Web.HttpUtility.HtmlDecode(M.Groups(1).Value)
    End Function

    ' The value a text field of the page shows.
    Private Shared Function Valor(ByVal N As Navegador, ByVal Id As String) As String
        Dim M As Match = Regex.Match(N.Html, "<input[^>]*\bname=""" & Regex.Escape(N.Nombre(Id)) & """[^>]*>")
        Assert.True(M.Success, Id)
        Return Web.HttpUtility.HtmlDecode(Regex.Match(M.Value, "\bvalue=""([^""]*)""").Groups(1).Value)
    End Function

    ' Raises the grid's link (the pager's next page, "&gt;", or a sortable header) whose text is Texto.
    Private Shared Sub EnlaceDelGrid(ByVal N As Navegador, ByVal Texto As String)
        Dim M As Match = Regex.Match(N.Html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">" & Texto & "</a>")
        Assert.True(M.Success, Texto)
        N.Evento(M.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' List, page, search and sort of a list page that shows more than ten rows of the test:
    ' with paging on, the first page shows ten and the pager leads to the rest; the search on
    ' Campo = Valor leaves Quedan rows; sorting twice on Columna puts Ultimo before Primero.
    Private Shared Sub ListaPaginaBuscaYOrdena(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Quedan As Integer,
                                               ByVal Columna As String, ByVal Primero As String, ByVal Ultimo As String)
        N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Registros: 10", N.Texto)
        EnlaceDelGrid(N, "&gt;")
        Assert.DoesNotContain("Registros: 10", N.Texto)
        N.Llena(N.Nombre("ddlBusqueda"), Campo).Llena(N.Nombre("txtBusqueda"), Valor).Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Registros: " & Quedan, N.Texto)
        EnlaceDelGrid(N, Columna)
        Assert.True(N.Html.IndexOf(Primero) < N.Html.IndexOf(Ultimo), Columna & " ASC")
        EnlaceDelGrid(N, Columna)
        Assert.True(N.Html.IndexOf(Ultimo) < N.Html.IndexOf(Primero), Columna & " DESC")
    End Sub

    Private Shared Function Cuenta(ByVal Sql As String) As String
        Return New DBNew_Class().ObtienePrimerDato("Select Count(*) " & Sql)
    End Function

    ' The yard chain of the test: area 7600, aisle Q6P, side 1 and bays 1 to 12.
    Private Const PatioQ6 As String = "Insert Into AreaCajon (IDBodega, IDAreaCajon, Nombre) Values (1, 7600, 'Area Q6');" &
        " Insert Into PasilloCajon (IDBodega, IDAreaCajon, IDPasilloCajon, Nombre) Values (1, 7600, 'Q6P', 'Pasillo Q6');" &
        " Insert Into LadoCajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon) Values (1, 7600, 'Q6P', 1)"
    Private Const LimpiaPatioQ6 As String = "Delete From BodegaCompaniaCajon Where IDAreaCajon = 7600; Delete From Cajon Where IDAreaCajon = 7600;" &
        " Delete From LadoCajon Where IDAreaCajon = 7600; Delete From PasilloCajon Where IDAreaCajon = 7600; Delete From AreaCajon Where IDAreaCajon = 7600"

    ' CAT-08: yard bays of warehouse 1 for company 1, from the catalogue menu: listed, paged,
    ' searched and sorted; bay 12 added through Alta, its priority changed and then deleted.
    <Fact>
    Public Sub CajonesPorBodegaCompaniaSeListanAgreganModificanYBorran()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Prepara(LimpiaPatioQ6, PatioQ6)
        Try
            For Cajon As Integer = 1 To 12
                DB.EjecutaQuery("Insert Into Cajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon) Values (1, 7600, 'Q6P', 1, " & Cajon & ")")
                If Cajon < 12 Then DB.EjecutaQuery("Insert Into BodegaCompaniaCajon (IDBodega, IDCompania, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon, Prioridad) Values (1, 1, 7600, 'Q6P', 1, " & Cajon & ", " & Cajon & ")")
            Next
            Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Cajones por bodega y compañía")
            ListaPaginaBuscaYOrdena(N, "IDAreaCajon", "7600", 11, "IDCajon", "IDCajon=1""", "IDCajon=11""")

            N.Abre(Destino(N, "cmdAlta"))
            Assert.Equal("Compania 1", Valor(N, "txtNombreCompania"))
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAreaCajon"), "7600").Llena(N.Nombre("txtIDPasilloCajon"), "Q6P")
            N.Llena(N.Nombre("txtIDLadoCajon"), "1").Llena(N.Nombre("txtIDCajon"), "12").Llena(N.Nombre("txtPrioridad"), "5").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
            Assert.Equal("5", DB.ObtienePrimerDato("Select Prioridad From BodegaCompaniaCajon Where IDCompania = 1 And IDAreaCajon = 7600 And IDCajon = 12"))

            Dim Edita As String = "BodegaCompaniaCajon_ABC.aspx?IDBodega=1&IDCompania=1&IDAreaCajon=7600&IDPasilloCajon=Q6P&IDLadoCajon=1&IDCajon=12"
            N.Abre("/LORSANIX/Catalogos/BodegaCompaniaCajon.aspx")
            Assert.Contains(Edita.Replace("&", "&amp;"), N.Html)
            N.Abre(Edita)
            Assert.Equal("5", Valor(N, "txtPrioridad"))
            N.Llena(N.Nombre("txtPrioridad"), "7").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Catalogos/BodegaCompaniaCajon.aspx", N.Pagina)
            Assert.Equal("7", DB.ObtienePrimerDato("Select Prioridad From BodegaCompaniaCajon Where IDCompania = 1 And IDAreaCajon = 7600 And IDCajon = 12"))

            N.Abre(Edita).Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/BodegaCompaniaCajon.aspx", N.Pagina)
            Assert.Equal("0", Cuenta("From BodegaCompaniaCajon Where IDAreaCajon = 7600 And IDCajon = 12"))
        Finally
            Limpia(LimpiaPatioQ6)
        End Try
    End Sub

    ' CAT-08: a bay already given to the company is not given twice (the key's error is shown and
    ' the row stays alone); a bay left empty is not a number and stops the add.
    <Fact>
    Public Sub CajonPorBodegaCompaniaRepetidoOVacioNoSeAgrega()
        If EnOtroDominio() Then Return
        Prepara(LimpiaPatioQ6, PatioQ6 & "; Insert Into Cajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon) Values (1, 7600, 'Q6P', 1, 1);" &
                " Insert Into BodegaCompaniaCajon (IDBodega, IDCompania, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon, Prioridad) Values (1, 1, 7600, 'Q6P', 1, 1, 1)")
        Try
            Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Cajones por bodega y compañía")
            Dim Alta As String = Destino(N, "cmdAlta")
            N.Abre(Alta)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAreaCajon"), "7600").Llena(N.Nombre("txtIDPasilloCajon"), "Q6P")
            N.Llena(N.Nombre("txtIDLadoCajon"), "1").Llena(N.Nombre("txtIDCajon"), "1").Llena(N.Nombre("txtPrioridad"), "9").Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("El registro que intenta agregar ya existe en el sistema.", N.Html)
            Assert.DoesNotContain("Información agregada", N.Html)
            Assert.Equal("1", Cuenta("From BodegaCompaniaCajon Where IDAreaCajon = 7600 And Prioridad = 1"))

            N.Abre(Alta)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAreaCajon"), "7600").Llena(N.Nombre("txtIDPasilloCajon"), "Q6P")
            N.Llena(N.Nombre("txtIDLadoCajon"), "1").Llena(N.Nombre("txtPrioridad"), "9").Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("Conversion from string """" to type 'Integer' is not valid", N.ErrorServidor)
            Assert.Equal("1", Cuenta("From BodegaCompaniaCajon Where IDAreaCajon = 7600"))
        Finally
            Limpia(LimpiaPatioQ6)
        End Try
    End Sub

    ' Equipment 7600 to 7611 of the test, all but the last given to warehouse 1 and company 1.
    Private Shared Function EquiposQ6() As String
        Dim Sql As String = ""
        For Equipo As Integer = 7600 To 7611
            Sql &= "Insert Into Equipo (IDEquipo, Nombre) Values (" & Equipo & ", 'Equipo Q6 " & Equipo & "');"
            If Equipo < 7611 Then Sql &= " Insert Into BodegaCompaniaEquipo (IDBodega, IDCompania, IDEquipo) Values (1, 1, " & Equipo & ");"
        Next
        Return Sql
    End Function
    Private Const LimpiaEquiposQ6 As String = "Delete From BodegaCompaniaEquipo Where IDEquipo Between 7600 And 7699; Delete From Equipo Where IDEquipo Between 7600 And 7699"

    ' CAT-09: equipment of warehouse 1 for company 1, from the equipment menu: listed, paged,
    ' searched by name and sorted; equipment 7611 added through Alta and then deleted; equipment
    ' already given is not given twice.
    <Fact>
    Public Sub EquiposPorBodegaCompaniaSeListanAgreganYBorran()
        If EnOtroDominio() Then Return
        Prepara(LimpiaEquiposQ6, EquiposQ6())
        Try
            Dim N As Navegador = DesdeMenu("men_IndexEquipo", "Equipos por bodega y compañía")
            ListaPaginaBuscaYOrdena(N, "Equipo", "Equipo Q6", 11, "IDEquipo", "IDEquipo=7600""", "IDEquipo=7610""")

            Dim Alta As String = Destino(N, "cmdAlta")
            N.Abre(Alta)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEquipo"), "7611").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
            Assert.Equal("1", Cuenta("From BodegaCompaniaEquipo Where IDBodega = 1 And IDCompania = 1 And IDEquipo = 7611"))

            N.Abre(Alta)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEquipo"), "7611").Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("El registro que intenta agregar ya existe en el sistema.", N.Html)
            Assert.Equal("1", Cuenta("From BodegaCompaniaEquipo Where IDEquipo = 7611"))

            Dim Edita As String = "BodegaCompaniaEquipo_ABC.aspx?IDBodega=1&IDCompania=1&IDEquipo=7611"
            N.Abre("/LORSANIX/Catalogos/BodegaCompaniaEquipo.aspx")
            Assert.Contains(Edita.Replace("&", "&amp;"), N.Html)
            N.Abre(Edita)
            Assert.Equal("Equipo Q6 7611", Valor(N, "txtNombreEquipo"))
            N.Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/BodegaCompaniaEquipo.aspx", N.Pagina)
            Assert.Equal("0", Cuenta("From BodegaCompaniaEquipo Where IDEquipo = 7611"))
        Finally
            Limpia(LimpiaEquiposQ6)
        End Try
    End Sub
End Class
