Imports System.Configuration
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of packing rules, ABC rotation, picking aisles, product labels and the product-code
' change, each from its line in the catalogue menu, through its list and its _ABC page.
Public Class ProductosSurtidoTests
    Inherits PruebaEnSitio

    Private Const UsuarioR3 As String = "R3USR"

    ' Runs a test as its own user R3USR on its own rows: Limpia before and after, Alta before.
    Private Shared Sub ConDatos(ByVal Limpia As String, ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(UsuarioR3)
        Try
            If Alta <> "" Then DB.EjecutaQuery(Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario(UsuarioR3)
        End Try
    End Sub

    ' The page Pagina of the catalogues opened as R3USR.
    Private Shared Function Abre(ByVal Pagina As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(UsuarioR3)
        N.Abre("/LORSANIX/Catalogos/" & Pagina)
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Fills on the _ABC page Pagina the fields Campos (id, value, ...) of a row whose key is taken:
    ' the database refuses it, the page shows the error and no "Información agregada", and Consulta
    ' still reads Guardado.
    Private Shared Sub RepetidoNoSeAgrega(ByVal DB As DBNew_Class, ByVal Pagina As String, ByVal Consulta As String, ByVal Guardado As String, ByVal ParamArray Campos As String())
        Dim N As Navegador = Abre(Pagina)
        LlenaYAcepta(N, Campos)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("showErrorScript('Error'", N.Html)
        Assert.DoesNotContain("Información agregada", N.Html)
        Assert.Equal(Guardado, DB.ObtienePrimerDato(Consulta))
    End Sub

#Region "Rotaciones ABC"

    Private Const LimpiaRotacionR3 As String = "Delete From RotacionABC Where IDRotacionABC Between 8300 And 8399"

    Private Shared Function RotacionR3(ByVal IDRotacionABC As Integer, ByVal Nombre As String) As String
        Return "Insert Into RotacionABC (IDRotacionABC, Nombre, ConteoXCiclo, Dispersion, Trabajo, Nmonico) Values (" & IDRotacionABC & ", '" & Nombre & "', 4, 2, 1.5, 'R3');"
    End Function

    ' From the menu, the ABC rotation list searches by name, sorts by name both ways and pages
    ' by ten; a class is added (the page then proposes the next number), edited and deleted through
    ' RotacionABC_ABC.
    <Fact>
    Public Sub RotacionesABCListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= RotacionR3(8300 + i, "R3 Rotacion " & i.ToString("00"))
        Next
        ConDatos(LimpiaRotacionR3, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR3, "Rotaciones ABC", "RotacionABC")
                BuscaOrdenaYPagina(N, "Nombre", "R3 Rotacion", "Nombre", "R3 Rotacion ")

                AltaDesdeLista(N, "RotacionABC_ABC.aspx?IDRotacionABC=0", "txtID", "8320", "txtNombre", "R3 Nueva",
                    "txtConteoXCiclo", "6", "txtDispersion", "3", "txtTrabajo", "2.5", "txtNmonico", "R3N")
                Assert.Equal("R3 Nueva|6|3|2.5|R3N", DB.ObtienePrimerDato("Select Concat(Nombre, '|', ConteoXCiclo, '|', Dispersion, '|', Trabajo, '|', Nmonico) From RotacionABC Where IDRotacionABC = 8320"))
                Assert.Equal("8321", N.Valor("txtID"))

                CambiaYBorra(DB, N, "RotacionABC", "IDRotacionABC", "8320", "RotacionABC_ABC.aspx?IDRotacionABC=8320", "R3 Nueva",
                    "Select Concat(Nombre, '|', ConteoXCiclo) From RotacionABC Where IDRotacionABC = 8320", "R3 Cambiada|8",
                    "txtNombre", "R3 Cambiada", "txtConteoXCiclo", "8")
            End Sub)
    End Sub

    ' A rotation number already stored is refused by the database and shown; the stored class
    ' keeps its name.
    <Fact>
    Public Sub RotacionABCRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaRotacionR3, RotacionR3(8301, "R3 Rotacion 01"),
            Sub(DB)
                RepetidoNoSeAgrega(DB, "RotacionABC_ABC.aspx?IDRotacionABC=0", "Select Nombre From RotacionABC Where IDRotacionABC = 8301", "R3 Rotacion 01",
                    "txtID", "8301", "txtNombre", "R3 Otra", "txtConteoXCiclo", "1", "txtDispersion", "1", "txtTrabajo", "1", "txtNmonico", "R3O")
            End Sub)
    End Sub

    ' A class whose work field is left empty is refused with a message on the form (no
    ' server error); nothing is stored.
    <Fact>
    Public Sub RotacionABCSinTrabajoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaRotacionR3, "",
            Sub(DB)
                RepetidoNoSeAgrega(DB, "RotacionABC_ABC.aspx?IDRotacionABC=0", "Select Count(*) From RotacionABC Where IDRotacionABC = 8330", "0",
                    "txtID", "8330", "txtNombre", "R3 Sin Trabajo", "txtConteoXCiclo", "1", "txtDispersion", "1", "txtTrabajo", "", "txtNmonico", "R3S")
            End Sub)
    End Sub

