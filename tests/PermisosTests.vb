Imports System.Collections.Generic
Imports System.Linq
Imports System.Text.RegularExpressions
Imports Xunit

' Building permissions per user, role permissions and the menu/permission
' structure browser, each reached from the security menu (men_IndexSeguridadSistema).
Public Class PermisosTests
    Inherits PruebaEnSitio

    ' Every row the tests write: ids starting Q2, numbers 7200-7299.
    Private Const Limpia As String =
        "Delete From PermisoNave Where IDUsuario Like 'Q2%';" &
        " Delete From Nave Where IDBodega = 1 And IDNave Between 7200 And 7299;" &
        " Delete From UsuarioBodegaCompania Where IDUsuario Like 'Q2%';" &
        " Delete From UsuarioRol Where IDUsuario Like 'Q2%';" &
        " Delete From Sesion Where IDUsuario Like 'Q2%';" &
        " Delete From VariablesPC Where IDUsuario Like 'Q2%';" &
        " Delete From Usuario Where IDUsuario Like 'Q2%';" &
        " Delete From Permiso Where IDRol Between 7200 And 7299;" &
        " Delete From Rol Where IDRol Between 7200 And 7299;" &
        " Delete From ProcesoSubModulo Where IDSistema = 1 And IDModulo = 5 And IDSubModulo Between 7200 And 7299;" &
        " Delete From SubModulo Where IDSistema = 1 And IDModulo = 5 And IDSubModulo Between 7200 And 7299"

    ' Signs in as a role-1 user of the tests' own (Q2USR), so that no other test's sign-in as ADMIN
    ' closes this session.
    Private Shared Function Firmado(ByVal DB As DBNew_Class) As Navegador
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario("Q2USR")
        Return Navegador.Firmado("Q2USR")
    End Function

    ' Opens the security menu and follows its link Texto to the page Pagina.
    Private Shared Function DesdeElMenu(ByVal N As Navegador, ByVal Texto As String, ByVal Pagina As String) As Navegador
        N.DesdeMenu("men_IndexSeguridadSistema", Texto)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal("Catalogos/" & Pagina, N.Pagina)
        Return N
    End Function

    ' Where Texto is shown on the page.
    Private Shared Function Posicion(ByVal N As Navegador, ByVal Texto As String) As Integer
        Return N.Texto.IndexOf(Texto)
    End Function

    ' The HTML of one grid.
    Private Shared Function Tabla(ByVal N As Navegador, ByVal Grid As String) As String
        Return Regex.Match(N.Html, "<table\b[^>]*id=""" & Grid & """.*?</table>", RegexOptions.Singleline).Value
    End Function

    ' The posted name of the check box in the row of Grid whose cells Celda hold Valores.
    Private Shared Function Casilla(ByVal N As Navegador, ByVal Grid As String, ByVal Celdas As Integer(), ByVal Valores As String()) As String
        For Each Fila As Match In Regex.Matches(Tabla(N, Grid), "<tr\b.*?</tr>", RegexOptions.Singleline)
            Dim Textos As New List(Of String)
            For Each Celda As Match In Regex.Matches(Fila.Value, "<td\b[^>]*>(.*?)</td>", RegexOptions.Singleline)
                Textos.Add(Regex.Replace(Celda.Groups(1).Value, "<[^>]+>", "").Trim())
            Next
            Dim Coincide As Boolean = Textos.Count > Celdas.Max()
            For i As Integer = 0 To Celdas.Length - 1
                Coincide = Coincide AndAlso Textos(Celdas(i)) = Valores(i)
            Next
            If Coincide Then Return Regex.Match(Fila.Value, "<input\b[^>]*type=""checkbox""[^>]*name=""([^""]*)""|<input\b[^>]*name=""([^""]*)""[^>]*type=""checkbox""").Groups.Cast(Of Group)().Skip(1).First(Function(G) G.Success).Value
        Next
        Throw New Xunit.Sdk.XunitException("Sin fila " & String.Join(",", Valores) & " en " & Grid)
    End Function

    ' Role 7200 of the tests' own, and sub-module 5.7200 (processes 1-3) with its child 5.7201
    ' (processes 1-2).
    Private Shared Function PreparaEstructura(ByVal DB As DBNew_Class) As Navegador
        Dim N As Navegador = Firmado(DB)
        DB.EjecutaQuery("Insert Into Rol (IDRol, Nombre) Values (7200, 'Rol Q2')")
        DB.EjecutaQuery("Insert Into SubModulo (IDSistema, IDModulo, IDSubModulo, Nombre, IDSistemaPadre, IDModuloPadre, IDSubModuloPadre, IDEstadoSeguridad, Descripcion) Values" &
                        " (1, 5, 7200, 'Submodulo Q2', Null, Null, Null, 1, 'Submodulo Q2'), (1, 5, 7201, 'Submodulo Q2 hijo', 1, 5, 7200, 1, 'Submodulo Q2 hijo')")
        DB.EjecutaQuery("Insert Into ProcesoSubModulo (IDProceso, IDSistema, IDModulo, IDSubModulo, IDEstadoSeguridad) Values" &
                        " (1, 1, 5, 7200, 1), (2, 1, 5, 7200, 1), (3, 1, 5, 7200, 1), (1, 1, 5, 7201, 1), (2, 1, 5, 7201, 2)")
        Return N
    End Function

