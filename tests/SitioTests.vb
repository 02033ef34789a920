' Checks the two message pages. The general error page shows the text left in session under
' GeneralError and then clears that key. windowError shows its title and turns the message's
' double space into a line break.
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

    <Fact>
    Public Sub VentanaDeMensajeParteElTextoEnRenglones()
        Dim N As New Navegador("admin")
        N.Abre("/LORSANIX/Personal/windowError.aspx?svrTitle=Aviso&svrMsg=" & Web.HttpUtility.UrlEncode("Primera  Segunda"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Aviso", N.Texto)
        ' The HTML is decoded first, so the carriage return matches whether it was written raw or
        ' encoded.
        Assert.Contains("Primera" & vbCr & "Segunda", Web.HttpUtility.HtmlDecode(N.Html))
    End Sub
End Class