#End Region

#Region "Rotación por sector"

    ' Warehouse 8300 with building 8300, area 1 and sector 1, and the ABC classes 8301 to 8312.
    Private Shared Function BodegaR3() As String
        Dim Alta As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8300, 'Bodega R3', 'Bodega R3');" &
            " Insert Into Nave (IDBodega, IDNave, Nombre) Values (8300, 8300, 'Nave R3'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (8300, 8300, 1, 'Area R3');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (8300, 8300, 1, 1, 'Sector R3');"
        For i As Integer = 1 To 12
            Alta &= RotacionR3(8300 + i, "R3 Rotacion " & i.ToString("00"))
        Next
        Return Alta
    End Function
    Private Const LimpiaBodegaR3 As String = LimpiaRotacionR3 & "; Delete From RotacionSector Where IDBodega = 8300; Delete From Bodega Where IDBodega = 8300;" &
        " Delete From Nave Where IDBodega = 8300; Delete From Area Where IDBodega = 8300; Delete From Sector Where IDBodega = 8300"

    ' From the menu, the rotation-per-sector list searches warehouse 8300, sorts by capacity
    ' both ways and pages by ten; a class's sector is added, edited and deleted through
    ' RotacionSector_ABC, and deleting it leaves the ABC class in place.
    <Fact>
    Public Sub RotacionPorSectorListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = BodegaR3()
        For i As Integer = 1 To 11
            Alta &= " Insert Into RotacionSector (IDRotacionABC, IDBodega, IDNave, IDArea, IDSector, Capacidad, Prioridad) Values (" & (8300 + i) & ", 8300, 8300, 1, 1, '" & (8300 + i) & "', '1');"
        Next
        ConDatos(LimpiaBodegaR3, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR3, "Rotación por sector", "RotacionSector")
                BuscaOrdenaYPagina(N, "IDBodega", "8300", "Capacidad", "83")

                AltaDesdeLista(N, "RotacionSector_ABC.aspx?IDRotacionABC=0", "txtIDRotacionABC", "8312", "txtIDBodega", "8300",
                    "txtIDNave", "8300", "txtIDArea", "1", "txtIDSector", "1", "txtCapacidad", "50", "txtPrioridad", "2")
                Assert.Equal("8300|50|2", DB.ObtienePrimerDato("Select Concat(IDBodega, '|', Capacidad, '|', Prioridad) From RotacionSector Where IDRotacionABC = 8312"))

                CambiaYBorra(DB, N, "RotacionSector", "IDRotacionABC", "8312", "RotacionSector_ABC.aspx?IDRotacionABC=8312", "Sector R3",
                    "Select Concat(Capacidad, '|', Prioridad) From RotacionSector Where IDRotacionABC = 8312", "70|3",
                    "txtCapacidad", "70", "txtPrioridad", "3")
                Assert.Equal("R3 Rotacion 12", DB.ObtienePrimerDato("Select Nombre From RotacionABC Where IDRotacionABC = 8312"))
            End Sub)
    End Sub

#End Region

