Imports System.Configuration
Imports System.IO
Imports Xunit

' Document, diagnostic and web-service jobs that reach the interface database (H2, strConnInterfaz,
' the same LORSANIX database here), the TMS (H5) or the label spool (H12): each test makes its own
' rows (numeric ids 9200-9299, keys starting B7), runs the job and checks what the outside side holds.
Public Class DocumentosExternosTests
    Inherits PruebaEnSitio

    ' DIA-06 bit_BitacoraWebService: the web-service call log is read from the interface database,
    ' the day's filter keeps the call of that day and leaves out the one before.
    <Fact>
    Public Sub BitacoraWebServiceMuestraLasLlamadasDelDia()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        DB.TipoDB = "strConnInterfaz"
        Dim Limpia As String = "Delete From BitacoraWebService Where Mensaje Like 'B7%'"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into BitacoraWebService (IDTipoInterfaz, FechaHora, Mensaje) Values (4, '2024-03-05 10:15:00', 'B7 orden 9201 recibida');" &
                " Insert Into BitacoraWebService (IDTipoInterfaz, FechaHora, Mensaje) Values (4, '2024-03-04 09:00:00', 'B7 orden 9202 recibida')")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Diagnostico/bit_BitacoraWebService.aspx")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtFechaInicial"), "05/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("BtnAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("B7 orden 9201 recibida", N.Texto)
            Assert.DoesNotContain("B7 orden 9202", N.Texto)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
End Class
