' Checks how General_Module.ObtieneCaducidad reads expiry codes under the es-MX culture. Five
' digits are a year and a day of the year, four digits are a week and a two-digit year, and three
' digits are a week and the year's last digit; other lengths come back unchanged.
Imports System.Globalization
Imports System.Threading
Imports Xunit

' Expiry codes read from product labels (General_Module.ObtieneCaducidad), in the site's culture.
Public Class CaducidadTests

    Public Sub New()
        ' xUnit builds a new instance for each test, so every test runs in es-MX.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
    End Sub

    <Fact>
    Public Sub JulianoDeCincoDigitos()
        ' Year 24 gives 2024, and day 60 is 31 + 29, which is February 29 in a leap year.
        Assert.Equal(New Date(2024, 2, 29), CDate(General_Module.ObtieneCaducidad("24060", Nothing)))
    End Sub

    <Fact>
    Public Sub JulianoPasadoElFinDeAnioSeRechaza()
        ' 2023 has 365 days, so day 366 yields Nothing.
        Assert.Null(General_Module.ObtieneCaducidad("23366", Nothing))
    End Sub

    <Fact>
    Public Sub SemanaYAnioDeCuatroDigitos()
        Assert.Equal(General_Module.FirstDateOfWeek(2023, 15), CDate(General_Module.ObtieneCaducidad("1523", Nothing)))
    End Sub

    <Fact>
    Public Sub SemanaYUltimoDigitoDelAnio()
        ' A digit above the current year's last digit belongs to the previous decade.
        Dim Decada As Integer = (Date.Today.Year \ 10) * 10
        Dim Digito As Integer = Date.Today.Year Mod 10
        ' In 2025, for example, 9 is above 5, so "109" means week 10 of 2019.
        Dim Esperado As Integer = If(Digito >= 9, Decada + 9, Decada + 9 - 10)
        Assert.Equal(General_Module.FirstDateOfWeek(Esperado, 10), CDate(General_Module.ObtieneCaducidad("109", "")))
    End Sub

    <Fact>
    Public Sub OtrasLongitudesPasanTalCual()
        Assert.Equal("12/07/2009", General_Module.ObtieneCaducidad("12/07/2009", Nothing))
    End Sub
End Class