#Region "Criterios de empaque"

    ' The products R3P01 to R3P(Cuantos) of company 1, named "Producto R3 01" and on.
    Private Shared Function ProductosR3(ByVal Cuantos As Integer) As String
        Dim Alta As String = ""
        For i As Integer = 1 To Cuantos
            Alta &= " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R3P" & i.ToString("00") & "', 'Producto R3 " & i.ToString("00") & "');"
        Next
        Return Alta
    End Function

    ' Packaging type 8300 and the products R3P01 to R3P12 of company 1.
    Private Shared Function EmpaqueR3() As String
        Return "Insert Into TipoEmpaque (IDTipoEmpaque, Nombre) Values (8300, 'Empaque R3');" & ProductosR3(12)
    End Function
    Private Const LimpiaEmpaqueR3 As String = "Delete From CriterioEmpaque Where IDTipoEmpaque = 8300; Delete From TipoEmpaque Where IDTipoEmpaque = 8300;" &
        " Delete From Producto Where IDProducto Like 'R3%'"

    Private Shared Function CriterioR3(ByVal IDProducto As String) As String
        Return " Insert Into CriterioEmpaque (IDTipoEmpaque, IDCompania, IDProducto, MezclarProducto, MezclarLote, MezclarEstadoCalidad) Values (8300, 1, '" & IDProducto & "', 'SI', 'SI', 'NO');"
    End Function

    ' From the menu, the packing-rule list searches packaging type 8300, sorts by product both
    ' ways and pages by ten; a product's rule is added, edited and deleted through CriterioEmpaque_ABC.
    <Fact>
    Public Sub CriteriosDeEmpaqueListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = EmpaqueR3()
        For i As Integer = 1 To 11
            Alta &= CriterioR3("R3P" & i.ToString("00"))
        Next
        ConDatos(LimpiaEmpaqueR3, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR3, "Criterios de empaque", "CriterioEmpaque")
                BuscaOrdenaYPagina(N, "IDTipoEmpaque", "8300", "IDProducto", "R3P")

                AltaDesdeLista(N, "CriterioEmpaque_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoEmpaque=0&IDProducto=0",
                    "txtIDTipoEmpaque", "8300", "txtIDProducto", "R3P12", "ddlMezclarProducto", "NO", "ddlMezclarLote", "SI", "ddlMezclarEstadoCalidad", "NO")
                Assert.Equal("NO|SI|NO", DB.ObtienePrimerDato("Select Concat(MezclarProducto, '|', MezclarLote, '|', MezclarEstadoCalidad) From CriterioEmpaque Where IDTipoEmpaque = 8300 And IDCompania = 1 And IDProducto = 'R3P12'"))

                CambiaYBorra(DB, N, "CriterioEmpaque", "IDProducto", "R3P12", "CriterioEmpaque_ABC.aspx?IDTipoEmpaque=8300&amp;IDCompania=1&amp;IDProducto=R3P12", "Producto R3 12",
                    "Select Concat(MezclarProducto, '|', MezclarLote) From CriterioEmpaque Where IDTipoEmpaque = 8300 And IDCompania = 1 And IDProducto = 'R3P12'", "SI|NO",
                    "ddlMezclarProducto", "SI", "ddlMezclarLote", "NO")
            End Sub)
    End Sub

    ' A second rule for the same packaging type and product is refused by the database and
    ' shown; the stored rule keeps its choices.
    <Fact>
    Public Sub CriterioDeEmpaqueRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaEmpaqueR3, EmpaqueR3() & CriterioR3("R3P01"),
            Sub(DB)
                RepetidoNoSeAgrega(DB, "CriterioEmpaque_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoEmpaque=0&IDProducto=0",
                    "Select Concat(MezclarProducto, '|', MezclarEstadoCalidad) From CriterioEmpaque Where IDTipoEmpaque = 8300 And IDProducto = 'R3P01'", "SI|NO",
                    "txtIDTipoEmpaque", "8300", "txtIDProducto", "R3P01", "ddlMezclarProducto", "NO", "ddlMezclarLote", "NO", "ddlMezclarEstadoCalidad", "SI")
            End Sub)
    End Sub

#End Region

