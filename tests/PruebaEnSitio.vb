Imports System.Runtime.CompilerServices
Imports System.Web

' One site host for the run, and tests that share the database's rows: no parallel runs.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Base of the tests that use the program's classes as the site runs them: a test method called in
' the test runner's domain runs itself again in the site's domain (web.config settings, HttpRuntime).
Public MustInherit Class PruebaEnSitio

    Protected Function EnOtroDominio(<CallerMemberName> Optional ByVal Metodo As String = "") As Boolean
        If HttpRuntime.AppDomainAppId IsNot Nothing Then Return False
        Dim Resultado As String = Navegador.Sitio.Corre(Me.GetType().FullName, Metodo)
        If Resultado <> "" Then Throw New Xunit.Sdk.XunitException(Resultado)
        Return True
    End Function
End Class
