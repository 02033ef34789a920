Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of the warehouse layout and the yard: zones, storage locations (one and by block), the
' location finder, location labels, yard areas, bays and aisles; each reached from the catalogue
' menu and run through its pages. Test rows: keys 7700-7799 and names starting "Q7".
Public Class CatalogosUbicacionTests
    Inherits PruebaEnSitio

    ' A browser signed in as the tests' own user Q7ADMIN (DatosPrueba.CreaUsuario: ADMIN's permission on
    ' warehouse 1), so that no other sign-in of ADMIN closes its session halfway.
    Private Shared Function Firmado() As Navegador
        DatosPrueba.CreaUsuario("Q7ADMIN")
        Return Navegador.Firmado("Q7ADMIN")
    End Function

    ' Deletes the test's rows (Sql) and the user Q7ADMIN with its warehouse permission, session and
    ' stored page values.
    Private Shared Sub Limpia(ByVal Sql As String)
        DatosPrueba.Quita("Q7ADMIN", Sql & "; Delete From PermisoBodega Where IDUsuario = 'Q7ADMIN'")
    End Sub

    ' A layout of the tests' own in warehouse 1 (building, area, sector 7700, aisle Q7A with sides 1
    ' and 2) and the volume and location group 7700 a location names; Trazo is deleted with it.
    Private Const Trazo As String = "Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 7700, 'Q7 Nave');" &
        " Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 7700, 7700, 'Q7 Area');" &
        " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 7700, 7700, 7700, 'Q7 Sector');" &
        " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 7700, 7700, 7700, 'Q7A', 'Q7 Pasillo');" &
        " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 7700, 7700, 7700, 'Q7A', 1);" &
        " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 7700, 7700, 7700, 'Q7A', 2);" &
        " Insert Into Volumen (IDVolumen, LadoFrontal, Altura, Profundidad, Volumen) Values (7700, 1, 1, 1, 1);" &
        " Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (7700, 'Q7 Grupo')"
    Private Const LimpiaTrazo As String = "Delete From Ubicacion Where IDBodega = 1 And (IDNave = 7700 Or IDUbicacion Between 7700 And 7799);" &
        " Delete From Lado Where IDBodega = 1 And IDNave = 7700; Delete From Pasillo Where IDBodega = 1 And IDNave = 7700;" &
        " Delete From Sector Where IDBodega = 1 And IDNave = 7700; Delete From Area Where IDBodega = 1 And IDNave = 7700;" &
        " Delete From Nave Where IDBodega = 1 And IDNave = 7700; Delete From Volumen Where IDVolumen = 7700;" &
        " Delete From GrupoUbicacion Where IDGrupoUbicacion = 7700"

    ' The insert of a free location of the test layout, on aisle Q7A, named as the program names it.
    Private Shared Function Ubicacion(ByVal IDUbicacion As Integer, ByVal Lado As Integer, ByVal PosX As Integer, ByVal PosY As Integer) As String
        Return "Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, PrioridadPS, NombreUbicacion)" &
            String.Format(" Values (1, {0}, 7700, 7700, 7700, 'Q7A', {1}, 1, 7700, 7700, 1, 1, 1, {2}, {3}, 1, 0, '7700-Q7A-{1}-{2}-{3}')", IDUbicacion, Lado, PosX, PosY)
    End Function

    ' Fills a location form (Ubicacion_ABC or Ubicacion_ABCBloque) with the test layout's keys.
    Private Shared Sub LlenaTrazo(ByVal N As Navegador, ByVal Lado As String)
        For Each Par As String() In {New String() {"txtIDBodega", "1"}, New String() {"txtIDNave", "7700"}, New String() {"txtIDArea", "7700"},
                                     New String() {"txtIDSector", "7700"}, New String() {"txtIDPasillo", "q7a"}, New String() {"txtIDLado", Lado},
                                     New String() {"txtCapacidad", "1"}, New String() {"txtIDVolumen", "7700"}, New String() {"txtIDGrupoUbicacion", "7700"},
                                     New String() {"txtIDUsoUbicacion", "1"}, New String() {"txtIDTipoUbicacion", "1"}}
            N.Llena(N.Nombre(Par(0)), Par(1))
        Next
    End Sub

    ' A signed-in browser that opens the catalogue menu and follows the link whose text is Texto.
    Private Shared Function DesdeMenu(ByVal Texto As String) As Navegador
        Dim N As Navegador = Firmado().DesdeMenu("men_IndexCatalogo", Texto)
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Opens the list page Lista and searches Valor in its field Campo; the text shown matches Esperado.
    Private Shared Sub Busca(ByVal N As Navegador, ByVal Lista As String, ByVal Campo As String, ByVal Valor As String, ByVal Esperado As String)
        N.Abre(Lista)
        N.Busca(Campo, Valor)
        Assert.Matches(Esperado, N.Texto)
    End Sub

    ' Sorts the list by the column whose header is Columna twice: ascending (Primero before
    ' Segundo), then descending.
    Private Shared Sub Ordena(ByVal N As Navegador, ByVal Columna As String, ByVal Primero As String, ByVal Segundo As String)
        N.LigaDelGrid(Columna)
        Assert.Matches(Regex.Escape(Primero) & ".*" & Regex.Escape(Segundo), N.Texto)
        N.LigaDelGrid(Columna)
        Assert.Matches(Regex.Escape(Segundo) & ".*" & Regex.Escape(Primero), N.Texto)
    End Sub

    ' On the edit page Edicion: changes the field Campo to Nuevo and accepts (back on the list
    ' Lista, Consulta gives Esperado), then opens it again and deletes it (Cuenta gives 0).
    Private Shared Sub CambiaYBorra(ByVal N As Navegador, ByVal Edicion As String, ByVal Lista As String, ByVal Campo As String, ByVal Nuevo As String,
                                    ByVal Consulta As String, ByVal Esperado As String, ByVal Cuenta As String)
        Dim DB As New DBNew_Class
        N.Abre(Edicion)
        N.Llena(N.Nombre(Campo), Nuevo).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal(Lista, N.Pagina)
        Assert.Equal(Esperado, DB.ObtienePrimerDato(Consulta))
        N.Abre(Edicion).Clic(N.Nombre("cmdBorrar"))
        Assert.Equal(Lista, N.Pagina)
        Assert.Equal("0", DB.ObtienePrimerDato(Cuenta))
    End Sub

    ' Zones from the menu: add two through Zona_ABC, find them by name on the list, sort by
    ' name both ways, page them, edit one from its link and delete it.
    <Fact>
    Public Sub ZonasAltaBusquedaOrdenCambioYBaja()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Const Zonas As String = "Delete From Zona Where IDZona Between 7700 And 7799"
        Limpia(Zonas)
        Try
            Dim N As Navegador = DesdeMenu("Zonas")
            Assert.Equal("Catalogos/Zona.aspx", N.Pagina)
            Assert.Contains("Zona_ABC.aspx?IDZona=0", N.Html)
            For Each Zona As String() In {New String() {"7701", "Q7 Zona Norte"}, New String() {"7702", "Q7 Zona Sur"}}
                N.Abre("/LORSANIX/Catalogos/Zona_ABC.aspx?IDZona=0")
                N.Llena(N.Nombre("txtID"), Zona(0)).Llena(N.Nombre("txtNombre"), Zona(1)).Llena(N.Nombre("txtNmonico"), "Q7").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("Información agregada", N.Html)
            Next
            Assert.Equal("Q7 Zona Sur", DB.ObtienePrimerDato("Select Nombre From Zona Where IDZona = 7702"))

            Busca(N, "/LORSANIX/Catalogos/Zona.aspx", "Nombre", "Q7 Zona", "Q7 Zona Norte.*Q7 Zona Sur.*Registros: 2")
            Ordena(N, "Nombre", "Q7 Zona Norte", "Q7 Zona Sur")

            Dim Editar As String = Regex.Match(N.Html, "href=""(Zona_ABC.aspx\?IDZona=7702)""").Groups(1).Value
            For IDZona As Integer = 7710 To 7719
                DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre, Nmonico) Values (" & IDZona & ", 'Q7 Zona " & IDZona & "', 'Q7')")
            Next
            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
            Assert.Contains("Registros: 10", N.Texto)
            N.Llena(N.Nombre("chkPaginacion"), "on").LigaDelGrid(">")
            ' The second page keeps the descending sort by name.
            Assert.Matches("Q7 Zona 7711.*Q7 Zona 7710.*Registros: 2", N.Texto)
            Assert.DoesNotContain("Q7 Zona Norte", N.Texto)

            N.Abre(Editar)
            Assert.Equal("Q7 Zona Sur", N.Valor("txtNombre"))
            CambiaYBorra(N, "/LORSANIX/Catalogos/Zona_ABC.aspx?IDZona=7702", "Catalogos/Zona.aspx", "txtNombre", "Q7 Zona Poniente",
                         "Select Nombre From Zona Where IDZona = 7702", "Q7 Zona Poniente", "Select Count(*) From Zona Where IDZona = 7702")
        Finally
            Limpia(Zonas)
        End Try
    End Sub

    ' A zone key already used is refused by the database; the page shows the error and
    ' the first zone keeps its name.
    <Fact>
    Public Sub ZonaConLlaveRepetidaMuestraElError()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Const Zonas As String = "Delete From Zona Where IDZona Between 7700 And 7799"
        Limpia(Zonas)
        Try
            DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre, Nmonico) Values (7703, 'Q7 Zona Centro', 'Q7')")
            Dim N As Navegador = Firmado()
            N.Abre("/LORSANIX/Catalogos/Zona_ABC.aspx?IDZona=0")
            N.Llena(N.Nombre("txtID"), "7703").Llena(N.Nombre("txtNombre"), "Q7 Otra").Llena(N.Nombre("txtNmonico"), "Q7").Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("Cannot insert duplicate key", N.Html)
            Assert.DoesNotContain("Información agregada", N.Html)
            Assert.Equal("Q7 Zona Centro", DB.ObtienePrimerDato("Select Nombre From Zona Where IDZona = 7703"))
        Finally
            Limpia(Zonas)
        End Try
    End Sub

    ' A zone key typed as letters is refused with a message; no zone is added.
    <Fact>
    Public Sub ZonaConLlaveNoNumericaPideUnNumero()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Const Zonas As String = "Delete From Zona Where Nombre = 'Q7 Letras'"
        Limpia(Zonas)
        Try
            Dim N As Navegador = Firmado()
            N.Abre("/LORSANIX/Catalogos/Zona_ABC.aspx?IDZona=0")
            N.Llena(N.Nombre("txtID"), "Q7").Llena(N.Nombre("txtNombre"), "Q7 Letras").Llena(N.Nombre("txtNmonico"), "Q7").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("El ID debe ser num", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Zona Where Nombre = 'Q7 Letras'"))
        Finally
            Limpia(Zonas)
        End Try
    End Sub

    ' Storage locations from the menu: add one through Ubicacion_ABC (its name is built from
    ' its coordinates), find it, sort, open its detail read-only, edit it and delete it.
    <Fact>
    Public Sub UbicacionAltaBusquedaDetalleCambioYBaja()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(LimpiaTrazo)
        Try
            DB.EjecutaQuery(Trazo)
            Dim N As Navegador = DesdeMenu("Ubicaciones")
            Assert.Equal("Catalogos/Ubicacion.aspx", N.Pagina)
            Assert.Contains("Ubicacion_ABC.aspx?IDBodega=0&amp;IDUbicacion=0", N.Html)
            N.Abre("/LORSANIX/Catalogos/Ubicacion_ABC.aspx?IDBodega=0&IDUbicacion=0")
            Assert.Equal("Sin Bloqueo", N.Valor("txtNombreBloqueo"))
            Assert.Equal("Libre", N.Valor("txtNombreEstado"))
            LlenaTrazo(N, "1")
            N.Llena(N.Nombre("txtIDUbicacion"), "7701").Llena(N.Nombre("txtPosX"), "3").Llena(N.Nombre("txtPosY"), "2").Llena(N.Nombre("txtPrioridadPS"), "0").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
            Assert.Equal("7700-Q7A-1-3-2", DB.ObtienePrimerDato("Select NombreUbicacion From Ubicacion Where IDBodega = 1 And IDUbicacion = 7701"))
            DB.EjecutaQuery(Ubicacion(7702, 2, 1, 1))

            Busca(N, "/LORSANIX/Catalogos/Ubicacion.aspx", "IDPasillo", "Q7A", "7700-Q7A-1-3-2.*7700-Q7A-2-1-1.*Registros: 2")
            Ordena(N, "Nombre", "7700-Q7A-1-3-2", "7700-Q7A-2-1-1")

            N.Sigue("Ubicacion_ABC.aspx?IDBodega=1&amp;IDUbicacion=7701&amp;Detalle=SI")
            Assert.Equal("Q7 Nave", N.Valor("txtNombreNave"))
            Assert.DoesNotContain("cmdAceptar", N.Html)
            CambiaYBorra(N, "/LORSANIX/Catalogos/Ubicacion_ABC.aspx?IDBodega=1&IDUbicacion=7701", "Catalogos/Ubicacion.aspx", "txtPosX", "4",
                         "Select NombreUbicacion From Ubicacion Where IDBodega = 1 And IDUbicacion = 7701", "7700-Q7A-1-4-2",
                         "Select Count(*) From Ubicacion Where IDBodega = 1 And IDUbicacion = 7701")
        Finally
            Limpia(LimpiaTrazo)
        End Try
    End Sub

    ' A block of locations by coordinate ranges: X 1 to 3 by Y 1 to 2 on side 2 of the test
    ' aisle makes six locations, each named by its coordinates, in one transaction.
    <Fact>
    Public Sub UbicacionesPorBloque()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(LimpiaTrazo)
        Try
            DB.EjecutaQuery(Trazo)
            Dim N As Navegador = DesdeMenu("Ubicaciones")
            N.Abre(System.Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "<a href=""([^""]+)"">Alta por bloque</a>").Groups(1).Value))
            Assert.Equal("Catalogos/Ubicacion_ABCBloque.aspx?IDBodega=0&IDUbicacion=0", N.Pagina)
            LlenaTrazo(N, "2")
            N.Llena(N.Nombre("txtPosXi"), "1").Llena(N.Nombre("txtPosXf"), "3").Llena(N.Nombre("txtPosYi"), "1").Llena(N.Nombre("txtPosYf"), "2").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
            Assert.Equal("6", DB.ObtienePrimerDato("Select Count(Distinct IDUbicacion) From Ubicacion Where IDBodega = 1 And IDNave = 7700 And IDLado = 2 And IDEstadoUbicacion = 1"))
        Finally
            Limpia(LimpiaTrazo)
        End Try
    End Sub

    ' A block opened from one of its locations changes every position of the range: the
    ' capacity typed reaches both locations at X 1 and 2 of side 2.
    <Fact>
    Public Sub UbicacionesPorBloqueCambio()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(LimpiaTrazo)
        Try
            DB.EjecutaQuery(Trazo & "; " & Ubicacion(7701, 2, 1, 1) & "; " & Ubicacion(7702, 2, 2, 1))
            Dim N As Navegador = Firmado()
            N.Abre("/LORSANIX/Catalogos/Ubicacion_ABCBloque.aspx?IDBodega=1&IDUbicacion=7701")
            N.Llena(N.Nombre("txtPosXi"), "1").Llena(N.Nombre("txtPosXf"), "2").Llena(N.Nombre("txtPosYi"), "1").Llena(N.Nombre("txtPosYf"), "1")
            N.Llena(N.Nombre("txtCapacidad"), "5").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("5 5", DB.ObtienePrimerDato("Select Concat(Min(Capacidad), ' ', Max(Capacidad)) From Ubicacion Where IDBodega = 1 And IDUbicacion In (7701, 7702)"))
        Finally
            Limpia(LimpiaTrazo)
        End Try
    End Sub

    ' A location key already used in the warehouse is refused (the first one keeps its
    ' coordinates); a location added with its key left blank takes the warehouse's next number.
    <Fact>
    Public Sub UbicacionConLlaveRepetidaOEnBlanco()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(LimpiaTrazo)
        Try
            DB.EjecutaQuery(Trazo)
            Dim N As Navegador = Firmado()
            For Each Alta As String() In {New String() {"7701", "1", "Información agregada"}, New String() {"7701", "2", "Cannot insert duplicate key"}, New String() {"", "9", "Información agregada"}}
                N.Abre("/LORSANIX/Catalogos/Ubicacion_ABC.aspx?IDBodega=0&IDUbicacion=0")
                LlenaTrazo(N, "1")
                N.Llena(N.Nombre("txtIDUbicacion"), Alta(0)).Llena(N.Nombre("txtPosX"), Alta(1)).Llena(N.Nombre("txtPosY"), "1").Llena(N.Nombre("txtPrioridadPS"), "0").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains(Alta(2), N.Html)
            Next
            Assert.Equal("7700-Q7A-1-1-1", DB.ObtienePrimerDato("Select NombreUbicacion From Ubicacion Where IDBodega = 1 And IDUbicacion = 7701"))
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From Ubicacion Where IDBodega = 1 And IDNave = 7700 And PosX = 1"))
            Dim Siguiente As String = DB.ObtienePrimerDato("Select IDUbicacion From Ubicacion Where IDBodega = 1 And NombreUbicacion = '7700-Q7A-1-9-1'")
            Assert.True(CLng(Siguiente) > 7701, "La ubicación sin llave quedó con " & Siguiente)
        Finally
            Limpia(LimpiaTrazo)
        End Try
    End Sub

    ' The location finder from the menu: filtered by warehouse, building, aisle and side it
    ' shows only that side's location, with the names of the filters and without warehouse columns.
    <Fact>
    Public Sub ConsultaDeUbicacionesFiltra()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(LimpiaTrazo)
        Try
            DB.EjecutaQuery(Trazo & "; " & Ubicacion(7701, 1, 1, 1) & "; " & Ubicacion(7702, 2, 1, 1))
            Dim N As Navegador = DesdeMenu("Consulta de ubicaciones")
            Assert.Equal("Catalogos/alm_Ubicacion.aspx", N.Pagina)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDNave"), "7700").Llena(N.Nombre("txtIDPasillo"), "Q7A").Llena(N.Nombre("txtIDLado"), "2")
            N.Llena(N.Nombre("txtIDEstadoUbicacion"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Q7 Nave", N.Valor("txtNombreNave"))
            Assert.Equal("Q7 Pasillo", N.Valor("txtNombrePasillo"))
            Assert.Equal("Libre", N.Valor("txtNombreEstadoUbicacion"))
            Assert.Contains("7700-Q7A-2-1-1", N.Texto)
            Assert.DoesNotContain("7700-Q7A-1-1-1", N.Texto)
            Assert.DoesNotContain("Nombre bodega", N.Texto)
        Finally
            Limpia(LimpiaTrazo)
        End Try
    End Sub

    ' A building filter without a warehouse, and a warehouse the user may not see, each
    ' stop the search with their message and an empty list.
    <Fact>
    Public Sub ConsultaDeUbicacionesSinBodegaOSinPermiso()
        If EnOtroDominio() Then Return
        Const Bodega As String = "Delete From Bodega Where IDBodega = 7700"
        Limpia(Bodega)
        Try
            Dim DB As New DBNew_Class
            DB.EjecutaQuery("Insert Into Bodega (IDBodega, NMonico, Nombre, RazonSocial, CalleNumero, DelegacionMunicipio, CodigoPostal, Telefono1, Fax, ColoniaPoblacion," &
                " EstadoFederativo, Pais, Lada, Contacto, CorreoElectronico, RFC, Telefono2, Observacion, Nota1, Nota2)" &
                " Values (7700, 'Q7', 'Q7 Bodega', 'Q7', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '')")
            Dim N As Navegador = Firmado()
            For Each Filtro As String() In {New String() {"", "7700", "se debe especificar una bodega"}, New String() {"7700", "", "El usuario no tiene permisos para la bodega indicada"}}
                N.Abre("/LORSANIX/Catalogos/alm_Ubicacion.aspx")
                N.Llena(N.Nombre("txtIDBodega"), Filtro(0)).Llena(N.Nombre("txtIDNave"), Filtro(1)).Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Contains(Filtro(2), N.Html)
                Assert.DoesNotContain("Registros:", N.Texto)
            Next
        Finally
            Limpia(Bodega)
        End Try
    End Sub

    ' A location filter typed as letters stops the search with its message and an empty list.
    <Fact>
    Public Sub ConsultaDeUbicacionesConFiltroNoNumerico()
        If EnOtroDominio() Then Return
        Limpia(LimpiaTrazo)
        Try
            Dim N As Navegador = Firmado()
            N.Abre("/LORSANIX/Catalogos/alm_Ubicacion.aspx")
            N.Llena(N.Nombre("txtIDEstadoUbicacion"), "Q7").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Los filtros de ID deben ser num", N.Html)
            Assert.DoesNotContain("Registros:", N.Texto)
        Finally
            Limpia(LimpiaTrazo)
        End Try
    End Sub

    ' The label of the test's locations: use and type 2 in warehouse 1 print label 7700 (name and
    ' number); the two test locations are set to that use and type.
    Private Const EtiquetaUbicacion As String = "Update Ubicacion Set IDUsoUbicacion = 2, IDTipoUbicacion = 2 Where IDBodega = 1 And IDNave = 7700;" &
        " Insert Into ConfiguracionUbicacionEtiq (IDBodega, IDUsoUbicacion, IDTipoUbicacion, IDEtiqueta) Values (1, 2, 2, 7700);" &
        " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (7700, 'Q7 Ubicacion', 5, '.txt');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (7700, 1, 'NombreUbicacion', 'SI', '^FD');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (7700, 2, 'IDUbicacion', 'SI', '^BC')"
    Private Const LimpiaEtiqueta As String = "Delete From ConfiguracionUbicacionEtiq Where IDBodega = 1 And IDUsoUbicacion = 2 And IDTipoUbicacion = 2;" &
        " Delete From Etiqueta Where IDEtiqueta = 7700; Delete From DetalleEtiqueta Where IDEtiqueta = 7700; " & LimpiaTrazo

    ' The label page filtered on the test aisle of warehouse 1, building 7700.
    Private Shared Function FiltraEtiquetas(ByVal N As Navegador) As Navegador
        Return N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDNave"), "7700").Llena(N.Nombre("txtIDPasillo"), "Q7A").Clic(N.Nombre("cmdAplicaFiltro"))
    End Function

    ' Location labels from the menu: filter the test aisle, sort by location both ways, tick
    ' only the first row (7702) and print: its label alone goes to the label queue.
    <Fact>
    Public Sub EtiquetasDeUbicacionFiltraOrdenaEImprimeLaMarcada()
        If EnOtroDominio() Then Return
        Dim Archivo As String = System.Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta") & "Q7ADMINUbicacion00.txt"
        Dim DB As New DBNew_Class
        Limpia(LimpiaEtiqueta)
        System.IO.File.Delete(Archivo)
        Try
            DB.EjecutaQuery(Trazo & "; " & Ubicacion(7701, 1, 1, 1) & "; " & Ubicacion(7702, 2, 1, 1) & "; " & EtiquetaUbicacion)
            Dim N As Navegador = FiltraEtiquetas(DesdeMenu("Etiquetas de ubicación"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Q7 Nave", N.Valor("txtNombreNave"))
            Assert.Matches("7700-Q7A-1-1-1.*7700-Q7A-2-1-1.*Registros: 2", N.Texto)
            Ordena(N, "Ubicacion", "7700-Q7A-1-1-1", "7700-Q7A-2-1-1")
            Dim Casilla As String = Regex.Match(N.Html, "name=""([^""]*\$chkImprime)""").Groups(1).Value
            N.Llena(Casilla, "on").Clic(N.Nombre("cmdImprimir"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Impresión completada con exito", N.Html)
            Assert.Equal("^FD7700-Q7A-2-1-1" & vbCrLf & "^BC7702" & vbCrLf & vbCrLf, System.IO.File.ReadAllText(Archivo))
        Finally
            Limpia(LimpiaEtiqueta)
            System.IO.File.Delete(Archivo)
        End Try
    End Sub

    ' Printing with no row ticked asks for one; a ticked location whose use and type have no
    ' label configured shows the error and writes no label file.
    <Fact>
    Public Sub EtiquetasDeUbicacionSinMarcaOSinConfiguracion()
        If EnOtroDominio() Then Return
        Dim Archivo As String = System.Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta") & "Q7ADMINUbicacion00.txt"
        Dim DB As New DBNew_Class
        Limpia(LimpiaTrazo)
        System.IO.File.Delete(Archivo)
        Try
            DB.EjecutaQuery(Trazo & "; " & Ubicacion(7701, 1, 1, 1) & "; Update Ubicacion Set IDUsoUbicacion = 3, IDTipoUbicacion = 3 Where IDBodega = 1 And IDNave = 7700")
            Dim N As Navegador = FiltraEtiquetas(Firmado().Abre("/LORSANIX/Catalogos/ubi_EtiquetaUbicacion.aspx"))
            N.Clic(N.Nombre("cmdImprimir"))
            Assert.Contains("Seleccionar al menos una ubicacion", N.Html)
            N.Llena(N.Nombre("chkImprime"), "on").Clic(N.Nombre("cmdImprimir"))
            Assert.Contains("Falta información en la entidad ConfiguracionUbicacionEtiq para el IDBodega,IDUsoUbicacion,IDTipoUbicacion 1,3,3", N.Html)
            Assert.False(System.IO.File.Exists(Archivo))
        Finally
            Limpia(LimpiaTrazo)
        End Try
    End Sub

    ' The yard of the tests' own in warehouse 1: area 7700 with aisle Q7P and its side 1.
    Private Const Patio As String = "Insert Into AreaCajon (IDBodega, IDAreaCajon, Nombre) Values (1, 7700, 'Q7 Patio');" &
        " Insert Into PasilloCajon (IDBodega, IDAreaCajon, IDPasilloCajon, Nombre) Values (1, 7700, 'Q7P', 'Q7 Pasillo patio');" &
        " Insert Into LadoCajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon) Values (1, 7700, 'Q7P', 1)"
    Private Const LimpiaPatio As String = "Delete From Cajon Where IDBodega = 1 And IDAreaCajon Between 7700 And 7799;" &
        " Delete From LadoCajon Where IDBodega = 1 And IDAreaCajon Between 7700 And 7799;" &
        " Delete From PasilloCajon Where IDBodega = 1 And IDAreaCajon Between 7700 And 7799;" &
        " Delete From AreaCajon Where IDBodega = 1 And IDAreaCajon Between 7700 And 7799"

    ' Adds rows through the add page Alta: each row gives the values of the fields Campos, in order.
    Private Shared Sub Agrega(ByVal N As Navegador, ByVal Alta As String, ByVal Campos As String(), ParamArray Filas As String()())
        For Each Fila As String() In Filas
            N.Abre(Alta)
            For I As Integer = 0 To Campos.Length - 1
                N.Llena(N.Nombre(Campos(I)), Fila(I))
            Next
            N.Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
        Next
    End Sub

    ' Yard areas from the menu: add two, find them by name, sort both ways, edit one from its
    ' link and delete it.
    <Fact>
    Public Sub AreasDeCajonAltaBusquedaOrdenCambioYBaja()
        If EnOtroDominio() Then Return
        Limpia(LimpiaPatio)
        Try
            Dim N As Navegador = DesdeMenu("Áreas de cajón")
            Assert.Equal("Catalogos/AreaCajon.aspx", N.Pagina)
            Assert.Contains("AreaCajon_ABC.aspx?IDBodega=0&amp;IDAreaCajon=0", N.Html)
            Agrega(N, "/LORSANIX/Catalogos/AreaCajon_ABC.aspx?IDBodega=0&IDAreaCajon=0", {"txtIDBodega", "txtIDAreaCajon", "txtNombre"},
                   {"1", "7701", "Q7 Patio Norte"}, {"1", "7702", "Q7 Patio Sur"})
            Busca(N, "/LORSANIX/Catalogos/AreaCajon.aspx", "Nombre", "Q7 Patio", "Q7 Patio Norte.*Q7 Patio Sur.*Registros: 2")
            Ordena(N, "Nombre", "Q7 Patio Norte", "Q7 Patio Sur")
            Assert.Contains("AreaCajon_ABC.aspx?IDBodega=1&amp;IDAreaCajon=7702", N.Html)
            CambiaYBorra(N, "/LORSANIX/Catalogos/AreaCajon_ABC.aspx?IDBodega=1&IDAreaCajon=7702", "Catalogos/AreaCajon.aspx", "txtNombre", "Q7 Patio Oriente",
                         "Select Nombre From AreaCajon Where IDBodega = 1 And IDAreaCajon = 7702", "Q7 Patio Oriente",
                         "Select Count(*) From AreaCajon Where IDBodega = 1 And IDAreaCajon = 7702")
        Finally
            Limpia(LimpiaPatio)
        End Try
    End Sub

    ' Yard aisles from the menu: add two in the test area, find them by area, sort by name
    ' both ways, edit one from its link and delete it.
    <Fact>
    Public Sub PasillosDeCajonAltaBusquedaOrdenCambioYBaja()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(LimpiaPatio)
        Try
            DB.EjecutaQuery("Insert Into AreaCajon (IDBodega, IDAreaCajon, Nombre) Values (1, 7700, 'Q7 Patio')")
            Dim N As Navegador = DesdeMenu("Pasillos de cajón")
            Assert.Equal("Catalogos/PasilloCajon.aspx", N.Pagina)
            Agrega(N, "/LORSANIX/Catalogos/PasilloCajon_ABC.aspx?IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0", {"txtIDBodega", "txtIDAreaCajon", "txtIDPasilloCajon", "txtNombre"},
                   {"1", "7700", "Q7A", "Q7 Pasillo Uno"}, {"1", "7700", "Q7B", "Q7 Pasillo Dos"})
            Busca(N, "/LORSANIX/Catalogos/PasilloCajon.aspx", "IDAreaCajon", "7700", "Q7 Pasillo Uno.*Q7 Pasillo Dos.*Registros: 2")
            Ordena(N, "Nombre", "Q7 Pasillo Dos", "Q7 Pasillo Uno")
            Assert.Contains("PasilloCajon_ABC.aspx?IDBodega=1&amp;IDAreaCajon=7700&amp;IDPasilloCajon=Q7B", N.Html)
            CambiaYBorra(N, "/LORSANIX/Catalogos/PasilloCajon_ABC.aspx?IDBodega=1&IDAreaCajon=7700&IDPasilloCajon=Q7B", "Catalogos/PasilloCajon.aspx", "txtNombre", "Q7 Pasillo Tres",
                         "Select Nombre From PasilloCajon Where IDBodega = 1 And IDAreaCajon = 7700 And IDPasilloCajon = 'Q7B'", "Q7 Pasillo Tres",
                         "Select Count(*) From PasilloCajon Where IDBodega = 1 And IDAreaCajon = 7700 And IDPasilloCajon = 'Q7B'")
        Finally
            Limpia(LimpiaPatio)
        End Try
    End Sub

    ' A yard aisle added with its area left empty is refused with a message and not stored.
    <Fact>
    Public Sub PasilloDeCajonSinAreaPideLaBodegaYElArea()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J7USR", "Delete From PasilloCajon Where IDPasilloCajon = 'J7A'", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado("J7USR")
                N.Abre("/LORSANIX/Catalogos/PasilloCajon_ABC.aspx?IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDPasilloCajon"), "J7A").Llena(N.Nombre("txtNombre"), "J7 Pasillo").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Capture la bodega y el área de cajones", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From PasilloCajon Where IDPasilloCajon = 'J7A'"))
            End Sub)
    End Sub

    ' Yard bays from the menu: add two on the test aisle side (state and lock start as
    ' free and unlocked), find them by aisle, sort by bay both ways, open one's detail read-only,
    ' lock it from the edit page and delete it.
    <Fact>
    Public Sub CajonesAltaBusquedaDetalleCambioYBaja()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(LimpiaPatio)
        Try
            DB.EjecutaQuery(Patio)
            Dim N As Navegador = DesdeMenu("Cajones")
            Assert.Equal("Catalogos/Cajon.aspx", N.Pagina)
            Const Alta As String = "/LORSANIX/Catalogos/Cajon_ABC.aspx?IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0&IDLadoCajon=0&IDCajon=0"
            N.Abre(Alta)
            Assert.Equal("Libre", N.Valor("txtNombreEstadoCajon"))
            Assert.Equal("Sin Bloqueo", N.Valor("txtNombreBloqueo"))
            Agrega(N, Alta, {"txtIDBodega", "txtIDAreaCajon", "txtIDPasilloCajon", "txtIDLadoCajon", "txtIDCajon"},
                   {"1", "7700", "Q7P", "1", "7701"}, {"1", "7700", "Q7P", "1", "7702"})
            Busca(N, "/LORSANIX/Catalogos/Cajon.aspx", "IDPasilloCajon", "Q7P", "7701.*7702.*Registros: 2")
            Ordena(N, "Cajón", "7701", "7702")
            N.Abre("/LORSANIX/Catalogos/Cajon_ABC.aspx?IDBodega=1&IDAreaCajon=7700&IDPasilloCajon=Q7P&IDLadoCajon=1&IDCajon=7702&Detalle=SI")
            Assert.Equal("Q7 Pasillo patio", N.Valor("txtNombrePasilloCajon"))
            Assert.DoesNotContain("cmdAceptar", N.Html)
            CambiaYBorra(N, "/LORSANIX/Catalogos/Cajon_ABC.aspx?IDBodega=1&IDAreaCajon=7700&IDPasilloCajon=Q7P&IDLadoCajon=1&IDCajon=7702", "Catalogos/Cajon.aspx", "txtIDBloqueo", "2",
                         "Select IDBloqueo From Cajon Where IDBodega = 1 And IDAreaCajon = 7700 And IDCajon = 7702", "2",
                         "Select Count(*) From Cajon Where IDBodega = 1 And IDAreaCajon = 7700 And IDCajon = 7702")
        Finally
            Limpia(LimpiaPatio)
        End Try
    End Sub

    ' Two bays added one after the other on the add page, the bay number left as the page
    ' leaves it, take the next numbers of their side (1, then 2); the list then finds them by side.
    ' Rows: area 1700, aisle W5P, user W5USR.
    <Fact>
    Public Sub CajonesSeguidosTomanElNumeroSiguiente()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("W5USR", "Delete From Cajon Where IDBodega = 1 And IDAreaCajon = 1700; Delete From LadoCajon Where IDBodega = 1 And IDAreaCajon = 1700;" &
                " Delete From PasilloCajon Where IDBodega = 1 And IDAreaCajon = 1700; Delete From AreaCajon Where IDBodega = 1 And IDAreaCajon = 1700",
            "Insert Into AreaCajon (IDBodega, IDAreaCajon, Nombre) Values (1, 1700, 'W5 Area');" &
                " Insert Into PasilloCajon (IDBodega, IDAreaCajon, IDPasilloCajon, Nombre) Values (1, 1700, 'W5P', 'W5 Pasillo');" &
                " Insert Into LadoCajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon) Values (1, 1700, 'W5P', 1)",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado("W5USR")
                N.Abre("/LORSANIX/Catalogos/Cajon_ABC.aspx?IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0&IDLadoCajon=0&IDCajon=0")
                For i As Integer = 1 To 2
                    N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAreaCajon"), "1700").Llena(N.Nombre("txtIDPasilloCajon"), "W5P").Llena(N.Nombre("txtIDLadoCajon"), "1")
                    N.Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("Información agregada", N.Html)
                Next
                Assert.Equal("2|1|2", DB.ObtienePrimerDato("Select Concat(Count(*), '|', Min(IDCajon), '|', Max(IDCajon)) From Cajon Where IDBodega = 1 And IDAreaCajon = 1700"))
                Busca(N, "/LORSANIX/Catalogos/Cajon.aspx", "IDLadoCajon", "1", "W5 Area.*W5 Area")
            End Sub)
    End Sub

    ' A yard area, aisle or bay whose key is already used is refused; each
    ' page shows the error and the row stays alone.
    <Fact>
    Public Sub PatioConLlaveRepetidaMuestraElError()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(LimpiaPatio)
        Try
            DB.EjecutaQuery(Patio & "; Insert Into Cajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon, IDEstadoCajon, IDBloqueo) Values (1, 7700, 'Q7P', 1, 7701, 1, 1)")
            Dim N As Navegador = Firmado()
            For Each Caso As String() In {New String() {"AreaCajon", "IDBodega=0&IDAreaCajon=0", "txtIDBodega,txtIDAreaCajon,txtNombre", "1,7700,Q7 Otro"},
                                          New String() {"PasilloCajon", "IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0", "txtIDBodega,txtIDAreaCajon,txtIDPasilloCajon,txtNombre", "1,7700,Q7P,Q7 Otro"},
                                          New String() {"Cajon", "IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0&IDLadoCajon=0&IDCajon=0", "txtIDBodega,txtIDAreaCajon,txtIDPasilloCajon,txtIDLadoCajon,txtIDCajon", "1,7700,Q7P,1,7701"}}
                N.Abre("/LORSANIX/Catalogos/" & Caso(0) & "_ABC.aspx?" & Caso(1))
                Dim Campos As String() = Caso(2).Split(","c)
                For I As Integer = 0 To Campos.Length - 1
                    N.Llena(N.Nombre(Campos(I)), Caso(3).Split(","c)(I))
                Next
                N.Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("Cannot insert duplicate key", N.Html)
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From " & Caso(0) & " Where IDBodega = 1 And IDAreaCajon = 7700"))
            Next
        Finally
            Limpia(LimpiaPatio)
        End Try
    End Sub
End Class
