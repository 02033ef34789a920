Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of user productivity and product consumption, each from its line in the visualisation
' menu, on warehouse 4400 (DatosMovimiento.Tarima with prefix U2: pallet U2T1 of product U2P1 at
' location 4400) and the transactions there of users U2USR (who signs in) and U2OPE.
Public Class ProductividadTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "U2USR"
    Private Const Menu As String = "men_IndexVisualizacion"

    ' A transaction of type Tipo of pallet IDConjunto (6 pieces of U2P1 received with U2DI1, at location
    ' 4400, approved) by user IDUsuario at FechaHora, in TransConjunto or its history HistTransConjunto.
    Private Shared Function Transaccion(ByVal Tabla As String, ByVal IDConjunto As String, ByVal FechaHora As String, ByVal IDUsuario As String, ByVal Tipo As Integer) As String
        Return " Insert Into " & Tabla & " (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania, IDProducto, IDUbicacion, IDEstadoCalidad, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja," &
            " IDTipoContenedor, IDContenedor, IDDocumentoIngreso, IDDetalleIngreso, Posicion, LoteInterno, FechaCaducidad)" &
            " Values ('" & IDConjunto & "', '" & FechaHora & "', '" & IDUsuario & "', " & Tipo & ", 4400, 1, 'U2P1', 4400, 'A', 'PZA', 6, 2, 5, 1, '', 'U2DI1', 1, 1, 'U2L1', '2030-01-01');"
    End Function

    ' In March 2024, U2USR: receipts (types 1, 1 and 3, one in history), internal movements (11, and
    ' 8 in history) and one picking (5); U2OPE: one shipment (7). In May 2024, U2OPE: one receipt.
    Private Shared ReadOnly Transacciones As String =
        Transaccion("TransConjunto", "U2T1", "2024-03-05 08:00:00", Usuario, 1) &
        Transaccion("TransConjunto", "U2T1", "2024-03-05 08:10:00", Usuario, 3) &
        Transaccion("HistTransConjunto", "U2T2", "2024-03-06 09:00:00", Usuario, 1) &
        Transaccion("TransConjunto", "U2T1", "2024-03-07 10:00:00", Usuario, 11) &
        Transaccion("HistTransConjunto", "U2T2", "2024-03-07 11:00:00", Usuario, 8) &
        Transaccion("TransConjunto", "U2T1", "2024-03-08 12:00:00", Usuario, 5) &
        Transaccion("TransConjunto", "U2T1", "2024-03-09 13:00:00", "U2OPE", 7) &
        Transaccion("TransConjunto", "U2T3", "2024-05-02 13:00:00", "U2OPE", 1)

    ' Inbound documents of warehouse 4400 dated in March 2024: U2DI2 to receive, U2DI3 partly received,
    ' U2DI4 received (the pallet's U2DI1 is dated January).
    Private Shared ReadOnly Documentos As String = DatosPrueba.Filas("DocumentoIngreso",
        "IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento", 2, 4,
        Function(n) "'U2DI" & n & "', 4400, 1, 1, " & (n - 1) & ", 2, 'U2O', 1, 'REF-U2-" & n & "', '2024-03-0" & (n + 3) & "'")

    ' Outbound documents of warehouse 4400 to destination U2D, each with one line of U2P1: U2DS1 of
    ' 8 March (12 required, 10 assigned, 9 picked and loaded) and U2DS2 of 20 March (6 required,
    ' assigned and picked); U2P1 still to receive: 15 of U2DI2 (20 ordered, 5 received); U2USR may
    ' see warehouse 4400.
    Private Const Salida As String = " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('U2D', 1, 'Cliente U2');" &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
        " Values ('U2DS1', 4400, 1, 1, 'U2D', 1, 'REF-U2', '2024-03-08', '2024-03-08', '2024-03-09'), ('U2DS2', 4400, 1, 1, 'U2D', 1, 'REF-U2', '2024-03-20', '2024-03-20', '2024-03-21');" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEstadoCalidad, CantidadRequerida, CantidadAsignada, CantidadSurtida, CantidadCargada)" &
        " Values ('U2DS1', 1, 0, 1, 'U2P1', 'A', 12, 10, 9, 9), ('U2DS2', 1, 0, 1, 'U2P1', 'A', 6, 6, 6, 0);" &
        " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, CantidadRecibida, IDEstadoIngreso, IDEstadoCalidad)" &
        " Values ('U2DI2', 1, 1, 'U2P1', 20, 5, 1, 'A');" &
        " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('U2USR', 4400, 1, 'SI');"

    ' Writes warehouse 4400, its pallet, user U2OPE, the transactions and documents, runs Prueba with U2USR
    ' signed in, and removes them all however it ends.
    Private Shared Sub Corre(ByVal Prueba As Action(Of Navegador))
        DatosPrueba.Corre(Usuario, DatosMovimiento.BorraTarima(4400, "U2", "U2OPE") & " Delete From DocumentoIngreso Where IDDocumentoIngreso Like 'U2DI%'; Delete From DocumentoSalida Where IDDocumentoSalida Like 'U2DS%';" &
                          " Delete From DetalleSalida Where IDDocumentoSalida Like 'U2DS%'; Delete From DetalleIngreso Where IDDocumentoIngreso Like 'U2DI%'; Delete From Destino Where IDDestino = 'U2D';",
                          DatosMovimiento.Tarima(4400, "U2", "U2OPE") & Transacciones & Documentos & Salida,
            Sub(DB) Prueba(Navegador.Firmado(Usuario)))
    End Sub

    ' Opens the productivity page of the menu line Texto and filters it on warehouse 4400 and the period.
    Private Shared Function Abre(ByVal N As Navegador, ByVal Texto As String, ByVal FechaInicial As String, ByVal FechaFinal As String) As Navegador
        N.DesdeMenu(Menu, Texto)
        Assert.Equal("", N.ErrorServidor)
        Return Filtra(N, FechaInicial, FechaFinal)
    End Function

    ' Fills warehouse 4400 and the period of a productivity page and applies the filter.
    Private Shared Function Filtra(ByVal N As Navegador, ByVal FechaInicial As String, ByVal FechaFinal As String) As Navegador
        N.Llena(N.Nombre("txtIDBodega"), "4400").Llena(N.Nombre("txtFechaInicial"), FechaInicial).Llena(N.Nombre("txtFechaFinal"), FechaFinal)
        N.Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Checks a productivity page's counts: for each row, the field's name, its warehouse count, its
    ' users' count and its share.
    Private Shared Sub Cuentas(ByVal N As Navegador, ByVal ParamArray Filas As String())
        For Each Fila As String In Filas
            Dim Valores As String() = Fila.Split(" "c)
            Assert.Equal(Valores(1), N.Valor("txt" & Valores(0)))
            Assert.Equal(Valores(2), N.Valor("txt" & Valores(0) & "U"))
            Assert.Equal(Valores(3), N.Valor("txt" & Valores(0) & "P"))
        Next
    End Sub

    ' From the productivity page Tipos, follows the type button Boton to its users (the class total,
    ' txtGeneral, the base of their shares).
    Private Shared Function Desglose(ByVal N As Navegador, ByVal Tipos As String, ByVal Boton As String) As Navegador
        N.Abre("/LORSANIX/" & Tipos)
        N.Abre(N.Destino(Boton) & N.Valor("txtGeneral"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' From the menu, the consolidated productivity of warehouse 4400 in March 2024 counts the
    ' transactions of each class, the users who made them and each class's share; the receipts go
    ' to their users (U2USR alone) and U2USR's to their transaction types.
    <Fact>
    Public Sub ConsolidadoCuentaYDesglosaPorUsuarioYTipo()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Abre(N, "Productividad de usuario consolidada", "01/03/2024", "31/03/2024")
                  Assert.Equal("Bodega U2", N.Valor("txtNombreBodega"))
                  Cuentas(N, "General 7 2 100%", "Recibo 3 1 42.86%", "MovtoInterno 2 1 28.57%", "Salida 2 2 28.57%")

                  N.Abre(N.Destino("cmdRecibo"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Recibo", N.Valor("txtNombreClaseTransaccion"))
                  Assert.Contains(">U2USR</a>", N.Html)
                  Assert.DoesNotContain("U2OPE", N.Html)
                  Assert.Contains("Registros: 1", N.Texto)

                  N.Sigue("IDUsuario=U2USR")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Matches(">1</a>\s*</td><td>Crea Conjunto</td><td>2</td>", N.Html)
                  Assert.Matches(">3</a>\s*</td><td>Asigna Ubicacion</td><td>1</td>", N.Html)
                  Assert.Contains("Total: 3", N.Texto)
              End Sub)
    End Sub

    ' A period with no transactions counts zero everywhere (no shares written) and its
    ' drill-down lists no user; dates in the wrong order or format are refused; over March the
    ' users of the general class sort by their transactions both ways.
    <Fact>
    Public Sub ConsolidadoPeriodoVacioFechasErroneasYOrden()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Abre(N, "Productividad de usuario consolidada", "01/01/2023", "31/01/2023")
                  Cuentas(N, "General 0 0 ", "Recibo 0 0 ", "MovtoInterno 0 0 ", "Salida 0 0 ")
                  N.Abre(N.Destino("cmdGeneral"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.DoesNotContain("IDUsuario=", N.Html)

                  N.DesdeMenu(Menu, "Productividad de usuario consolidada")
                  Assert.Equal("01/01/2023", N.Valor("txtFechaInicial"))
                  Assert.Contains("La fecha inicial debe ser menor o igual a la fecha final", Filtra(N, "31/03/2024", "01/03/2024").Html)
                  Assert.Contains("El formato de la fecha inicial es incorrecto", Filtra(N, "2024-03-01", "31/03/2024").Html)
                  Assert.Contains("El formato de la fecha final es incorrecto", Filtra(N, "01/03/2024", "31/13/2024").Html)

                  Filtra(N, "01/03/2024", "31/03/2024")
                  N.Abre(N.Destino("cmdGeneral"))
                  Assert.Equal("General", N.Valor("txtNombreClaseTransaccion"))
                  Assert.Contains("Registros: 2", N.Texto)
                  N.Ordena("Unidades", "IDUsuario=U2OPE", "IDUsuario=U2USR")
              End Sub)
    End Sub

    ' From U2USR's receipts by type, the transactions of type 1 (current and history), each
    ' source alone, sorted by pallet; each one's detail (from history or current) and back to the
    ' list; a row's movements of the product; a transaction gone since it was listed is missing.
    <Fact>
    Public Sub TransaccionesDeUnTipoYSuDetalle()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Abre(N, "Productividad de usuario consolidada", "01/03/2024", "31/03/2024")
                  N.Abre(N.Destino("cmdRecibo")).Sigue("IDUsuario=U2USR").Sigue("IDTipoTransaccion=1&amp;")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Crea Conjunto", N.Valor("txtNombreTipoTransaccion"))
                  Assert.Equal("4400", N.Valor("txtIDBodega"))
                  Assert.Contains(">U2T1</a>", N.Html)
                  Assert.Contains(">U2T2</a>", N.Html)
                  Assert.Matches("Registros:\s*</td>(<td>[^<]*</td>){2}<td>2</td>", N.Html)
                  N.Ordena("IDConjunto", ">U2T1<", ">U2T2<")

                  For Each Fuente As String() In {New String() {"Vigente", "U2T1", "U2T2"}, New String() {"Histórico", "U2T2", "U2T1"}}
                      N.Llena(N.Nombre("ddlTipo"), Fuente(0)).Evento(N.Nombre("ddlTipo"))
                      Assert.Equal("", N.ErrorServidor)
                      Assert.Contains(">" & Fuente(1) & "</a>", N.Html)
                      Assert.DoesNotContain(">" & Fuente(2) & "</a>", N.Html)
                  Next

                  For Each Fuente As String() In {New String() {"U2T2", "Histórico transacción pallet"}, New String() {"U2T1", "Transacción pallet"}}
                      N.Sigue("IDConjunto=" & Fuente(0))
                      Assert.Equal("", N.ErrorServidor)
                      Assert.Contains(Fuente(1), N.Texto)
                      Assert.Equal("U2P1", N.Valor("txtIDProducto"))
                      Assert.Equal("Producto U2", N.Valor("txtNombreProducto"))
                      Assert.Equal("6", N.Valor("txtCantidad"))
                      Assert.Equal("4400", N.Valor("txtIDUbicacion"))
                      N.Abre(N.Valor("txtUrl"))
                      Assert.Equal("", N.ErrorServidor)
                      Assert.Contains(">U2T1</a>", N.Html)
                      Assert.Contains(">U2T2</a>", N.Html)
                  Next
                  Dim Lista As String = N.Pagina
                  N.Sigue("usu_MovimientoUsuarioDet.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Transacción/Histórico", N.Valor("txtTipo"))
                  Assert.Equal(2, Regex.Matches(N.Html, "<td>U2T[12]</td>").Count)

                  N.Abre("/LORSANIX/" & Lista)
                  Call New DBNew_Class().EjecutaQuery("Delete From TransConjunto Where IDConjunto = 'U2T1' And IDTipoTransaccion = 1")
                  N.Sigue("IDConjunto=U2T1")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Falta información en la entidad HistTransConjunto para el IDConjunto U2T1", N.Html)
              End Sub)
    End Sub
    ' From the menu, the receiving productivity of warehouse 4400 in March 2024 counts the
    ' documents by state and the receiving transactions by type (warehouse, users, shares); the
    ' received pallets and all receiving types go to their users with each one's share, and a user
    ' to the transactions.
    <Fact>
    Public Sub IngresoCuentaDocumentosYTransaccionesPorTipo()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Abre(N, "Productividad de usuario en recibo", "01/03/2024", "31/03/2024")
                  For Each Fila As String() In {New String() {"Total", "3", "100%"}, New String() {"PorRecibir", "1", "33.33%"},
                                                New String() {"RecibidosParcial", "1", "33.33%"}, New String() {"Recibidos", "1", "33.33%"}}
                      Assert.Equal(Fila(1), N.Valor("txt" & Fila(0)))
                      Assert.Equal(Fila(2), N.Valor("txt" & Fila(0) & "P"))
                  Next
                  Cuentas(N, "General 3 1 100%", "Recibida 2 1 66.67%", "Aduanada 0 0 0%", "PorConfirmar 1 1 33.33%", "PorSubir 0 0 0%",
                          "Ubicada 0 0 0%", "IngresoProductoUbicacion 0 0 0%")

                  Dim Tipos As String = N.Pagina
                  Desglose(N, Tipos, "cmdRecibidas")
                  Assert.Equal("Crea Conjunto", N.Valor("txtNombreTipoTransaccion"))
                  Assert.Matches(">U2USR</a>\s*</td>(<td>[^<]*</td>){3}<td>Crea Conjunto</td><td>2</td><td>66.67</td>", N.Html)
                  Assert.Contains("Total: 3", N.Texto)

                  Desglose(N, Tipos, "cmdGeneral")
                  Assert.Equal("Todas las transacciones", N.Valor("txtNombreTipoTransaccion"))
                  Assert.Matches("<td>Crea Conjunto</td><td>2</td><td>66.67</td>", N.Html)
                  Assert.Matches("<td>Asigna Ubicacion</td><td>1</td><td>33.33</td>", N.Html)
                  Assert.Matches("Registros: 2</td>(<td>[^<]*</td>){4}<td>Total: 3</td><td>100</td>", N.Html)
                  N.Ordena("Unidades", "Asigna Ubicacion", "Crea Conjunto")

                  N.Sigue("IDTipoTransaccion=3&amp;")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Asigna Ubicacion", N.Valor("txtNombreTipoTransaccion"))
                  Assert.Contains(">U2T1</a>", N.Html)
                  Assert.DoesNotContain(">U2T2</a>", N.Html)
              End Sub)
    End Sub
    ' A period with nothing counts zero documents and transactions with no shares, and its
    ' drill-down lists no user; dates in the wrong order are refused.
    <Fact>
    Public Sub IngresoPeriodoVacioYFechasEnDesorden()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Abre(N, "Productividad de usuario en recibo", "01/01/2023", "31/01/2023")
                  For Each Campo As String In {"Total", "PorRecibir", "Recibidos", "General", "Recibida", "PorConfirmar"}
                      Assert.Equal("0", N.Valor("txt" & Campo))
                      Assert.Equal("", N.Valor("txt" & Campo & "P"))
                  Next
                  Desglose(N, N.Pagina, "cmdGeneral")
                  Assert.DoesNotContain("IDUsuario=", N.Html)

                  Assert.Contains("La fecha inicial debe ser menor o igual a la fecha final",
                                  Abre(N, "Productividad de usuario en recibo", "31/03/2024", "01/03/2024").Html)
              End Sub)
    End Sub
    ' From the menu, the internal-movement productivity of warehouse 4400 in March 2024
    ' counts each movement type (warehouse, users, shares); the transfers go to their user with its
    ' share, all types to each user's, and a user to the transactions.
    <Fact>
    Public Sub MovimientoInternoCuentaYDesglosaPorTipo()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Abre(N, "Productividad de usuario en movimientos internos", "01/03/2024", "31/03/2024")
                  Cuentas(N, "General 2 1 100%", "TraspasoInterno 1 1 50%", "AjusteCero 1 1 50%", "IngresoProductoUbicacion 0 0 0%",
                          "TraspasoInternoPiezas 0 0 0%", "ResurtidoPasilloSurtido 0 0 0%", "AjusteMas 0 0 0%", "AjusteMenos 0 0 0%",
                          "AjusteDiferenciaCargaCamion 0 0 0%", "EntraCalidad 0 0 0%", "SaleCalidad 0 0 0%")

                  Dim Tipos As String = N.Pagina
                  Desglose(N, Tipos, "cmdTraspasoInterno")
                  Assert.Equal("Traspaso Interno", N.Valor("txtNombreTipoTransaccion"))
                  Assert.Matches(">U2USR</a>\s*</td>(<td>[^<]*</td>){3}<td>Traspaso Interno</td><td>1</td><td>50</td>", N.Html)
                  Assert.Contains("Registros: 1", N.Texto)

                  Desglose(N, Tipos, "cmdGeneral")
                  Assert.Matches("<td>Ajuste Cero</td><td>1</td><td>50</td>", N.Html)
                  Assert.Matches("Registros: 2</td>(<td>[^<]*</td>){4}<td>Total: 2</td><td>100</td>", N.Html)
                  N.Sigue("IDTipoTransaccion=8&amp;")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Ajuste Cero", N.Valor("txtNombreTipoTransaccion"))
                  Assert.Contains(">U2T2</a>", N.Html)
              End Sub)
    End Sub

    ' A period with nothing counts zero with no shares; a date in the wrong format is
    ' refused.
    <Fact>
    Public Sub MovimientoInternoPeriodoVacioYFechaErronea()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Cuentas(Abre(N, "Productividad de usuario en movimientos internos", "01/01/2023", "31/01/2023"), "General 0 0 ", "TraspasoInterno 0 0 ", "AjusteCero 0 0 ")
                  Assert.Contains("El formato de la fecha final es incorrecto", Filtra(N, "01/03/2024", "31-03-2024").Html)
              End Sub)
    End Sub

    ' From the menu, the shipping productivity of warehouse 4400 in March 2024 counts the
    ' outbound documents and each shipping type (warehouse, users who shipped, shares); the
    ' shipments go to their user with its share, all types to each user's, and a user to the
    ' transactions.
    <Fact>
    Public Sub SalidaCuentaDocumentosYDesglosaPorTipo()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Abre(N, "Productividad de usuario en salida", "01/03/2024", "31/03/2024")
                  Assert.Equal("2", N.Valor("txtTotal"))
                  Assert.Equal("2", N.Valor("txtGeneralU"))
                  For Each Fila As String() In {New String() {"General", "2", "100%"}, New String() {"Surtido", "1", "50%"},
                                                New String() {"VerificaCarga", "0", "0%"}, New String() {"Salida", "1", "50%"}}
                      Assert.Equal(Fila(1), N.Valor("txt" & Fila(0)))
                      Assert.Equal(Fila(2), N.Valor("txt" & Fila(0) & "P"))
                  Next

                  Dim Tipos As String = N.Pagina
                  Desglose(N, Tipos, "cmdSalida")
                  Assert.Equal("Salida", N.Valor("txtNombreTipoTransaccion"))
                  Assert.Matches(">U2OPE</a>\s*</td>(<td>[^<]*</td>){3}<td>Salida</td><td>1</td><td>50</td>", N.Html)
                  Assert.DoesNotContain(">U2USR</a>", N.Html)

                  Desglose(N, Tipos, "cmdGeneral")
                  Assert.Matches(">U2USR</a>\s*</td>(<td>[^<]*</td>){3}<td>Surtido</td><td>1</td><td>50</td>", N.Html)
                  Assert.Matches("Registros: 2</td>(<td>[^<]*</td>){4}<td>Total: 2</td><td>100</td>", N.Html)
                  N.Ordena("IDUsuario", "IDUsuario=U2OPE", "IDUsuario=U2USR")
                  N.Sigue("IDUsuario=U2OPE")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Salida", N.Valor("txtNombreTipoTransaccion"))
                  Assert.Contains(">U2T1</a>", N.Html)
              End Sub)
    End Sub

    ' A period with no transactions counts zero with no shares; dates in the wrong order are
    ' refused.
    <Fact>
    Public Sub SalidaPeriodoVacioYFechasEnDesorden()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  Abre(N, "Productividad de usuario en salida", "01/01/2023", "31/01/2023")
                  For Each Campo As String In {"General", "Surtido", "Salida"}
                      Assert.Equal("0", N.Valor("txt" & Campo))
                      Assert.Equal("", N.Valor("txt" & Campo & "P"))
                  Next
                  Assert.Contains("La fecha inicial debe ser menor o igual a la fecha final", Filtra(N, "31/03/2024", "01/03/2024").Html)
              End Sub)
    End Sub
    ' A period with one date only is open on the other side: up to 31 March it
    ' counts what March counts, and from 1 March it is not refused.
    <Fact>
    Public Sub PeriodoConUnaSolaFecha()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  For Each Texto As String In {"consolidada", "en recibo", "en movimientos internos", "en salida"}
                      Dim Marzo As String = Abre(N, "Productividad de usuario " & Texto, "01/03/2024", "31/03/2024").Valor("txtGeneral")
                      Assert.Equal(Marzo, Filtra(N, "", "31/03/2024").Valor("txtGeneral"))
                      Assert.DoesNotContain("La fecha inicial debe ser menor o igual a la fecha final", Filtra(N, "01/03/2024", "").Html)
                  Next
              End Sub)
    End Sub
    ' After a period with transactions, a period with none clears the shares.
    <Fact>
    Public Sub PeriodoVacioTrasUnoConCuentasBorraLosPorcentajes()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  For Each Texto As String In {"consolidada", "en recibo", "en movimientos internos", "en salida"}
                      Assert.Equal("100%", Abre(N, "Productividad de usuario " & Texto, "01/03/2024", "31/03/2024").Valor("txtGeneralP"))
                      Assert.Equal("", Filtra(N, "01/01/2023", "31/01/2023").Valor("txtGeneralP"))
                  Next
              End Sub)
    End Sub
    ' From the menu, the consumption of warehouse 4400 in March 2024 by month: U2P1's units
    ' required, their monthly average, stock, available and still to receive; its outbound lines,
    ' the receipts to come, its months (one, with its statistics) and the statistical report; picked
    ' instead of required.
    <Fact>
    Public Sub ConsumoPorProductoYSusDesgloses()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  N.DesdeMenu(Menu, "Consumo de producto")
                  Assert.Equal("", N.ErrorServidor)
                  N.Llena(N.Nombre("ddlTipoPromedio"), "Mensual")
                  Filtra(N, "01/03/2024", "31/03/2024")
                  Assert.Equal("1", N.Valor("txtValorPeriodo"))
                  Assert.Matches(">U2P1</a></td><td>Producto U2</td><td><a[^>]*>18</a></td><td>18</td><td>6</td><td>[^<]*</td><td[^>]*>-12</td><td>5</td>", N.Html)
                  Assert.Matches("IDProducto=U2P1"">15</a>", N.Html)
                  Dim Reporte As String = N.Pagina

                  N.Sigue("prod_ConsumoProductoDet.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("<td>U2DS1</td><td>U2D</td><td>Cliente U2</td><td>&nbsp;</td><td>12</td><td>10</td><td>9</td><td>9</td>", N.Html)
                  Assert.Contains("<td>U2DS2</td><td>U2D</td><td>Cliente U2</td><td>&nbsp;</td><td>6</td><td>6</td><td>6</td><td>0</td>", N.Html)
                  Assert.Matches("Total:</td><td>18</td><td>16</td><td>15</td><td>9</td>", N.Html)

                  N.Abre("/LORSANIX/" & Reporte).Sigue("prod_ConsumoProductoDetIngreso.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Matches("<td>U2DI2</td><td>U2O</td><td>Proveedor U2</td><td>05/03/2024</td>(<td>[^<]*</td>){2}<td>20</td><td>5</td><td>0</td><td>15</td>", N.Html)

                  N.Abre("/LORSANIX/" & Reporte).Sigue("prod_ConsumoProductoDetPorPeriodo.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Matches("<td>1</td><td>01/03/2024</td><td>31/03/2024</td><td>18</td><td>16</td><td>15</td><td>9</td>", N.Html)
                  Assert.Equal("18", N.Valor("txtTotal"))
                  Assert.Equal("18", N.Valor("txtPromedio"))
                  N.Abre("/LORSANIX/Reportes/" & N.Ventana("cmdDetalle"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("<td>U2DS1</td>", N.Html)

                  N.Abre("/LORSANIX/" & Reporte)
                  N.Abre(N.Destino("cmdEstadistico"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("1/3/2024 --> 31/3/2024", N.Texto)
                  Assert.Contains("<td>U2P1</td><td>Producto U2</td><td>18</td><td>15</td><td>18</td><td>18</td><td>18</td>", N.Html)

                  N.Abre("/LORSANIX/" & Reporte)
                  N.Llena(N.Nombre("rblTipo"), "1").Evento("rblTipo$1")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Matches(">U2P1</a></td><td>Producto U2</td><td><a[^>]*>15</a></td><td>15</td>", N.Html)
              End Sub)
    End Sub
    ' A period with nothing lists no product; dates in the wrong order or format are refused,
    ' and so is a period shorter than one unit of the average (a month of one day); a range across a
    ' month end counts its days as part of a month, not as almost two months.
    <Fact>
    Public Sub ConsumoPeriodoVacioFechasYPeriodoCero()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  N.DesdeMenu(Menu, "Consumo de producto")
                  Assert.DoesNotContain("U2P1", Filtra(N, "01/01/2023", "31/01/2023").Html)
                  Assert.Contains("La fecha inicial debe ser menor o igual a la fecha final", Filtra(N, "31/03/2024", "01/03/2024").Html)
                  Assert.Contains("El formato de la fecha inicial es incorrecto", Filtra(N, "1 de marzo", "31/03/2024").Html)
                  N.Llena(N.Nombre("ddlTipoPromedio"), "Mensual")
                  Assert.Contains("El valor del periodo no puede ser igual a cero", Filtra(N, "05/03/2024", "05/03/2024").Html)
                  Assert.Equal("0.03", Filtra(N, "31/03/2024", "01/04/2024").Valor("txtValorPeriodo"))
              End Sub)
    End Sub
    ' By week, March 2024 is cut into weeks of seven days (1 to 7 March first, 22 to 31 March
    ' last) in the product's periods and in the statistical report.
    <Fact>
    Public Sub ConsumoPorSemanaEnSemanasDeSieteDias()
        If EnOtroDominio() Then Return
        Corre(Sub(N)
                  N.DesdeMenu(Menu, "Consumo de producto")
                  N.Llena(N.Nombre("ddlTipoPromedio"), "Semanal")
                  Dim Reporte As String = Filtra(N, "01/03/2024", "31/03/2024").Pagina

                  N.Sigue("prod_ConsumoProductoDetPorPeriodo.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("<td>1</td><td>01/03/2024</td><td>07/03/2024</td>", N.Html)
                  Assert.Contains("<td>4</td><td>22/03/2024</td><td>31/03/2024</td>", N.Html)

                  N.Abre("/LORSANIX/" & Reporte)
                  N.Abre(N.Destino("cmdEstadistico"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("1/3/2024 --> 7/3/2024", N.Texto)
                  Assert.Contains("22/3/2024 --> 31/3/2024", N.Texto)
              End Sub)
    End Sub
End Class
