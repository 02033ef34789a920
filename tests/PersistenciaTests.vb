' Tests writing and reading keys in an appSettings XML file. Changing an existing key is read
' back, and its neighbour keeps its value. An absent key is not added. Each test checks the shared
' Err flag straight after the write.
Imports System.IO
Imports Xunit

' Persistencia_Class keeps the interface settings (InterfazConfig) in an appSettings XML file.
Public Class PersistenciaTests

    Private Function ArchivoTemporal() As String
        Dim Archivo As String = Path.GetTempFileName()
        ' Two keys are seeded so a test can show that changing one leaves the other intact.
        File.WriteAllText(Archivo, "<configuration><appSettings>" &
                          "<add key=""IDConjunto"" value=""uno"" /><add key=""IDContenedor"" value=""dos"" />" &
                          "</appSettings></configuration>")
        Return Archivo
    End Function

    <Fact>
    Public Sub ModificaYLeeUnaClave()
        Dim Archivo As String = ArchivoTemporal()
        Persistencia_Class._ModificarConfiguracion(Archivo, "IDContenedor", "tres")
        ' After a write to an existing key, Err reads True.
        Assert.True(Persistencia_Class.Err)
        Assert.Equal("tres", Persistencia_Class._LeerConfiguracion(Archivo, "IDContenedor"))
        Assert.Equal("uno", Persistencia_Class._LeerConfiguracion(Archivo, "IDConjunto"))
    End Sub

    <Fact>
    Public Sub ClaveInexistenteNoSeEscribe()
        Dim Archivo As String = ArchivoTemporal()
        Persistencia_Class._ModificarConfiguracion(Archivo, "NoExiste", "x")
        ' For a key not in the file, Err reads False and nothing is written.
        Assert.False(Persistencia_Class.Err)
        Assert.DoesNotContain("NoExiste", File.ReadAllText(Archivo))
    End Sub
End Class
