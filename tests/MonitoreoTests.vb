Imports Xunit

' The monitoring inquiries (MON-01 to MON-08), each opened from the visualization menu and followed
' through its drill-downs as a user clicks them. Rows of warehouse 4200 and 'T9...' (the pallet
' fixture of DatosMovimiento), signed in as T9USR; each test removes its rows after.
Public Class MonitoreoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T9USR"
    Private Const B As Integer = 4200

    ' Runs a test on the pallet fixture of warehouse 4200 (and the rows of Mas), signed in as T9USR.
    Private Shared Sub ConTarima(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        DatosMovimiento.ConTarima(B, "T9", Usuario, Mas, Quita, Prueba)
    End Sub

    ' MON-05: from the menu (no warehouse yet: no rows), warehouse 4200 lists product T9P1, which has
    ' no picking location there; once it has one it is no longer listed.
    <Fact>
    Public Sub ProductoSinUbicacionDeSurtido()
        If EnOtroDominio() Then Return
        ConTarima("", "Delete From PasilloSurtido Where IDBodega = " & B & ";", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Productos sin ubicación de surtido")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Monitoreo/mon_MonitoreoProductoSinPicking.aspx", N.Pagina)
            Assert.DoesNotContain("Registros:", N.Texto)
            N.Llena(N.Nombre("txtIDBodega"), B.ToString()).Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
            Assert.Contains("T9P1 Producto T9 " & B & " Tipo T9 " & B & " Linea T9 Almacenaje T9", N.Texto)
            DB.EjecutaQuery("Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, Minimo, Reordenar, Prioridad) Values (" & B & ", " & B & ", 1, 'T9P1', 1, 1, 1)")
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.DoesNotContain("T9P1", N.Texto)
        End Sub)
    End Sub

End Class
