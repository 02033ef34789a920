' Calls Usuario_Class directly, with no page. Each test first runs LogOut for ADMIN so LogIn
' starts without an open session. LogIn returns 1 on the right password, and EstaFirmado stays
' true until the next LogOut. A wrong password returns 0 with the rejection message in ErrorStr.
Imports Xunit

' The seeded users sign in through Usuario_Class.LogIn as the sign-in pages call it.
Public Class UsuarioTests
    Inherits PruebaEnSitio

    <Fact>
    Public Sub PasswordCorrectoFirmaYSalirLiberaAlUsuario()
        If EnOtroDominio() Then Return
        Dim U As New LORSANIX.Usuario_Class
        U.LogOut("ADMIN")
        U.IDUsuario = "ADMIN"
        U.Password = "Lorsanix2024"
        Assert.Equal(1, U.LogIn(U))
        Assert.True(U.EstaFirmado("ADMIN"))
        U.LogOut("ADMIN")
        Assert.False(U.EstaFirmado("ADMIN"))
    End Sub

    <Fact>
    Public Sub PasswordIncorrectoSeRechaza()
        If EnOtroDominio() Then Return
        Dim U As New LORSANIX.Usuario_Class
        U.LogOut("ADMIN")
        U.IDUsuario = "ADMIN"
        U.Password = "otra"
        Assert.Equal(0, U.LogIn(U))
        Assert.Equal("El password es incorrecto", U.ErrorStr)
    End Sub
End Class
