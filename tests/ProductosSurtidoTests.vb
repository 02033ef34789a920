Imports System.Text.RegularExpressions
Imports Xunit

' PRD jobs of packing rules, ABC rotation, picking aisles, product labels and the product-code
' change, each from its line in the catalogue menu, through its list and its _ABC page.
Public Class ProductosSurtidoTests
    Inherits PruebaEnSitio

    Private Const UsuarioR3 As String = "R3USR"

    ' Runs a test as its own user R3USR on its own rows: Limpia before and after, Alta before.
    Private Shared Sub ConDatos(ByVal Limpia As String, ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(UsuarioR3)
        Try
            If Alta <> "" Then DB.EjecutaQuery(Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario(UsuarioR3)
        End Try
    End Sub

    ' The page Pagina of the catalogues opened as R3USR.
    Private Shared Function Abre(ByVal Pagina As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(UsuarioR3)
        N.Abre("/LORSANIX/Catalogos/" & Pagina)
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Fills on the _ABC page Pagina the fields Campos (id, value, ...) of a row whose key is taken:
    ' the database refuses it, the page shows the error and no "Información agregada", and Consulta
    ' still reads Guardado.
    Private Shared Sub RepetidoNoSeAgrega(ByVal DB As DBNew_Class, ByVal Pagina As String, ByVal Consulta As String, ByVal Guardado As String, ByVal ParamArray Campos As String())
        Dim N As Navegador = Abre(Pagina)
        CatalogosBodegaTests.LlenaYAcepta(N, Campos)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("showErrorScript('Error'", N.Html)
        Assert.DoesNotContain("Información agregada", N.Html)
        Assert.Equal(Guardado, DB.ObtienePrimerDato(Consulta))
    End Sub

#Region "PRD-15 Rotaciones ABC"

    Private Const LimpiaRotacionR3 As String = "Delete From RotacionABC Where IDRotacionABC Between 8300 And 8399"

    Private Shared Function RotacionR3(ByVal IDRotacionABC As Integer, ByVal Nombre As String) As String
        Return "Insert Into RotacionABC (IDRotacionABC, Nombre, ConteoXCiclo, Dispersion, Trabajo, Nmonico) Values (" & IDRotacionABC & ", '" & Nombre & "', 4, 2, 1.5, 'R3');"
    End Function

    ' PRD-15: from the menu, the ABC rotation list searches by name, sorts by name both ways and pages
    ' by ten; a class is added (the page then proposes the next number), edited and deleted through
    ' RotacionABC_ABC.
    <Fact>
    Public Sub RotacionesABCListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= RotacionR3(8300 + i, "R3 Rotacion " & i.ToString("00"))
        Next
        ConDatos(LimpiaRotacionR3, Alta,
            Sub(DB)
                Dim N As Navegador = CatalogosBodegaTests.DesdeElMenu("Rotaciones ABC", "RotacionABC", UsuarioR3)
                CatalogosBodegaTests.BuscaOrdenaYPagina(N, "Nombre", "R3 Rotacion", "Nombre", "R3 Rotacion ")

                CatalogosBodegaTests.AltaDesdeLista(N, "RotacionABC_ABC.aspx?IDRotacionABC=0", "txtID", "8320", "txtNombre", "R3 Nueva",
                    "txtConteoXCiclo", "6", "txtDispersion", "3", "txtTrabajo", "2.5", "txtNmonico", "R3N")
                Assert.Equal("R3 Nueva|6|3|2.5|R3N", DB.ObtienePrimerDato("Select Concat(Nombre, '|', ConteoXCiclo, '|', Dispersion, '|', Trabajo, '|', Nmonico) From RotacionABC Where IDRotacionABC = 8320"))
                Assert.Equal("8321", CatalogosBodegaTests.ValorDe(N, "txtID"))

                CatalogosBodegaTests.CambiaYBorra(DB, N, "RotacionABC", "IDRotacionABC", "8320", "RotacionABC_ABC.aspx?IDRotacionABC=8320", "R3 Nueva",
                    "Select Concat(Nombre, '|', ConteoXCiclo) From RotacionABC Where IDRotacionABC = 8320", "R3 Cambiada|8",
                    "txtNombre", "R3 Cambiada", "txtConteoXCiclo", "8")
            End Sub)
    End Sub

    ' PRD-15: a rotation number already stored is refused by the database and shown; the stored class
    ' keeps its name.
    <Fact>
    Public Sub RotacionABCRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaRotacionR3, RotacionR3(8301, "R3 Rotacion 01"),
            Sub(DB)
                RepetidoNoSeAgrega(DB, "RotacionABC_ABC.aspx?IDRotacionABC=0", "Select Nombre From RotacionABC Where IDRotacionABC = 8301", "R3 Rotacion 01",
                    "txtID", "8301", "txtNombre", "R3 Otra", "txtConteoXCiclo", "1", "txtDispersion", "1", "txtTrabajo", "1", "txtNmonico", "R3O")
            End Sub)
    End Sub

#End Region

End Class
