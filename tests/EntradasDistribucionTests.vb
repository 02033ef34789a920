Imports System.Text.RegularExpressions
Imports LORSANIX
Imports Xunit

' Receiving by distribution when the quantity differs (ent_RecepcionPartida →
' ent_RecepcionPartidaDI), reached from the physical-handling menu as the user Z2USR on a reception of
' its own (DatosPrueba.RecepcionEnAnden: dock 1200, document Z2DI1 with line 1 of 10 units of Z2P1,
' receipt type 1200 with distribution on), the line shared between the destinations Z2D1 (6) and Z2D2 (4).
Public Class EntradasDistribucionTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "Z2USR"
    Private Shared ReadOnly Limpia As String = DatosPrueba.LimpiaRecepcionEnAnden("Z2", 1200) &
        "; Delete From DistribucionIngreso Where IDDocumentoIngreso Like 'Z2%'; Delete From Destino Where IDDestino Like 'Z2%'"
    Private Shared ReadOnly PorRecibir As String = DatosPrueba.RecepcionEnAnden("Z2", 1200) &
        "; Update DetalleIngreso Set CantidadRecibida = 0 Where IDDocumentoIngreso = 'Z2DI1'; Delete From Conjunto Where IDConjunto = 'Z2CJ1';" &
        " Update ConfiguracionIngreso Set DistribucionIngreso = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1200;" &
        " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('Z2D1', 1, 4, 1, 1200, 'Tienda Z2 Norte', 'Tienda Z2 Norte SA');" &
        " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('Z2D2', 1, 4, 1, 1200, 'Tienda Z2 Sur', 'Tienda Z2 Sur SA');" &
        " Insert Into DistribucionIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, LoteFabricante, LoteProveedor, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('Z2DI1', 1, 'Z2D1', 1, NULL, NULL, 6, NULL, NULL);" &
        " Insert Into DistribucionIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, LoteFabricante, LoteProveedor, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('Z2DI1', 1, 'Z2D2', 1, NULL, NULL, 4, NULL, NULL)"

    ' The line's label file (template 1200 at the line level) in the spool folder.
    Private Const Etiqueta As String = "Z2USRIngreso12000.txt"

    Private Shared Sub SinError(ByVal N As Navegador)
        Assert.True(N.ErrorServidor = "", N.Pagina & ": " & N.ErrorServidor)
    End Sub

    ' The dock-receiving list of dock 1200 from the menu, the document's lines, and line 1 received
    ' as 7 units (the distribution asks 10): the page hands it on to the distribution page.
    Private Shared Function DistribucionDesdeElAnden() As Navegador
        Dim N As Navegador = RecepcionPrueba.PartidaDesdeElAnden(Usuario, "Z2", 1200)
        N.Llena(N.Nombre("txtCantidad"), "7").Llena(N.Nombre("txtCajaXConjunto"), "1").Llena(N.Nombre("txtUnidadXCaja"), "10")
        N.Llena(N.Nombre("ddlIDImpresora"), "Z2ZEBRA").Clic(N.Nombre("cmdAceptar"))
        SinError(N)
        Assert.StartsWith("Entradas/ent_RecepcionPartidaDI.aspx", N.Pagina)
        Return N
    End Function

    ' Types the quantities Cantidades in the grid rows' quantity fields, in the rows' order.
    Private Shared Sub LlenaCantidades(ByVal N As Navegador, ByVal ParamArray Cantidades As String())
        Dim Campos As MatchCollection = Regex.Matches(N.Html, "name=""([^""]*txtCantidadGrid)""")
        Assert.Equal(Cantidades.Length, Campos.Count)
        For i As Integer = 0 To Cantidades.Length - 1
            N.Llena(Campos(i).Groups(1).Value, Cantidades(i))
        Next
    End Sub

    ' ent_RecepcionPartidaDI: the 7 units received are shared out as typed per destination (4 to
    ' Z2D1, 3 to Z2D2): a pallet each (its own container) with its quantity and destination at the
    ' dock, the line received (7 of 10), each destination's received quantity, each pallet's label
    ' queued for the printer and the line's label file with both pallets in the spool folder.
    <Fact>
    Public Sub RecepcionPorDistribucionHaceUnPalletPorDestino()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            EtiquetaEnCola(Etiqueta)
            Dim N As Navegador = DistribucionDesdeElAnden()
            Assert.Equal("7", N.Valor("txtCantidad"))
            Assert.Contains("Z2D1 Tienda Z2 Norte 6 0 0", N.Texto)
            Assert.Contains("Z2D2 Tienda Z2 Sur 4 0 0", N.Texto)
            LlenaCantidades(N, "4", "3")
            N.Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("Ingreso de producto terminado con exito", N.Html)
            Dim Etiquetas As String = ""
            For Each Destino As String() In {New String() {"Z2D1", "4"}, New String() {"Z2D2", "3"}}
                Dim Pallet As String = DB.ObtienePrimerDato("Select IDConjunto From Conjunto Where IDDocumentoIngreso = 'Z2DI1' And IDDetalleIngreso = 1 And IDDestino = '" & Destino(0) & "'")
                Assert.Equal(Destino(1) & " 1200 " & Pallet, DB.ObtienePrimerDato("Select Concat(C.Cantidad, ' ', T.IDUbicacionActual, ' ', C.IDContenedor) From Conjunto C Inner Join ConjuntoTarea T On T.IDConjunto = C.IDConjunto Where C.IDConjunto = '" & Pallet & "'"))
                Assert.Equal(Destino(1), DB.ObtienePrimerDato("Select CantidadRecibida From DistribucionIngreso Where IDDocumentoIngreso = 'Z2DI1' And IDDestino = '" & Destino(0) & "'"))
                Assert.Equal("," & Pallet & " 1 " & Destino(1), DB.ObtienePrimerDato("Select Concat(Valor, ' ', IDEstadoImpresion, ' ', Cantidad) From ImpresionEtiquetas Where Referencia = 'Z2DI1' And Valor = '," & Pallet & "'"))
                Etiquetas &= "^XA" & vbCrLf & "^FD" & Pallet & vbCrLf & "^FDZ2P1" & vbCrLf
            Next
            Assert.Equal(Etiquetas & vbCrLf, EtiquetaEnCola(Etiqueta))
            Assert.Equal("7 2", DB.ObtienePrimerDato("Select Concat(CantidadRecibida, ' ', IDEstadoIngreso) From DetalleIngreso Where IDDocumentoIngreso = 'Z2DI1' And IDDetalleIngreso = 1"))
        End Sub)
    End Sub

    ' ent_RecepcionPartidaDI: a destination is refused once the line is received: Z2D1's 10 units
    ' receive the whole line, Z2D2's 4 are refused ("Ya está recibido"; the page shows only its first
    ' message, Z2D1's), the receiving stops there: Z2D2 gets no pallet and nothing received, and the
    ' line's label file is not written.
    <Fact>
    Public Sub RecepcionPorDistribucionRechazaDestinoDeLineaYaRecibida()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorRecibir, Sub(DB)
            EtiquetaEnCola(Etiqueta)
            Dim N As Navegador = DistribucionDesdeElAnden()
            LlenaCantidades(N, "10", "4")
            N.Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Equal("10", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDDocumentoIngreso = 'Z2DI1' And IDDestino = 'Z2D1'"))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDDocumentoIngreso = 'Z2DI1' And IDDestino = 'Z2D2'"))
            Assert.Equal("", DB.ObtienePrimerDato("Select CantidadRecibida From DistribucionIngreso Where IDDocumentoIngreso = 'Z2DI1' And IDDestino = 'Z2D2'"))
            Assert.Equal("10 3", DB.ObtienePrimerDato("Select Concat(CantidadRecibida, ' ', IDEstadoIngreso) From DetalleIngreso Where IDDocumentoIngreso = 'Z2DI1' And IDDetalleIngreso = 1"))
            Assert.Equal("", EtiquetaEnCola(Etiqueta))
        End Sub)
    End Sub

    ' ent_RecepcionPartida: the quantity the distribution still waits for keeps its fraction
    ' (6 and 2.5 ordered, nothing received: 8.5), so a receipt of 8.5 matches it.
    <Fact>
    Public Sub CantidadPendienteDeDistribucionConservaDecimales()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Borra As String = "Delete From DistribucionIngreso Where IDDocumentoIngreso = 'K3DI1'"
        DB.EjecutaQuery(Borra)
        Try
            DB.EjecutaQuery("Insert Into DistribucionIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, CantidadPedida) Values ('K3DI1', 1, 'K3D1', 1, 6), ('K3DI1', 1, 'K3D2', 1, 2.5)")
            Dim Distribucion As New DistribucionIngreso_Class
            Distribucion.IDDocumentoIngreso = "K3DI1"
            Distribucion.IDDetalleIngreso = 1
            Distribucion.IDBodega = 1
            Assert.Equal(8.5, Distribucion.CuentaPorCondicion(DistribucionIngreso_Class.OpcionCuenta.CuentaCantidadPedida))
        Finally
            DB.EjecutaQuery(Borra)
        End Try
    End Sub
End Class
