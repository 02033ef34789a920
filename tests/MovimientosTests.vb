Imports System.Text.RegularExpressions
Imports Xunit

' Internal movement jobs run from the physical-handling menu on a pallet fixture of
' their own (DatosMovimiento: pallet S7T1, 6 pieces of product S7P1 at location 6400 of warehouse 6400),
' signed in as S7USR; each test removes its rows after.
Public Class MovimientosTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "S7USR"
    Private Const Menu As String = "men_IndexManejoFisico"

    ' The fixture with the user's permission on warehouse 6400 (and its company 1) and Extra's rows; Limpia
    ' also clears Extra's.
    Private Shared Function Datos(Optional ByVal Extra As String = "") As String
        Return DatosMovimiento.Tarima(6400, "S7", Nothing) & " Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('" & Usuario & "', 6400);" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & Usuario & "', 6400, 1, 'SI');" & Extra
    End Function

    Private Shared Function Limpia(Optional ByVal Extra As String = "") As String
        Return Extra & " Delete From PermisoBodega Where IDUsuario = '" & Usuario & "';" & DatosMovimiento.BorraTarima(6400, "S7", Nothing)
    End Function

    ' Opens the menu link Liga and lists warehouse 6400's pallets on it.
    Private Shared Function Lista(ByVal Liga As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu(Menu, Liga)
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), "6400").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("S7T1", N.Texto)
        Return N
    End Function

    ' Clicks the Seleccionar button of the grid row of pallet IDConjunto.
    Private Shared Function Selecciona(ByVal N As Navegador, ByVal IDConjunto As String) As Navegador
        Return N.Clic(Regex.Match(N.Html, IDConjunto & "<.*?name=""(DGDatos\$[^""]+)"" value=""Seleccionar""", RegexOptions.Singleline).Groups(1).Value, "Seleccionar")
    End Function

    ' The pallet and lot sequences of warehouse 6400 (new pallets S7T2, ...).
    Private Const Secuencias As String =
        " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (6400, 1, 6400, 1, '2024-01-01', 'S7T', 0);" &
        " Insert Into SecuenciaLote (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (6400, 1, 6400, 0, '2024-01-01', 'S7N', 0);"
    Private Const BorraSecuencias As String =
        " Delete From SecuenciaConjunto Where IDBodega = 6400; Delete From SecuenciaLote Where IDBodega = 6400; Delete From Lote Where IDLote Like 'S7%';"

    ' mi_DivisionConjunto: splitting 2 pieces off pallet S7T1 leaves it with 4 and makes pallet
    ' S7T2 with 2 at the same location, both logged in TransConjunto, the warehouse stock unchanged;
    ' the page lists both pallets again.
    <Fact>
    Public Sub DivisionDeTarimaDesdeElMenu()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraSecuencias), Datos(Secuencias),
            Sub(DB)
                Dim N As Navegador = Selecciona(Lista("División de pallet"), "S7T1")
                Assert.Equal("6", N.Valor("txtCantidadDividir"))
                N.Llena(N.Nombre("txtCantidad"), "2").Llena(N.Nombre("ddlNivelImpresion"), "1").Clic(N.Nombre("cmdDividir"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Division de pallet completado con exito", N.Html)
                Assert.Contains("S7T2", N.Texto)
                Assert.Equal("4 6400", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDUbicacion) From Conjunto Where IDConjunto = 'S7T1'"))
                Assert.Equal("2 6400 S7P1", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDUbicacion, ' ', IDProducto) From Conjunto Where IDConjunto = 'S7T2'"))
                Assert.Equal("2", DB.ObtienePrimerDato("Select Count(Distinct IDConjunto) From TransConjunto Where IDBodega = 6400"))
                Assert.Equal("6", DB.ObtienePrimerDato("Select Sum(Inventario) From InventarioBodega Where IDBodega = 6400"))
            End Sub)
    End Sub

    ' The split quantity must be less than the pallet's (7 and 6 of 6 are refused), and a pallet
    ' in a blocked location can't be split; the pallet keeps its 6 pieces.
    <Fact>
    Public Sub DivisionRechazaCantidadDelPalletYUbicacionBloqueada()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraSecuencias), Datos(Secuencias),
            Sub(DB)
                Dim N As Navegador = Lista("División de pallet")
                For Each Caso As String() In {New String() {"7", "no puede ser mayor a la cantidad del pallet"}, New String() {"6", "no puede ser igual a la cantidad del pallet"}}
                    Selecciona(N, "S7T1").Llena(N.Nombre("txtCantidad"), Caso(0)).Llena(N.Nombre("ddlNivelImpresion"), "1").Clic(N.Nombre("cmdDividir"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Caso(1), N.Html)
                Next
                DB.EjecutaQuery("Update Ubicacion Set IDBloqueo = 2 Where IDBodega = 6400 And IDUbicacion = 6400")
                Selecciona(N.Clic(N.Nombre("cmdAplicaFiltro")), "S7T1").Llena(N.Nombre("txtCantidad"), "2").Llena(N.Nombre("ddlNivelImpresion"), "1").Clic(N.Nombre("cmdDividir"))
                Assert.Contains("la ubicacion se encuentra bloqueada", N.Html)
                Assert.Equal("6", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDBodega = 6400"))
            End Sub)
    End Sub
    ' Builds 6400 (3 boxes of 4) and 6401 (6 boxes of 1) of product S7P1.
    Private Const Armados As String =
        " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto, PesoContenedor, LargoContenedor, AnchoContenedor, AltoContenedor, VolumenContenedor, TiempoCarga, TiempoDescarga)" &
        " Values (6400, 1, 'S7P1', 3, 4, 1, 0, 0, 0, 0, 0, 0, 0), (6401, 1, 'S7P1', 6, 1, 1, 0, 0, 0, 0, 0, 0, 0);"

    ' mi_ModificaArmado: choosing build 6401 for pallet S7T1 shows its 6 boxes of 1; Modificar stores
    ' it with the observation, and the page lists the pallet again with its new build.
    <Fact>
    Public Sub CambioDeArmadoDesdeElMenu()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(" Delete From Armado Where IDArmado In (6400, 6401);"), Datos(Armados),
            Sub(DB)
                Dim N As Navegador = Selecciona(Lista("Modificación de armado"), "S7T1")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("ddlArmado"), "6401").Evento(N.Nombre("ddlArmado"))
                Assert.Equal("6", N.Valor("txtCajaXConjunto"))
                Assert.Equal("1", N.Valor("txtUnidadXCaja"))
                N.Llena(N.Nombre("ddlNivelImpresion"), "1").Llena(N.Nombre("txtObservacion"), "Armado S7").Clic(N.Nombre("cmdModificar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Modificacion de armado del pallet completado con exito", N.Html)
                Assert.Equal("6 1 Armado S7 6", DB.ObtienePrimerDato("Select Concat(CajaXConjunto, ' ', UnidadXCaja, ' ', Observacion, ' ', Cantidad) From Conjunto Where IDConjunto = 'S7T1'"))
                Assert.Matches("S7T1.*?>6<.*?>1<", N.Html)
            End Sub)
    End Sub

    ' A product with no build can't take a new one: the page says so and keeps Modificar disabled.
    <Fact>
    Public Sub CambioDeArmadoSinArmadoDelProducto()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(), Datos(),
            Sub(DB)
                Dim N As Navegador = Selecciona(Lista("Modificación de armado"), "S7T1")
                Assert.Contains("El producto no cuenta con Armado o Armado Origen", N.Html)
                Assert.Matches("<input[^>]*id=""cmdModificar""[^>]*disabled", N.Html)
            End Sub)
    End Sub
    ' mi_ModificaConjunto, mi_ConjuntoDet: new supplier lot, expiry date and note for ticked pallet
    ' S7T1 are stored and logged (TransConjunto type 65, no movement document: the container type stays);
    ' the pallet's detail shows them and its Regresar goes back to the list with the same filter.
    <Fact>
    Public Sub ModificacionDePalletYSuDetalleDesdeElMenu()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(), Datos(),
            Sub(DB)
                Dim N As Navegador = Lista("Modificación de pallet")
                N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtLoteProveedor"), "LPS7").Llena(N.Nombre("txtFechaCaducidad"), "31/12/2031").Llena(N.Nombre("txtNota1"), "Nota S7")
                N.Clic(N.Nombre("cmdEditar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Edicion completado con exito", N.Html)
                Assert.Equal("LPS7 2031-12-31 Nota S7", DB.ObtienePrimerDato("Select Concat(LoteProveedor, ' ', Date(FechaCaducidad), ' ', Nota1) From Conjunto Where IDConjunto = 'S7T1'"))
                Assert.Equal("LPS7", DB.ObtienePrimerDato("Select LoteProveedor From TransConjunto Where IDConjunto = 'S7T1' And IDTipoTransaccion = 65"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoMovimientoInterno Where IDBodega = 6400"))

                N.Sigue("mi_ConjuntoDet.aspx?IDConjunto=S7T1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("LPS7", N.Valor("txtLoteProveedor"))
                Assert.Equal("Nota S7", N.Valor("txtNota1"))
                Assert.StartsWith("31/12/2031", N.Valor("txtFechaCaducidad"))
                Assert.Equal("Producto S7", N.Valor("txtNombreProducto"))
                N.Abre("/LORSANIX/MovimientoInterno/" & N.Valor("txtUrl"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("6400", N.Valor("txtIDBodega"))
                Assert.Contains("S7T1", N.Texto)
            End Sub)
    End Sub

    ' Editar with no data to change, or with no pallet ticked, changes nothing.
    <Fact>
    Public Sub ModificacionDePalletSinDatosNiPallet()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(), Datos(),
            Sub(DB)
                Dim N As Navegador = Lista("Modificación de pallet")
                N.Llena(N.Nombre("chkAsig"), "on").Clic(N.Nombre("cmdEditar"))
                Assert.Contains("No hay datos para modificar.", N.Html)
                N.Llena(N.Nombre("chkAsig"), "").Llena(N.Nombre("txtNota1"), "Nota S7").Clic(N.Nombre("cmdEditar"))
                Assert.Contains("Seleccionar al menos un pallet a modificar", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From TransConjunto Where IDConjunto = 'S7T1'"))
                Assert.Equal("", DB.ObtienePrimerDato("Select Coalesce(Nota1, '') From Conjunto Where IDConjunto = 'S7T1'"))
            End Sub)
    End Sub

    ' The second note alone is data to change: it is stored for the ticked pallet.
    <Fact>
    Public Sub ModificacionDePalletSoloConNota2()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(), Datos(),
            Sub(DB)
                Dim N As Navegador = Lista("Modificación de pallet")
                N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtNota2"), "Nota2 S7").Clic(N.Nombre("cmdEditar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Edicion completado con exito", N.Html)
                Assert.Equal("Nota2 S7", DB.ObtienePrimerDato("Select Nota2 From Conjunto Where IDConjunto = 'S7T1'"))
            End Sub)
    End Sub

    ' mi_ConjuntoDet: a pallet no longer in stock (S7T9) shows its creation record from the history.
    <Fact>
    Public Sub DetalleDePalletFueraDeInventarioMuestraElHistorico()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(), Datos(" Insert Into HistTransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDCompania, IDProducto, IDBodega, IDUbicacion, Cantidad, IDEstadoCalidad, LoteInterno, IDTipoContenedor, IDUnidadMedida, CajaXConjunto, UnidadXCaja, IDDocumentoIngreso, IDDetalleIngreso, IDContenedor, Posicion, FechaCaducidad)" &
                                                      " Values ('S7T9', '2024-02-01', 'S7USR', 1, 1, 'S7P1', 6400, 6400, 3, 'A', 'S7L9', 1, 'PZA', 1, 3, 'S7DI1', 1, 'S7C9', 1, '2030-06-30')"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).Abre("/LORSANIX/MovimientoInterno/mi_ConjuntoDet.aspx?IDConjunto=S7T9&IDBodega=6400&Url=mi_ModificaConjunto.aspx")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("S7L9", N.Valor("txtLoteInterno"))
                Assert.Equal("3 S7C9", N.Valor("txtCantidad") & " " & N.Valor("txtIDContenedor"))
                Assert.StartsWith("30/06/2030", N.Valor("txtFechaCaducidad"))
                Assert.Equal("", N.Valor("txtFechaFabricacion"))
            End Sub)
    End Sub
    ' Fills the quality change of the list's ticked pallet (Cantidad pieces to state IDEstadoCalidad, reason
    ' 6400, no label) and clicks Control de calidad.
    Private Shared Function CambiaCalidad(ByVal N As Navegador, ByVal Cantidad As String, ByVal IDEstadoCalidad As String) As Navegador
        Return N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtCantidadCalidad"), Cantidad).Llena(N.Nombre("txtIDEstadoCalidad"), IDEstadoCalidad) _
            .Llena(N.Nombre("txtIDMotivoControlCalidad"), "6400").Llena(N.Nombre("ddlNivelImpresion"), "1").Clic(N.Nombre("cmdControlCalidad"))
    End Function

    Private Const Motivo As String = " Insert Into MotivoControlCalidad (IDMotivoControlCalidad, Nombre) Values (6400, 'Muestreo S7');"
    Private Const BorraMotivo As String = " Delete From MotivoControlCalidad Where IDMotivoControlCalidad = 6400; Delete From CambiosCalidad Where IDBodega = 6400;"

    ' mi_ControlCalidad: sending 2 of pallet S7T1's 6 pieces to quarantine splits them off into
    ' pallet S7T2 in state Q with an internal movement document S7M1; S7T1 keeps 4 approved pieces.
    <Fact>
    Public Sub ControlCalidadDeParteDelPalletDesdeElMenu()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraMotivo & BorraSecuencias), Datos(Motivo & Secuencias),
            Sub(DB)
                Dim N As Navegador = CambiaCalidad(Lista("Control de calidad"), "2", "Q")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Control de calidad completado con exito con el (los) documento(s): S7M1", N.Html)
                Assert.Equal("4 A", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDEstadoCalidad) From Conjunto Where IDConjunto = 'S7T1'"))
                Assert.Equal("2 Q 6400", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDEstadoCalidad, ' ', IDUbicacion) From Conjunto Where IDConjunto = 'S7T2'"))
                Assert.Equal("6400", DB.ObtienePrimerDato("Select IDMotivoControlCalidad From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno = 'S7M1'"))
                Assert.Contains("S7T2", N.Texto)
            End Sub)
    End Sub

    ' mi_ControlCalidad, mi_CambioCalidad: more pieces than the pallet holds are refused (after the
    ' page's confirmation that the stock falls below what is assigned); a pallet
    ' in a state with allowed changes (S to Q, listed in the quality-change inquiry) can't go to
    ' another state (ME); with no pallet ticked nothing is done. The pallet keeps its 6 pieces in S.
    <Fact>
    Public Sub ControlCalidadRechazaCantidadYCambioNoPermitido()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraMotivo & BorraSecuencias), Datos(Motivo & Secuencias &
                " Update Conjunto Set IDEstadoCalidad = 'S' Where IDConjunto = 'S7T1'; Update InventarioBodega Set IDEstadoCalidad = 'S' Where IDBodega = 6400;" &
                " Insert Into CambiosCalidad (IDEstadoCalidadOrigen, IDEstadoCalidadDestino, IDBodega, IDCompania, TipoMovimiento) Values ('S', 'Q', 6400, 1, 'Suspendido a cuarentena S7');"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu(Menu, "Cambios de calidad")
                Assert.Equal("", N.ErrorServidor)
                Assert.Matches("6400.*?S.*?Q.*?Suspendido a cuarentena S7", N.Texto)

                N = Lista("Control de calidad")
                CambiaCalidad(N, "7", "Q").Llena(N.Nombre("txtConfirma"), "SI").Evento("")
                Assert.Contains("La cantidad para mandar a estado de calidad no puede ser mayor a la cantidad del pallet", N.Html)
                CambiaCalidad(N, "6", "ME")
                Assert.Contains("Cambio de Calidad no permitido", N.Html)
                N.Llena(N.Nombre("chkAsig"), "").Clic(N.Nombre("cmdControlCalidad"))
                Assert.Contains("Seleccionar al menos un pallet", N.Html)
                Assert.Equal("6 S", DB.ObtienePrimerDato("Select Concat(Sum(Cantidad), ' ', Max(IDEstadoCalidad)) From Conjunto Where IDBodega = 6400"))
            End Sub)
    End Sub
    ' Free location 6401 next to the pallet's (same aisle, position 2), in the storage range of the
    ' product's storage definition for approved pallets (DatosMovimiento.Almacenaje).
    Private Shared ReadOnly Destino As String =
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (6400, 6401, 6400, 1, 1, 'P1', 1, 1, 6400, 6400, 1, 1, 1, 2, 1, 10, 'S7-P1-02');" & DatosMovimiento.Almacenaje(6400, 1, "S7", "A")
    Private Shared ReadOnly BorraDestino As String = DatosMovimiento.BorraAlmacenaje(6400) &
        " Delete From ConjuntoTarea Where IDBodega = 6400; Delete From ProductoTarea Where IDBodega = 6400;"

    ' mi_Traspasos: ticked pallet S7T1 moves to location 6401; the move is logged and the page
    ' lists the pallet at its new location.
    <Fact>
    Public Sub TraspasoDeTarimaDesdeElMenu()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraDestino), Datos(Destino),
            Sub(DB)
                Dim N As Navegador = Lista("Traspasos")
                N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtIDUbicacionDestino"), "6401").Clic(N.Nombre("cmdTraspasar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Traspaso completado con exito", N.Html)
                Assert.Equal("6401 6", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', Cantidad) From Conjunto Where IDConjunto = 'S7T1'"))
                Assert.Equal("6401", DB.ObtienePrimerDato("Select Max(IDUbicacion) From TransConjunto Where IDConjunto = 'S7T1'"))
                Assert.Matches("S7T1.*?6401", N.Texto)
            End Sub)
    End Sub

    ' mi_Traspasos: a blocked or occupied destination is refused and the pallet stays; with no
    ' pallet ticked nothing moves.
    <Fact>
    Public Sub TraspasoRechazaDestinoBloqueadoUOcupado()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraDestino), Datos(Destino),
            Sub(DB)
                Dim N As Navegador = Lista("Traspasos")
                For Each Caso As String() In {New String() {"IDBloqueo = 2", "La ubicacion destino se encuentra bloqueada"}, New String() {"IDBloqueo = 1, IDEstadoUbicacion = 2", "La ubicacion destino se encuentra ocupada"}}
                    DB.EjecutaQuery("Update Ubicacion Set " & Caso(0) & " Where IDBodega = 6400 And IDUbicacion = 6401")
                    N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtIDUbicacionDestino"), "6401").Clic(N.Nombre("cmdTraspasar"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Caso(1), N.Html)
                Next
                N.Llena(N.Nombre("chkAsig"), "").Clic(N.Nombre("cmdTraspasar"))
                Assert.Contains("Seleccionar al menos un pallet a traspasar", N.Html)
                Assert.Equal("6400", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'S7T1'"))
            End Sub)
    End Sub

    ' mi_Traspasos: with no destination the page asks for one and the pallet stays.
    <Fact>
    Public Sub TraspasoSinDestinoLoPide()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraDestino), Datos(Destino),
            Sub(DB)
                Dim N As Navegador = Lista("Traspasos")
                N.Llena(N.Nombre("chkAsig"), "on").Clic(N.Nombre("cmdTraspasar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Es necesario indicar la ubicacion destino.", N.Html)
                Assert.Equal("6400", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'S7T1'"))
            End Sub)
    End Sub

    ' mi_TraspasosAutomaticos, mi_TraspasoAutomaticoProducto: a ticked pallet gets a transfer task
    ' (type 6, specified) to location 6401 for its 6 pieces and leaves the list; by product, 2 pieces of
    ' S7P1 get a product task to 6401.
    <Fact>
    Public Sub TraspasosAutomaticosDesdeElMenu()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraDestino), Datos(Destino),
            Sub(DB)
                Dim N As Navegador = Lista("Traspasos automáticos")
                N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtIDUbicacionDestino"), "6401").Clic(N.Nombre("cmdTraspasar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Tareas automaticas, generadas con exito.", N.Html)
                Assert.Equal("6 6 6400 6401", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', CantidadTransito, ' ', IDUbicacionActual, ' ', IDUbicacionFinal) From ConjuntoTarea Where IDConjunto = 'S7T1'"))
                Assert.DoesNotContain("S7T1", N.Texto)

                DB.EjecutaQuery("Delete From ConjuntoTarea Where IDBodega = 6400")
                N = Lista("Traspaso automático por producto")
                N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtGrid"), "2").Llena(N.Nombre("txtIDUbicacionDestino"), "6401").Clic(N.Nombre("cmdTraspasar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Tareas automaticas, generadas con exito.", N.Html)
                Assert.Equal("S7P1 2 6400 6401", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadTransito, ' ', IDUbicacionActual, ' ', IDUbicacionFinal) From ProductoTarea Where IDBodega = 6400"))
            End Sub)
    End Sub

    ' mi_TraspasosAutomaticos: the destination is required and must be a number; no task is made.
    <Fact>
    Public Sub TraspasoAutomaticoSinDestinoValido()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraDestino), Datos(Destino),
            Sub(DB)
                Dim N As Navegador = Lista("Traspasos automáticos")
                N.Llena(N.Nombre("chkAsig"), "on").Clic(N.Nombre("cmdTraspasar"))
                Assert.Contains("Es necesario indicar la ubicacion destino.", N.Html)
                N.Llena(N.Nombre("txtIDUbicacionDestino"), "S7").Clic(N.Nombre("cmdTraspasar"))
                Assert.Contains("La ubicacaion destino debe de ser numerica.", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From ConjuntoTarea Where IDBodega = 6400"))
            End Sub)
    End Sub

    ' A list whose warehouse box is empty shows nothing when its filter is applied,
    ' with no server error.
    <Fact>
    Public Sub ListasSinBodegaNoFallanAlFiltrar()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(), Datos(),
            Sub(DB)
                Dim Fallan As String = ""
                For Each Liga As String In {"División de pallet", "Modificación de armado", "Traspasos automáticos", "Traspaso automático por producto", "Modificación de pallet", "Traspasos", "Control de calidad"}
                    Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu(Menu, Liga)
                    N.Llena(N.Nombre("txtIDBodega"), "").Clic(N.Nombre("cmdAplicaFiltro"))
                    If N.ErrorServidor <> "" OrElse N.Texto.Contains("S7T1") Then Fallan &= Liga & "; "
                Next
                Assert.Equal("", Fallan)
            End Sub)
    End Sub

    ' A list opened with warehouse 6400 in its address (as the pallet detail's
    ' Regresar opens it) lists that warehouse's pallets.
    <Fact>
    Public Sub ListasAbiertasConLaBodegaDeLaLiga()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(), Datos(),
            Sub(DB)
                Dim Fallan As String = ""
                For Each Pagina As String In {"mi_Traspasos", "mi_ControlCalidad", "mi_DivisionConjunto", "mi_ModificaArmado"}
                    Dim N As Navegador = Navegador.Firmado(Usuario).Abre("/LORSANIX/MovimientoInterno/" & Pagina & ".aspx?IDBodega=6400")
                    If N.ErrorServidor <> "" OrElse Not N.Texto.Contains("S7T1") Then Fallan &= Pagina & "; "
                Next
                Assert.Equal("", Fallan)
            End Sub)
    End Sub
    Private Const MotivoAjuste As String = " Insert Into MotivoAjuste (IDMotivoAjuste, IDClaseMotivoAjuste, Nombre) Values (6400, 1, 'Conteo S7');"
    Private Const BorraMotivoAjuste As String = " Delete From MotivoAjuste Where IDMotivoAjuste = 6400;"

    ' Fills an adjustment of the list's ticked pallet (type Tipo: 0 to zero, 1 up, 2 down; Cantidad
    ' pieces; reason 6400 of class 1) and clicks Ajustar.
    Private Shared Function Ajusta(ByVal N As Navegador, ByVal Tipo As String, ByVal Cantidad As String) As Navegador
        Return N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("rblTipoAjuste"), Tipo).Llena(N.Nombre("txtCantidad"), Cantidad) _
            .Llena(N.Nombre("ddlClaseMotivoAjuste"), "1").Llena(N.Nombre("txtIDMotivoAjuste"), "6400").Clic(N.Nombre("cmdAjustar"))
    End Function

    ' mi_Ajustes, mi_AjustesBloque, mi_AjustesProducto: taking 2 pieces off pallet S7T1 leaves 4
    ' in the pallet and in the warehouse stock with internal document S7M1; the by-product page lists the
    ' product's stock; the block adjustment then takes the ticked pallet to zero with document S7M2.
    <Fact>
    Public Sub AjustesPorPalletBloqueYProductoDesdeElMenu()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraMotivoAjuste), Datos(MotivoAjuste),
            Sub(DB)
                Dim N As Navegador = Ajusta(Lista("Ajustes por pallet"), "2", "2")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Ajuste completado con exito con el documento interno: S7M1", N.Html)
                Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S7T1'"))
                Assert.Equal("4", DB.ObtienePrimerDato("Select Sum(Inventario) From InventarioBodega Where IDBodega = 6400"))
                Assert.Equal("6400", DB.ObtienePrimerDato("Select IDBodega From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno = 'S7M1'"))

                N = Navegador.Firmado(Usuario).DesdeMenu(Menu, "Ajustes por producto")
                N.Llena(N.Nombre("txtBodegaID"), "6400").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Producto S7", N.Texto)

                N = Lista("Ajustes por bloque")
                N.Llena(N.Nombre("chkAsig"), "on").Clic(N.Nombre("cmdAjustar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Ajuste completado con exito con el documento interno: ", N.Html)
                Assert.Equal("6400", DB.ObtienePrimerDato("Select IDBodega From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno = 'S7M2'"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Coalesce(Sum(Cantidad), 0) From Conjunto Where IDBodega = 6400"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Sum(Inventario) From InventarioBodega Where IDBodega = 6400"))

            End Sub)
    End Sub

    ' mi_AjustesProducto: product S7P1 picked on warehouse 6400 is adjusted in its own warehouse
    ' with the warehouse box emptied after; 7 pieces off its 6 are refused and nothing is kept, 2 off
    ' leave pallet S7T1 with 4.
    <Fact>
    Public Sub AjustePorProductoEnLaBodegaDelProducto()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraMotivoAjuste), Datos(MotivoAjuste),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu(Menu, "Ajustes por producto")
                N.Llena(N.Nombre("txtBodegaID"), "6400").Clic(N.Nombre("cmdAplicaFiltro"))
                N.Llena(N.Nombre("chkAsig"), "on").Clic(N.Nombre("cmdSelecciona"))
                N.Llena(N.Nombre("txtBodegaID"), "").Llena(N.Nombre("ddlClaseMotivoAjuste"), "1").Llena(N.Nombre("txtIDMotivoAjuste"), "6400")
                For Each Caso As String() In {New String() {"7", "excede la cantidad disponible", "6"}, New String() {"2", "Ajuste completado con exito", "4"}}
                    N.Llena(N.Nombre("txtCantidadAjustar"), Caso(0)).Clic(N.Nombre("cmdAjustar"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Caso(1), N.Html)
                    Assert.Equal(Caso(2), DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S7T1'"))
                Next
            End Sub)
    End Sub

    ' mi_Ajustes: a quantity that is not a number, or more pieces off than the pallet holds, are
    ' refused, and so is Ajustar with no pallet ticked; the pallet keeps its 6 pieces.
    <Fact>
    Public Sub AjusteRechazaCantidadYSinPallet()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia(BorraMotivoAjuste), Datos(MotivoAjuste),
            Sub(DB)
                Dim N As Navegador = Lista("Ajustes por pallet")
                N.Llena(N.Nombre("rblTipoAjuste"), "1").Llena(N.Nombre("txtCantidad"), "2").Llena(N.Nombre("ddlClaseMotivoAjuste"), "1").Llena(N.Nombre("txtIDMotivoAjuste"), "6400").Clic(N.Nombre("cmdAjustar"))
                Assert.Contains("Selecciones un registro.", N.Html)
                Ajusta(N, "1", "S7")
                Assert.Contains("La cantidad debe ser numérica.", N.Html)
                Ajusta(N, "2", "7").Llena(N.Nombre("txtConfirma"), "SI").Evento("")
                Assert.Contains("La cantidad que desea ajustar es inválida", N.Html)
                Assert.Equal("6", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S7T1'"))
            End Sub)
    End Sub
End Class
