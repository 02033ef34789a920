Imports LORSANIX
Imports Xunit

' Receiving by weight at the dock (ent_RecepcionPartidaPeso, and ent_VerificaProducto on the
' way back to it), as the user Z3USR reaches them from the physical-handling menu, on a reception of
' the tests' own (DatosPrueba.RecepcionEnAnden: dock 1300, truck reception Z3RT1, document Z3DI1 with
' line 1 of 10 units of Z3P1 still to receive, receipt type 1300): the product weighed (its picking
' criteria, Pesar "SI") and the receipt type weighing (PesarProducto "SI").
Public Class EntradasPesoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "Z3USR"
    Private Shared ReadOnly Limpia As String = DatosPrueba.LimpiaRecepcionEnAnden("Z3", 1300)
    Private Shared ReadOnly PorPesar As String = DatosPrueba.RecepcionEnAnden("Z3", 1300) &
        "; Update DetalleIngreso Set CantidadRecibida = 0 Where IDDocumentoIngreso = 'Z3DI1'; Delete From Conjunto Where IDConjunto = 'Z3CJ1';" &
        " Update ConfiguracionIngreso Set PesarProducto = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1300; " & RecepcionPrueba.Criterio("Z3")
    ' The receipt type also verifying the supplier's lot (it must be typed), so that weighing goes on to
    ' the product's verification.
    Private Shared ReadOnly PorVerificar As String = PorPesar &
        " Update ConfiguracionIngreso Set VerificaLoteProveedor = 'OB' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1300"

    Private Shared Sub SinError(ByVal N As Navegador)
        Assert.True(N.ErrorServidor = "", N.Pagina & ": " & N.ErrorServidor)
    End Sub

    ' Line 1 of Z3DI1 received at the dock-receiving page (reached from the menu through the dock's
    ' documents and the document's lines, the link carrying the product's Pesar): its 10 units make a
    ' pallet, and the page goes on to weigh it. Returns the weighing page; Pallet is the pallet made.
    Private Shared Function PesoDesdeElAnden(ByVal DB As DBNew_Class, ByRef Pallet As String) As Navegador
        Dim N As Navegador = RecepcionPrueba.PartidaDesdeElAnden(Usuario, "Z3", 1300, "SI")
        N.Llena(N.Nombre("txtCantidad"), "10").Llena(N.Nombre("txtCajaXConjunto"), "1").Llena(N.Nombre("txtUnidadXCaja"), "10")
        N.Llena(N.Nombre("ddlIDImpresora"), "Z3ZEBRA").Clic(N.Nombre("cmdAceptar"))
        SinError(N)
        Assert.StartsWith("Entradas/ent_RecepcionPartidaPeso.aspx?IDDocto=Z3DI1&IDDetalleIngreso=1&IDConjunto=0", N.Pagina)
        Pallet = DB.ObtienePrimerDato("Select IDConjunto From Conjunto Where IDDocumentoIngreso = 'Z3DI1' And IDDetalleIngreso = 1 And Cantidad = 10")
        Assert.Contains("<option selected=""selected"" value=""" & Pallet & """>", N.Html)
        Return N
    End Function

    ' Weighs the pallet shown: 12.5 and 7.5 (the second with "print on accept" when told).
    Private Shared Sub Pesa(ByVal N As Navegador, Optional ByVal Imprime As Boolean = False)
        N.Llena(N.Nombre("txtPeso"), "12.5").Clic(N.Nombre("cmdAceptar"))
        SinError(N)
        If Imprime Then N.Llena(N.Nombre("chAceptarImprimir"), "on")
        N.Llena(N.Nombre("txtPeso"), "7.5").Clic(N.Nombre("cmdAceptar"))
        SinError(N)
        Assert.Contains("Total registros: 2 Total peso: 20", N.Texto)
    End Sub

    ' The pallet weighed (Pesa) and Verificar clicked on the weighing page.
    Private Shared Function Verificacion(ByVal DB As DBNew_Class, ByRef Pallet As String) As Navegador
        Dim N As Navegador = PesoDesdeElAnden(DB, Pallet)
        Pesa(N)
        N.Clic(N.Nombre("cmdVerificar"))
        SinError(N)
        Return N
    End Function

    ' The end state of a weighed line: the pallet verified with its weight as its quantity (and the
    ' supplier's lot Lote), waiting for its location; the line received (10 units, 20 through customs);
    ' the pallet's label queued for printer Z3ZEBRA.
    Private Shared Sub Recibida(ByVal DB As DBNew_Class, ByVal Pallet As String, Optional ByVal Lote As String = "")
        Assert.Equal("20 " & Lote & " 2 4", DB.ObtienePrimerDato("Select Concat(C.Cantidad, ' ', IfNull(C.LoteProveedor, ''), ' ', T.IDTipoTarea, ' ', T.IDEstadoTarea) From Conjunto C Inner Join ConjuntoTarea T On T.IDConjunto = C.IDConjunto Where C.IDConjunto = '" & Pallet & "'"))
        Assert.Equal("10 20 3", DB.ObtienePrimerDato("Select Concat(CantidadRecibida, ' ', CantidadAduana, ' ', IDEstadoIngreso) From DetalleIngreso Where IDDocumentoIngreso = 'Z3DI1' And IDDetalleIngreso = 1"))
        Assert.Equal("," & Pallet & " Z3ZEBRA Z3USR 2 10", DB.ObtienePrimerDato("Select Concat(Valor, ' ', Impresora, ' ', IDUsuario, ' ', IDNivelImpresionEtiqueta, ' ', Cantidad)" &
            " From ImpresionEtiquetas Where Referencia = 'Z3DI1' And IDDetalleIngreso = 1 And IDTipoEtiqueta = 2 And IDEstadoImpresion = 1"))
    End Sub

    ' Weighing: the line received at the dock goes on to be weighed; two weights (the second's
    ' label printed, from the product's receiving settings) make the pallet's quantity, and Verificar
    ' verifies it, with no pallet of the line left to weigh.
    <Fact>
    Public Sub RecepcionPorPesoPesaYVerificaElPallet()
        If EnOtroDominio() Then Return
        Dim Etiqueta As String = " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (1301, 'Peso Z3', 6, '.txt');" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (1301, 1, 'IDProducto', 'SI', '^FD');" &
            " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (1301, 2, 'Peso', 'SI', '^FD');" &
            " Insert Into ConfiguracionProductoIngreso (IDBodega, IDCompania, IDProducto, " & RecepcionPrueba.Configuracion & ")" &
            " Select IDBodega, IDCompania, 'Z3P1', " & RecepcionPrueba.Configuracion.Replace("IDEtiqueta", "1301") & " From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1300"
        DatosPrueba.Corre(Usuario, Limpia, PorPesar & Etiqueta, Sub(DB)
            RecepcionPrueba.EtiquetaEnCola("Z3USRProducto13010.txt")
            Dim Pallet As String = Nothing
            Dim N As Navegador = PesoDesdeElAnden(DB, Pallet)
            Pesa(N, Imprime:=True)
            Assert.Contains("Impresión completada con exito", N.Html)
            Assert.Equal("^FDZ3P1" & vbCrLf & "^FD7.5" & vbCrLf & vbCrLf, RecepcionPrueba.EtiquetaEnCola("Z3USRProducto13010.txt"))
            N.Clic(N.Nombre("cmdVerificar"))
            SinError(N)
            Assert.Contains("Ingreso y verificacion de producto terminado con exito", N.Html)
            Assert.Equal("SI", N.Valor("txtSalir"))
            Recibida(DB, Pallet)
        End Sub)
    End Sub

    ' Weighing: a weight that is not a number is refused and adds nothing to the pallet's weights.
    <Fact>
    Public Sub RecepcionPorPesoRechazaUnPesoQueNoEsNumero()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorPesar, Sub(DB)
            Dim Pallet As String = Nothing
            Dim N As Navegador = PesoDesdeElAnden(DB, Pallet)
            N.Llena(N.Nombre("txtPeso"), "doce").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Matches("showErrorScript\('Error', '[^']*doce", N.Html)
            Assert.DoesNotContain("Total registros", N.Texto)
            Assert.Equal("0", N.Valor("txtPesoTotal"))
        End Sub)
    End Sub

    ' Product verification: with the supplier's lot to verify, Verificar on the weighing page
    ' opens the pallet's verification with its weight as the quantity; the lot typed, the pallet is
    ' verified and the page goes back to weighing, with no pallet of the line left.
    <Fact>
    Public Sub RecepcionPorPesoVerificaElProductoYVuelveAPesar()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorVerificar, Sub(DB)
            Dim Pallet As String = Nothing
            Dim N As Navegador = Verificacion(DB, Pallet)
            Assert.StartsWith("Entradas/ent_VerificaProducto.aspx?IDDocto=Z3DI1&IDDetalleIngreso=1&IDConjunto=" & Pallet & "&Cantidad=20", N.Pagina)
            Assert.Equal("20", N.Valor("txtCantidad"))
            N.Llena(N.Nombre("txtLoteProveedor"), "Z3LP").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.StartsWith("Entradas/ent_RecepcionPartidaPeso.aspx?IDDocto=Z3DI1&IDDetalleIngreso=1&IDConjunto=0&Ingreso=SI", N.Pagina)
            Assert.Equal("SI", N.Valor("txtSalir"))
            Recibida(DB, Pallet, "Z3LP")
        End Sub)
    End Sub

    ' Product verification: without the supplier's lot it asks for it, and the pallet stays
    ' waiting for verification with its 10 units.
    <Fact>
    Public Sub VerificaProductoSinLoteProveedorLoPide()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, PorVerificar, Sub(DB)
            Dim Pallet As String = Nothing
            Dim N As Navegador = Verificacion(DB, Pallet)
            N.Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("Falta el lote proveedor", N.Html)
            Assert.StartsWith("Entradas/ent_VerificaProducto.aspx", N.Pagina)
            Assert.Equal("10 1 4", DB.ObtienePrimerDato("Select Concat(C.Cantidad, ' ', T.IDTipoTarea, ' ', T.IDEstadoTarea) From Conjunto C Inner Join ConjuntoTarea T On T.IDConjunto = C.IDConjunto Where C.IDConjunto = '" & Pallet & "'"))
        End Sub)
    End Sub
End Class
