Imports Xunit

' RF transfers and adjustments, reached from the hand-held's menus by option number:
' pallet transfers, piece transfers, the dynamic picking aisle and the stock adjustments.
Public Class RadioTraspasosTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "V6RF"
    Private Const B As Integer = 3600
    ' The settings of warehouse 1 that warehouse 3600 copies.
    Private Const Configuracion As String = "IDSurtidoSeleccion, IDEtiquetaEmpaque, ProductoConversionTipoIngreso, IDEtiquetaEmpaqueReimpresion, InventarioInicialAUnConteo, CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral, CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia, DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual, CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion"

    ' Removes the rows of ConTarimaRF, those that Quita deletes, and the tasks, picking slots,
    ' settings and interface log entries the runs leave for warehouse 3600.
    Private Shared Function Limpia(ByVal Quita As String) As String
        Return Quita & " Delete From ConjuntoTarea Where IDBodega = " & B & " Or IDConjunto Like 'V6%'; Delete From ProductoTarea Where IDBodega = " & B & "; Delete From PasilloSurtido Where IDBodega = " & B & "; Delete From MotivoAjuste Where IDMotivoAjuste = 3631;" &
            " Delete From BitacoraInterfaz Where Mensaje Like '%V6M%';" &
            " Delete From ConfiguracionUbicacion Where IDBodega = " & B & "; Delete From RangoDefinicionAlmacenaje Where IDBodega = " & B & "; Delete From CriterioAlmacenaje Where IDBodega = " & B & ";" &
            " Delete From ConfiguracionBodegaCompania Where IDBodega = " & B & "; Delete From SecuenciaConjunto Where IDBodega = " & B & ";" & BorraTarima(B, "V6", Nothing)
    End Function

    ' Runs Prueba signed in at the hand-held as the RF user V6RF (a copy of OPERADOR) working in
    ' warehouse 3600, on the pallet fixture of that warehouse (pallet V6T1, 6 pieces at location 3600)
    ' with a second pallet V6T2 of 4 pieces beside it, each its own container as receiving writes
    ' them (IDContenedor = IDConjunto), a free location 3601 in the same aisle, the storage rules
    ' that let the product in, warehouse 1's settings and a pallet sequence, and the rows of Mas.
    Private Shared Sub ConTarimaRF(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of LORSANIX.DBNew_Class, Navegador))
        Dim DB As New LORSANIX.DBNew_Class
        DB.EjecutaQuery(Limpia(Quita))
        Try
            DB.EjecutaQuery(Tarima(B, "V6", Nothing) &
                " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
                " Values (" & B & ", " & (B + 1) & ", " & B & ", 1, 1, 'P1', 1, 1, " & B & ", " & B & ", 1, 1, 1, 2, 1, 10, 'V6-P1-02');" &
                " Insert Into ConfiguracionUbicacion (IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad)" &
                " Values (" & B & ", 1, 1, 1, 1, 'A', 1, 1, 1), (" & B & ", 1, 1, 1, 2, 'A', 1, 1, 1);" &
                " Insert Into RangoDefinicionAlmacenaje (IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
                " Values (" & B & ", 1, " & B & ", 'A', " & B & ", 1, 1, 'P1', 1, 1, 2, 1, 1, 1);" &
                " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
                " Values (" & B & ", 1, 1, 1, 'V6P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');" &
                " Insert Into ConfiguracionBodegaCompania (IDBodega, IDCompania, " & Configuracion & ")" &
                " Select " & B & ", 1, " & Configuracion & " From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1;" &
                " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja, IDDocumentoIngreso, IDDetalleIngreso, LoteInterno, FechaCaducidad, Posicion)" &
                " Values ('V6T2', 1, 'V6P1', " & B & ", " & B & ", 'A', 1, 'PZA', 4, 2, 5, 'V6DI1', 1, 'V6L1', '2030-01-01', 2);" &
                " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (" & B & ", 1, " & B & ", 0, '2024-01-01', 'V6C', 0);" &
                " Update Conjunto Set IDContenedor = IDConjunto Where IDBodega = " & B & "; Update InventarioBodega Set Inventario = 10 Where IDBodega = " & B & ";" & Mas)
            DatosPrueba.CreaUsuario(Usuario, "OPERADOR")
            DB.EjecutaQuery("Update UsuarioBodegaCompania Set IDBodega = " & B & " Where IDUsuario = '" & Usuario & "';" &
                " Update PermisoBodega Set IDBodega = " & B & " Where IDUsuario = '" & Usuario & "'")
            Prueba(DB, Navegador.FirmadoRF(Usuario))
        Finally
            DatosPrueba.BorraUsuario(Usuario)
            DB.EjecutaQuery(Limpia(Quita))
        End Try
    End Sub

    ' From the main menu, option Principal and then option Opcion of its submenu (its text box and
    ' command named by Menu: txtOpcionMenu<Menu>, cmdAceptaOpcion<Menu>).
    Private Shared Function Opcion(ByVal N As Navegador, ByVal Principal As String, ByVal Menu As String, ByVal Opcion_ As String) As Navegador
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Principal).Clic(N.Nombre("cmdAceptaOpcionMain"))
        Return N.Llena(N.Nombre("txtOpcionMenu" & Menu), Opcion_).Clic(N.Nombre("cmdAceptaOpcion" & Menu))
    End Function

    ' Fills the field Campo and clicks the command Boton of the form shown.
    Private Shared Function Captura(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Boton As String) As Navegador
        Return N.Llena(N.Nombre(Campo), Valor).Clic(N.Nombre(Boton))
    End Function

    ' Each value of Casos (value, message, value, message, ...) typed in Campo and sent with Boton is
    ' refused with its message; the message's Aceptar returns to the step, which shows Vuelta.
    Private Shared Sub Rechaza(ByVal N As Navegador, ByVal Campo As String, ByVal Boton As String, ByVal Aceptar As String, ByVal Vuelta As String,
                               ByVal ParamArray Casos As String())
        For i As Integer = 0 To Casos.Length - 1 Step 2
            Captura(N, Campo, Casos(i), Boton)
            Muestra(N, Casos(i + 1))
            N.Clic(N.Nombre(Aceptar))
            Muestra(N, Vuelta)
        Next
    End Sub

    ' The page ran without a server error and shows Texto (the whole page in the failure).
    Private Shared Sub Muestra(ByVal N As Navegador, ByVal Texto As String)
        Assert.True(N.ErrorServidor = "" AndAlso N.Texto.Contains(Texto), N.Pagina & ": " & N.Html & N.ErrorServidor)
    End Sub

    ' Pallet Pallet is at location Ubicacion, with the one internal-transfer movement (type 11) of
    ' the RF user there in its history, and no task left on it.
    Private Shared Sub Trasladado(ByVal DB As LORSANIX.DBNew_Class, ByVal Pallet As String, ByVal Ubicacion As String)
        Assert.Equal(Ubicacion, DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = '" & Pallet & "'"))
        Assert.Equal(Ubicacion & "|11|" & Usuario & "|1", DB.ObtienePrimerDato("Select Concat(IDUbicacion, '|', IDTipoTransaccion, '|', IDUsuario, '|', Count(*)) From TransConjunto Where IDConjunto = '" & Pallet & "'"))
        Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"))
    End Sub

    ' ra_Traspasos: Traspaso 1 (Traspaso Interno); the pallet scanned, then the free location:
    ' the pallet moves there with its movement history; asked for another transfer, No goes back
    ' to the Traspaso menu.
    <Fact>
    Public Sub TraspasoInternoMueveElPallet()
        If EnOtroDominio() Then Return
        ConTarimaRF("", "", Sub(DB, N)
                              Opcion(N, "6", "Traspaso", "1")
                              Assert.Equal("Radio/Traspasos/ra_Traspasos.aspx", N.Pagina)
                              Captura(N, "txtConjuntoID", "V6T1", "cmdAceptaConjunto")
                              Muestra(N, "V6T1")
                              Captura(N, "txtUbicacionID", "3601", "cmdAceptaUbicacion")
                              Muestra(N, "¿Desea realizar otro traspaso?")
                              Trasladado(DB, "V6T1", "3601")
                              N.Clic(N.Nombre("lnkSalida"), "1")
                              Muestra(N, "1.- Traspaso Interno")
                          End Sub)
    End Sub

    ' ra_Traspasos: two pallets of the location taken together (Agregar, then Aceptar) go one
    ' after the other to the multiple location 3601, the last scanned first; between them Vista lists
    ' the pallets already moved and its row returns to the location step.
    <Fact>
    Public Sub TraspasoInternoDeVariosPallets()
        If EnOtroDominio() Then Return
        ConTarimaRF(Abierta, "", Sub(DB, N)
                                   Opcion(N, "6", "Traspaso", "1")
                                   Captura(N, "txtConjuntoID", "V6T1", "cmdAgregarConjunto")
                                   Captura(N, "txtConjuntoID", "V6T2", "cmdAceptaConjunto")
                                   Muestra(N, "Pallet: V6T2")
                                   Captura(N, "txtUbicacionID", "3601", "cmdAceptaUbicacion")
                                   Muestra(N, "Pallet: V6T1")
                                   N.Clic(N.Nombre("cmdVista"))
                                   Muestra(N, "Pallets traspasados:")
                                   Elige(N, "olConjuntos", "V6T2")
                                   Muestra(N, "Pallet: V6T1")
                                   Captura(N, "txtUbicacionID", "3601", "cmdAceptaUbicacion")
                                   Muestra(N, "¿Desea realizar otro traspaso?")
                                   Trasladado(DB, "V6T1", "3601")
                                   Trasladado(DB, "V6T2", "3601")
                               End Sub)
    End Sub

    ' The automatic transfer task of pallet V6T1 from location 3600 to 3601, pending (state 4).
    Private Const Tarea As String = " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDUbicacionFinal, IDEstadoTarea, CantidadTransito)" &
        " Values ('V6T1', 6, 3600, 3600, 3601, 4, 0);"

    ' ra_TraspasoAutomatico: Traspaso 4 (Traspaso Automatico); with no filter, the pending task
    ' shows its start location, then its pallet, then its target: the pallet moves there, the task
    ' is done, and with no task left the user goes back to the menu.
    <Fact>
    Public Sub TraspasoAutomaticoLlevaElPalletASuDestino()
        If EnOtroDominio() Then Return
        ConTarimaRF(Tarea, "", Sub(DB, N)
                                 Opcion(N, "6", "Traspaso", "4")
                                 Assert.Equal("Radio/Traspasos/ra_TraspasoAutomatico.aspx", N.Pagina)
                                 N.Clic(N.Nombre("cmdAceptaUbicacionSector"))
                                 Muestra(N, "V6-P1-01")
                                 Captura(N, "txtLocalidadInicial", "3600", "cmdAceptaUbicacionInicio")
                                 Muestra(N, "V6T1")
                                 Captura(N, "txtIDConjunto", "V6T1", "cmdAceptaInicio")
                                 Muestra(N, "V6-P1-02")
                                 Captura(N, "txtLocalidadConfirma", "3601", "cmdAceptaConfirmacionFin")
                                 Muestra(N, "No hay tareas por procesar.")
                                 Trasladado(DB, "V6T1", "3601")
                                 N.Clic(N.Nombre("cmdErrorAceptar"))
                                 N.Clic(N.Nombre("cmdErrorAceptar"))
                                 Muestra(N, "4.- Traspaso Automatico")
                             End Sub)
    End Sub

    ' ra_TraspasoAutomaticoProducto: Traspaso 8 (Traspaso Aut. X Producto); the pending task
    ' of 2 pieces of the product from 3600 to 3601: the operator confirms the location and product,
    ' the page splits the 2 pieces off a pallet there, and confirming the target moves them; the
    ' task is done and the page is back at its filter, whose Cancelar leaves to the menu.
    <Fact>
    Public Sub TraspasoAutomaticoProductoDivideYMueveLasPiezas()
        If EnOtroDominio() Then Return
        ConTarimaRF(" Insert Into ProductoTarea (IDBodega, IDProducto, IDUbicacionActual, IDEstadoTarea, IDUbicacionFinal, CantidadTransito) Values (3600, 'V6P1', 3600, 1, 3601, 2);", "",
                  Sub(DB, N)
                      Opcion(N, "6", "Traspaso", "8")
                      N.Clic(N.Nombre("cmdAceptarUbicacionSector"))
                      Muestra(N, "V6-P1-01")
                      N.Llena(N.Nombre("txtIDUbicacionOrigen"), "3600")
                      Captura(N, "txtIDProducto", "V6P1", "cmdAceptarUbicacionOrigen")
                      Muestra(N, "V6-P1-02")
                      Muestra(N, "Producto V6")
                      Captura(N, "txtIDUbicacionDestino", "3601", "cmdAceptarUbicacionDestino")
                      Muestra(N, "Traspaso realizado con exito")
                      Assert.Equal("V6T1:2:1/8", DB.ObtienePrimerDato("Select ConjuntoOrigen + ':' + Cast(Cantidad As varchar(10)) + ':' + Cast(Count(*) As varchar(10)) From Conjunto Where IDBodega = 3600 And IDUbicacion = 3601 Group By ConjuntoOrigen, Cantidad") & "/" & DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDBodega = 3600 And IDUbicacion = 3600"))
                      Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From ProductoTarea Where IDBodega = 3600"))
                      N.Clic(N.Nombre("cmdAceptarMensaje"))
                      N.Clic(N.Nombre("cmdCancelarUbicacionSector"))
                      Muestra(N, "8.- Traspaso Aut. X Producto")
                  End Sub)
    End Sub

    ' ra_Traspasos: a destination that can't take the pallet says why and asks again (the
    ' pallet's own occupied location, a blocked location, a location that is not a number); Cancelar
    ' then releases the pallet where it was.
    <Fact>
    Public Sub TraspasoInternoRechazaUbicacionesQueNoReciben()
        If EnOtroDominio() Then Return
        ConTarimaRF(" Update Ubicacion Set IDBloqueo = 2 Where IDBodega = 3600 And IDUbicacion = 3601;", "",
                  Sub(DB, N)
                      Opcion(N, "6", "Traspaso", "1")
                      Captura(N, "txtConjuntoID", "V6T1", "cmdAceptaConjunto")
                      Rechaza(N, "txtUbicacionID", "cmdAceptaUbicacion", "cmdErrorAceptar", "V6T1",
                              "3600", "La ubicacion destino se encuentra ocupada", "3601", "La ubicacion destino se encuentra bloqueada",
                              "V6", "Datos invalidos, favor de verificar")
                      N.Clic(N.Nombre("cmdCancelaUbicacion"))
                      Muestra(N, "¿Desea realizar otro traspaso?")
                      Assert.Equal("3600", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'V6T1'"))
                      Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From ConjuntoTarea Where IDConjunto = 'V6T1'"))
                      Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From TransConjunto Where IDConjunto = 'V6T1'"))
                  End Sub)
    End Sub

    ' ra_Traspasos: a pallet another user is moving, a pallet that does not exist, and a
    ' pallet of another location than the one already taken are refused; Sí on "otro traspaso"
    ' starts again with an empty list.
    <Fact>
    Public Sub TraspasoInternoRechazaPalletsQueNoPuedeTomar()
        If EnOtroDominio() Then Return
        ConTarimaRF(" Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, CantidadTransito, IDUsuario) Values ('V6T2', 6, 3600, 3600, 5, 0, 'V6OTRO');" &
                  " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja, IDDocumentoIngreso, IDDetalleIngreso, LoteInterno, FechaCaducidad, IDContenedor)" &
                  " Values ('V6T3', 1, 'V6P1', 3600, 3601, 'A', 1, 'PZA', 4, 2, 5, 'V6DI1', 1, 'V6L1', '2030-01-01', 'V6T3');", "",
                  Sub(DB, N)
                      Opcion(N, "6", "Traspaso", "1")
                      For Each Caso As String() In {New String() {"V6T2", "El conjunto V6T2 lo esta procesando el usuario V6OTRO"},
                                                    New String() {"V6X9", "Falta información en la entidad Conjunto para el IDConjunto V6X9"}}
                          Captura(N, "txtConjuntoID", Caso(0), "cmdAceptaConjunto")
                          Muestra(N, Caso(1))
                          N.Clic(N.Nombre("cmdErrorAceptar"))
                          Muestra(N, "¿Desea realizar otro traspaso?")
                          N.Clic(N.Nombre("lnkOtra"), "1")
                      Next
                      Captura(N, "txtConjuntoID", "V6T1", "cmdAgregarConjunto")
                      Captura(N, "txtConjuntoID", "V6T3", "cmdAceptaConjunto")
                      Muestra(N, "El pallet ingresado tiene una ubicación distinta a la del pallet anterior")
                      Assert.Equal("V6T1,", New LORSANIX.VariablesRF_Class().ObtieneValor(Usuario, "Pallet"))
                      Assert.Equal("V6OTRO", DB.ObtienePrimerDato("Select IDUsuario From ConjuntoTarea Where IDConjunto = 'V6T2'"))
                  End Sub)
    End Sub

    ' ra_TraspasoAutomatico: each scan must be the one the task names: another start location,
    ' another pallet and another target are refused and the same step is asked again, until the
    ' right ones move the pallet.
    <Fact>
    Public Sub TraspasoAutomaticoExigeLaUbicacionYElPalletDeLaTarea()
        If EnOtroDominio() Then Return
        ConTarimaRF(Tarea, "", Sub(DB, N)
                                 Opcion(N, "6", "Traspaso", "4")
                                 N.Clic(N.Nombre("cmdAceptaUbicacionSector"))
                                 For Each Paso As String() In {New String() {"txtLocalidadInicial", "3601", "cmdAceptaUbicacionInicio", "Ubicacion erronea", "3600"},
                                                               New String() {"txtIDConjunto", "V6T2", "cmdAceptaInicio", "El Pallet no corresponde al indicado.", "V6T1"},
                                                               New String() {"txtLocalidadConfirma", "3600", "cmdAceptaConfirmacionFin", "La ubicacion no corresponde a la indicada.", "3601"}}
                                     Captura(N, Paso(0), Paso(1), Paso(2))
                                     Muestra(N, Paso(3))
                                     Assert.Equal("3600", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'V6T1'"))
                                     N.Clic(N.Nombre("cmdErrorAceptar"))
                                     Captura(N, Paso(0), Paso(4), Paso(2))
                                 Next
                                 Muestra(N, "No hay tareas por procesar.")
                                 Trasladado(DB, "V6T1", "3601")
                                 Assert.Equal("3600", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'V6T2'"))
                             End Sub)
    End Sub

    ' ra_TraspasoAutomatico: the user who comes back to the task shown after another has finished it
    ' is told that no task is left, not sent to the menu.
    <Fact>
    Public Sub TraspasoAutomaticoRetomadoSinTareaLoAvisa()
        If EnOtroDominio() Then Return
        ConTarimaRF(Tarea, "", Sub(DB, N)
                                 Opcion(N, "6", "Traspaso", "4")
                                 N.Clic(N.Nombre("cmdAceptaUbicacionSector"))
                                 Muestra(N, "V6-P1-01")
                                 DB.EjecutaQuery("Delete From ConjuntoTarea Where IDConjunto = 'V6T1'")
                                 N.Abre("/LORSANIX/Radio/ra_Index.aspx")
                                 Muestra(N, "No hay tareas por procesar.")
                             End Sub)
    End Sub

    ' ra_TraspasoAutomaticoProducto: a pending task that names its lot, V6L1, is shown and taken
    ' (state 5) with its lot kept.
    <Fact>
    Public Sub TraspasoAutomaticoProductoTomaTareaConLote()
        If EnOtroDominio() Then Return
        ConTarimaRF(" Insert Into ProductoTarea (IDBodega, IDProducto, IDUbicacionActual, IDEstadoTarea, IDUbicacionFinal, CantidadTransito, Lote) Values (3600, 'V6P1', 3600, 1, 3601, 2, 'V6L1');", "",
                  Sub(DB, N)
                      Opcion(N, "6", "Traspaso", "8")
                      N.Clic(N.Nombre("cmdAceptarUbicacionSector"))
                      Muestra(N, "V6-P1-01")
                      Assert.Equal("5 V6L1", DB.ObtienePrimerDato("Select Concat(IDEstadoTarea, ' ', Lote) From ProductoTarea Where IDBodega = 3600"))
                  End Sub)
    End Sub

    ' ra_Traspasos: the last pallet of location 3600, which holds the product's row record, goes
    ' to 3601; the row record of 3600 is deleted.
    <Fact>
    Public Sub TraspasoInternoLiberaLaFilaDelOrigen()
        If EnOtroDominio() Then Return
        ConTarimaRF(" Delete From Conjunto Where IDConjunto = 'V6T2'; Insert Into Fila (IDBodega, IDUbicacion, IDCompania, IDProducto) Values (3600, 3600, 1, 'V6P1');", " Delete From Fila Where IDBodega = 3600;",
                  Sub(DB, N)
                      Opcion(N, "6", "Traspaso", "1")
                      Captura(N, "txtConjuntoID", "V6T1", "cmdAceptaConjunto")
                      Captura(N, "txtUbicacionID", "3601", "cmdAceptaUbicacion")
                      Muestra(N, "¿Desea realizar otro traspaso?")
                      Trasladado(DB, "V6T1", "3601")
                      Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Fila Where IDBodega = 3600"))
                  End Sub)
    End Sub

    ' ra_TraspasoAutomaticoProducto: another product scanned at the task's location is refused
    ' and no pallet is split.
    <Fact>
    Public Sub TraspasoAutomaticoProductoRechazaOtroProducto()
        If EnOtroDominio() Then Return
        ConTarimaRF(" Insert Into ProductoTarea (IDBodega, IDProducto, IDUbicacionActual, IDEstadoTarea, IDUbicacionFinal, CantidadTransito) Values (3600, 'V6P1', 3600, 1, 3601, 2);", "",
                  Sub(DB, N)
                      Opcion(N, "6", "Traspaso", "8")
                      N.Clic(N.Nombre("cmdAceptarUbicacionSector"))
                      N.Llena(N.Nombre("txtIDUbicacionOrigen"), "3600")
                      Captura(N, "txtIDProducto", "V6P9", "cmdAceptarUbicacionOrigen")
                      Muestra(N, "El producto no corresponde")
                      Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDBodega = 3600"))
                      Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDBodega = 3600 And IDUbicacion = 3600"))
                  End Sub)
    End Sub

    ' ra_TraspasoAutomaticoProducto's look-up of a pallet of the task's product at its location, as
    ' the page asks the class, for a product id with an apostrophe: the fixture's product as V6P'1
    ' finds one of its pallets at 3600.
    <Fact>
    Public Sub TraspasoAutomaticoProductoEncuentraProductoConApostrofo()
        If EnOtroDominio() Then Return
        ConTarimaRF(" Update Producto Set IDProducto = 'V6P''1' Where IDCompania = 1 And IDProducto = 'V6P1'; Update CriterioSurtido Set IDProducto = 'V6P''1' Where IDCompania = 1 And IDProducto = 'V6P1';" &
                    " Update Conjunto Set IDProducto = 'V6P''1' Where IDBodega = 3600;",
                    " Delete From Producto Where IDCompania = 1 And IDProducto = 'V6P''1'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = 'V6P''1';",
                  Sub(DB, N)
                      Dim Conjunto As New LORSANIX.Conjunto_Class
                      Conjunto.IDUbicacion = 3600
                      Conjunto.IDProducto = "V6P'1"
                      Conjunto.IDCompania = 1
                      Conjunto.IDBodega = 3600
                      Conjunto.SeleccionaProceso(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacion)
                      Assert.False(Conjunto.Err, Conjunto.ErrorStr)
                      Assert.Contains(Conjunto.IDConjunto, {"V6T1", "V6T2"})
                  End Sub)
    End Sub

    ' Location 3600 open for piece transfers (state 1: it takes more stock), and 3601 a multiple
    ' location (type 2) that takes up to its capacity of pallets of the product (the warehouse counts
    ' capacity by pallet).
    Private Const Abierta As String = " Update Ubicacion Set IDEstadoUbicacion = 1 Where IDBodega = 3600 And IDUbicacion = 3600;" &
        " Update ConfiguracionBodegaCompania Set CapacidadUbicacion = 'CONJUNTO' Where IDBodega = 3600;" &
        " Update Ubicacion Set IDTipoUbicacion = 2 Where IDBodega = 3600 And IDUbicacion = 3601;" &
        " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
        " Values (3600, 1, 1, 2, 'V6P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');"

    ' ra_TraspasosPieza: Traspaso 2 (Traspaso de Piezas); location, product (picked from the
    ' location's list), 7 of its 10 pieces, and the destination: the smaller pallet (4) goes whole,
    ' 3 pieces are split off the other into a new pallet that goes too, and the message's Aceptar
    ' asks for the next product at the same location.
    <Fact>
    Public Sub TraspasoDePiezasDivideYMueveLaCantidad()
        If EnOtroDominio() Then Return
        ConTarimaRF(Abierta, "", Sub(DB, N)
                                   Opcion(N, "6", "Traspaso", "2")
                                   Captura(N, "txtIDUbicacion", "3600", "cmdAceptarUbicacion")
                                   N.Clic(N.Nombre("cmdVistaProducto"))
                                   Muestra(N, "V6P1 | Producto V6 Cantidad 10")
                                   N.Evento(System.Text.RegularExpressions.Regex.Match(N.Html, "dlProductos\$\w+\$cmdProducto").Value)
                                   Assert.Equal("Radio/Traspasos/ra_TraspasosPieza.aspx?IDUbicacion=3600&IDProducto=V6P1", N.Pagina)
                                   N.Llena(N.Nombre("txtObservacion"), "Abanico")
                                   Captura(N, "txtCantidad", "7", "cmdAceptarCantidad")
                                   Captura(N, "txtIDUbicacionDestino", "3601", "cmdAcptarUbicacionDestino")
                                   Muestra(N, "Traspaso efectuado con exito")
                                   Assert.Equal("3601", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'V6T2'"))
                                   Assert.Equal("3", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'V6T1'"))
                                   Assert.Equal("V6T1:3601:3:Abanico", DB.ObtienePrimerDato("Select ConjuntoOrigen + ':' + Cast(IDUbicacion As varchar(10)) + ':' + Cast(Cantidad As varchar(10)) + ':' + Observacion From Conjunto Where ConjuntoOrigen = 'V6T1'"))
                                   Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From TransConjunto Where IDBodega = 3600 And IDUbicacion = 3601 And IDTipoTransaccion = 11"))
                                   N.Abre(N.Destino("cmdAceptarMensaje"))
                                   Assert.Equal("Radio/Traspasos/ra_TraspasosPieza.aspx?IDUbicacion=3600", N.Pagina)
                                   Muestra(N, "Producto:")
                               End Sub)
    End Sub

    ' ra_TraspasosPieza: what the location does not hold is refused with its message (a location
    ' with no stock, a product that does not exist, more pieces than the location has), the
    ' hand-held's back key returning to the step; Cancelar leaves to the menu with nothing moved.
    <Fact>
    Public Sub TraspasoDePiezasRechazaLoQueLaUbicacionNoTiene()
        If EnOtroDominio() Then Return
        Const Pagina As String = "/LORSANIX/Radio/Traspasos/ra_TraspasosPieza.aspx"
        ConTarimaRF(Abierta, "", Sub(DB, N)
                                   Opcion(N, "6", "Traspaso", "2")
                                   For Each Paso As String() In {New String() {"", "txtIDUbicacion", "3601", "cmdAceptarUbicacion", "La ubicacion no tiene inventario."},
                                                                 New String() {"?IDUbicacion=3600", "txtProducto", "V6X9", "cmdAceptarProducto", "El producto no existe en la bodega 3600"},
                                                                 New String() {"?IDUbicacion=3600&IDProducto=V6P1", "txtCantidad", "11", "cmdAceptarCantidad", "La cantidad es mayor a la que contiene la ubicacion"}}
                                       N.Abre(Pagina & Paso(0))
                                       Captura(N, Paso(1), Paso(2), Paso(3))
                                       Muestra(N, Paso(4))
                                   Next
                                   N.Abre(Pagina)
                                   N.Abre(N.Destino("cmdCancelarUbicacion"))
                                   Muestra(N, "6.- Traspaso")
                                   Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDBodega = 3600 And IDUbicacion = 3600"))
                                   Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From TransConjunto Where IDBodega = 3600"))
                               End Sub)
    End Sub

    ' ra_TraspasosPiezaCalidad: Traspaso 3 (Traspaso de Piezas Calidad); a quality state that
    ' does not exist is refused before any piece moves.
    <Fact>
    Public Sub TraspasoDePiezasCalidadRechazaUnEstadoInexistente()
        If EnOtroDominio() Then Return
        ConTarimaRF(Abierta, "", Sub(DB, N)
                                   Opcion(N, "6", "Traspaso", "3")
                                   Captura(N, "txtIDUbicacion", "3600", "cmdAceptarUbicacion")
                                   Captura(N, "txtProducto", "V6P1", "cmdAceptarProducto")
                                   Captura(N, "txtCantidad", "2", "cmdAceptarCantidad")
                                   Captura(N, "txtIDEstadoCalidad", "ZZ", "cmdAceptaCalidad")
                                   Muestra(N, "El estado de calidad ZZ no existe.")
                                   Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDBodega = 3600 And IDEstadoCalidad = 'A' And IDUbicacion = 3600"))
                               End Sub)
    End Sub

    ' Location 3600 open for piece transfers (Abierta), and a free fixed-picking location 3602 (use 2)
    ' whose storage rule takes the product.
    Private Const Surtido As String = Abierta &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (3600, 3602, 3600, 1, 1, 'P1', 1, 1, 3600, 3600, 2, 1, 1, 3, 1, 10, 'V6-P1-03');" &
        " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
        " Values (3600, 1, 2, 1, 'V6P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');"

    ' ra_PasilloSurtidoDinamico: Traspaso 5 (Pasillo Surtido Dinamico); location, product, 7
    ' pieces and a picking location: the page offers its picking settings, and Aceptar makes the
    ' location the product's picking slot with the settings typed and moves the 7 pieces there (the
    ' pallet of 4 whole, 3 split off the other); the message's Aceptar asks for the next location,
    ' whose Cancelar leaves to the main menu.
    <Fact>
    Public Sub PasilloSurtidoDinamicoAsignaLaUbicacionYTraspasa()
        If EnOtroDominio() Then Return
        ConTarimaRF(Surtido, "", Sub(DB, N)
                                   Opcion(N, "6", "Traspaso", "5")
                                   Captura(N, "txtIDUbicacion", "3600", "cmdAceptarUbicacion")
                                   Captura(N, "txtProducto", "V6P1", "cmdAceptarProducto")
                                   Captura(N, "txtCantidad", "7", "cmdAceptarCantidad")
                                   Captura(N, "txtIDUbicacionDestino", "3602", "cmdAcptarUbicacionDestino")
                                   Muestra(N, "Prioridad:")
                                   N.Llena(N.Nombre("TxtMinimoOrdenar"), "2").Llena(N.Nombre("TxtReordenar"), "8")
                                   Captura(N, "TxtPrioridad", "1", "BtnAceptaConfirma")
                                   Muestra(N, "Traspaso realizado con exito!!")
                                   Assert.Equal("V6P1:2:2:8:1:SI", DB.ObtienePrimerDato("Select IDProducto + ':' + Cast(IDTipoReposicion As varchar(5)) + ':' + Cast(Minimo As varchar(5)) + ':' + Cast(Reordenar As varchar(5)) + ':' + Cast(Prioridad As varchar(5)) + ':' + DisponibleSurtido From PasilloSurtido Where IDBodega = 3600 And IDUbicacion = 3602"))
                                   Assert.Equal("7", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDBodega = 3600 And IDUbicacion = 3602"))
                                   Assert.Equal("3", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDBodega = 3600 And IDUbicacion = 3600"))
                                   N.Clic(N.Nombre("cmdAceptarMensaje"))
                                   Muestra(N, "Ubicación:")
                                   N.Clic(N.Nombre("cmdCancelarUbicacion"))
                                   Muestra(N, "9.- Salir del Sistema")
                               End Sub)
    End Sub

    ' ra_PasilloSurtidoDinamico: each step refuses what it can't take and asks again (a
    ' location that is not free, a product that does not exist, more pieces than the location has, a
    ' priority that is not a number); nothing is assigned or moved.
    <Fact>
    Public Sub PasilloSurtidoDinamicoRechazaCadaDatoInvalido()
        If EnOtroDominio() Then Return
        ConTarimaRF(Surtido, "", Sub(DB, N)
                                   Opcion(N, "6", "Traspaso", "5")
                                   For Each Paso As String() In {New String() {"txtIDUbicacion", "3699", "cmdAceptarUbicacion", "La ubicacion se encuentra bloqueada..", "3600"},
                                                                 New String() {"txtProducto", "V6X9", "cmdAceptarProducto", "El producto no existe en la bodega..", "V6P1"},
                                                                 New String() {"txtCantidad", "11", "cmdAceptarCantidad", "La cantidad es mayor a la que contiene la ubicacion..", "7"},
                                                                 New String() {"txtIDUbicacionDestino", "3602", "cmdAcptarUbicacionDestino", "Prioridad:", Nothing},
                                                                 New String() {"TxtPrioridad", "x", "BtnAceptaConfirma", "La prioridad debe ser un dato numerico", Nothing}}
                                       Captura(N, Paso(0), Paso(1), Paso(2))
                                       Muestra(N, Paso(3))
                                       If Paso(4) Is Nothing Then Continue For
                                       N.Clic(N.Nombre("cmdAceptarMensaje"))
                                       Captura(N, Paso(0), Paso(4), Paso(2))
                                   Next
                                   N.Clic(N.Nombre("cmdAceptarMensaje"))
                                   Muestra(N, "Prioridad:")
                                   Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From PasilloSurtido Where IDBodega = 3600"))
                                   Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDBodega = 3600 And IDUbicacion = 3600"))
                               End Sub)
    End Sub

    ' The adjustment reason of the tests, of reason class 1.
    Private Const Motivo As String = " Insert Into MotivoAjuste (IDMotivoAjuste, IDClaseMotivoAjuste, Nombre) Values (3631, 1, 'Conteo V6');"

    ' The href of the page's list link whose address ends in Final.
    Private Shared Function Liga(ByVal N As Navegador, ByVal Final As String) As String
        Return System.Web.HttpUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Match(N.Html, "href=""([^""]*" & System.Text.RegularExpressions.Regex.Escape(Final) & ")""").Groups(1).Value)
    End Function

    ' ra_AjusteDePallet: Traspaso 6 (Ajuste de pallet); the pallet, Ajuste a Mas, 4 pieces with
    ' an observation, the reason, and the confirmation: the pallet has 10 pieces, the internal
    ' movement document carries the observation and the interface exports it with the reason;
    ' the message's Aceptar asks for the next pallet.
    <Fact>
    Public Sub AjusteDePalletAMasDesdeElMenu()
        If EnOtroDominio() Then Return
        ConTarimaRF(Motivo, "", Sub(DB, N)
                                  Opcion(N, "6", "Traspaso", "6")
                                  Captura(N, "txtPallet", "V6T1", "cmdAceptarPallet")
                                  Muestra(N, "Ajuste a Mas")
                                  N.Abre(Liga(N, "IDTipoAjuste=2"))
                                  Muestra(N, "Producto V6")
                                  N.Llena(N.Nombre("txtObservacion"), "Recuento V6")
                                  Captura(N, "txtCantidad", "4", "cmdAceptarCantidad")
                                  N.Abre(Liga(N, "IDMotivoAjuste=3631"))
                                  Muestra(N, "¿Desea ajustar el pallet V6T1 a mas 4 dando como cantidad resultante 10 ?")
                                  N.Clic(N.Nombre("cmdAceptarConfirma"))
                                  Muestra(N, "Ajuste completado con exito con el documento interno: V6M1")
                                  Assert.Equal("10", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'V6T1'"))
                                  Ajustado(DB, "Recuento V6", "4")
                                  N.Clic(N.Nombre("cmdAceptarMensaje"))
                                  Muestra(N, "Pallet:")
                              End Sub)
    End Sub

    ' ra_AjusteDePallet: Ajuste a Cero goes from the type straight to the reasons; the
    ' confirmation asks for its observation; the pallet's 4 pieces are taken off and it goes to the
    ' history, and the movement document with the observation goes to the interface.
    <Fact>
    Public Sub AjusteDePalletACeroPideLaObservacionAlConfirmar()
        If EnOtroDominio() Then Return
        ConTarimaRF(Motivo, "", Sub(DB, N)
                                  Opcion(N, "6", "Traspaso", "6")
                                  Captura(N, "txtPallet", "V6T2", "cmdAceptarPallet")
                                  N.Abre(Liga(N, "IDTipoAjuste=1"))
                                  N.Abre(Liga(N, "IDMotivoAjuste=3631"))
                                  Muestra(N, "¿Desea ajustar el pallet V6T2 a cero?")
                                  Captura(N, "txtObservacionAjusteACero", "Merma V6", "cmdAceptarConfirma")
                                  Muestra(N, "Ajuste completado con exito con el documento interno: V6M1")
                                  Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDConjunto = 'V6T2'"))
                                  Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From HistTransConjunto Where IDConjunto = 'V6T2'"))
                                  Ajustado(DB, "Merma V6", "4")
                              End Sub)
    End Sub

    ' The adjustment by Ajuste pieces with reason 3631 wrote internal movement document V6M1 with the
    ' observation Observacion, and the interface exported it.
    Private Shared Sub Ajustado(ByVal DB As LORSANIX.DBNew_Class, ByVal Observacion As String, ByVal Ajuste As String)
        Assert.Equal(Observacion, DB.ObtienePrimerDato("Select Observacion From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno = 'V6M1'"))
        Assert.Equal(Ajuste & ":3631", DB.ObtienePrimerDato("Select Cast(Cantidad As varchar(10)) + ':' + Cast(IDMotivoAjuste As varchar(10)) From MovimientoInternoExportacion Where IDDocumentoMovimientoInterno = 'V6M1'"))
    End Sub

    ' Chooses the row of the ObjectList Lista that shows Texto and runs its Seleccionar command.
    Private Shared Function Elige(ByVal N As Navegador, ByVal Lista As String, ByVal Texto As String) As Navegador
        Dim Fila As String = System.Text.RegularExpressions.Regex.Match(N.Html, "value=""s(\d+)"">" & Texto & "<").Groups(1).Value
        Assert.True(Fila <> "", Lista & " no muestra " & Texto & ": " & N.Texto)
        N.Clic(N.Nombre(Lista), "s" & Fila)
        Return N.Clic(N.Nombre(Lista), "c" & Fila & ":Seleccionar")
    End Function

    ' ra_AjusteUbicacion: Movimientos Internos 2 (Ajuste a Ubicacion); the location, the reason
    ' class Ajuste (which adds), the reason, the product with 3 pieces and an observation: the
    ' location's first pallet gets the 3 pieces, the internal movement is exported to the interface
    ' with the reason, and the message's Aceptar asks for the next location.
    <Fact>
    Public Sub AjusteUbicacionAgregaPiezasAlPallet()
        If EnOtroDominio() Then Return
        ConTarimaRF(Motivo, "", Sub(DB, N)
                                  Opcion(N, "2", "MovInterno", "2")
                                  Assert.Equal("Radio/MovimientoInterno/ra_AjusteUbicacion.aspx", N.Pagina)
                                  Captura(N, "txtIDUbicacion", "3600", "cmdAceptaUbicacion")
                                  Elige(N, "olClaseMotivoAjuste", "Ajuste")
                                  Elige(N, "olMotivoAjuste", "Conteo V6")
                                  N.Llena(N.Nombre("txtCantidad"), "3").Llena(N.Nombre("txtObservacion"), "Recuento V6")
                                  Captura(N, "txtIDProducto", "V6P1", "cmdAceptaProducto")
                                  Muestra(N, "Ajuste completado con exito con el documento interno: V6M1")
                                  Assert.Equal("9", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'V6T1'"))
                                  Ajustado(DB, "Recuento V6", "3")
                                  N.Clic(N.Nombre("cmdErrorAceptar"))
                                  Muestra(N, "Ubicación:")
                              End Sub)
    End Sub

    ' ra_AjusteDePallet: a pallet with a movement pending is not available; taking off as many
    ' pieces as the pallet has, or a quantity that is not a number, is refused and the quantity is
    ' asked again; nothing is adjusted.
    <Fact>
    Public Sub AjusteDePalletRechazaPalletOcupadoYCantidadInvalida()
        If EnOtroDominio() Then Return
        ConTarimaRF(Motivo & " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDUbicacionFinal, IDEstadoTarea, CantidadTransito) Values ('V6T2', 6, 3600, 3600, 3601, 4, 0);", "",
                  Sub(DB, N)
                      Opcion(N, "6", "Traspaso", "6")
                      Captura(N, "txtPallet", "V6T2", "cmdAceptarPallet")
                      Muestra(N, "Pallet no disponible")
                      N.Clic(N.Nombre("cmdAceptarMensaje"))
                      Captura(N, "txtPallet", "V6T1", "cmdAceptarPallet")
                      N.Abre(Liga(N, "IDTipoAjuste=3"))
                      Rechaza(N, "txtCantidad", "cmdAceptarCantidad", "cmdAceptarMensaje", "Cantidad a ajustar:",
                              "6", "La cantidad a ajustar no puede ser igual o mayor a la cantidad disponible", "x", "Cantidad no valida")
                      Assert.Equal("6", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'V6T1'"))
                      Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoMovimientoInterno Where IDBodega = 3600"))
                  End Sub)
    End Sub

    ' ra_AjusteUbicacion: a location with no stock, a location that is not a number, and a
    ' product the location does not hold are refused with nothing adjusted; Cancelar on the product
    ' goes back to the reasons.
    <Fact>
    Public Sub AjusteUbicacionRechazaUbicacionSinInventarioYOtroProducto()
        If EnOtroDominio() Then Return
        ConTarimaRF(Motivo & " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
                  " Values (1, 'V6P2', 3600, 3600, 'V6U', 3600, 3600, 2, 'Otro V6', 1, 1, 'NO', 'NO');", " Delete From Producto Where IDProducto = 'V6P2';",
                  Sub(DB, N)
                      Opcion(N, "2", "MovInterno", "2")
                      Rechaza(N, "txtIDUbicacion", "cmdAceptaUbicacion", "cmdErrorAceptar", "Ubicación:",
                              "3601", "La ubicación no contiene inventario", "V6", "La ubicacion debe ser numerica")
                      Captura(N, "txtIDUbicacion", "3600", "cmdAceptaUbicacion")
                      Elige(N, "olClaseMotivoAjuste", "Ajuste")
                      Elige(N, "olMotivoAjuste", "Conteo V6")
                      N.Llena(N.Nombre("txtCantidad"), "3")
                      Captura(N, "txtIDProducto", "V6P2", "cmdAceptaProducto")
                      Muestra(N, "No existe inventario para el producto en la ubicacion seleccionada")
                      Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDBodega = 3600"))
                      Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoMovimientoInterno Where IDBodega = 3600"))
                      N.Clic(N.Nombre("cmdErrorAceptar"))
                      N.Clic(N.Nombre("cmdCancelaProducto"))
                      Muestra(N, "Motivo de ajuste:")
                  End Sub)
    End Sub
End Class
