Imports LORSANIX
Imports Xunit

' Dock receiving by weighed pallets (ent_RecepcionPartidaPallet), as its user Z1USR reaches
' it from the physical-handling menu, on a reception of the test's own (DatosPrueba.RecepcionEnAnden:
' dock 1100, truck reception Z1RT1, document Z1DI1 with line 1 of 10 units of Z1P1 to receive),
' receipt type 1100 received by weight and by distribution, the line distributed to destinations
' 1100 (6 units) and 1101 (4 units).
Public Class EntradasPalletsTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "Z1USR"
    Private Shared ReadOnly Limpia As String = DatosPrueba.LimpiaRecepcionEnAnden("Z1", 1100) &
        "; Delete From DistribucionIngreso Where IDDocumentoIngreso Like 'Z1%'; Delete From Destino Where IDDestino In ('1100', '1101')"
    Private Shared ReadOnly PorRecibir As String = DatosPrueba.RecepcionEnAnden("Z1", 1100) &
        "; Update DetalleIngreso Set CantidadRecibida = 0 Where IDDocumentoIngreso = 'Z1DI1'; Delete From Conjunto Where IDConjunto = 'Z1CJ1';" &
        " Update ConfiguracionIngreso Set IngresoConPesos = 'SI', DistribucionIngreso = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1100;" &
        " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('1100', 1, 4, 3, 1100, 'Tienda Z1 Norte', 'Tienda Z1 Norte SA');" &
        " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('1101', 1, 4, 3, 1100, 'Tienda Z1 Sur', 'Tienda Z1 Sur SA');" &
        " Insert Into DistribucionIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('Z1DI1', 1, '1100', 1, 6, 0, 0);" &
        " Insert Into DistribucionIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('Z1DI1', 1, '1101', 1, 4, 0, 0)"

    Private Shared Sub SinError(ByVal N As Navegador)
        Assert.True(N.ErrorServidor = "", N.Pagina & ": " & N.ErrorServidor)
    End Sub

    ' The pallet page of Z1DI1's line 1: dock receiving from the menu (dock 1100), the document's
    ' lines, the line's receiving page where its 10 units are accepted, which hands the line on by
    ' weight; the page shows each destination's pending units. The pallet's weights are filled in.
    Private Shared Function PalletDesdeElAnden(ByVal PesoPallet As String) As Navegador
        Dim N As Navegador = RecepcionPrueba.PartidaDesdeElAnden(Usuario, "Z1", 1100)
        N.Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdAceptar"))
        SinError(N)
        Assert.Equal("Entradas/ent_RecepcionPartidaPallet.aspx", N.Pagina)
        Assert.Contains("1100 Tienda Z1 Norte 6 0 0 6 1101 Tienda Z1 Sur 4 0 0 4", N.Texto)
        Return N.Llena(N.Nombre("txtPesoPallet"), PesoPallet).Llena(N.Nombre("txtPesoTarima"), "15").Llena(N.Nombre("txtPesoTara"), "1").Llena(N.Nombre("txtCajasPorPallet"), "5")
    End Function

    ' By weight: a pallet of 30 (pallet base 15, tare 1 a box, 5 boxes: 10 net, 2 a box) is
    ' shared out by destination: a pallet of 6 for 1100 and one of 4 for 1101 at the dock, each its
    ' own container, the line and its distribution received, nothing left pending, and both pallets'
    ' labels queued.
    <Fact>
    Public Sub RecepcionPorPesoHaceUnPalletPorDestino()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            RecepcionPrueba.EtiquetaEnCola("Z1USRIngreso11000.txt")
            Dim N As Navegador = PalletDesdeElAnden("30").Clic("cmdAceptar")
            SinError(N)
            Assert.Contains("Ingreso de producto terminado con exito", N.Html)
            Assert.Equal("0", N.Valor("txtTotalCantidad"))
            Dim Pallet As String = "Select Concat(C.IDConjunto, ' ', C.Cantidad, ' ', C.CajaXConjunto, ' ', C.UnidadXCaja, ' ', T.IDUbicacionActual, ' ', C.IDContenedor) From Conjunto C" &
                " Inner Join ConjuntoTarea T On T.IDConjunto = C.IDConjunto Where C.IDDocumentoIngreso = 'Z1DI1' And C.IDDestino = "
            Dim Norte As String() = DB.ObtienePrimerDato(Pallet & "'1100'").Split(" "c)
            Dim Sur As String() = DB.ObtienePrimerDato(Pallet & "'1101'").Split(" "c)
            Assert.Equal("6 5 2 1100", String.Join(" ", Norte, 1, 4))
            Assert.Equal("4 5 2 1100", String.Join(" ", Sur, 1, 4))
            Assert.Equal(Norte(0) & " " & Sur(0), Norte(5) & " " & Sur(5))
            Assert.Equal("10 3", DB.ObtienePrimerDato("Select Concat(CantidadRecibida, ' ', IDEstadoIngreso) From DetalleIngreso Where IDDocumentoIngreso = 'Z1DI1' And IDDetalleIngreso = 1"))
            Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(CantidadRecibida) From DistribucionIngreso Where IDDocumentoIngreso = 'Z1DI1' And CantidadRecibida = CantidadPedida"))
            Assert.Equal("^XA" & vbCrLf & "^FD" & Norte(0) & vbCrLf & "^FDZ1P1" & vbCrLf & "^XA" & vbCrLf & "^FD" & Sur(0) & vbCrLf & "^FDZ1P1" & vbCrLf & vbCrLf,
                         RecepcionPrueba.EtiquetaEnCola("Z1USRIngreso11000.txt"))
        End Sub)
    End Sub

    ' By weight: a pallet that weighs less than its base and tares (10 - 15 - 5) is refused
    ' with its net quantity, and nothing is received.
    <Fact>
    Public Sub RecepcionPorPesoRechazaPesoNetoNoValido()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            Dim N As Navegador = PalletDesdeElAnden("10").Clic("cmdAceptar")
            SinError(N)
            Assert.Contains("La cantidad neta del pallet no es valida (-10)", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDDocumentoIngreso = 'Z1DI1'"))
            Assert.Equal("0 0", DB.ObtienePrimerDato("Select Concat(D.CantidadRecibida, ' ', Sum(R.CantidadRecibida)) From DetalleIngreso D Inner Join DistribucionIngreso R On R.IDDocumentoIngreso = D.IDDocumentoIngreso Where D.IDDocumentoIngreso = 'Z1DI1' Group By D.CantidadRecibida"))
        End Sub)
    End Sub
End Class
