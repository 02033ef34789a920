Imports System.Configuration
Imports Xunit

' Diagnostics, logs and interface tools, each reached from the system menu.
Public Class DiagnosticoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "U4USR"

    ' The analyser's run: the password pop-up (diag_AnalizadorConsultasPass) takes Password, then the
    ' analyser's form is posted with the analysis type and the statement, as cmdEjecuta does when
    ' the pop-up closes.
    Private Shared Sub Ejecuta(ByVal N As Navegador, ByVal Password As String, ByVal Tipo As String, ByVal Sentencia As String)
        N.DesdeMenu("men_IndexSistema", "Analizador de consultas")
        Dim Analizador As String = N.Pagina
        N.Abre(Text.RegularExpressions.Regex.Match(Web.HttpUtility.HtmlDecode(N.Html), "showModalDialog\('([^']*)'").Groups(1).Value)
        N.Llena(N.Nombre("txtPassword"), Password).Clic(N.Nombre("cmdAceptar"))
        N.Abre("/LORSANIX/" & Analizador)
        N.Llena(N.Nombre("rblTipoAnalisis"), Tipo).Llena(N.Nombre("txtSentenciaSQL"), Sentencia).Evento("")
    End Sub

    ' The password of the day, as diag_AnalizadorConsultasGenPass shows it.
    Private Shared Function PasswordDelDia(ByVal N As Navegador) As String
        N.DesdeMenu("men_IndexSistema", "Generar password del analizador de consultas")
        N.Clic(N.Nombre("cmdAceptar"))
        Return N.Valor("txtPassword")
    End Function

    ' With the day's generated password, a statement adds 12 rows, a query shows them
    ' sorted and in pages of 10, the last sort kept.
    <Fact>
    Public Sub AnalizadorEjecutaYConsultaConElPasswordDelDia()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "Delete From TipoProcesoBitacora Where IDTipoProcesoBitacora Between 4600 And 4699", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                Dim Password As String = PasswordDelDia(N)
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal(32, Password.Length)
                Dim Valores As String = String.Join(", ", Enumerable.Range(1, 12).Select(Function(i) "(" & (4600 + i) & ", 'U4 proceso " & i.ToString("00") & "')"))
                Ejecuta(N, Password, "2", "Insert Into TipoProcesoBitacora (IDTipoProcesoBitacora, Nombre) Values " & Valores)
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Ejecucion de proceso completado con exito", N.Html)
                Assert.Equal("12", DB.ObtienePrimerDato("Select Count(*) From TipoProcesoBitacora Where IDTipoProcesoBitacora Between 4600 And 4699"))
                Ejecuta(N, Password, "1", "Select IDTipoProcesoBitacora, Nombre From TipoProcesoBitacora Where IDTipoProcesoBitacora Between 4600 And 4699")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("U4 proceso 12", N.Texto)
                N.Ordena("Nombre", "U4 proceso 01", "U4 proceso 12")
                N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
                Assert.Contains("U4 proceso 03", N.Texto)
                Assert.DoesNotContain("U4 proceso 02", N.Texto)
                N.LigaDelGrid("2")
                Assert.Contains("U4 proceso 02", N.Texto)
                Assert.DoesNotContain("U4 proceso 03", N.Texto)
            End Sub)
    End Sub

    ' A wrong password is refused and the analyser runs nothing; a statement that fails
    ' shows the database's error.
    <Fact>
    Public Sub AnalizadorRechazaPasswordErroneoYMuestraElError()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                Ejecuta(N, "U4MAL", "1", "Select IDUsuario, Nombre From Usuario Where IDUsuario = 'U4USR'")
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("<td>U4USR</td>", N.Html)
                N.Abre("/LORSANIX/Diagnostico/diag_AnalizadorConsultasPass.aspx")
                N.Llena(N.Nombre("txtPassword"), "U4MAL").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("El password es incorrecto", N.Html)
                Ejecuta(N, PasswordDelDia(N), "1", "Select IDUsuario, Nombre From U4TablaInexistente")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("U4TablaInexistente", N.Html)
                Assert.Contains("showErrorScript('Error'", N.Html)
            End Sub)
    End Sub

    ' The hand-held user's RF variables left by its sign-in are listed by user and sorted;
    ' Reiniciar removes them all.
    <Fact>
    Public Sub VariablesRFSeListanYSeReinician()
        If EnOtroDominio() Then Return
        DatosPrueba.CreaUsuario("U4RF", "OPERADOR")
        Try
        DatosPrueba.Corre(Usuario, "", "Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('U4RF', 'U4Forma', 'U4 paso 1'), ('U4RF', 'U4Zeta', 'U4 paso 2')",
            Sub(DB)
                Dim RF As New Navegador("")
                RF.Abre("/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx")
                RF.Llena(RF.Nombre("txtIDUsuario"), "u4rf").Llena(RF.Nombre("txtPassword"), "Lorsanix2024").Clic(RF.Nombre("cmdAceptaDatos"))
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Variables de RF por usuario")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDUsuario"), "U4RF").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("U4 paso 2", N.Texto)
                Assert.Equal("Operador LORSANIX", N.Valor("txtNombreUsuario").Trim())
                Assert.Contains("Registros: " & DB.ObtienePrimerDato("Select Count(*) From VariablesRF Where IDUsuario = 'U4RF'"), N.Texto)
                N.Ordena("Valor", "U4 paso 1", "U4 paso 2")
                N.Clic(N.Nombre("cmdReiniciar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Reinicio de las variables de radio frecuencia completado con exito", N.Html)
                Assert.DoesNotContain("U4 paso", N.Texto)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From VariablesRF Where IDUsuario = 'U4RF'"))
            End Sub)
        Finally
            DatosPrueba.BorraUsuario("U4RF")
        End Try
    End Sub

    ' A user that does not exist shows the user's error and lists nothing.
    <Fact>
    Public Sub VariablesRFDeUsuarioInexistenteMuestraElError()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Variables de RF por usuario")
                N.Llena(N.Nombre("txtIDUsuario"), "U4NADIE").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Falta información en la entidad Usuario para el IDUsuario U4NADIE", N.Html)
                Assert.DoesNotContain("Registros:", N.Texto)
            End Sub)
    End Sub

    ' Warehouse 4600 of the pallet fixture (DatosMovimiento.Tarima, prefix U4) with the rows of Mas, as
    ' U4USR; the rows of Quita removed too.
    Private Const QuitaExistencias As String = "Delete From DocumentoSalida Where IDDocumentoSalida = 'U4DS1'; Delete From DetalleSalida Where IDDocumentoSalida = 'U4DS1';" &
        " Delete From UbicacionProductoInventario Where IDBodega = 4600; Delete From UbicacionProductoInventarioSis Where IDBodega = 4600; Delete From ConjuntoTarea Where IDConjunto = 'U4T1'"

    ' The check Texto of the system menu, for warehouse 4600.
    Private Shared Function Chequeo(ByVal N As Navegador, ByVal Texto As String) As Navegador
        N.DesdeMenu("men_IndexSistema", Texto)
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), "4600").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Bodega U4", N.Valor("txtNombreBodega"))
        Return N
    End Function

    ' Stock that does not agree shows on each check: inventory of 9 against a pallet of 6
    ' (and the generic row of 6 against none), 4 assigned against 3 pending on an outbound line,
    ' 5 counted against 6 in the system, and the pallet left in a picking location.
    <Fact>
    Public Sub ChequeosDeExistenciasMuestranLasDiferencias()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(4600, "U4", Usuario,
            " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario) Values (4600, 1, 'U4P1', 1, 'A', 'U4L1', 2, 5, 4, 9);" &
            " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania) Values ('U4DS1', 4600, 1);" &
            " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEstadoCalidad, CantidadRequerida, CantidadAsignada, CantidadSurtida) Values ('U4DS1', 1, 0, 1, 'U4P1', 'A', 3, 3, 0);" &
            " Insert Into UbicacionProductoInventario (IDBodega, IDUbicacion, IDCompania, IDProducto, IDEstadoInventario, Cantidad) Values (4600, 4600, 1, 'U4P1', 12, 5);" &
            " Insert Into UbicacionProductoInventarioSis (IDBodega, IDUbicacion, IDCompania, IDProducto, IDEstadoInventario, Cantidad) Values (4600, 4600, 1, 'U4P1', 12, 6);" &
            " Update Ubicacion Set IDUsoUbicacion = 3 Where IDBodega = 4600", QuitaExistencias,
            Sub(DB, N)
                Chequeo(N, "Diferencias de inventario")
                Assert.Contains("U4P1 Producto U4 A", N.Texto)
                Assert.Contains(" 1 9 6 3 ", N.Texto)
                Assert.Contains(" -1 6 0 6 ", N.Texto)
                N.Ordena("Diferencia", ">9</td>", ">0</td>")
                Chequeo(N, "Diferencias de asignado")
                Assert.Contains("U4P1 Producto U4 A", N.Texto)
                Assert.Contains(" 4 3 1 ", N.Texto)
                Chequeo(N, "Diferencias de cierre de conteo cíclico")
                Assert.Contains("4600 Bodega U4 4600 1 U4P1 Producto U4 6 5 1 ", N.Texto)
                Chequeo(N, "Conjuntos surtidos en almacén")
                Assert.Contains("U4T1 1 U4P1 Producto U4 4600 U4-P1-01", N.Texto)
            End Sub)
    End Sub

    ' Stock that agrees shows on no check, and a pallet in a picking location with a task
    ' pending is not one left behind.
    <Fact>
    Public Sub ChequeosDeExistenciasSinDiferenciasNoMuestranNada()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(4600, "U4", Usuario,
            " Update InventarioBodega Set IDTipoContenedor = 1 Where IDBodega = 4600;" &
            " Insert Into UbicacionProductoInventario (IDBodega, IDUbicacion, IDCompania, IDProducto, IDEstadoInventario, Cantidad) Values (4600, 4600, 1, 'U4P1', 12, 6);" &
            " Insert Into UbicacionProductoInventarioSis (IDBodega, IDUbicacion, IDCompania, IDProducto, IDEstadoInventario, Cantidad) Values (4600, 4600, 1, 'U4P1', 12, 6);" &
            " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual) Values ('U4T1', 1, 4600, 4600);" &
            " Update Ubicacion Set IDUsoUbicacion = 3 Where IDBodega = 4600", QuitaExistencias,
            Sub(DB, N)
                For Each Texto As String In {"Diferencias de inventario", "Diferencias de asignado", "Diferencias de cierre de conteo cíclico", "Conjuntos surtidos en almacén"}
                    Chequeo(N, Texto)
                    Assert.DoesNotContain("U4P1", N.Texto)
                Next
            End Sub)
    End Sub

    ' A check applied before a warehouse is given asks for it and lists nothing.
    <Fact>
    Public Sub ChequeosSinBodegaPidenLaBodega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                For Each Texto As String In {"Diferencias de inventario", "Diferencias de asignado", "Diferencias de cierre de conteo cíclico", "Conjuntos surtidos en almacén"}
                    N.DesdeMenu("men_IndexSistema", Texto).Clic(N.Nombre("cmdAplicaFiltro"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("La bodega debe ser numerica", N.Html)
                Next
            End Sub)
    End Sub

    ' Products U4P1 (of the pallet fixture) and U4P2 of warehouse 4600 without picking criteria.
    Private Const SinCriterio As String = " Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = 'U4P1';" &
        " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
        " Values (1, 'U4P2', 4600, 4600, 'U4U', 4600, 4600, 2, 'Producto U4 dos', 1, 1, 'NO', 'NO')"
    Private Const QuitaSinCriterio As String = "Delete From Producto Where IDCompania = 1 And IDProducto = 'U4P2'; Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = 'U4P2';"

    ' The ticked products of the list get the default picking criteria once the confirmation is
    ' accepted (txtConfirma SI, as the confirm window posts it).
    Private Shared Sub CreaCriterios(ByVal N As Navegador, ByVal ParamArray Productos As String())
        For Each Producto As String In Productos
            N.Llena(N.Casilla(Producto), "on")
        Next
        N.Clic(N.Nombre("cmdAceptar"))
        N.Llena(N.Nombre("txtConfirma"), "SI").Evento("")
    End Sub

    ' The products without picking criteria are listed; the ticked one gets the default
    ' criteria and leaves the list; the other one's criteria are given on its own page.
    <Fact>
    Public Sub ProductosSinCriterioDeSurtidoRecibenElCriterio()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(4600, "U4", Usuario, SinCriterio, QuitaSinCriterio,
            Sub(DB, N)
                N.DesdeMenu("men_IndexSistema", "Productos sin criterio de surtido")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Producto U4 dos", N.Texto)
                CreaCriterios(N, "U4P1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Alta de criterio surtido completado con exito", N.Html)
                Assert.Equal("SI SI Ninguno NO", DB.ObtienePrimerDato("Select Concat(AplicaEstadoCalidad, ' ', EstadoCalidadObligatorio, ' ', IDTipoLote, ' ', AplicaLote) From CriterioSurtido Where IDCompania = 1 And IDProducto = 'U4P1'"))
                Assert.DoesNotContain("Producto U4 ", N.Texto.Replace("Producto U4 dos", ""))
                N.Sigue("IDProducto=U4P2")
                Assert.Equal("Producto U4 dos", N.Valor("txtNombreProducto"))
                N.Llena(N.Nombre("ddlAplicaLote"), "SI").Llena(N.Nombre("ddlTipoLote"), "LoteProveedor").Llena(N.Nombre("ddlGeneraMovPiezas"), "SI")
                N.Llena(N.Nombre("txtDiasCaducidad"), "15").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Diagnostico/diag_ProdSinCriterioSurtido.aspx", N.Pagina)
                Assert.DoesNotContain("Producto U4 dos", N.Texto)
                ' With no picking aisle by pieces for the product, it generates no piece movements.
                Assert.Equal("SI LoteProveedor 15 NO", DB.ObtienePrimerDato("Select Concat(AplicaLote, ' ', IDTipoLote, ' ', DiasCaducidad, ' ', GeneraMovPiezas) From CriterioSurtido Where IDCompania = 1 And IDProducto = 'U4P2'"))
            End Sub)
    End Sub

    ' With nothing ticked no criteria are made; the criteria page of a product that has
    ' them already shows the duplicate's error.
    <Fact>
    Public Sub ProductosSinCriterioSinSeleccionODuplicadoNoAgregan()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(4600, "U4", Usuario, SinCriterio, QuitaSinCriterio,
            Sub(DB, N)
                N.DesdeMenu("men_IndexSistema", "Productos sin criterio de surtido")
                CreaCriterios(N)
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("Alta de criterio surtido completado con exito", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From CriterioSurtido Where IDCompania = 1 And IDProducto In ('U4P1', 'U4P2')"))
                Assert.Contains("Producto U4 dos", N.Texto)
                DB.EjecutaQuery("Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaLote) Values (1, 'U4P2', 'NO')")
                N.Abre("/LORSANIX/Diagnostico/diag_ProdSinCriterioSurtidoA.aspx?IDProducto=U4P2")
                N.Llena(N.Nombre("ddlAplicaLote"), "SI").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("showErrorScript('Error'", N.Html)
                Assert.Equal("NO", DB.ObtienePrimerDato("Select AplicaLote From CriterioSurtido Where IDCompania = 1 And IDProducto = 'U4P2'"))
            End Sub)
    End Sub

    ' Process type 4600 with 25 entries of U4USR in warehouse 1 on 05/03/2024 (U4B01..U4B25, one a
    ' minute) and one on 04/03/2024 (U4B00).
    Private Const QuitaBitacora As String = "Delete From Bitacora Where IDBitacora Like 'U4B%'; Delete From TipoProcesoBitacora Where IDTipoProcesoBitacora = 4600"
    Private Shared ReadOnly Bitacora As String = "Insert Into TipoProcesoBitacora (IDTipoProcesoBitacora, Nombre, Activo) Values (4600, 'U4 proceso', 'SI');" &
        DatosPrueba.Filas("Bitacora", "IDBitacora, IDBodega, IDTipoProcesoBitacora, IDUsuario, FechaHora, SentenciaSQL, FormaClase, Mensaje, MensajeError", 0, 25,
            Function(i) "'U4B" & i.ToString("00") & "', 1, 4600, 'U4USR', '" & If(i = 0, "2024-03-04 10:00:00", "2024-03-05 10:" & i.ToString("00") & ":00") &
                "', 'U4 sentencia " & i.ToString("00") & "', 'U4Forma', 'U4 mensaje " & i.ToString("00") & "', 'U4 error " & i.ToString("00") & "'")

    ' The log searched by process type, user and day shows that day's entries in its five
    ' grids (entry, statement, form, message, error), sorted and in pages; a grid can be hidden and
    ' the warehouse columns go when a warehouse is chosen.
    <Fact>
    Public Sub BitacoraBuscaPorTipoUsuarioYDia()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, QuitaBitacora, Bitacora,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Bitácora")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDTipoProcesoBitacora"), "4600").Llena(N.Nombre("txtIDUsuario"), Usuario)
                N.Llena(N.Nombre("txtFechaInicial"), "05/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("U4 proceso", N.Valor("txtNombreTipoProcesoBitacora"))
                For Each Texto As String In {"U4 sentencia 12", "U4Forma", "U4 mensaje 12", "U4 error 12", "NombreBodega"}
                    Assert.Contains(Texto, N.Texto)
                Next
                Assert.DoesNotContain("U4B00", N.Texto)
                Assert.Contains("Registros: 25", N.Texto)
                N.Ordena("FechaHora", "U4B01", "U4B25")
                ' The log's grids page by the second minimum page size (20).
                N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
                Assert.Contains("Registros: 20", N.Texto)
                N.LigaDelGrid("2")
                Assert.Contains("Registros: 5", N.Texto)
                N.Llena(N.Nombre("chkVisible3"), "").Evento(N.Nombre("chkVisible3"))
                Assert.DoesNotContain("U4 mensaje", N.Texto)
                Assert.Contains("U4 error", N.Texto)
                N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.DoesNotContain("NombreBodega", N.Texto)
            End Sub)
    End Sub

    ' The day's range of a log page is checked before its search (button Boton): both ends, their
    ' format and their order; nothing is listed (no text Ausente, when given).
    Private Shared Sub FechasRechazadas(ByVal N As Navegador, ByVal Boton As String, Optional ByVal Ausente As String = Nothing)
        For Each Caso As String() In {New String() {"05/03/2024", "", "No se ha especificado la fecha final"},
                                       New String() {"", "05/03/2024", "No se ha especificado la fecha inicial"},
                                       New String() {"32/13/2024", "05/03/2024", "El formato de la fecha inicial es incorrecto"},
                                       New String() {"05/03/2024", "5 de marzo", "El formato de la fecha final es incorrecto"},
                                       New String() {"06/03/2024", "05/03/2024", "La fecha inicial debe ser menor o igual a la fecha final"}}
            N.Llena(N.Nombre("txtFechaInicial"), Caso(0)).Llena(N.Nombre("txtFechaFinal"), Caso(1)).Clic(N.Nombre(Boton))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains(Caso(2), N.Html)
            If Ausente IsNot Nothing Then Assert.DoesNotContain(Ausente, N.Texto)
        Next
    End Sub

    ' The day's range is checked before the search.
    <Fact>
    Public Sub BitacoraValidaLasFechas()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, QuitaBitacora, Bitacora,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Bitácora")
                FechasRechazadas(N.Llena(N.Nombre("txtIDTipoProcesoBitacora"), "4600"), "cmdAplicaFiltro", "U4 mensaje")
            End Sub)
    End Sub

    ' The web-service log's calls (order-to-receipt interface, type 4) in the interface database: 12
    ' calls "U4 llamada 01..12" on 05/03/2024, one a minute; Prueba runs on it as U4USR.
    Private Shared Sub ConLlamadas(ByVal Prueba As Action(Of Navegador))
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        Dim Limpia As String = "Delete From BitacoraWebService Where Mensaje Like 'U4 llamada%'"
        Interfaz.EjecutaQuery(Limpia)
        Try
            Interfaz.EjecutaQuery(DatosPrueba.Filas("BitacoraWebService", "IDTipoInterfaz, FechaHora, Mensaje", 1, 12,
                Function(i) "4, '2024-03-05 11:" & i.ToString("00") & ":00', 'U4 llamada " & i.ToString("00") & "'"))
            DatosPrueba.Corre(Usuario, "", "", Sub(DB) Prueba(Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Bitácora de web service")))
        Finally
            Interfaz.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The web-service log opens on the user's warehouse with the calls newest first, and
    ' pages them.
    <Fact>
    Public Sub BitacoraWebServicePaginaLasLlamadas()
        If EnOtroDominio() Then Return
        ConLlamadas(
            Sub(N)
                Assert.Equal("", N.ErrorServidor)
                Assert.NotEqual("", N.Valor("txtNombreBodega"))
                N.Llena(N.Nombre("txtFechaInicial"), "05/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("BtnAplicaFiltro"))
                Assert.True(N.Html.IndexOf("U4 llamada 12") < N.Html.IndexOf("U4 llamada 01"))
                N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("U4 llamada 03", N.Texto)
                Assert.DoesNotContain("U4 llamada 02", N.Texto)
                N.LigaDelGrid("2")
                Assert.Contains("U4 llamada 01", N.Texto)
                Assert.DoesNotContain("U4 llamada 03", N.Texto)
            End Sub)
    End Sub

    ' The day's range is checked before the log is searched (the list shown stays).
    <Fact>
    Public Sub BitacoraWebServiceValidaLasFechas()
        If EnOtroDominio() Then Return
        ConLlamadas(Sub(N) FechasRechazadas(N, "BtnAplicaFiltro"))
    End Sub

    ' The host-interface page of one document of kind Tipo (its link in the system menu, Texto),
    ' run on document Documento (and Campo = Valor).
    Private Shared Function InterfazDeDocumento(ByVal N As Navegador, ByVal Texto As String, ByVal Documento As String, ByVal ParamArray Campos As String()) As Navegador
        N.DesdeMenu("men_IndexSistema", Texto)
        Assert.Equal("", N.ErrorServidor)
        Return N.Acepta(New String() {"txtDocumento", Documento}.Concat(Campos).ToArray())
    End Function

    ' An internal movement document made by an adjustment (mi_Ajustes) whose export was lost
    ' is exported again to the interface tables from the menu's internal-movement interface.
    <Fact>
    Public Sub InterfazDeMovimientoInternoLoVuelveAExportar()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(4600, "U4", Usuario, " Insert Into MotivoAjuste (IDMotivoAjuste, IDClaseMotivoAjuste, Nombre) Values (4600, 1, 'Conteo U4')",
            "Delete From MotivoAjuste Where IDMotivoAjuste = 4600;",
            Sub(DB, N)
                N.Abre("/LORSANIX/MovimientoInterno/mi_Ajustes.aspx")
                N.Llena(N.Nombre("txtIDBodega"), "4600").Clic(N.Nombre("cmdAplicaFiltro"))
                N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("rblTipoAjuste"), "1").Llena(N.Nombre("txtCantidad"), "4")
                N.Llena(N.Nombre("ddlClaseMotivoAjuste"), "1").Llena(N.Nombre("txtIDMotivoAjuste"), "4600").Clic(N.Nombre("cmdAjustar"))
                Assert.Contains("Ajuste completado con exito con el documento interno: U4M1", N.Html)
                DB.EjecutaQuery("Delete From MovimientoInternoExportacion Where IDDocumentoMovimientoInterno = 'U4M1'; Delete From DoctoMovtoInternoExportacion Where IDDocumentoMovimientoInterno = 'U4M1'")
                InterfazDeDocumento(N, "Interfaz de movimiento interno", "U4M1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Interfaz ejecutada con exito", N.Html)
                Assert.Equal("4600", DB.ObtienePrimerDato("Select IDBodega From DoctoMovtoInternoExportacion Where IDDocumentoMovimientoInterno = 'U4M1'"))
                Assert.Equal("U4P1 4 4600", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', Cantidad, ' ', IDMotivoAjuste) From MovimientoInternoExportacion Where IDDocumentoMovimientoInterno = 'U4M1'"))
            End Sub)
    End Sub

    ' The line of shipment U4EMB (DatosSalida.Embarque) is not exported while the shipment is
    ' open; once closed (state 7, its 10 pieces loaded) it is exported with its outbound document.
    <Fact>
    Public Sub InterfazDeEmbarqueCerradoExportaSuDocumento()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        Dim Limpia As String = DatosSalida.BorraEmbarque("U4", 4610, "U4EMBUSR")
        Dim LimpiaInterfaz As String = "Delete From DocumentoSalidaExportacion Where IDDocumentoSalida = 'U4DS'; Delete From DetalleSalidaExportacion Where IDDocumentoSalida = 'U4DS'"
        DB.EjecutaQuery(Limpia)
        Interfaz.EjecutaQuery(LimpiaInterfaz)
        Try
            DB.EjecutaQuery(DatosSalida.Embarque("U4", 4610, "U4EMBUSR"))
            Dim N As Navegador = InterfazDeDocumento(Navegador.Firmado("U4EMBUSR"), "Interfaz de embarque", "U4EMB", "txtIDDetalleEmbarque", "1")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("el embarque no se encuentra al menos cerrado", N.Html)
            Assert.Equal("0", Interfaz.ObtienePrimerDato("Select Count(*) From DocumentoSalidaExportacion Where IDDocumentoSalida = 'U4DS'"))
            DB.EjecutaQuery("Update DetalleEmbarque Set IDEstadoEmbarque = 7 Where IDEmbarque = 'U4EMB'; Update DetalleSalida Set CantidadSurtida = 10, CantidadCargada = 10 Where IDDocumentoSalida = 'U4DS'")
            InterfazDeDocumento(N, "Interfaz de embarque", "U4EMB", "txtIDDetalleEmbarque", "1")
            Assert.Equal("", N.ErrorServidor)
            Assert.True(N.Html.Contains("Interfaz ejecutada con exito"), Text.RegularExpressions.Regex.Match(N.Html, "showErrorScript\(.*?\);").Value)
            Assert.Equal("4610 U4D", Interfaz.ObtienePrimerDato("Select Concat(IDTipoSalida, ' ', IDDestino) From DocumentoSalidaExportacion Where IDDocumentoSalida = 'U4DS'"))
            Assert.Equal("U4EMB", Interfaz.ObtienePrimerDato("Select IDEmbarque From DetalleSalidaExportacion Where IDDocumentoSalida = 'U4DS' And IDProducto = 'U4P'"))
        Finally
            DB.EjecutaQuery(Limpia)
            Interfaz.EjecutaQuery(LimpiaInterfaz)
        End Try
    End Sub

    ' A document of each kind that does not exist, and an inbound document with a reception
    ' it does not have, are refused with their message and nothing is exported.
    <Fact>
    Public Sub InterfazDeDocumentoInexistenteSeRechaza()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(4600, "U4", Usuario, "", "",
            Sub(DB, N)
                For Each Caso As String() In {New String() {"Interfaz de documento de ingreso", "U4NODI", "No existe el documento de ingreso"},
                                               New String() {"Interfaz de documento de ingreso", "U4DI1", "No existe la recepcion de transporte con el documento de ingreso", "txtIDRecepcion", "U4NOREC"},
                                               New String() {"Interfaz de embarque", "U4NOEMB", "No existe el embarque", "txtIDDetalleEmbarque", "1"},
                                               New String() {"Interfaz de movimiento interno", "U4NOM", "No existe el documento movimiento interno"}}
                    InterfazDeDocumento(N, Caso(0), Caso(1), Caso.Skip(3).ToArray())
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Caso(2), N.Html)
                Next
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoIngresoExportacion Where IDDocumentoIngreso Like 'U4%'"))
            End Sub)
    End Sub

    ' XML layout 4600 "U4 XML" of the inbound documents pending in the interface tables (U4XML1 of
    ' 05/03/2024, U4XML2 of 04/03/2024), each written as <Documento><Encabezado><Referencia>; the
    ' interface settings enviaXML-FTP and serverFTP set to Envia and Servidor for Prueba, then put back.
    Private Shared Sub ConExportacionXML(ByVal Envia As String, ByVal Servidor As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        Dim Config As String = ConfigurationSettings.AppSettings("InterfazConfig")
        Dim Antes As String() = {Persistencia_Class._LeerConfiguracion(Config, "enviaXML-FTP"), Persistencia_Class._LeerConfiguracion(Config, "serverFTP")}
        Dim Limpia As String = "Delete From ConfiguracionImportacionXML Where IDConfiguracionImportacionXML = 4600; Delete From DetalleImportacionXML Where IDConfiguracionImportacionXML = 4600;" &
            " Delete From CamposImportacionXML Where IDDetalleImportacionXML = 4600; Delete From DetalleCamposImportacionXML Where IDCampoImportacionXML = 4600;" &
            " Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso Like 'U4XML%'"
        Dim Ruta As String = Persistencia_Class._LeerConfiguracion(Config, "rutaXML")
        IO.Directory.CreateDirectory(Ruta)
        Try
            Persistencia_Class._ModificarConfiguracion(Config, "enviaXML-FTP", Envia)
            Persistencia_Class._ModificarConfiguracion(Config, "serverFTP", Servidor)
            DatosPrueba.Corre(Usuario, Limpia,
                "Insert Into ConfiguracionImportacionXML (IDConfiguracionImportacionXML, Nombre, QueryListado, CampoFiltro3, CampoLlave, HeaderText, FooterText, Tabla)" &
                " Values (4600, 'U4 XML', 'SELECT IDDocumentoIngreso AS ID FROM DocumentoIngresoExportacion WHERE IDEstadoInterfaz = 1 AND IDDocumentoIngreso LIKE ''U4XML%''', 'FechaDocumento', 'IDDocumentoIngreso', '<Documentos>', '</Documentos>', 'DocumentoIngresoExportacion');" &
                " Insert Into DetalleImportacionXML (IDConfiguracionImportacionXML, IDDetalleImportacionXML, Orden, TagAbre, TagCierra) Values (4600, 4600, '1', '<Documento>', '</Documento>');" &
                " Insert Into CamposImportacionXML (IDCamposImportacionXMLTabla, IDDetalleImportacionXML, Tabla, CampoLlave, AbreTag, CierraTag, Base)" &
                " Values (4600, 4600, 'DocumentoIngresoExportacion', 'IDDocumentoIngreso', '<Encabezado>', '</Encabezado>', 'Interfaz');" &
                " Insert Into DetalleCamposImportacionXML (IDCampoImportacionXML, Campo, AbreTag, CierraTag, Orden) Values (4600, 'DocumentoReferencia', '<Referencia>', '</Referencia>', '1');" &
                " Insert Into DocumentoIngresoExportacion (IDDocumentoIngreso, IDEstadoInterfaz, DocumentoReferencia, FechaDocumento) Values ('U4XML1', 1, 'FAC-U41', '2024-03-05'), ('U4XML2', 1, 'FAC-U42', '2024-03-04')",
                Sub(DB)
                    Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Exportación de archivos XML")
                    Assert.Equal("", N.ErrorServidor)
                    N.Llena(N.Nombre("DDLTipoDocumento"), "4600").Evento(N.Nombre("DDLTipoDocumento"))
                    Assert.Contains("U4XML2", N.Texto)
                    Prueba(DB, N)
                End Sub)
        Finally
            Persistencia_Class._ModificarConfiguracion(Config, "enviaXML-FTP", Antes(0))
            Persistencia_Class._ModificarConfiguracion(Config, "serverFTP", Antes(1))
            For Each Viejo As String In IO.Directory.GetFiles(Ruta, "U4_XML_*")
                IO.File.Delete(Viejo)
            Next
        End Try
    End Sub

    ' The day's pending documents of the layout are listed; the ticked one is written as XML
    ' in rutaXML (no upload with enviaXML-FTP off), marked exported and leaves the list.
    <Fact>
    Public Sub ExportacionXMLEscribeElDocumentoDelDia()
        If EnOtroDominio() Then Return
        ConExportacionXML("0", "ftp://127.0.0.1:2121/xml/",
            Sub(DB, N)
                N.Llena(N.Nombre("fecdel"), "05/03/2024").Llena(N.Nombre("fecal"), "05/03/2024").Clic(N.Nombre("cmdAplicar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("U4XML1", N.Texto)
                Assert.DoesNotContain("U4XML2", N.Texto)
                N.Llena(N.Casilla("U4XML1"), "on").Clic(N.Nombre("cmdEjecuta"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Se generaron los XML con exito", N.Html)
                Dim Archivo As String = Persistencia_Class._LeerConfiguracion(ConfigurationSettings.AppSettings("InterfazConfig"), "rutaXML") & "U4_XML_U4XML1.xml"
                Assert.Contains(vbTab & vbTab & vbTab & "<Referencia>FAC-U41</Referencia>", IO.File.ReadAllText(Archivo))
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoInterfaz From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'U4XML1'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoInterfaz From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'U4XML2'"))
                Assert.DoesNotContain("U4XML1", N.Texto)
            End Sub)
    End Sub

    ' With nothing ticked nothing is written; with the FTP server down the upload's error is
    ' shown and the document stays pending.
    <Fact>
    Public Sub ExportacionXMLSinSeleccionOSinFtpNoExporta()
        If EnOtroDominio() Then Return
        ConExportacionXML("1", "ftp://127.0.0.1:1/xml/",
            Sub(DB, N)
                N.Clic(N.Nombre("cmdEjecuta"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Empty(IO.Directory.GetFiles(Persistencia_Class._LeerConfiguracion(ConfigurationSettings.AppSettings("InterfazConfig"), "rutaXML"), "U4_XML_*"))
                N.Llena(N.Casilla("U4XML2"), "on").Clic(N.Nombre("cmdEjecuta"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Error al subir los documentos vía ftp", N.Html)
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoInterfaz From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'U4XML2'"))
            End Sub)
    End Sub

    ' Warehouse 4600 (DatosMovimiento.Bodega, user U4USR) with output type 4600 and receipt type 4600,
    ' each accepting files of type 1, and their XML layouts in the interface database: an order
    ' <U4Encabezado> (folio, destination, type) with lines //U4Partida (line, product, quantity); a
    ' receipt <U4Entrada> (folio, origin, type) with lines //U4Linea (line, product, quantity). Prueba
    ' runs on the page reached from the menu with warehouse 4600.
    Private Shared Sub ConArchivoXML(ByVal Prueba As Action(Of DBNew_Class, DBNew_Class, Navegador))
        Dim DB As New DBNew_Class
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        Dim Limpia As String = "Delete From TipoSalida Where IDTipoSalida = 4600; Delete From ConfiguracionSurtido Where IDBodega = 4600;" &
            " Delete From TipoIngreso Where IDTipoIngreso = 4600; Delete From ConfiguracionIngreso Where IDBodega = 4600;" & DatosMovimiento.BorraBodega(4600, "U4", Usuario)
        Dim LimpiaInterfaz As String = "Delete From ConfiguracionInterfazXML Where IDBodega = 4600; Delete From DocumentoSalidaImportacion Where IDBodega = 4600; Delete From DetalleSalidaImportacion Where IDBodega = 4600;" &
            " Delete From DocumentoIngresoImportacion Where IDBodega = 4600; Delete From DetalleIngresoImportacion Where IDBodega = 4600"
        DB.EjecutaQuery(Limpia)
        Interfaz.EjecutaQuery(LimpiaInterfaz)
        Try
            DB.EjecutaQuery(DatosMovimiento.Bodega(4600, "U4", Usuario) &
                " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (4600, 'Pedido XML U4');" &
                " Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, IDTipoSalidaImportacion) Values (4600, 1, 4600, '1');" &
                " Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (4600, 'Entrada XML U4');" &
                " Insert Into ConfiguracionIngreso (IDBodega, IDCompania, IDTipoIngreso, IDTipoIngresoImportacion) Values (4600, 1, 4600, '1')")
            Interfaz.EjecutaQuery("Insert Into ConfiguracionInterfazXML (IDInterfaz, IDBodega, IDCompania, Tabla, Posicion, Entidad, Nodo, Valor) Values" &
                " (3, 4600, 1, 'DocumentoSalidaImportacion', 0, 'IDDocumentoSalida', 'SI', 'U4Encabezado'), (3, 4600, 1, 'DocumentoSalidaImportacion', 1, 'IDDestino', 'SI', 'U4Encabezado')," &
                " (3, 4600, 1, 'DocumentoSalidaImportacion', 2, 'IDTipoSalida', 'SI', 'U4Encabezado'), (4, 4600, 1, 'DetalleSalidaImportacion', 0, 'IDDetalleSalida', 'SI', '//U4Partida')," &
                " (4, 4600, 1, 'DetalleSalidaImportacion', 1, 'IDProducto', 'SI', '//U4Partida'), (4, 4600, 1, 'DetalleSalidaImportacion', 2, 'CantidadRequerida', 'SI', '//U4Partida')," &
                " (1, 4600, 1, 'DocumentoIngresoImportacion', 0, 'IDDocumentoIngreso', 'SI', 'U4Entrada'), (1, 4600, 1, 'DocumentoIngresoImportacion', 1, 'IDOrigen', 'SI', 'U4Entrada')," &
                " (1, 4600, 1, 'DocumentoIngresoImportacion', 2, 'IDTipoIngreso', 'SI', 'U4Entrada'), (2, 4600, 1, 'DetalleIngresoImportacion', 0, 'IDDetalleIngreso', 'SI', '//U4Linea')," &
                " (2, 4600, 1, 'DetalleIngresoImportacion', 1, 'IDProducto', 'SI', '//U4Linea'), (2, 4600, 1, 'DetalleIngresoImportacion', 2, 'CantidadPedida', 'SI', '//U4Linea')")
            Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Interfaz por archivo XML")
            Assert.Equal("", N.ErrorServidor)
            Prueba(DB, Interfaz, N)
        Finally
            DB.EjecutaQuery(Limpia)
            Interfaz.EjecutaQuery(LimpiaInterfaz)
            For Each Archivo As String In IO.Directory.GetFiles(ConfigurationSettings.AppSettings("strRutaTemp"), "U4XML*.xml")
                IO.File.Delete(Archivo)
            Next
        End Try
    End Sub

    ' The document kind Tipo (1 receipt, 2 order) and the warehouse's type 4600 chosen, the file Archivo
    ' with Contenido uploaded.
    Private Shared Sub SubeArchivo(ByVal N As Navegador, ByVal Tipo As String, ByVal Archivo As String, ByVal Contenido As String)
        N.Llena(N.Nombre("txtIDBodega"), "4600").Llena(N.Nombre("DDLTipoDocumento"), Tipo).Evento(N.Nombre("txtIDBodega"))
        Assert.Contains(If(Tipo = "2", "Pedido XML U4", "Entrada XML U4"), N.Texto)
        N.Llena(N.Nombre("DDLTipoIngreso"), "4600")
        If Archivo Is Nothing Then
            N.Clic(N.Nombre("cmdEjecuta"))
        Else
            N.Sube(N.Nombre("cmdEjecuta"), N.Nombre("File1"), Archivo, Contenido)
        End If
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' An order file of two lines and a receipt file of one line, each read with its
    ' warehouse's layout, are left pending import in the interface database.
    <Fact>
    Public Sub ArchivoXMLDejaPedidoYEntradaEnLaInterfaz()
        If EnOtroDominio() Then Return
        ConArchivoXML(
            Sub(DB, Interfaz, N)
                SubeArchivo(N, "2", "U4XML1.xml", "<?xml version=""1.0""?><U4Pedido><U4Encabezado><Folio>U4XML1</Folio><Tienda>U4DES</Tienda><Tipo>1</Tipo></U4Encabezado>" &
                    "<U4Partidas><U4Partida><Linea>1</Linea><Producto>U4P1</Producto><Cantidad>24</Cantidad></U4Partida><U4Partida><Linea>2</Linea><Producto>U4P2</Producto><Cantidad>6</Cantidad></U4Partida></U4Partidas></U4Pedido>")
                Assert.Contains("DOCUMENTO U4XML1 IMPORTADO CON EXITO.", N.Html)
                Assert.Equal("U4DES 4600 1", Interfaz.ObtienePrimerDato("Select Concat(IDDestino, ' ', IDTipoSalida, ' ', IDEstadoInterfaz) From DocumentoSalidaImportacion Where IDDocumentoSalida = 'U4XML1' And IDBodega = 4600"))
                Assert.Equal("1 U4P1 24", Interfaz.ObtienePrimerDato("Select Concat(IDDetalleSalida, ' ', IDProducto, ' ', CantidadRequerida) From DetalleSalidaImportacion Where IDDocumentoSalida = 'U4XML1' And IDDetalleSalida = 1"))
                Assert.Equal("2 U4P2 6", Interfaz.ObtienePrimerDato("Select Concat(IDDetalleSalida, ' ', IDProducto, ' ', CantidadRequerida) From DetalleSalidaImportacion Where IDDocumentoSalida = 'U4XML1' And IDDetalleSalida = 2"))
                SubeArchivo(N, "1", "U4XML2.xml", "<?xml version=""1.0""?><U4Recibo><U4Entrada><Folio>U4XML2</Folio><Proveedor>U4ORI</Proveedor><Tipo>1</Tipo></U4Entrada>" &
                    "<U4Lineas><U4Linea><Linea>1</Linea><Producto>U4P1</Producto><Cantidad>40</Cantidad></U4Linea></U4Lineas></U4Recibo>")
                Assert.Contains("DOCUMENTO U4XML2 IMPORTADO CON EXITO.", N.Html)
                Assert.Equal("U4ORI 4600 1", Interfaz.ObtienePrimerDato("Select Concat(IDOrigen, ' ', IDTipoIngreso, ' ', IDEstadoInterfaz) From DocumentoIngresoImportacion Where IDDocumentoIngreso = 'U4XML2' And IDBodega = 4600"))
                Assert.Equal("1 U4P1 40", Interfaz.ObtienePrimerDato("Select Concat(IDDetalleIngreso, ' ', IDProducto, ' ', CantidadPedida) From DetalleIngresoImportacion Where IDDocumentoIngreso = 'U4XML2'"))
            End Sub)
    End Sub

    ' Without a file nothing is read; a file of a type the output type does not accept is
    ' refused and nothing is left in the interface.
    <Fact>
    Public Sub ArchivoXMLSinArchivoODeOtroTipoNoSeImporta()
        If EnOtroDominio() Then Return
        ConArchivoXML(
            Sub(DB, Interfaz, N)
                SubeArchivo(N, "2", Nothing, Nothing)
                Assert.Contains("Seleccione un archivo XML para subir.", N.Html)
                SubeArchivo(N, "2", "U4XML3.xml", "<?xml version=""1.0""?><U4Pedido><U4Encabezado><Folio>U4XML3</Folio><Tienda>U4DES</Tienda><Tipo>7</Tipo></U4Encabezado>" &
                    "<U4Partidas><U4Partida><Linea>1</Linea><Producto>U4P1</Producto><Cantidad>24</Cantidad></U4Partida></U4Partidas></U4Pedido>")
                Assert.Contains("El tipo de documento no corresponde al del archivo.", N.Html)
                Assert.Equal("0", Interfaz.ObtienePrimerDato("Select Count(*) From DocumentoSalidaImportacion Where IDBodega = 4600"))
            End Sub)
    End Sub

    ' The shipped pallet U4T1 (its task of leaving by loading, to attend) is confirmed out by
    ' the manual processor: its movements go to history, its location is free again, and the pallet
    ' and its task are gone, with no error in the page's messages.
    <Fact>
    Public Sub ProcesadorManualConfirmaLaSalidaDelConjunto()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(4600, "U4", Usuario,
            " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, IDUsuario) Values ('U4T1', 8, 4600, 4600, 1, 'U4USR');" &
            " Insert Into TransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDCompania, IDProducto, IDBodega, Cantidad, IDEstadoCalidad) Values ('U4T1', '2024-03-05', 'U4USR', 1, 1, 'U4P1', 4600, 6, 'A')",
            "Delete From ConjuntoTarea Where IDConjunto Like 'U4T%';",
            Sub(DB, N)
                N.DesdeMenu("men_IndexSistema", "Procesador manual de interfaz")
                Assert.Equal("", N.ErrorServidor)
                N.Clic(N.Nombre("cmdConfirmaSalidaConjuntos"))
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("ConfirmaSalidaConjuntos: Error", N.Texto)
                Assert.Equal("0 0 0", DB.ObtienePrimerDato("Select Concat((Select Count(*) From Conjunto Where IDConjunto = 'U4T1'), ' ', (Select Count(*) From ConjuntoTarea Where IDConjunto = 'U4T1'), ' ', (Select Count(*) From TransConjunto Where IDConjunto = 'U4T1'))"))
                Assert.Equal("6", DB.ObtienePrimerDato("Select Cantidad From HistTransConjunto Where IDConjunto = 'U4T1'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoUbicacion From Ubicacion Where IDBodega = 4600 And IDUbicacion = 4600"))
            End Sub)
    End Sub

    ' A pallet whose task is not to attend (state 2) is not confirmed out, and a task whose
    ' pallet no longer exists is left as it is.
    <Fact>
    Public Sub ProcesadorManualDejaLasTareasQueNoSonPorConfirmar()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(4600, "U4", Usuario,
            " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, IDUsuario) Values ('U4T1', 8, 4600, 4600, 2, 'U4USR'), ('U4T9', 9, 4600, 4600, 1, 'U4USR')",
            "Delete From ConjuntoTarea Where IDConjunto Like 'U4T%';",
            Sub(DB, N)
                N.DesdeMenu("men_IndexSistema", "Procesador manual de interfaz")
                N.Clic(N.Nombre("cmdConfirmaSalidaConjuntos"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("1 2", DB.ObtienePrimerDato("Select Concat((Select Count(*) From Conjunto Where IDConjunto = 'U4T1'), ' ', (Select Count(*) From ConjuntoTarea Where IDConjunto Like 'U4T%'))"))
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoUbicacion From Ubicacion Where IDBodega = 4600 And IDUbicacion = 4600"))
            End Sub)
    End Sub
End Class