#Region "Permisos de nave"
    ' Two users of the test's own (Q2ADM administrative, Q2OPE operational) and buildings
    ' 7200-7211 of warehouse 1.
    Private Shared Function PreparaNaves(ByVal DB As DBNew_Class) As Navegador
        Dim N As Navegador = Firmado(DB)
        DB.EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, Nombre, ApellidoPaterno, ApellidoMaterno, FechaCaducidad) Values" &
                        " ('Q2ADM', 1, 1, 'x', 'Admin Q2', 'Paterno', 'Materno', '2099-12-31'), ('Q2OPE', 1, 2, 'x', 'Operador Q2', 'Paterno', 'Materno', '2099-12-31')")
        For IDNave As Integer = 7200 To 7211
            DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, " & IDNave & ", 'Nave Q2 " & IDNave & "')")
        Next
        Return N
    End Function

    ' Adds a building permission through PermisoNave_ABC opened for a new row.
    Private Shared Sub AgregaPermisoNave(ByVal N As Navegador, ByVal Alta As String, ByVal IDUsuario As String, ByVal IDNave As Integer)
        N.Abre(Alta)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDUsuario"), IDUsuario).Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDNave"), CStr(IDNave))
        N.Clic(N.Nombre("cmdAceptar"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    Private Shared Function CuentaNaves(ByVal DB As DBNew_Class, ByVal IDUsuario As String) As String
        Return DB.ObtienePrimerDato("Select Count(*) From PermisoNave Where IDUsuario = '" & IDUsuario & "'")
    End Function

    ' From the menu, an administrative user gets two buildings through the add page; the
    ' list finds them by user, sorts by building both ways and pages; the edit page shows one and
    ' deletes it.
    <Fact>
    Public Sub PermisoNaveSeAgregaBuscaOrdenaPaginaYBorra()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaNaves(DB)
        Try
            DesdeElMenu(N, "Permisos por nave", "PermisoNave.aspx")
            Assert.Contains("Buscar por", N.Texto)
            Dim Alta As String = N.Destino("cmdAlta")
            AgregaPermisoNave(N, Alta, "Q2ADM", 7200)
            AgregaPermisoNave(N, Alta, "Q2ADM", 7201)
            Assert.Equal("2", CuentaNaves(DB, "Q2ADM"))
            For IDNave As Integer = 7202 To 7211
                DB.EjecutaQuery("Insert Into PermisoNave (IDUsuario, IDBodega, IDNave) Values ('Q2ADM', 1, " & IDNave & ")")
            Next

            N.Abre("/LORSANIX/Catalogos/PermisoNave.aspx")
            N.Busca("IDUsuario", "Q2ADM")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("Nave Q2 7200", N.Texto)
            Assert.Contains("Registros: 12", N.Texto)

            N.LigaDelGrid("IDNave")
            Assert.True(Posicion(N, "Nave Q2 7200") < Posicion(N, "Nave Q2 7201"))
            N.LigaDelGrid("IDNave")
            Assert.True(Posicion(N, "Nave Q2 7211") < Posicion(N, "Nave Q2 7210"))

            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
            Assert.Contains("Registros: 10", N.Texto)
            ' A browser posts a ticked box without a value attribute as "on".
            N.Llena(N.Nombre("chkPaginacion"), "on").LigaDelGrid(">")
            Assert.Contains("Registros: 2", N.Texto)

            ' Page 2 keeps the descending sort: it holds the two lowest naves.
            N.Sigue("PermisoNave_ABC.aspx?IDUsuario=Q2ADM&amp;IDBodega=1&amp;IDNave=7200")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("value=""Nave Q2 7200""", N.Html)
            Assert.Contains("value=""Modificar""", N.Html)
            N.Clic(N.Nombre("cmdBorrar"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Catalogos/PermisoNave.aspx", N.Pagina)
            Assert.Equal("11", CuentaNaves(DB, "Q2ADM"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Adds IDUsuario's first building, then SegundaNave: the second add shows Mensaje and only the
    ' first permission is stored.
    Private Shared Sub SegundoPermisoNaveSeRechaza(ByVal IDUsuario As String, ByVal SegundaNave As Integer, ByVal Mensaje As String)
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaNaves(DB)
        Try
            Dim Alta As String = "/LORSANIX/Catalogos/PermisoNave_ABC.aspx?IDUsuario=0&IDBodega=0&IDNave=0"
            AgregaPermisoNave(N, Alta, IDUsuario, 7200)
            Assert.Contains("showErrorScript('Agrega'", N.Html)
            AgregaPermisoNave(N, Alta, IDUsuario, SegundaNave)
            Assert.Contains(Mensaje, N.Html)
            Assert.Equal("1", CuentaNaves(DB, IDUsuario))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' An operational user may hold one building only; a second one is refused with the
    ' page's message.
    <Fact>
    Public Sub UsuarioOperativoSoloTieneUnaNave()
        If EnOtroDominio() Then Return
        SegundoPermisoNaveSeRechaza("Q2OPE", 7201, "no puede tener permiso a más de una nave")
    End Sub

    ' The same user, warehouse and building twice is refused by the key.
    <Fact>
    Public Sub PermisoNaveDuplicadoSeRechaza()
        If EnOtroDominio() Then Return
        SegundoPermisoNaveSeRechaza("Q2ADM", 7200, "showErrorScript('Error'")
    End Sub
#End Region

#Region "Permisos de rol"
    ' The check box of a process of sub-module 5.7200 in one of the role's grids.
    Private Shared Function CasillaProceso(ByVal N As Navegador, ByVal Grid As String, ByVal IDProceso As Integer) As String
        Return Casilla(N, Grid, New Integer() {0, 2, 4}, New String() {"5", "7200", CStr(IDProceso)})
    End Function

    ' Picks the role on Permiso.aspx (Aceptar loads both lists).
    Private Shared Function AceptaRol(ByVal N As Navegador, ByVal IDRol As Integer) As Navegador
        N.Llena(N.Nombre("txtRol"), CStr(IDRol)).Clic(N.Nombre("cmdAceptar"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Return N
    End Function

    Private Shared Function PermisosDelRol(ByVal DB As DBNew_Class) As String
        Dim Procesos As New List(Of String)
        For IDProceso As Integer = 1 To 3
            If DB.ObtienePrimerDato("Select Count(*) From Permiso Where IDRol = 7200 And IDSistema = 1 And IDModulo = 5 And IDSubModulo = 7200 And IDProceso = " & IDProceso) = "1" Then Procesos.Add(CStr(IDProceso))
        Next
        Return String.Join(",", Procesos)
    End Function

    ' From the menu, role 7200 is picked; the available processes are searched by
    ' sub-module, two are granted, the granted list sorts by process both ways, and one is
    ' revoked.
    <Fact>
    Public Sub PermisosARolSeOtorganOrdenanYRevocan()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaEstructura(DB)
        Try
            AceptaRol(DesdeElMenu(N, "Permisos a rol", "Permiso.aspx"), 7200)
            Assert.Contains("value=""Rol Q2""", N.Html)
            N.Llena(N.Nombre("ddlBusqueda"), "IDSubmodulo").Llena(N.Nombre("txtBusqueda"), "7200").Clic(N.Nombre("cmdFiltro"))
            Assert.Equal(4, Regex.Matches(Tabla(N, "DGDatos"), "<tr\b").Count)
            N.Llena(CasillaProceso(N, "DGDatos", 1), "on").Llena(CasillaProceso(N, "DGDatos", 3), "on").Clic(N.Nombre("cmdAgrega"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("1,3", PermisosDelRol(DB))
            Assert.Contains("Modificacion", Tabla(N, "DGDatos1"))
            Assert.DoesNotContain("Modificacion", Tabla(N, "DGDatos"))

            N.LigaDelGrid("IDProceso", "DGDatos1")
            N.LigaDelGrid("IDProceso", "DGDatos1")
            Dim Otorgados As String = Tabla(N, "DGDatos1")
            Assert.True(Otorgados.IndexOf("Modificacion") < Otorgados.IndexOf("Consulta"))

            N.Llena(CasillaProceso(N, "DGDatos1", 3), "on").Clic(N.Nombre("cmdElimina"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("1", PermisosDelRol(DB))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Permiso Where IDRol = 1 And IDSubModulo = 7200"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Granting or revoking with no process ticked only asks to tick one.
    <Fact>
    Public Sub OtorgarSinSeleccionPideUnPermiso()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaEstructura(DB)
        Try
            AceptaRol(N.Abre("/LORSANIX/Catalogos/Permiso.aspx"), 7200).Clic(N.Nombre("cmdAgrega"))
            Assert.Contains("Seleccionar al menos un permiso", N.Html)
            Assert.Equal("", PermisosDelRol(DB))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' A role that does not exist is refused and neither list is loaded.
    <Fact>
    Public Sub RolInexistenteNoCargaProcesos()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaEstructura(DB)
        Try
            AceptaRol(N.Abre("/LORSANIX/Catalogos/Permiso.aspx"), 7299)
            Assert.Contains("showErrorScript('Error'", N.Html)
            Assert.Equal("", Tabla(N, "DGDatos"))
            Assert.Equal("", Tabla(N, "DGDatos1"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Filtering either list with the role box blank only asks for a valid role.
    <Fact>
    Public Sub FiltrarSinRolPideUnRol()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.Firmado().Abre("/LORSANIX/Catalogos/Permiso.aspx")
        For Each Boton As String In {"cmdFiltro", "cmdFiltro1"}
            N.Clic(N.Nombre(Boton))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("Capturar un rol", N.Html)
        Next
    End Sub
#End Region

#Region "Estructura de módulos y procesos"
    ' From the menu, the modules are searched and sorted by name; the sub-modules list
    ' finds 5.7200, drills down to its child 5.7201 and on to the child's processes, which sort by
    ' process; Regresar goes back to the child list.
    <Fact>
    Public Sub EstructuraBajaDeModuloAProcesos()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaEstructura(DB)
        Try
            DesdeElMenu(N, "Módulos", "Modulo.aspx")
            N.Busca("Nombre", "Catálogos")
            Assert.Contains("Registros: 1", N.Texto)
            N.Llena(N.Nombre("txtBusqueda"), "").Clic(N.Nombre("cmdAplicaFiltro"))
            N.LigaDelGrid("Nombre")
            N.LigaDelGrid("Nombre")
            Assert.True(Posicion(N, "Radiofrecuencia") < Posicion(N, "Embarques"))

            N.Sigue("SubModulo.aspx")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
            Assert.Contains("Registros: 10", N.Texto)
            Dim Primera As String = Tabla(N, "DGDatos")
            N.Llena(N.Nombre("chkPaginacion"), "on").LigaDelGrid(">")
            Assert.Contains("Registros: 10", N.Texto)
            Assert.NotEqual(Primera, Tabla(N, "DGDatos"))
            N.Busca("IDSubModulo", "7200")
            Assert.Contains("Submodulo Q2", N.Texto)
            Assert.DoesNotContain("Submodulo Q2 hijo", N.Texto)

            N.Sigue("SubModuloHijo.aspx?IDSistemaHijo=1&amp;IDModuloHijo=5&amp;IDSubmoduloHijo=7200&amp;")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("value=""Submodulo Q2""", N.Html)
            Assert.Contains("Submodulo Q2 hijo", N.Texto)

            N.Sigue("ProcesoSubmodulo.aspx?IDSistema=1&amp;IDModulo=5&amp;IDSubmodulo=7201&amp;")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("value=""Submodulo Q2 hijo""", N.Html)
            N.LigaDelGrid("IDProceso")
            N.LigaDelGrid("IDProceso")
            Assert.True(Posicion(N, "Alta") < Posicion(N, "Consulta"), N.Texto)
            N.Busca("IDProceso", "1")
            Assert.Contains("Consulta", Tabla(N, "DGDatos"))
            Assert.DoesNotContain("Alta", Tabla(N, "DGDatos"))

            N.Abre(N.Valor("txtUrl"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.StartsWith("Catalogos/SubModuloHijo.aspx?IDSistemaHijo=1&IDModuloHijo=5&IDSubmoduloHijo=7200&NodoRaiz=1", N.Pagina)
            Assert.Contains("Submodulo Q2 hijo", N.Texto)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The child list of 5.7200 searched by security state 2 shows only the inactive child.
    <Fact>
    Public Sub HijosSeBuscanPorEstadoDeSeguridad()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaEstructura(DB)
        Try
            DB.EjecutaQuery("Insert Into SubModulo (IDSistema, IDModulo, IDSubModulo, Nombre, IDSistemaPadre, IDModuloPadre, IDSubModuloPadre, IDEstadoSeguridad, Descripcion) Values" &
                            " (1, 5, 7202, 'Submodulo Q2 inactivo', 1, 5, 7200, 2, 'Submodulo Q2 inactivo')")
            N.Abre("/LORSANIX/Catalogos/SubModuloHijo.aspx?IDSistemaHijo=1&IDModuloHijo=5&IDSubmoduloHijo=7200&NodoRaiz=1&IDSistemaPadre=0&IDModuloPadre=0&IDSubmoduloPadre=0")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("Submodulo Q2 hijo", N.Texto)
            N.Busca("IDEstadoSeguridad", "2")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("Submodulo Q2 inactivo", N.Texto)
            Assert.DoesNotContain("Submodulo Q2 hijo", N.Texto)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The processes of 5.7201 searched by security state 2 show the link in that state (Alta),
    ' although the sub-module itself is in state 1.
    <Fact>
    Public Sub ProcesosSeBuscanPorEstadoDeSeguridad()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaEstructura(DB)
        Try
            N.Abre("/LORSANIX/Catalogos/ProcesoSubmodulo.aspx?IDSistema=1&IDModulo=5&IDSubmodulo=7201&Url=/LORSANIX/Catalogos/SubModuloHijo.aspx" &
                   "&IDSistemaHijo=1&IDModuloHijo=5&IDSubmoduloHijo=7200&NodoRaiz=1&IDSistemaPadre=0&IDModuloPadre=0&IDSubmoduloPadre=0")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            N.Busca("IDEstadoSeguridad", "2")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("Alta", Tabla(N, "DGDatos"))
            Assert.DoesNotContain("Consulta", Tabla(N, "DGDatos"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The processes page keeps only a local return address; one on another site is
    ' dropped and Regresar keeps only the child list's keys.
    <Fact>
    Public Sub RegresoAOtroSitioSeDescarta()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaEstructura(DB)
        Try
            N.Abre("/LORSANIX/Catalogos/ProcesoSubmodulo.aspx?IDSistema=1&IDModulo=5&IDSubmodulo=7200&Url=http://otro.example/x.aspx" &
                   "&IDSistemaHijo=1&IDModuloHijo=5&IDSubmoduloHijo=7200&NodoRaiz=1&IDSistemaPadre=0&IDModuloPadre=0&IDSubmoduloPadre=0")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("Consulta", Tabla(N, "DGDatos"))
            Assert.Equal("?IDSistemaHijo=1&IDModuloHijo=5&IDSubmoduloHijo=7200&NodoRaiz=1&IDSistemaPadre=0&IDModuloPadre=0&IDSubmoduloPadre=0", N.Valor("txtUrl"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
#End Region
End Class