#Region "Pasillos de surtido"

    ' Warehouse 8300's aisle P1 with the locations 8301 to 8312 of fixed picking (use 2) and multiple
    ' type (2), 8313 of fixed picking but simple type (1) and 8314 of general storage (use 1); the
    ' products R3P01 to R3P13 and the picking criteria of R3P01 to R3P12 (no piece movements).
    Private Shared Function UbicacionesR3() As String
        Dim Alta As String = BodegaR3() & ProductosR3(13) &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (8300, 8300, 1, 1, 'P1', 'Pasillo R3');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (8300, 8300, 1, 1, 'P1', 1);" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (8300, 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (8300, 'Grupo R3');"
        For IDUbicacion As Integer = 8301 To 8314
            Alta &= " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
                " Values (8300, " & IDUbicacion & ", 8300, 1, 1, 'P1', 1, 1, 8300, 8300, " & If(IDUbicacion = 8314, 1, 2) & ", " & If(IDUbicacion = 8313, 1, 2) & ", 1, 1, " & (IDUbicacion - 8300) & ", 100, 'R3-" & IDUbicacion & "');"
        Next
        For i As Integer = 1 To 12
            Alta &= CriterioSurtidoR3("R3P" & i.ToString("00"), "NO")
        Next
        Return Alta
    End Function
    Private Const LimpiaUbicacionesR3 As String = LimpiaBodegaR3 & "; Delete From Pasillo Where IDBodega = 8300; Delete From Lado Where IDBodega = 8300;" &
        " Delete From Ubicacion Where IDBodega = 8300; Delete From Volumen Where IDVolumen = 8300; Delete From GrupoUbicacion Where IDGrupoUbicacion = 8300;" &
        " Delete From PasilloSurtido Where IDBodega = 8300; Delete From CriterioSurtido Where IDProducto Like 'R3%'; Delete From Producto Where IDProducto Like 'R3%'"

    Private Shared Function CriterioSurtidoR3(ByVal IDProducto As String, ByVal GeneraMovPiezas As String) As String
        Return " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio," &
            " AplicaLote, LoteObligatorio, AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, GeneraMovPiezas, VerificaProductoSurtido," &
            " VerificaProductoCarga, Pesar, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido)" &
            " Values (1, '" & IDProducto & "', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', '" & GeneraMovPiezas & "', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');"
    End Function

    Private Shared Function PasilloSurtidoR3(ByVal IDUbicacion As Integer, ByVal IDProducto As String, ByVal IDTipoReposicion As Integer) As String
        Return " Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, IDTipoReposicion, Minimo, Reordenar, Prioridad, DisponibleSurtido)" &
            " Values (8300, " & IDUbicacion & ", 1, '" & IDProducto & "', " & IDTipoReposicion & ", 1, 2, 1, 'SI');"
    End Function

    Private Const AltaPasilloR3 As String = "PasilloSurtido_ABC.aspx?IDBodega=0&IDUbicacion=0&IDCompania=0&IDProducto=0"

    ' From the menu, the picking-aisle list searches warehouse 8300, sorts by product both
    ' ways and pages by ten; a product's fixed pick location is added, edited and deleted through
    ' PasilloSurtido_ABC.
    <Fact>
    Public Sub PasillosDeSurtidoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = UbicacionesR3()
        For i As Integer = 1 To 11
            Alta &= PasilloSurtidoR3(8300 + i, "R3P" & i.ToString("00"), 2)
        Next
        ConDatos(LimpiaUbicacionesR3, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR3, "Pasillos de surtido", "PasilloSurtido")
                BuscaOrdenaYPagina(N, "IDBodega", "8300", "IDProducto", "R3P")

                AltaDesdeLista(N, AltaPasilloR3, "txtIDBodega", "8300", "txtIDUbicacion", "8312", "txtIDProducto", "R3P12",
                    "txtIDTipoReposicion", "2", "txtMinimo", "5", "txtReordenar", "10", "txtPrioridad", "1", "ddlDisponibleSurtido", "NO")
                Assert.Equal("2|5|10|1|NO", DB.ObtienePrimerDato("Select Concat(IDTipoReposicion, '|', Minimo, '|', Reordenar, '|', Prioridad, '|', DisponibleSurtido) From PasilloSurtido Where IDBodega = 8300 And IDUbicacion = 8312 And IDProducto = 'R3P12'"))

                CambiaYBorra(DB, N, "PasilloSurtido", "IDUbicacion", "8312", "PasilloSurtido_ABC.aspx?IDBodega=8300&amp;IDUbicacion=8312&amp;IDCompania=1&amp;IDProducto=R3P12", "Producto R3 12",
                    "Select Concat(Minimo, '|', DisponibleSurtido) From PasilloSurtido Where IDBodega = 8300 And IDUbicacion = 8312 And IDProducto = 'R3P12'", "7|SI",
                    "txtMinimo", "7", "ddlDisponibleSurtido", "SI")
            End Sub)
    End Sub

    ' A fixed pick location is added only for a product with a picking criterion, on a
    ' location of fixed-picking use that is not of the simple type; each refusal is shown and
    ' nothing is stored.
    <Fact>
    Public Sub PasilloDeSurtidoPideCriterioYUbicacionDeSurtidoFijo()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaUbicacionesR3, UbicacionesR3(),
            Sub(DB)
                For Each Caso As String() In {New String() {"8301", "R3P13", "faltar criterio de surtido"},
                                              New String() {"8313", "R3P01", "el tipo de ubicacion es simple"},
                                              New String() {"8314", "R3P01", "no es de uso surtido fijo"}}
                    Dim N As Navegador = Abre(AltaPasilloR3)
                    LlenaYAcepta(N, {"txtIDBodega", "8300", "txtIDUbicacion", Caso(0), "txtIDProducto", Caso(1),
                        "txtIDTipoReposicion", "2", "txtMinimo", "5", "txtReordenar", "10", "txtPrioridad", "1"})
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Caso(2), N.Html)
                Next
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From PasilloSurtido Where IDBodega = 8300"))
            End Sub)
    End Sub

    ' For a product that makes piece movements, its only piece location (replenished by
    ' piece, type 3) is neither deleted nor changed to another replenishment type.
    <Fact>
    Public Sub PasilloDePiezasNoSeBorraNiCambiaDeTipo()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaUbicacionesR3, UbicacionesR3() & CriterioSurtidoR3("R3P13", "SI") & PasilloSurtidoR3(8305, "R3P13", 3),
            Sub(DB)
                Const Pagina As String = "PasilloSurtido_ABC.aspx?IDBodega=8300&IDUbicacion=8305&IDCompania=1&IDProducto=R3P13"
                Dim N As Navegador = Abre(Pagina)
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Contains("No se puede eliminar la ubicacion de pasillo de surtido", N.Html)
                N = Abre(Pagina)
                N.Llena(N.Nombre("txtIDTipoReposicion"), "2").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("No se puede modificar la ubicacion de pasillo de surtido", N.Html)
                Assert.Equal("3", DB.ObtienePrimerDato("Select IDTipoReposicion From PasilloSurtido Where IDBodega = 8300 And IDUbicacion = 8305 And IDProducto = 'R3P13'"))
            End Sub)
    End Sub

    ' Warehouse 4800 with the fixed-picking locations 4801 (replenished by piece, type 3) and 4802
    ' (by set, type 1) of product J7P01, which makes piece movements.
    Private Const PiezasJ7 As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (4800, 'Bodega J7', 'Bodega J7');" &
        " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'J7P01', 'Producto J7');" &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (4800, 4801, 4800, 1, 1, 'P1', 1, 1, 4800, 4800, 2, 2, 1, 1, 1, 100, 'J7-4801'), (4800, 4802, 4800, 1, 1, 'P1', 1, 1, 4800, 4800, 2, 2, 1, 1, 2, 100, 'J7-4802');" &
        " Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, IDTipoReposicion, Minimo, Reordenar, Prioridad, DisponibleSurtido)" &
        " Values (4800, 4801, 1, 'J7P01', 3, 1, 2, 1, 'SI'), (4800, 4802, 1, 'J7P01', 1, 1, 2, 2, 'SI');"
    Private Const LimpiaPiezasJ7 As String = "Delete From PasilloSurtido Where IDBodega = 4800; Delete From Ubicacion Where IDBodega = 4800; Delete From Bodega Where IDBodega = 4800;" &
        " Delete From CriterioSurtido Where IDProducto Like 'J7%'; Delete From Producto Where IDProducto Like 'J7%'"

    ' The piece location is not deleted either when its type box was changed on the page
    ' before Borrar.
    <Fact>
    Public Sub PasilloDePiezasNoSeBorraConOtroTipoEnPantalla()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J7USR", LimpiaPiezasJ7, PiezasJ7 & CriterioSurtidoR3("J7P01", "SI"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado("J7USR")
                N.Abre("/LORSANIX/Catalogos/PasilloSurtido_ABC.aspx?IDBodega=4800&IDUbicacion=4801&IDCompania=1&IDProducto=J7P01")
                N.Llena(N.Nombre("txtIDTipoReposicion"), "2").Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("No se puede eliminar la ubicacion de pasillo de surtido", N.Html)
                Assert.Equal("3", DB.ObtienePrimerDato("Select IDTipoReposicion From PasilloSurtido Where IDBodega = 4800 And IDUbicacion = 4801"))
            End Sub)
    End Sub

    ' For a product that makes piece movements, a location not replenished by piece changes
    ' to another type that is not by piece either.
    <Fact>
    Public Sub PasilloQueNoEsDePiezasCambiaDeTipo()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J7USR", LimpiaPiezasJ7, PiezasJ7 & CriterioSurtidoR3("J7P01", "SI"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado("J7USR")
                N.Abre("/LORSANIX/Catalogos/PasilloSurtido_ABC.aspx?IDBodega=4800&IDUbicacion=4802&IDCompania=1&IDProducto=J7P01")
                N.Llena(N.Nombre("txtIDTipoReposicion"), "2").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("No se puede modificar", N.Html)
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDTipoReposicion From PasilloSurtido Where IDBodega = 4800 And IDUbicacion = 4802"))
            End Sub)
    End Sub

