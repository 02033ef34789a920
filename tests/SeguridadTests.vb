Imports System.Text.RegularExpressions
Imports Xunit

' Security jobs: users, their roles, their warehouse/company access and their warehouse permissions,
' each from the security menu through its list and _ABC pages, on rows of their own (ids Q1...).
Public Class SeguridadTests
    Inherits PruebaEnSitio

    ' On a list page: searches Campo = Valor (Total rows, the seeded OPERADOR not among them), sorts
    ' twice by the column headed Columna (descending: Primero shows before Ultimo), ticks paging and
    ' goes to page 2 (PorPagina rows on the first page, the rest on the second), which keeps the sort
    ' (Ultimo there, Primero not), and back to page 1.
    Private Shared Sub BuscaOrdenaPagina(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Total As Integer,
                                         ByVal Columna As String, ByVal Primero As String, ByVal Ultimo As String, ByVal PorPagina As Integer)
        N.Busca(Campo, Valor)
        Assert.DoesNotContain("OPERADOR", N.Texto)
        Assert.Matches("Registros: " & Total & "(?!\d)", N.Texto)
        N.LigaDelGrid(Columna)
        N.LigaDelGrid(Columna)
        Assert.True(N.Texto.IndexOf(Primero) < N.Texto.IndexOf(Ultimo), Columna & " descendente")
        N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
        Assert.Matches("Registros: " & PorPagina & "(?!\d)", N.Texto)
        N.LigaDelGrid("2")
        Assert.Matches("Registros: " & (Total - PorPagina) & "(?!\d)", N.Texto)
        Assert.Contains(Ultimo, N.Texto)
        Assert.DoesNotContain(Primero, N.Texto)
        N.LigaDelGrid("1")
    End Sub

    ' A user of the tests, active (not connected) and operative unless told.
    Private Shared Sub UsuarioDePrueba(ByVal DB As DBNew_Class, ByVal IDUsuario As String, ByVal Nombre As String,
                                       Optional ByVal IDEstado As Integer = 1, Optional ByVal IDTipo As Integer = 2)
        DB.EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno)" &
                        " Values ('" & IDUsuario & "', " & IDEstado & ", " & IDTipo & ", '', '2099-12-31', '" & Nombre & "', 'Prueba')")
    End Sub

    ' Removes the rows of the tests' users and the search/paging the list pages kept for ADMIN.
    Private Shared Sub Limpia(ByVal DB As DBNew_Class)
        DB.EjecutaQuery("Delete From UsuarioImpresora Where IDUsuario Like 'Q1%' Or IDImpresora Between 7100 And 7199;" &
                        " Delete From Impresora Where IDImpresora Between 7100 And 7199;" &
                        " Delete From PermisoNave Where IDUsuario Like 'Q1%';" &
                        " Delete From PermisoBodega Where IDUsuario Like 'Q1%';" &
                        " Delete From UsuarioBodegaCompania Where IDUsuario Like 'Q1%';" &
                        " Delete From UsuarioRol Where IDUsuario Like 'Q1%' Or IDRol Between 7100 And 7199;" &
                        " Delete From Rol Where IDRol Between 7100 And 7199;" &
                        " Delete From Usuario Where IDUsuario Like 'Q1%';" &
                        " Delete From VariablesPC Where IDUsuario = 'ADMIN' And (NombreVariable Like '/LORSANIX/Catalogos/Usuario%' Or NombreVariable Like '/LORSANIX/Catalogos/PermisoBodega%')")
    End Sub

    ' From the security menu the user list searches, sorts and pages; a user opened from
    ' the list is changed and then deleted from its page.
    <Fact>
    Public Sub UsuariosSeBuscanOrdenanPaginanModificanYBorran()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            For i As Integer = 1 To 11
                UsuarioDePrueba(DB, "Q1U" & i.ToString("00"), "Usuario Q1 " & i.ToString("00"))
            Next
            Dim N As Navegador = Navegador.Firmado()
            Assert.Equal("", N.DesdeMenu("men_IndexSeguridadSistema", "Usuarios").ErrorServidor)
            Assert.Contains("OPERADOR", N.Texto)
            BuscaOrdenaPagina(N, "IDUsuario", "Q1U", 11, "Nombre", "Q1U11", "Q1U01", 10)
            Assert.Equal("", N.Sigue("Usuario_ABC.aspx?IDUsuario=Q1U11").ErrorServidor)
            Assert.Contains("value=""Usuario Q1 11""", N.Html)
            N.Llena(N.Nombre("txtNombre"), "Usuario Q1 cambiado").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Catalogos/Usuario.aspx", N.Pagina)
            Assert.Equal("Usuario Q1 cambiado", DB.ObtienePrimerDato("Select Nombre From Usuario Where IDUsuario = 'Q1U11'"))
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=Q1U11").Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/Usuario.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Usuario Where IDUsuario = 'Q1U11'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' The list's search by expiry date reads the date as dd/mm/yyyy; another form is refused
    ' with its message and the list stays as it was.
    <Fact>
    Public Sub UsuariosSeBuscanPorFechaDeCaducidad()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            UsuarioDePrueba(DB, "Q1F01", "Usuario Q1 fecha")
            DB.EjecutaQuery("Update Usuario Set FechaCaducidad = '2098-06-15' Where IDUsuario = 'Q1F01'")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Usuario.aspx")
            N.Busca("FechaCaducidad", "15/06/2098")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Q1F01", N.Texto)
            Assert.DoesNotContain("OPERADOR", N.Texto)
            N.Llena(N.Nombre("txtBusqueda"), "2098-06-15").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("El formato de la fecha de caducidad es incorrecta", N.Html)
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' A change keeps the expiry date today or later and in dd/mm/yyyy; otherwise the page
    ' says so and the user is left unchanged.
    <Fact>
    Public Sub UsuarioNoSeModificaConFechaDeCaducidadInvalida()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            UsuarioDePrueba(DB, "Q1F02", "Usuario Q1 fecha")
            Dim N As Navegador = Navegador.Firmado()
            For Each Caso As String() In {New String() {"01/01/2000", "La fecha de caducidad debe ser mayor o igual a la fecha de hoy"},
                                          New String() {"2099-12-31", "El formato de la fecha de caducidad es incorrecto"}}
                N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=Q1F02")
                N.Llena(N.Nombre("txtNombre"), "Usuario Q1 cambiado").Llena(N.Nombre("txtFechaCaducidad"), Caso(0)).Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains(Caso(1), N.Html)
                Assert.Equal("Usuario Q1 fecha", DB.ObtienePrimerDato("Select Nombre From Usuario Where IDUsuario = 'Q1F02'"))
            Next
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' Changing an inactive user asks the licence for its user count; with no licence
    ' installed the change stops there and the user is left unchanged.
    <Fact>
    Public Sub UsuarioInactivoSeDetieneEnLaLicenciaAlModificarse()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            UsuarioDePrueba(DB, "Q1I01", "Usuario Q1 inactivo", 4)
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=Q1I01")
            N.Llena(N.Nombre("txtNombre"), "Usuario Q1 cambiado").Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("Licencia_Class.licUsuarios", N.ErrorServidor)
            Assert.Equal("Usuario Q1 inactivo", DB.ObtienePrimerDato("Select Nombre From Usuario Where IDUsuario = 'Q1I01'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' On a new user, ticking "go on to warehouse/company" is kept for the user and shown
    ' ticked the next time the page opens (the add itself stops at the licence).
    <Fact>
    Public Sub UsuarioNuevoRecuerdaSeguirABodegaCompania()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=0")
            N.Llena(N.Nombre("chkUsuarioBodegaCompania"), "on").Evento(N.Nombre("chkUsuarioBodegaCompania"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("True", DB.ObtienePrimerDato("Select Valor From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable = '/LORSANIX/Catalogos/Usuario_ABC.aspx.URLDestino'"))
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=0")
            Assert.Matches("<input[^>]*id=""chkUsuarioBodegaCompania""[^>]*checked", N.Html)
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' A role of the tests (ids 7100-7199).
    Private Shared Sub RolDePrueba(ByVal DB As DBNew_Class, ByVal IDRol As Integer)
        DB.EjecutaQuery("Insert Into Rol (IDRol, Nombre) Values (" & IDRol & ", 'Rol Q1 " & IDRol & "')")
    End Sub

    ' Adds the role IDRol to the user through UsuarioRol_ABC.
    Private Shared Sub AgregaRol(ByVal N As Navegador, ByVal IDUsuario As String, ByVal IDRol As Integer)
        N.Abre("/LORSANIX/Catalogos/UsuarioRol_ABC.aspx?IDUsuario=0&IDRol=0")
        N.Llena(N.Nombre("txtIDUsuario"), IDUsuario).Llena(N.Nombre("txtIDRol"), CStr(IDRol)).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' From the security menu the user-role list searches (by user and by role), sorts and
    ' pages; a role added on its page shows in the list, opens from it and is deleted there.
    <Fact>
    Public Sub RolesDeUsuarioSeBuscanOrdenanPaginanAgreganYBorran()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            RolDePrueba(DB, 7100)
            For i As Integer = 1 To 11
                UsuarioDePrueba(DB, "Q1R" & i.ToString("00"), "Usuario Q1 " & i.ToString("00"))
                DB.EjecutaQuery("Insert Into UsuarioRol (IDUsuario, IDRol) Values ('Q1R" & i.ToString("00") & "', 7100)")
            Next
            UsuarioDePrueba(DB, "Q1R12", "Usuario Q1 12")
            Dim N As Navegador = Navegador.Firmado()
            AgregaRol(N, "Q1R12", 7100)
            Assert.Contains("Informaci", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R12' And IDRol = 7100"))
            Assert.Equal("", N.DesdeMenu("men_IndexSeguridadSistema", "Roles de usuario").ErrorServidor)
            Assert.Contains("OPERADOR", N.Texto)
            N.Busca("IDRol", "7100")
            Assert.DoesNotContain("OPERADOR", N.Texto)
            Assert.Matches("Registros: 12(?!\d)", N.Texto)
            BuscaOrdenaPagina(N, "IDUsuario", "Q1R", 12, "Nombre Usuario", "Q1R12", "Q1R01", 10)
            Assert.Equal("", N.Sigue("UsuarioRol_ABC.aspx?IDUsuario=Q1R12&amp;IDRol=7100").ErrorServidor)
            Assert.Contains("value=""Rol Q1 7100""", N.Html)
            N.Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/UsuarioRol.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R12'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' An operative user holds one role only; an administrative one takes a second role but
    ' not the same role twice (the duplicate key is refused and shown).
    <Fact>
    Public Sub RolDeUsuarioOperativoEsUnoYNoSeRepite()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            RolDePrueba(DB, 7100)
            RolDePrueba(DB, 7101)
            UsuarioDePrueba(DB, "Q1R20", "Usuario Q1 operativo")
            UsuarioDePrueba(DB, "Q1R21", "Usuario Q1 administrativo", IDTipo:=1)
            DB.EjecutaQuery("Insert Into UsuarioRol (IDUsuario, IDRol) Values ('Q1R20', 7100), ('Q1R21', 7100)")
            Dim N As Navegador = Navegador.Firmado()
            AgregaRol(N, "Q1R20", 7101)
            Assert.Contains("El usuario es de tipo operativo no puede tener m", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R20'"))
            AgregaRol(N, "Q1R21", 7101)
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R21'"))
            AgregaRol(N, "Q1R21", 7101)
            Assert.Contains("showErrorScript('Error'", N.Html)
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R21'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' Adds the user's access to warehouse 1 / company 1 through UsuarioBodegaCompania_ABC.
    Private Shared Sub AgregaAcceso(ByVal N As Navegador, ByVal IDUsuario As String)
        N.Abre("/LORSANIX/Catalogos/UsuarioBodegaCompania_ABC.aspx?IDUsuario=0&IDBodega=0&IDCompania=0")
        N.Llena(N.Nombre("txtIDUsuario"), IDUsuario).Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDCompania"), "1")
        N.Llena(N.Nombre("ddlEsSupervisor"), "SI").Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' From the security menu the warehouse/company access list of the session's company
    ' searches, sorts and pages; an access added on its page opens from the list, is changed and
    ' deleted there.
    <Fact>
    Public Sub AccesosABodegaCompaniaSeBuscanOrdenanPaginanAgreganModificanYBorran()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            For i As Integer = 1 To 22
                UsuarioDePrueba(DB, "Q1B" & i.ToString("00"), "Usuario Q1 " & i.ToString("00"))
                If i < 22 Then DB.EjecutaQuery("Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('Q1B" & i.ToString("00") & "', 1, 1, 'NO')")
            Next
            Dim N As Navegador = Navegador.Firmado()
            AgregaAcceso(N, "Q1B22")
            Assert.Equal("SI", DB.ObtienePrimerDato("Select EsSupervisor From UsuarioBodegaCompania Where IDUsuario = 'Q1B22' And IDBodega = 1 And IDCompania = 1"))
            Assert.Equal("", N.DesdeMenu("men_IndexSeguridadSistema", "Usuario Bodega Compañía").ErrorServidor)
            Assert.Contains("OPERADOR", N.Texto)
            BuscaOrdenaPagina(N, "IDUsuario", "Q1B", 22, "Nombre Usuario", "Q1B22", "Q1B01", 20)
            Assert.Equal("", N.Sigue("UsuarioBodegaCompania_ABC.aspx?IDUsuario=Q1B22&amp;IDBodega=1&amp;IDCompania=1").ErrorServidor)
            Assert.Contains("value=""Usuario Q1 22 Prueba", N.Html)
            N.Llena(N.Nombre("ddlEsSupervisor"), "NO").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Catalogos/UsuarioBodegaCompania.aspx", N.Pagina)
            Assert.Equal("NO", DB.ObtienePrimerDato("Select EsSupervisor From UsuarioBodegaCompania Where IDUsuario = 'Q1B22'"))
            N.Abre("/LORSANIX/Catalogos/UsuarioBodegaCompania_ABC.aspx?IDUsuario=Q1B22&IDBodega=1&IDCompania=1").Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/UsuarioBodegaCompania.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UsuarioBodegaCompania Where IDUsuario = 'Q1B22'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' The same access added twice is refused (duplicate key) and shown; one row stays.
    <Fact>
    Public Sub AccesoABodegaCompaniaNoSeRepite()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            UsuarioDePrueba(DB, "Q1B30", "Usuario Q1 30")
            Dim N As Navegador = Navegador.Firmado()
            AgregaAcceso(N, "Q1B30")
            AgregaAcceso(N, "Q1B30")
            Assert.Contains("showErrorScript('Error'", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From UsuarioBodegaCompania Where IDUsuario = 'Q1B30'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' Adds the user's permission on warehouse 1 through PermisoBodega_ABC, with printer Impresora
    ' chosen from the warehouse's printers the page loads once the warehouse is typed.
    Private Shared Sub AgregaPermiso(ByVal N As Navegador, ByVal IDUsuario As String, ByVal Impresora As String)
        N.Abre("/LORSANIX/Catalogos/PermisoBodega_ABC.aspx?IDUsuario=0&IDBodega=0")
        N.Llena(N.Nombre("txtIDUsuario"), IDUsuario).Llena(N.Nombre("txtIDBodega"), "1").Evento(N.Nombre("txtIDBodega"))
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("ddlIDImpresora"), Impresora).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' From the security menu the warehouse permission list searches, sorts and pages; a
    ' permission added on its page with the user's printer opens from the list, changes printer,
    ' and its delete takes the user's building permissions and warehouse/company access with it.
    <Fact>
    Public Sub PermisosDeBodegaSeBuscanOrdenanPaginanAgreganYBorran()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            DB.EjecutaQuery("Insert Into Impresora (IDBodega, IDImpresora, Nombre) Values (1, 7100, 'Impresora Q1 A'), (1, 7101, 'Impresora Q1 B')")
            For i As Integer = 1 To 12
                UsuarioDePrueba(DB, "Q1P" & i.ToString("00"), "Usuario Q1 " & i.ToString("00"), IDTipo:=1)
                If i < 12 Then DB.EjecutaQuery("Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('Q1P" & i.ToString("00") & "', 1)")
            Next
            Dim N As Navegador = Navegador.Firmado()
            AgregaPermiso(N, "Q1P12", "7100")
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From PermisoBodega Where IDUsuario = 'Q1P12' And IDBodega = 1"))
            Assert.Equal("7100", DB.ObtienePrimerDato("Select IDImpresora From UsuarioImpresora Where IDUsuario = 'Q1P12' And IDBodega = 1"))
            Assert.Equal("", N.DesdeMenu("men_IndexSeguridadSistema", "Permisos de bodega").ErrorServidor)
            Assert.Contains("OPERADOR", N.Texto)
            BuscaOrdenaPagina(N, "IDUsuario", "Q1P", 12, "Nombre Usuario", "Q1P12", "Q1P01", 10)
            Assert.Equal("", N.Sigue("PermisoBodega_ABC.aspx?IDUsuario=Q1P12&amp;IDBodega=1").ErrorServidor)
            Assert.Matches("<option[^>]*selected[^>]*value=""7100""|<option[^>]*value=""7100""[^>]*selected", N.Html)
            N.Llena(N.Nombre("ddlIDImpresora"), "7101").Clic(N.Nombre("cmdActualizaImpresora"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("7101", DB.ObtienePrimerDato("Select group_concat(IDImpresora) From UsuarioImpresora Where IDUsuario = 'Q1P12'"))
            DB.EjecutaQuery("Insert Into PermisoNave (IDUsuario, IDBodega, IDNave) Values ('Q1P12', 1, 7100);" &
                            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('Q1P12', 1, 1, 'NO')")
            N.Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Catalogos/PermisoBodega.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select (Select Count(*) From PermisoBodega Where IDUsuario = 'Q1P12') + (Select Count(*) From PermisoNave Where IDUsuario = 'Q1P12') + (Select Count(*) From UsuarioBodegaCompania Where IDUsuario = 'Q1P12')"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' An operative user has one warehouse only; an administrative one cannot have the same
    ' warehouse twice (the duplicate key is refused and shown).
    <Fact>
    Public Sub PermisoDeBodegaOperativoEsUnoYNoSeRepite()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            DB.EjecutaQuery("Insert Into Impresora (IDBodega, IDImpresora, Nombre) Values (1, 7100, 'Impresora Q1 A')")
            UsuarioDePrueba(DB, "Q1P20", "Usuario Q1 operativo")
            UsuarioDePrueba(DB, "Q1P21", "Usuario Q1 administrativo", IDTipo:=1)
            DB.EjecutaQuery("Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('Q1P20', 1), ('Q1P21', 1)")
            Dim N As Navegador = Navegador.Firmado()
            AgregaPermiso(N, "Q1P20", "7100")
            Assert.Contains("El usuario es de tipo operativo no puede tener permiso a m", N.Html)
            AgregaPermiso(N, "Q1P21", "7100")
            Assert.Contains("showErrorScript('Error'", N.Html)
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From PermisoBodega Where IDUsuario In ('Q1P20', 'Q1P21')"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' Deleting a user's warehouse permission takes the user's printer of that warehouse with it.
    <Fact>
    Public Sub PermisoDeBodegaBorradoQuitaLaImpresora()
        If EnOtroDominio() Then Return
        Const LimpiaJ7 As String = "Delete From UsuarioImpresora Where IDUsuario = 'J7P01'; Delete From Impresora Where IDImpresora = 4800;" &
            " Delete From PermisoBodega Where IDUsuario = 'J7P01'; Delete From Usuario Where IDUsuario = 'J7P01'"
        DatosPrueba.Corre("J7USR", LimpiaJ7, "Insert Into Impresora (IDBodega, IDImpresora, Nombre) Values (1, 4800, 'Impresora J7');" &
            " Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('J7P01', 1); Insert Into UsuarioImpresora (IDBodega, IDUsuario, IDImpresora) Values (1, 'J7P01', 4800)",
            Sub(DB)
                UsuarioDePrueba(DB, "J7P01", "Usuario J7", IDTipo:=1)
                Dim N As Navegador = Navegador.Firmado("J7USR")
                N.Abre("/LORSANIX/Catalogos/PermisoBodega_ABC.aspx?IDUsuario=J7P01&IDBodega=1")
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Catalogos/PermisoBodega.aspx", N.Pagina)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UsuarioImpresora Where IDUsuario = 'J7P01'"))
            End Sub)
    End Sub

End Class
