Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of the operating rules (picking, docks and yard, appointments, locations, containers and
' document fields), each from its line in the system menu, through its list and its _ABC page.
Public Class ConfiguracionOperacionTests
    Inherits PruebaEnSitio

    Private Const UsuarioR7 As String = "R7USR"

    ' Warehouses 8701 to 8711, or to 8700 + Cuantas, ("Bodega R7 01" to "11") of company 1, each
    ' with its link to it.
    Private Shared Function BodegasR7(Optional ByVal Cuantas As Integer = 11) As String
        Dim Alta As String = ""
        For i As Integer = 1 To Cuantas
            Alta &= " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (" & (8700 + i) & ", 'Bodega R7 " & i.ToString("00") & "', 'Bodega R7');" &
                " Insert Into BodegaCompania (IDBodega, IDCompania) Values (" & (8700 + i) & ", 1);"
        Next
        Return Alta
    End Function

    ' Every row of the tag's warehouses (8700 to 8799), products (R7...) and labels (8700 to 8799).
    Private Shared ReadOnly LimpiaR7 As String = String.Join(";", Array.ConvertAll(New String() {"Bodega", "BodegaCompania", "ConfiguracionSurtidoPC",
        "ConfiguracionSurtido", "ConfiguracionAndenPatio", "ConfiguracionCita", "ConfiguracionUbicacion", "ConfiguracionUbicacionEtiq",
        "ConfiguracionContenedor", "ConfiguracionContenedorUbica", "ConfiguracionDocumentoIngreso", "ConfiguracionDocumentoSalida"},
        Function(Tabla) "Delete From " & Tabla & " Where IDBodega Between 8700 And 8799")) &
        "; Delete From Producto Where IDProducto Like 'R7%'; Delete From Etiqueta Where IDEtiqueta Between 8700 And 8799"

    ' Runs a test signed in as R7USR on the tag's rows: Limpia before and after, Alta before.
    Private Shared Sub ConDatos(ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(LimpiaR7)
        DatosPrueba.CreaUsuario(UsuarioR7)
        Try
            If Alta <> "" Then DB.EjecutaQuery(Alta)
            Prueba(DB, Navegador.Firmado(UsuarioR7))
        Finally
            DatosPrueba.BorraUsuario(UsuarioR7)
            DB.EjecutaQuery(LimpiaR7)
        End Try
    End Sub

    ' Opens the system menu and follows the line whose text is Texto, as the user clicks it, to the
    ' list page Lista.
    Private Shared Sub DesdeElMenu(ByVal N As Navegador, ByVal Texto As String, ByVal Lista As String)
        N.Abre("/LORSANIX/Menu/men_IndexSistema.aspx")
        Dim Liga As Match = Regex.Match(N.Html, "<a href=""([^""]*)"">" & Regex.Escape(Texto) & "</a>")
        Assert.True(Liga.Success, N.Texto)
        N.Abre(Liga.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
    End Sub

    ' Fills the fields Campos (id, value, ...) and clicks Aceptar; a field whose id starts with "!"
    ' posts back once filled, as its change does (AutoPostBack).
    Private Shared Sub LlenaYAcepta(ByVal N As Navegador, ByVal Campos As String())
        For i As Integer = 0 To Campos.Length - 1 Step 2
            N.Llena(N.Nombre(Campos(i).TrimStart("!"c)), Campos(i + 1))
            If Campos(i).StartsWith("!") Then N.Evento(N.Nombre(Campos(i).TrimStart("!"c)))
        Next
        N.Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' On the list Lista, Alta opens the _ABC page Abc in add mode, where the fields Alta are added
    ' (Consulta then reads Agregado); from the list searched by Campo = Valor the row's link to Liga
    ' opens it, Cambios are saved (back to the list, Consulta reads Guardado) and, opened again,
    ' Borrar deletes it (Consulta then finds nothing).
    Private Shared Sub AltaCambioYBorra(ByVal DB As DBNew_Class, ByVal N As Navegador, ByVal Lista As String, ByVal Abc As String,
                                        ByVal Alta As String(), ByVal Consulta As String, ByVal Agregado As String,
                                        ByVal Campo As String, ByVal Valor As String, ByVal Liga As String,
                                        ByVal Cambios As String(), ByVal Guardado As String)
        SigueBoton(N, "cmdAlta")
        Assert.Equal("Catalogos/" & Abc, N.Pagina)
        LlenaYAcepta(N, Alta)
        Assert.Contains("Información agregada", N.Html)
        Assert.Equal(Agregado, DB.ObtienePrimerDato(Consulta))
        N.Abre("/LORSANIX/Catalogos/" & Lista & ".aspx")
        Busca(N, Campo, Valor)
        SigueLiga(N, Liga)
        LlenaYAcepta(N, Cambios)
        Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
        Assert.Equal(Guardado, DB.ObtienePrimerDato(Consulta))
        Busca(N, Campo, Valor)
        SigueLiga(N, Liga)
        N.Clic(N.Nombre("cmdBorrar"))
        Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
        Assert.Equal("", DB.ObtienePrimerDato(Consulta))
    End Sub

    ' On the tag's warehouses and the row Existente, the _ABC page Abc in add mode is given Campos
    ' for the same key: the add is refused and Consulta still reads Antes.
    Private Shared Sub AltaDuplicadaRechazada(ByVal Existente As String, ByVal Abc As String, ByVal Campos As String(), ByVal Consulta As String, ByVal Antes As String)
        ConDatos(BodegasR7() & " " & Existente,
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/" & Abc)
                LlenaYAcepta(N, Campos)
                Assert.DoesNotContain("Información agregada", N.Html)
                Assert.Equal(Antes, DB.ObtienePrimerDato(Consulta))
            End Sub)
    End Sub

    ' One row a warehouse 8701 to 8711 of the table: Columnas and the values Valores after the
    ' warehouse and company 1.
    Private Shared Function UnaPorBodega(ByVal Tabla As String, ByVal Columnas As String, ByVal Valores As String) As String
        Dim Alta As String = BodegasR7()
        For i As Integer = 1 To 11
            Alta &= " Insert Into " & Tabla & " (IDBodega, IDCompania, " & Columnas & ") Values (" & (8700 + i) & ", 1, " & Valores & ");"
        Next
        Return Alta
    End Function

    ' From the menu, the restocking settings per product list searches the products of the
    ' user's warehouse 8701 by name, sorts by product both ways and pages by ten.
    <Fact>
    Public Sub SurtidoPorProductoListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        Dim Alta As String = BodegasR7()
        For i As Integer = 1 To 11
            Alta &= " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R7P" & i.ToString("00") & "', 'Producto R7 " & i.ToString("00") & "');" &
                " Insert Into ConfiguracionSurtidoPC (IDBodega, IDCompania, IDProducto) Values (8701, 1, 'R7P" & i.ToString("00") & "');"
        Next
        ConDatos(Alta,
            Sub(DB, N)
                DB.EjecutaQuery("Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('R7USR', 8701, 1, 'NO')")
                DesdeElMenu(N, "Configuración de surtido por producto", "ConfiguracionSurtidoPC")
                BuscaOrdenaYPagina(N, "Producto", "Producto R7", "IDProducto", "Producto R7 ")
            End Sub)
    End Sub

    ' The list shows only the warehouses the user is given: without warehouse 8701 its
    ' product settings are not listed.
    <Fact>
    Public Sub SurtidoPorProductoSoloDeLasBodegasDelUsuario()
        If EnOtroDominio() Then Return
        ConDatos(BodegasR7() & " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R7P01', 'Producto R7 01');" &
                 " Insert Into ConfiguracionSurtidoPC (IDBodega, IDCompania, IDProducto) Values (8701, 1, 'R7P01')",
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionSurtidoPC.aspx")
                Busca(N, "IDProducto", "R7P")
                Assert.DoesNotContain("Producto R7 01", N.Texto)
            End Sub)
    End Sub

    ' From the menu, the picking, dock and yard, and appointment settings
    ' lists (one row a warehouse 8701 to 8711) search the warehouses "Bodega R7", sort by warehouse
    ' both ways and page by ten.
    <Fact>
    Public Sub ListasPorBodegaBuscanOrdenanYPaginan()
        If EnOtroDominio() Then Return
        For Each Caso As String() In {New String() {"Configuración de surtido", "ConfiguracionSurtido", "IDTipoSalida, IDEstadoCalidad, IDTipoSurtido, IDEtiqueta, IDTipoEmbarque", "1, 'A', 2, 1, 1"},
                                      New String() {"Configuración de andenes y patios", "ConfiguracionAndenPatio", "IDTipoRecepcion, AsignaAndenEnIngreso", "1, 'SI'"},
                                      New String() {"Configuración de citas", "ConfiguracionCita", "IDTipoRecepcion, IDUnidadTiempo, TiempoTolerancia", "1, 1, 15"}}
            ConDatos(UnaPorBodega(Caso(1), Caso(2), Caso(3)),
                Sub(DB, N)
                    DesdeElMenu(N, Caso(0), Caso(1))
                    BuscaOrdenaYPagina(N, "Bodega", "Bodega R7", "IDBodega", "Bodega R7 ")
                End Sub)
        Next
    End Sub

    ' A setting whose warehouse is not linked to the company is not listed.
    <Fact>
    Public Sub ConfiguracionSinBodegaCompaniaNoSeLista()
        If EnOtroDominio() Then Return
        ConDatos(UnaPorBodega("ConfiguracionCita", "IDTipoRecepcion, IDUnidadTiempo", "1, 1") & " Delete From BodegaCompania Where IDBodega = 8701",
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionCita.aspx")
                Busca(N, "Bodega", "Bodega R7")
                Assert.Contains("Registros: 10", N.Texto)
                Assert.DoesNotContain("Bodega R7 01", N.Texto)
            End Sub)
    End Sub
    ' From the menu, the put-away location rules list searches the warehouses "Bodega R7",
    ' sorts by warehouse both ways and pages by ten; a rule is added, viewed, edited and deleted
    ' through ConfiguracionUbicacion_ABC.
    <Fact>
    Public Sub UbicacionListaAltaDetalleCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UnaPorBodega("ConfiguracionUbicacion", ColumnasUbicacion, "1, 1, 1, 'A', 1, 1, 1"),
            Sub(DB, N)
                DesdeElMenu(N, "Configuración de ubicación", "ConfiguracionUbicacion")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R7", "IDBodega", "Bodega R7 ")
                DB.EjecutaQuery("Delete From ConfiguracionUbicacion Where IDBodega = 8702")
                N.Abre("/LORSANIX/Catalogos/ConfiguracionUbicacion.aspx")
                AltaCambioYBorra(DB, N, "ConfiguracionUbicacion", "ConfiguracionUbicacion_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoIngreso=0&IDTipoContenedor=0&IDEstadoArmado=0&IDEstadoCalidad=0&IDUsoUbicacion=0",
                    AltaUbicacion, "Select Concat(IDTipoRangoUbicacion, '|', Prioridad) From ConfiguracionUbicacion Where IDBodega = 8702 And IDEstadoCalidad = 'Q'", "2|5",
                    "IDBodega", "8702", "IDUsoUbicacion=3", {"txtPrioridad", "7"}, "2|7")

                Busca(N, "IDBodega", "8701")
                SigueLiga(N, "&amp;Detalle=SI")
                Assert.Contains("Bodega R7 01", N.Html)
                Assert.DoesNotContain("id=""cmdAceptar""", N.Html)
                Assert.DoesNotContain("id=""cmdBorrar""", N.Html)
            End Sub)
    End Sub

    ' A rule whose keys are already set is not added twice: the page shows the database's
    ' refusal and the rule keeps its priority.
    <Fact>
    Public Sub UbicacionDuplicadaNoSeAgrega()
        If EnOtroDominio() Then Return
        AltaDuplicadaRechazada("Insert Into ConfiguracionUbicacion (IDBodega, IDCompania, " & ColumnasUbicacion & ") Values (8702, 1, 2, 1, 1, 'Q', 3, 2, 1)",
            "ConfiguracionUbicacion_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoIngreso=0&IDTipoContenedor=0&IDEstadoArmado=0&IDEstadoCalidad=0&IDUsoUbicacion=0",
            AltaUbicacion,
            "Select Prioridad From ConfiguracionUbicacion Where IDBodega = 8702", "1")
    End Sub

    ' From the menu, the location label settings list searches the warehouses "Bodega R7",
    ' sorts by warehouse both ways and pages by twenty; a setting is added, edited (its label) and
    ' deleted through ConfiguracionUbicacionEtiq_ABC.
    <Fact>
    Public Sub UbicacionEtiqListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = BodegasR7(21) & " Insert Into Etiqueta (IDEtiqueta, Nombre) Values (8700, 'Etiqueta R7');"
        For i As Integer = 1 To 21
            Alta &= " Insert Into ConfiguracionUbicacionEtiq (IDBodega, IDUsoUbicacion, IDTipoUbicacion, IDEtiqueta) Values (" & (8700 + i) & ", 1, 1, 1);"
        Next
        ConDatos(Alta,
            Sub(DB, N)
                DesdeElMenu(N, "Configuración de etiquetas de ubicación", "ConfiguracionUbicacionEtiq")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R7", "IDBodega", "Bodega R7 ", 21)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq.aspx")
                AltaCambioYBorra(DB, N, "ConfiguracionUbicacionEtiq", "ConfiguracionUbicacionEtiq_ABC.aspx?IDBodega=0&IDUsoUbicacion=0&IDTipoUbicacion=0",
                    {"txtIDBodega", "8702", "txtIDUsoUbicacion", "3", "txtIDTipoUbicacion", "2", "txtIDEtiqueta", "1"},
                    "Select IDEtiqueta From ConfiguracionUbicacionEtiq Where IDBodega = 8702 And IDUsoUbicacion = 3 And IDTipoUbicacion = 2", "1",
                    "IDBodega", "8702", "IDUsoUbicacion=3&amp;IDTipoUbicacion=2", {"txtIDEtiqueta", "8700"}, "8700")
            End Sub)
    End Sub

    ' A second label setting for the same warehouse, location use and type is refused and
    ' the first keeps its label.
    <Fact>
    Public Sub UbicacionEtiqDuplicadaNoSeAgrega()
        If EnOtroDominio() Then Return
        AltaDuplicadaRechazada("Insert Into ConfiguracionUbicacionEtiq (IDBodega, IDUsoUbicacion, IDTipoUbicacion, IDEtiqueta) Values (8702, 1, 1, 1)",
            "ConfiguracionUbicacionEtiq_ABC.aspx?IDBodega=0&IDUsoUbicacion=0&IDTipoUbicacion=0",
            {"txtIDBodega", "8702", "txtIDUsoUbicacion", "1", "txtIDTipoUbicacion", "1", "txtIDEtiqueta", "8700"},
            "Select IDEtiqueta From ConfiguracionUbicacionEtiq Where IDBodega = 8702", "1")
    End Sub

    ' From the menu, the container settings list (ConfiguracionContenedor.aspx, written
    ' here) searches the warehouses "Bodega R7", sorts by warehouse both ways and pages by ten; a
    ' setting is added, edited (its label) and deleted through ConfiguracionContenedor_ABC.
    <Fact>
    Public Sub ContenedorListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UnaPorBodega("ConfiguracionContenedor", "IDTipoContenedor, IDEtiqueta, MezclarOrigen", "1, 1, 'SI'") & " Insert Into Etiqueta (IDEtiqueta, Nombre) Values (8700, 'Etiqueta R7')",
            Sub(DB, N)
                DesdeElMenu(N, "Configuración de contenedores", "ConfiguracionContenedor")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R7", "IDBodega", "Bodega R7 ")
                N.Abre("/LORSANIX/Catalogos/ConfiguracionContenedor.aspx")
                AltaCambioYBorra(DB, N, "ConfiguracionContenedor", "ConfiguracionContenedor_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoContenedor=0",
                    {"txtIDBodega", "8702", "txtIDTipoContenedor", "-1", "txtIDEtiqueta", "1", "ddlMezclarDestino", "NO"},
                    "Select Concat(IDEtiqueta, '|', MezclarOrigen, '|', MezclarDestino, '|', AsociaArmadoCompleto) From ConfiguracionContenedor Where IDBodega = 8702 And IDTipoContenedor = -1", "1|SI|NO|NO",
                    "IDBodega", "8702", "IDTipoContenedor=-1", {"txtIDEtiqueta", "8700", "ddlAsociaArmadoCompleto", "SI"}, "8700|SI|NO|SI")
            End Sub)
    End Sub

    ' A second setting for the same warehouse, company and container type is refused and
    ' the first keeps its label.
    <Fact>
    Public Sub ContenedorDuplicadoNoSeAgrega()
        If EnOtroDominio() Then Return
        AltaDuplicadaRechazada("Insert Into ConfiguracionContenedor (IDBodega, IDCompania, IDTipoContenedor, IDEtiqueta) Values (8702, 1, 1, 1)",
            "ConfiguracionContenedor_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoContenedor=0",
            {"txtIDBodega", "8702", "txtIDTipoContenedor", "1", "txtIDEtiqueta", "9"},
            "Select IDEtiqueta From ConfiguracionContenedor Where IDBodega = 8702", "1")
    End Sub

    ' A setting with its label left empty is refused and not added.
    <Fact>
    Public Sub ContenedorSinEtiquetaNoSeAgrega()
        If EnOtroDominio() Then Return
        AltaDuplicadaRechazada("", "ConfiguracionContenedor_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoContenedor=0",
            {"txtIDBodega", "8702", "txtIDTipoContenedor", "1", "txtIDEtiqueta", ""},
            "Select Count(*) From ConfiguracionContenedor Where IDBodega = 8702", "0")
    End Sub

    ' From the menu, the inbound document field settings list (ConfiguracionDoctoIngreso.aspx,
    ' written here) searches the warehouses "Bodega R7", sorts by warehouse both ways and pages by
    ' ten; a field setting (note 2 of the document, with its default value) is added, edited and
    ' deleted through ConfiguracionDoctoIngreso_ABC.
    <Fact>
    Public Sub DoctoIngresoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UnaPorBodega("ConfiguracionDocumentoIngreso", "IDTipoIngreso, Entidad, Campo, Visible, Editable, Modificable, Obligatorio", "1, 'DocumentoIngreso', 'Nota1', 'SI', 'SI', 'SI', 'NO'"),
            Sub(DB, N)
                DesdeElMenu(N, "Configuración de documento de ingreso", "ConfiguracionDoctoIngreso")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R7", "IDBodega", "Bodega R7 ")
                N.Abre("/LORSANIX/Catalogos/ConfiguracionDoctoIngreso.aspx")
                AltaCambioYBorra(DB, N, "ConfiguracionDoctoIngreso", "ConfiguracionDoctoIngreso_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoIngreso=0&Entidad=0&Campo=0",
                    {"txtIDBodega", "8702", "txtIDTipoIngreso", "2", "!ddlCampo", "Nota2", "txtCadena", "Nota R7", "ddlObligatorio", "SI"},
                    "Select Concat(ValorDefault, '|', Obligatorio) From ConfiguracionDocumentoIngreso Where IDBodega = 8702 And IDTipoIngreso = 2 And Campo = 'Nota2'", "Nota R7|SI",
                    "IDBodega", "8702", "Campo=Nota2", {"txtCadena", "Otra R7", "ddlObligatorio", "NO"}, "Otra R7|NO")
            End Sub)
    End Sub

    ' A second setting of the same document field for the warehouse and receipt type is
    ' refused and the first keeps its default value.
    <Fact>
    Public Sub DoctoIngresoDuplicadoNoSeAgrega()
        If EnOtroDominio() Then Return
        AltaDuplicadaRechazada("Insert Into ConfiguracionDocumentoIngreso (IDBodega, IDCompania, IDTipoIngreso, Entidad, Campo, ValorDefault) Values (8702, 1, 2, 'DocumentoIngreso', 'Nota2', 'Nota R7')",
            "ConfiguracionDoctoIngreso_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoIngreso=0&Entidad=0&Campo=0",
            {"txtIDBodega", "8702", "txtIDTipoIngreso", "2", "!ddlCampo", "Nota2", "txtCadena", "Otra R7"},
            "Select ValorDefault From ConfiguracionDocumentoIngreso Where IDBodega = 8702", "Nota R7")
    End Sub

    ' After a field setting of warehouse 8702 is added with a default (the destination, the
    ' first field), the next one added on the same page, for another receipt type, has no default.
    <Fact>
    Public Sub DoctoIngresoSegundaAltaSinValorAnterior()
        If EnOtroDominio() Then Return
        ConDatos(BodegasR7(2),
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionDoctoIngreso_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoIngreso=0&Entidad=0&Campo=0")
                LlenaYAcepta(N, {"txtIDBodega", "8702", "txtIDTipoIngreso", "1", "txtCadena", "Y1D"})
                Assert.Contains("Información agregada", N.Html)
                LlenaYAcepta(N, {"txtIDBodega", "8702", "txtIDTipoIngreso", "2"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("[Y1D]", DB.ObtienePrimerDato("Select Concat('[', Coalesce(ValorDefault, ''), ']') From ConfiguracionDocumentoIngreso Where IDBodega = 8702 And IDTipoIngreso = 1"))
                Assert.Equal("[]", DB.ObtienePrimerDato("Select Concat('[', Coalesce(ValorDefault, ''), ']') From ConfiguracionDocumentoIngreso Where IDBodega = 8702 And IDTipoIngreso = 2"))
            End Sub)
    End Sub

    ' From the menu, the container type to location use rules list searches the warehouses
    ' "Bodega R7", sorts by warehouse both ways and pages by ten; a rule is added, viewed, edited
    ' and deleted through ConfiguracionContenedorUbicaUbica_ABC.
    <Fact>
    Public Sub ContenedorUbicaListaAltaDetalleCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UnaPorBodega("ConfiguracionContenedorUbica", "IDTipoContenedor, IDUsoUbicacion, Prioridad", "1, 1, 1"),
            Sub(DB, N)
                DesdeElMenu(N, "Configuración de contenedor por uso de ubicación", "ConfiguracionContenedorUbica")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R7", "IDBodega", "Bodega R7 ")
                N.Abre("/LORSANIX/Catalogos/ConfiguracionContenedorUbica.aspx")
                AltaCambioYBorra(DB, N, "ConfiguracionContenedorUbica", "ConfiguracionContenedorUbicaUbica_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoContenedor=0&IDUsoUbicacion=0",
                    {"txtIDBodega", "8702", "txtIDTipoContenedor", "1", "txtIDUsoUbicacion", "3", "txtPrioridad", "4"},
                    "Select Prioridad From ConfiguracionContenedorUbica Where IDBodega = 8702 And IDUsoUbicacion = 3", "4",
                    "IDBodega", "8702", "IDUsoUbicacion=3", {"txtPrioridad", "6"}, "6")

                Busca(N, "IDBodega", "8701")
                SigueLiga(N, "&amp;Detalle=SI")
                Assert.Contains("Bodega R7 01", N.Html)
                Assert.DoesNotContain("id=""cmdAceptar""", N.Html)
            End Sub)
    End Sub

    ' A second rule for the same warehouse, company, container type and location use is
    ' refused and the first keeps its priority.
    <Fact>
    Public Sub ContenedorUbicaDuplicadaNoSeAgrega()
        If EnOtroDominio() Then Return
        AltaDuplicadaRechazada("Insert Into ConfiguracionContenedorUbica (IDBodega, IDCompania, IDTipoContenedor, IDUsoUbicacion, Prioridad) Values (8702, 1, 1, 3, 1)",
            "ConfiguracionContenedorUbicaUbica_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoContenedor=0&IDUsoUbicacion=0",
            {"txtIDBodega", "8702", "txtIDTipoContenedor", "1", "txtIDUsoUbicacion", "3", "txtPrioridad", "9"},
            "Select Prioridad From ConfiguracionContenedorUbica Where IDBodega = 8702", "1")
    End Sub

    ' From the menu, the outbound document field settings list searches the warehouses
    ' "Bodega R7", sorts by warehouse both ways and pages by ten; a field setting (note 1 of the
    ' document, with its default value) is added, edited and deleted through ConfiguracionDoctoSalida_ABC.
    <Fact>
    Public Sub DoctoSalidaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UnaPorBodega("ConfiguracionDocumentoSalida", "IDTipoSalida, Entidad, Campo, Visible, Editable, Modificable, Obligatorio", "1, 'DocumentoSalida', 'Nota1', 'SI', 'SI', 'SI', 'NO'"),
            Sub(DB, N)
                DesdeElMenu(N, "Configuración de documento de salida", "ConfiguracionDoctoSalida")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R7", "IDBodega", "Bodega R7 ")
                N.Abre("/LORSANIX/Catalogos/ConfiguracionDoctoSalida.aspx")
                AltaCambioYBorra(DB, N, "ConfiguracionDoctoSalida", "ConfiguracionDoctoSalida_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoSalida=0&Entidad=0&Campo=0",
                    {"txtIDBodega", "8702", "txtIDTipoSalida", "2", "!ddlCampo", "Nota2", "txtCadena", "Nota R7", "ddlObligatorio", "SI"},
                    "Select Concat(ValorDefault, '|', Obligatorio) From ConfiguracionDocumentoSalida Where IDBodega = 8702 And IDTipoSalida = 2 And Campo = 'Nota2'", "Nota R7|SI",
                    "IDBodega", "8702", "Campo=Nota2", {"txtCadena", "Otra R7", "ddlObligatorio", "NO"}, "Otra R7|NO")
            End Sub)
    End Sub

    ' A second setting of the same document field for the warehouse and exit type is refused
    ' and the first keeps its default value.
    <Fact>
    Public Sub DoctoSalidaDuplicadaNoSeAgrega()
        If EnOtroDominio() Then Return
        AltaDuplicadaRechazada("Insert Into ConfiguracionDocumentoSalida (IDBodega, IDCompania, IDTipoSalida, Entidad, Campo, ValorDefault) Values (8702, 1, 2, 'DocumentoSalida', 'Nota2', 'Nota R7')",
            "ConfiguracionDoctoSalida_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoSalida=0&Entidad=0&Campo=0",
            {"txtIDBodega", "8702", "txtIDTipoSalida", "2", "!ddlCampo", "Nota2", "txtCadena", "Otra R7"},
            "Select ValorDefault From ConfiguracionDocumentoSalida Where IDBodega = 8702", "Nota R7")
    End Sub

    ' The outbound document field settings page, opened to add, offers each entity once.
    <Fact>
    Public Sub DoctoSalidaOfreceCadaEntidadUnaVez()
        If EnOtroDominio() Then Return
        ConDatos("",
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionDoctoSalida_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoSalida=0&Entidad=0&Campo=0")
                Dim Lista As String = Regex.Match(N.Html, "<select[^>]*ddlEntidad[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
                Assert.Equal("DocumentoSalida,DetalleSalida", String.Join(",", Regex.Matches(Lista, ">([^<]*)</option>").Cast(Of Match)().Select(Function(M) M.Groups(1).Value)))
            End Sub)
    End Sub

    ' A rule's range type is edited with its priority, and both are saved.
    <Fact>
    Public Sub UbicacionCambiaTipoRango()
        If EnOtroDominio() Then Return
        ConDatos(BodegasR7(2) & " Insert Into ConfiguracionUbicacion (IDBodega, IDCompania, " & ColumnasUbicacion & ") Values (8702, 1, 1, 1, 1, 'A', 1, 1, 1)",
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionUbicacion_ABC.aspx?IDBodega=8702&IDCompania=1&IDTipoIngreso=1&IDTipoContenedor=1&IDEstadoArmado=1&IDEstadoCalidad=A&IDUsoUbicacion=1")
                LlenaYAcepta(N, {"txtIDTipoRangoUbicacion", "2", "txtPrioridad", "3"})
                Assert.Equal("2|3", DB.ObtienePrimerDato("Select Concat(IDTipoRangoUbicacion, '|', Prioridad) From ConfiguracionUbicacion Where IDBodega = 8702"))
            End Sub)
    End Sub

    ' A label setting saved with its label left empty is refused with a message, not an
    ' error page.
    <Fact>
    Public Sub UbicacionEtiqSinEtiquetaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(BodegasR7(2),
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq_ABC.aspx?IDBodega=0&IDUsoUbicacion=0&IDTipoUbicacion=0")
                LlenaYAcepta(N, {"txtIDBodega", "8702", "txtIDUsoUbicacion", "1", "txtIDTipoUbicacion", "1", "txtIDEtiqueta", ""})
                Assert.Contains("Etiqueta inválida", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDEtiqueta From ConfiguracionUbicacionEtiq Where IDBodega = 8702"))
            End Sub)
    End Sub

    Private Const ColumnasUbicacion As String = "IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad"
    Private Shared ReadOnly AltaUbicacion As String() = {"txtIDBodega", "8702", "txtIDTipoIngreso", "2", "txtIDTipoContenedor", "1", "txtIDEstadoArmado", "1",
        "txtIDEstadoCalidad", "q", "txtIDUsoUbicacion", "3", "txtIDTipoRangoUbicacion", "2", "txtPrioridad", "5"}
End Class
