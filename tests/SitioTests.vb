Imports Xunit

Public Class SitioTests
    <Fact>
    Public Sub ErrorGeneralMuestraElErrorGuardado()
        Dim N As New Navegador("admin")
        N.PonSesion("GeneralError", "Fallo de prueba")
        N.Abre("/LORSANIX/Personal/prs_GeneralError.aspx?ErrorStr=Error")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Fallo de prueba", N.Texto)
        Assert.Null(N.LeeSesion("GeneralError"))
    End Sub
End Class