#End Region

#Region "Etiquetas de producto"

    ' The products R3P01 to R3P03 of company 1, of type 8300 and its catalogues, each with the label
    ' 8300 (a start line and its name) in its configuration of warehouse 1.
    Private Const EtiquetasR3 As String = "Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values (8300, 1, 'Tipo R3');" &
        " Insert Into LineaVenta (IDLineaVenta, Nombre) Values (8300, 'Linea R3');" &
        " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida) Values (8300, 1, 1);" &
        " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, Nombre) Values (8300, 'Definicion R3');" &
        " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (8300, 0, 0);" &
        " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (8300, 'Producto R3', 6, '.txt');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (8300, 1, NULL, 'SI', '^XA');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (8300, 2, 'NombreProducto', 'SI', '^FD');" &
        " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, SeEmpaca, Etiqueta)" &
        " Select 1, Concat('R3P0', n), 8300, 8300, 8300, 8300, 8300, 1, Concat('Producto R3 0', n), 'NO', 'SI' From (Select 1 As n Union All Select 2 Union All Select 3) As T;" &
        " Insert Into ConfiguracionProducto (IDBodega, IDCompania, IDProducto, IDEtiqueta) Select 1, 1, IDProducto, 8300 From Producto Where IDProducto Like 'R3P0%'"
    Private Const LimpiaEtiquetasR3 As String = "Delete From ConfiguracionProducto Where IDProducto Like 'R3%'; Delete From Producto Where IDProducto Like 'R3%';" &
        " Delete From TipoProducto Where IDTipoProducto = 8300; Delete From LineaVenta Where IDLineaVenta = 8300;" &
        " Delete From UnidadProducto Where IDUnidadProducto = '8300'; Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 8300;" &
        " Delete From Caducidad Where IDCaducidad = 8300; Delete From Etiqueta Where IDEtiqueta = 8300; Delete From DetalleEtiqueta Where IDEtiqueta = 8300"

    ' From the menu, the label page filters the products of type 8300 and sorts them by name
    ' both ways; printing with no row ticked asks for one, and with two rows ticked (one and two
    ' copies) writes one file to strRutaEtiqueta with their labels.
    <Fact>
    Public Sub EtiquetasDeProductoFiltraYMarcaRenglones()
        If EnOtroDominio() Then Return
        Dim Carpeta As String = ConfigurationSettings.AppSettings("strRutaEtiqueta")
        Dim BorraArchivos As Action = Sub()
                                          For Each Viejo As String In Directory.GetFiles(Carpeta, UsuarioR3 & "Producto*")
                                              File.Delete(Viejo)
                                          Next
                                      End Sub
        BorraArchivos()
        Try
            ConDatos(LimpiaEtiquetasR3, EtiquetasR3,
                Sub(DB)
                    Dim N As Navegador = DesdeElMenu(UsuarioR3, "Etiquetas de producto", "Productividad/prod_EtiquetaProducto")
                    N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDTipoProducto"), "8300").Clic(N.Nombre("cmdAplicaFiltro"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Equal("Tipo R3", N.Valor("txtNombreTipo"))
                    Assert.Contains("Registros: 3", N.Texto)
                    ClicEnGrid(N, "Nombre")
                    ClicEnGrid(N, "Nombre")
                    Assert.True(N.Texto.IndexOf("Producto R3 03") < N.Texto.IndexOf("Producto R3 01"), N.Texto)

                    N.Clic(N.Nombre("cmdImprimir"))
                    Assert.Contains("Seleccionar al menos un producto", N.Html)
                    Assert.Empty(Directory.GetFiles(Carpeta, UsuarioR3 & "Producto*"))

                    ' Rows in the order shown: R3P03, R3P02, R3P01.
                    Dim Renglones As MatchCollection = Regex.Matches(N.Html, "name=""([^""]*\$)chkImprime""")
                    Assert.Equal(3, Renglones.Count)
                    N.Llena(Renglones(0).Groups(1).Value & "chkImprime", "on").Llena(Renglones(0).Groups(1).Value & "txtGrid", "1")
                    N.Llena(Renglones(2).Groups(1).Value & "chkImprime", "on").Llena(Renglones(2).Groups(1).Value & "txtGrid", "2")
                    N.Clic(N.Nombre("cmdImprimir"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("Impresión completada con exito", N.Html)
                    Dim Archivos As String() = Directory.GetFiles(Carpeta, UsuarioR3 & "Producto*")
                    Assert.Single(Archivos)
                    Assert.Equal("^XA" & vbCrLf & "^FDProducto R3 03" & vbCrLf &
                                 "^XA" & vbCrLf & "^FDProducto R3 01" & vbCrLf & vbCrLf & "^XA" & vbCrLf & "^FDProducto R3 01" & vbCrLf & vbCrLf & vbCrLf & vbCrLf, File.ReadAllText(Archivos(0)))
                End Sub)
        Finally
            BorraArchivos()
        End Try
    End Sub

#End Region

#Region "Cambiar ID de producto"

    ' The products R3VIEJO1 and R3VIEJO2 of company 1 with 12 pieces each at location 8301 of
    ' warehouse 1.
    Private Const ViejosR3 As String = "Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R3VIEJO1', 'Pieza R3 1'), (1, 'R3VIEJO2', 'Pieza R3 2');" &
        " Insert Into UbicacionProductoInventario (IDBodega, IDUbicacion, IDCompania, IDProducto, IDEstadoInventario, Cantidad) Values (1, 8301, 1, 'R3VIEJO1', 1, 12), (1, 8301, 1, 'R3VIEJO2', 1, 12)"
    Private Const LimpiaViejosR3 As String = "Delete From Producto Where IDProducto Like 'R3%'; Delete From UbicacionProductoInventario Where IDProducto Like 'R3%'"

    ' Uploads Lineas as the CSV R3Cambio.csv on the page N shows and returns the message shown.
    Private Shared Function SubeCsv(ByVal N As Navegador, ByVal ParamArray Lineas As String()) As String
        N.Sube(N.Nombre("cmdEjecuta"), N.Nombre("File1"), "R3Cambio.csv", String.Join(vbCrLf, Lineas))
        Assert.Equal("", N.ErrorServidor)
        Return Regex.Match(N.Html, "showErrorScript\([^,]*, '([^']*)'\)").Groups(1).Value
    End Function

    ' The products of company 1 whose code starts with R3, with their stock: "code name qty; ...".
    Private Shared Function ProductosYExistencias(ByVal DB As DBNew_Class) As String
        Dim Renglones As New List(Of String)
        For Each R As DataRow In DB.ObtienConsulta("Select P.IDProducto, P.Nombre, U.Cantidad From Producto P Left Join UbicacionProductoInventario U" &
                " On U.IDCompania = P.IDCompania And U.IDProducto = P.IDProducto Where P.IDCompania = 1 And P.IDProducto Like 'R3%' Order By P.IDProducto").Tables(0).Rows
            Renglones.Add(R("IDProducto") & " " & R("Nombre") & " " & If(IsDBNull(R("Cantidad")), "-", CDbl(R("Cantidad")).ToString()))
        Next
        Return String.Join("; ", Renglones)
    End Function

    ' From the menu, a CSV of two rows changes both codes: the first divides the stock by 2,
    ' the second multiplies it by 3.
    <Fact>
    Public Sub CambioDeIDProductoDesdeElMenu()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaViejosR3, ViejosR3,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR3, "Cambiar ID de producto", "CambiarIDProducto")
                Assert.Equal("EXITO, 2 productos modificados.", SubeCsv(N, "1,R3VIEJO1,R3NUEVO1,Caja R3 1,,,2,10,2,,2", "1,R3VIEJO2,R3NUEVO2,Caja R3 2,,,1,10,2,3,"))
                Assert.Equal("R3NUEVO1 Caja R3 1 6; R3NUEVO2 Caja R3 2 36", ProductosYExistencias(DB))
            End Sub)
    End Sub

    ' With no file the page asks for one; a bad line (no units per box, both factors, too
    ' few fields) is refused with its message and no code is changed.
    <Fact>
    Public Sub CambioDeIDProductoSinArchivoOConLineaMala()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaViejosR3, ViejosR3,
            Sub(DB)
                Dim N As Navegador = Abre("CambiarIDProducto.aspx")
                N.Clic(N.Nombre("cmdEjecuta"))
                Assert.Contains("Seleccione un archivo CSV para subir.", N.Html)
                Assert.Equal("El registro 0 no tiene UnidadXCaja.", SubeCsv(Abre("CambiarIDProducto.aspx"), "1,R3VIEJO1,R3NUEVO1,Caja R3 1,,,0,10,2,,2"))
                Assert.Equal("El registro 2 no puede tener ambos campos de FactorConversionMultiplica-FactorConversionDivide.",
                             SubeCsv(Abre("CambiarIDProducto.aspx"), "1,R3VIEJO1,R3NUEVO1,Caja R3 1,,,2,10,2,,2", "1,R3VIEJO2,R3NUEVO2,Caja R3 2,,,1,10,2,3,3"))
                Assert.NotEqual("", SubeCsv(Abre("CambiarIDProducto.aspx"), "1,R3VIEJO1,R3NUEVO1"))
                Assert.Equal("R3VIEJO1 Pieza R3 1 12; R3VIEJO2 Pieza R3 2 12", ProductosYExistencias(DB))
            End Sub)
    End Sub

    ' A row whose new code is already taken stops the change there with the database's error,
    ' the rows before it staying changed; a row of an unknown old code finds nothing to copy and
    ' makes no product.
    <Fact>
    Public Sub CambioDeIDProductoConCodigoTomadoODesconocido()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaViejosR3, ViejosR3,
            Sub(DB)
                Dim Mensaje As String = SubeCsv(Abre("CambiarIDProducto.aspx"), "1,R3VIEJO1,R3NUEVO1,Caja R3 1,,,2,10,2,,2", "1,R3VIEJO2,R3NUEVO1,Caja R3 2,,,1,10,2,3,")
                Assert.StartsWith("Error en el registro 2 ", Mensaje)
                Assert.Equal("R3NUEVO1 Caja R3 1 6; R3VIEJO2 Pieza R3 2 12", ProductosYExistencias(DB))
                Mensaje = SubeCsv(Abre("CambiarIDProducto.aspx"), "1,R3NOEXISTE,R3NUEVO3,Caja R3 3,,,1,10,2,,2")
                Assert.Equal("EXITO, 1 productos modificados.", Mensaje)
                Assert.Equal("R3NUEVO1 Caja R3 1 6; R3VIEJO2 Pieza R3 2 12", ProductosYExistencias(DB))
            End Sub)
    End Sub

#End Region

End Class
