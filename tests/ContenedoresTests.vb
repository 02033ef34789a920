Imports System.Configuration
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Replenishment tasks and the container jobs (associate, transfer, put-away, labels, contents), each
' run from the physical-handling menu on warehouse 6500 of DatosMovimiento: pallet S8T1 of product
' S8P1 at location 6500, container S8C1 of type 1, and a second location 6501 (S8-P1-02) of the same
' aisle. Office user S8USR; each test removes its rows after.
Public Class ContenedoresTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "S8USR"
    Private Const Menu As String = "men_IndexManejoFisico"

    Private Shared Function Datos(Optional ByVal Contenido As String = "") As String
        Return DatosMovimiento.Tarima(6500, "S8", Usuario) &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (6500, 6501, 6500, 1, 1, 'P1', 1, 1, 6500, 6500, 1, 1, 1, 2, 1, 10, 'S8-P1-02');" &
            " Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('S8C1', 6500, 1, 1, 'Contenedor S8');" &
            " Insert Into ConfiguracionContenedor (IDBodega, IDCompania, IDTipoContenedor, IDEtiqueta, MezclarOrigen, MezclarDestino, MezclarEstadoCalidad, AsociaArmadoCompleto) Values (6500, 1, 1, 6500, 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into ConfiguracionContenedorUbica (IDBodega, IDCompania, IDTipoContenedor, IDUsoUbicacion, Prioridad) Values (6500, 1, 1, 1, 1);" &
            " Insert Into RangoTipoContenedor (IDBodega, IDCompania, IDTipoContenedor, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad) Values (6500, 1, 1, 6500, 1, 1, 'P1', 1, 1, 5, 1, 5, 1);" &
            " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
            " Values (6500, 1, 1, 1, 'S8P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI'), (6500, 1, 2, 1, 'S8P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');" &
            DatosMovimiento.Plantilla(6500, 7, Nothing, "^XA", "IDContenedor", "^FD", "NombreTipoContenedor", "^FT") & Contenido
    End Function

    Private Const Limpia As String = "Delete From Contenedor Where IDBodega = 6500; Delete From ConfiguracionContenedor Where IDBodega = 6500;" &
        " Delete From ConfiguracionContenedorUbica Where IDBodega = 6500; Delete From RangoTipoContenedor Where IDBodega = 6500;" &
        " Delete From CriterioAlmacenaje Where IDBodega = 6500;" &
        " Delete From ConjuntoTarea Where IDBodega = 6500; Delete From PasilloSurtido Where IDBodega = 6500;" &
        " Delete From DetalleTareaResurtido Where IDBodega = 6500; Delete From Tarea Where IDBodega = 6500; Delete From SecuenciaTarea Where IDBodega = 6500;"

    ' Runs Prueba on the rows of Datos(Contenido), removed again however it ends.
    Private Sub Corre(ByVal Contenido As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        Dim Borra As String = Limpia & DatosMovimiento.BorraTarima(6500, "S8", Usuario)
        DB.EjecutaQuery(Borra)
        Try
            DB.EjecutaQuery(Datos(Contenido))
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Borra)
        End Try
    End Sub

    ' Signs in as S8USR and follows the physical-handling menu's link Liga.
    Private Shared Function DesdeMenu(ByVal Liga As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.DesdeMenu(Menu, Liga)
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Fills the warehouse filter with 6500 and applies it.
    Private Shared Function Filtra(ByVal N As Navegador) As Navegador
        N.Llena(N.Nombre("txtIDBodega"), "6500").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The page shows the message Texto (the message it did show, if not).
    Private Shared Sub Muestra(ByVal N As Navegador, ByVal Texto As String)
        Assert.True(N.Html.Contains(Texto), Regex.Match(N.Html, "showErrorScript\([^)]*\)").Value)
    End Sub

    ' Ticks the first row of the list (which shows Fila) and clicks Boton; the page shows Mensaje.
    Private Shared Sub Marca(ByVal N As Navegador, ByVal Fila As String, ByVal Boton As String, ByVal Mensaje As String)
        Assert.Contains(Fila, N.Texto)
        N.Llena(N.Nombre("chkSel"), "on").Clic(N.Nombre(Boton))
        Assert.Equal("", N.ErrorServidor)
        Muestra(N, Mensaje)
    End Sub

    ' con_Conjunto: container S8C1 lists its pallet S8T1; the pallet's link opens its detail
    ' (product, lot, location) and the container's link the lots in it.
    <Fact>
    Public Sub ContenidoDeContenedorMuestraTarimasDetalleYLotes()
        If EnOtroDominio() Then Return
        Corre(" Update Conjunto Set IDContenedor = 'S8C1' Where IDConjunto = 'S8T1';",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("Consulta de contenido de contenedores")
                N.Llena(N.Nombre("txtIDBodega"), "6500").Llena(N.Nombre("txtIDContenedor"), "S8C1").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Bodega S8", N.Html)
                Assert.Contains("Producto S8", N.Texto)
                Assert.Contains("Registros: 1", N.Texto)
                N.Sigue("con_ConjuntoDet.aspx?IDConjunto=S8T1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("S8P1|S8L1|6500|6", N.Valor("txtIDProducto") & "|" & N.Valor("txtLoteInterno") & "|" & N.Valor("txtIDUbicacion") & "|" & N.Valor("txtCantidad"))
                N.DesdeMenu(Menu, "Consulta de contenido de contenedores")
                N.Llena(N.Nombre("txtIDBodega"), "6500").Llena(N.Nombre("txtIDContenedor"), "S8C1").Clic(N.Nombre("cmdAplicaFiltro"))
                N.Sigue("con_ContenedorDet.aspx?IDContenedor=S8C1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("S8T1", N.Texto)
                Assert.Contains("S8L1", N.Texto)
            End Sub)
    End Sub

    ' con_AsociaContenedor, con_DesasociaContenedor: pallet S8T1 ticked in the list of warehouse
    ' 6500 goes into container S8C1, and ticked in the dissociate list leaves it again (a pallet on its
    ' own is its own container).
    <Fact>
    Public Sub TarimaSeAsociaYDesasociaDeContenedor()
        If EnOtroDominio() Then Return
        Corre("",
            Sub(DB)
                Dim N As Navegador = Filtra(DesdeMenu("Asociar pallets a contenedor"))
                N.Llena(N.Nombre("txtIDContenedor"), "S8C1")
                Marca(N, "S8T1", "cmdAsociar", "Asociar pallet a contenedor completado con exito")
                Assert.Equal("S8C1", DB.ObtienePrimerDato("Select IDContenedor From Conjunto Where IDConjunto = 'S8T1'"))
                Marca(Filtra(DesdeMenu("Desasociar pallets de contenedor")), "S8C1", "cmdDesasociar", "Desasociar pallet a contenedor completado con exito")
                Assert.Equal("S8T1", DB.ObtienePrimerDato("Select IDContenedor From Conjunto Where IDConjunto = 'S8T1'"))
            End Sub)
    End Sub

    ' With no pallet ticked the page asks for one; into a container that does not exist the
    ' pallet is not associated.
    <Fact>
    Public Sub AsociarSinTarimaOAContenedorInexistenteNoAsocia()
        If EnOtroDominio() Then Return
        Corre("",
            Sub(DB)
                Dim N As Navegador = Filtra(DesdeMenu("Asociar pallets a contenedor"))
                N.Llena(N.Nombre("txtIDContenedor"), "S8C1").Clic(N.Nombre("cmdAsociar"))
                Muestra(N, "Debe seleccionar almenos un conjunto")
                N.Llena(N.Nombre("txtIDContenedor"), "S8CX").Llena(N.Nombre("chkSel"), "on").Clic(N.Nombre("cmdAsociar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("showErrorScript('Error'", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select Coalesce(IDContenedor, '') From Conjunto Where IDConjunto = 'S8T1'"))
            End Sub)
    End Sub

    ' The filter applied with no warehouse lists no pallet on either page.
    <Fact>
    Public Sub FiltroSinBodegaNoListaTarimas()
        If EnOtroDominio() Then Return
        Corre("",
            Sub(DB)
                For Each Liga As String In {"Asociar pallets a contenedor", "Desasociar pallets de contenedor"}
                    Dim N As Navegador = DesdeMenu(Liga)
                    N.Clic(N.Nombre("cmdAplicaFiltro"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.DoesNotContain("S8T1", N.Texto)
                Next
            End Sub)
    End Sub

    ' Selects the first container of warehouse 6500 in the transfer list and moves it to Destino.
    Private Shared Function Traspasa(ByVal Destino As String) As Navegador
        Dim N As Navegador = Filtra(DesdeMenu("Traspaso de contenedor")).LigaDelGrid("Seleccionar")
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDUbicacionDestino"), Destino).Clic(N.Nombre("cmdTraspasar"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' con_TraspasoContenedor: container S8C1, selected in the list, moves with its pallet to
    ' location 6501.
    <Fact>
    Public Sub TraspasoDeContenedorLoLlevaAOtraUbicacion()
        If EnOtroDominio() Then Return
        Corre(" Update Conjunto Set IDContenedor = 'S8C1' Where IDConjunto = 'S8T1';",
            Sub(DB)
                Muestra(Traspasa("6501"), "Traspaso completado con exito")
                Assert.Equal("6501", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'S8T1'"))
            End Sub)
    End Sub

    ' To a location that does not exist the container is not moved.
    <Fact>
    Public Sub TraspasoAUbicacionInexistenteNoMueveElContenedor()
        If EnOtroDominio() Then Return
        Corre(" Update Conjunto Set IDContenedor = 'S8C1' Where IDConjunto = 'S8T1';",
            Sub(DB)
                Assert.Contains("showErrorScript('Error'", Traspasa("6599").Html)
                Assert.Equal("6500", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'S8T1'"))
            End Sub)
    End Sub

    ' With no destination the page asks for a number and the container is not moved.
    <Fact>
    Public Sub TraspasoSinDestinoPideUnNumero()
        If EnOtroDominio() Then Return
        Corre(" Update Conjunto Set IDContenedor = 'S8C1' Where IDConjunto = 'S8T1';",
            Sub(DB)
                Muestra(Traspasa(""), "La bodega y la ubicacion destino deben ser numericas")
                Assert.Equal("6500", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'S8T1'"))
            End Sub)
    End Sub

    ' Pallet S8T1 waiting for put-away (task type 2), as a receipt leaves it.
    Private Const PorUbicar As String = " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDUbicacionFinal, IDEquipo, IDEstadoTarea, CantidadTransito, IDUsuario)" &
        " Values ('S8T1', 2, 6500, 6500, 0, 0, 1, 0, NULL);"

    ' con_AsignacionUbicacion, con_ConfirmacionUbicacion: container S8C1, whose pallet waits
    ' for put-away, is given a location, then confirmed there.
    <Fact>
    Public Sub ContenedorSeAsignaYConfirmaEnUbicacion()
        If EnOtroDominio() Then Return
        Corre(" Update Conjunto Set IDContenedor = 'S8C1' Where IDConjunto = 'S8T1';" &
              PorUbicar,
            Sub(DB)
                Marca(Filtra(DesdeMenu("Asignación de ubicación de contenedores")), "S8C1", "cmdAsignaUbicacion", "Asignacion de ubicacion completado con exito")
                Dim Final As String = DB.ObtienePrimerDato("Select IDUbicacionFinal From ConjuntoTarea Where IDConjunto = 'S8T1' And IDTipoTarea = 3")
                Assert.NotEqual("", Final)
                Marca(Filtra(DesdeMenu("Confirmación de ubicación de contenedores")), "S8C1", "cmdConfirmaUbicacion", "Confirmacion de ubicacion completado con exito")
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From ConjuntoTarea Where IDConjunto = 'S8T1'"))
                Assert.Equal(Final, DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'S8T1'"))
            End Sub)
    End Sub

    ' With no container ticked the page asks for one and the pallet keeps waiting for put-away.
    <Fact>
    Public Sub AsignacionSinContenedorPideUno()
        If EnOtroDominio() Then Return
        Corre(" Update Conjunto Set IDContenedor = 'S8C1' Where IDConjunto = 'S8T1';" & PorUbicar,
            Sub(DB)
                Dim N As Navegador = Filtra(DesdeMenu("Asignación de ubicación de contenedores"))
                N.Clic(N.Nombre("cmdAsignaUbicacion"))
                Muestra(N, "Seleccionar al menos un contenedor")
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = 'S8T1'"))
            End Sub)
    End Sub

    ' con_ReimpresionContenedor (H12): container S8C1 ticked in the list of warehouse 6500 has
    ' its label written again to the spool folder.
    <Fact>
    Public Sub ReimpresionDeContenedorDejaLaEtiquetaEnLaCola()
        If EnOtroDominio() Then Return
        Dim Carpeta As String = ConfigurationSettings.AppSettings("strRutaEtiqueta")
        Dim Borra As Action = Sub() Array.ForEach(Directory.GetFiles(Carpeta, Usuario & "Contenedor*"), Sub(F) File.Delete(F))
        Borra()
        Try
            Corre("",
                Sub(DB)
                    Dim N As Navegador = Filtra(DesdeMenu("Reimpresión de etiquetas de contenedor"))
                    Marca(N.Llena(N.Nombre("txtNumeroEtiquetas"), "1"), "S8C1", "cmdImprimir", "Impresión completada con exito")
                    Dim Archivos As String() = Directory.GetFiles(Carpeta, Usuario & "Contenedor*")
                    Assert.Single(Archivos)
                    Assert.Equal("^XA" & vbCrLf & "^FDS8C1" & vbCrLf & "^FTTarima" & vbCrLf & vbCrLf, File.ReadAllText(Archivos(0)))
                End Sub)
        Finally
            Borra()
        End Try
    End Sub

    ' With no label count the page asks for one.
    <Fact>
    Public Sub ReimpresionSinNumeroDeEtiquetasPideUno()
        If EnOtroDominio() Then Return
        Corre("",
            Sub(DB)
                Dim N As Navegador = Filtra(DesdeMenu("Reimpresión de etiquetas de contenedor"))
                Marca(N.Llena(N.Nombre("txtNumeroEtiquetas"), ""), "S8C1", "cmdImprimir", "Capturar un número de etiquetas válido")
            End Sub)
    End Sub

    ' Location 6501 as the picking location of S8P1 (minimum 5, reorder 10), tasks numbered 'S8R' + n.
    Private Const PasilloSurtido As String = " Update Ubicacion Set IDUsoUbicacion = 2 Where IDBodega = 6500 And IDUbicacion = 6501;" &
        " Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, IDTipoReposicion, Minimo, Reordenar, Prioridad, DisponibleSurtido) Values (6500, 6501, 1, 'S8P1', 2, 5, 10, 1, 'SI');" &
        " Insert Into SecuenciaTarea (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (6500, 1, 6500, 0, '2024-01-01', 'S8R', 0);"

    ' Generates the tasks of all picking locations of warehouse 6500 from the menu; the page shows Mensaje.
    Private Shared Function GeneraTareas(ByVal Mensaje As String) As Navegador
        Dim N As Navegador = DesdeMenu("Tareas de reabasto")
        N.Llena(N.Nombre("txtIDBodega"), "6500").Llena(N.Nombre("rblTipoGeneracionTareas"), "0").Clic(N.Nombre("cmdGeneraTareas"))
        Assert.Equal("", N.ErrorServidor)
        Muestra(N, Mensaje)
        Return N
    End Function

    ' mi_Reabasto: the picking location 6501 of product S8P1, below its minimum, gets a
    ' replenishment task from the pallet at 6500; deleting the tasks of warehouse 6500 removes it.
    <Fact>
    Public Sub TareasDeReabastoSeGeneranYEliminan()
        If EnOtroDominio() Then Return
        Corre(PasilloSurtido,
            Sub(DB)
                Dim N As Navegador = GeneraTareas("Se termino de crear las tareas de reabasto")
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleTareaResurtido Where IDBodega = 6500 And IDProducto = 'S8P1'"))
                N.Llena(N.Nombre("txtIDBodega"), "6500").Clic(N.Nombre("cmdEliminaTareasResurtido"))
                Assert.Equal("", N.ErrorServidor)
                Muestra(N, "Se eliminaron las tareas de reabasto")
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Tarea Where IDBodega = 6500"))
            End Sub)
    End Sub

    ' A warehouse with no picking locations has no tasks to make.
    <Fact>
    Public Sub ReabastoSinPasilloDeSurtidoNoTieneQueProcesar()
        If EnOtroDominio() Then Return
        Corre("",
            Sub(DB)
                GeneraTareas("No existen registros por procesar")
            End Sub)
    End Sub

    ' mi_Reabasto: rebuilding the dynamic picking of warehouse 6500 for a date with no orders
    ' keeps the picking location that company 2 holds in it.
    <Fact>
    Public Sub PickingDinamicoConservaElPasilloDeOtraCompania()
        If EnOtroDominio() Then Return
        Corre(PasilloSurtido & " Update PasilloSurtido Set IDCompania = 2 Where IDBodega = 6500;",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("Tareas de reabasto")
                N.Llena(N.Nombre("txtIDBodega"), "6500").Llena(N.Nombre("rblTipoGeneracionTareas"), "4").Llena(N.Nombre("txtFechaInicial"), "01/01/2024").Clic(N.Nombre("cmdGeneraTareas"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From PasilloSurtido Where IDBodega = 6500 And IDCompania = 2"))
            End Sub)
    End Sub
End Class
