Imports System.Text.RegularExpressions
Imports Xunit

' Shipment loading jobs (SAL-11 to SAL-15) through their pages, as user T6USR reaches them from the
' physical-handling menu, on the small shipment of DatosSalida (prefix T6, numbers 5600 and 5601):
' released and picked with the program's own pages before the loading pages read it.
Public Class SalidasCargaTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T6USR"
    Private Const Menu As String = "/LORSANIX/Menu/men_IndexManejoFisico.aspx"
    Private Shared ReadOnly Limpia As String = DatosSalida.BorraEmbarque("T6", 5600, Usuario)

    ' The shipment T6EMB/1 of DatosSalida with its alerts off, released and picked on the web (state
    ' 6: picked, loading), or closed too (state 7) when Cierra. Its document line is sub-line 1, as the
    ' program numbers them, and its pallet T6C1 is its own container.
    Private Shared Sub EmbarqueSurtido(ByVal DB As DBNew_Class, ByVal Cierra As Boolean)
        DB.EjecutaQuery(Limpia)
        DB.EjecutaQuery(DatosSalida.Embarque("T6", 5600, Usuario))
        DB.EjecutaQuery("Update DetalleSalida Set IDSubDetalleSalida = 1 Where IDDocumentoSalida = 'T6DS'; Update DetalleAsignaExistencia Set IDSubDetalleSalida = 1 Where IDDocumentoSalida = 'T6DS';" &
            " Update Conjunto Set IDContenedor = 'T6C1' Where IDConjunto = 'T6C1'")
        DB.EjecutaQuery("Update ConfiguracionSurtido Set EnviarAlerta = 'NO', SurtidoEmbarque = 'SI', CierreEmbarque = '" & If(Cierra, "SI", "NO") & "' Where IDTipoSalida = 5600")
        DatosSalida.Libera("T6", Usuario)
        DatosSalida.Surte("T6", Usuario, Sub() Return)
        Assert.Equal(If(Cierra, "7", "6"), DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'T6EMB' And IDDetalleEmbarque = 1"))
    End Sub

    ' The address of the menu's link whose text is Texto.
    Private Shared Function Liga(ByVal N As Navegador, ByVal Texto As String) As String
        N.Abre(Menu)
        Dim M As Match = Regex.Match(N.Html, "<a href=""([^""]+)"">" & Regex.Escape(Texto) & "</a>")
        Assert.True(M.Success, N.Texto)
        Return Web.HttpUtility.HtmlDecode(M.Groups(1).Value)
    End Function

    ' The text of the grid's footer row (Registros, count, Total, total).
    Private Shared Function Pie(ByVal N As Navegador) As String
        Dim Filas As MatchCollection = Regex.Matches(N.Html, "<tr[^>]*>[\s\S]*?</tr>")
        Return Regex.Replace(Web.HttpUtility.HtmlDecode(Regex.Replace(Filas(Filas.Count - 1).Value, "<[^>]+>", " ")), "\s+", " ").Trim()
    End Function

    ' SAL-11: the loading guide of the picked shipment, from the menu's page with the shipment the
    ' closing page passes: by pallet set the pallet T6C1 picked for document T6DS with its quantity
    ' and total; by container the same pallet as its own container.
    <Fact>
    Public Sub GuiaDeEmbarquePorConjuntoYPorContenedor()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Try
            EmbarqueSurtido(DB, False)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            Dim Pagina As String = Liga(N, "Guía de embarque por conjunto")
            Assert.Equal("/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx", Pagina)
            N.Abre(Pagina & "?IDEmbarque=T6EMB&IDDetalleEmbarque=1&Vista=SI")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("<td>T6C1</td><td>T6DS</td><td>1</td>", N.Html)
            Assert.Contains("Anden T6", N.Html)
            Assert.Equal("Registros: 1 Total: 10", Pie(N))
            N.Abre("/LORSANIX/Salidas/sld_ReporteGuiaEmbarquexContenedor.aspx?IDEmbarque=T6EMB&IDDetalleEmbarque=1&Vista=SI")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("<td>T6C1</td><td>T6DS</td><td>T6REF</td>", N.Html)
            Assert.Equal("Registros: 1 Total: 10", Pie(N))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' SAL-11: once the shipment is closed the guide reads the pallets from the history; a shipment
    ' detail that does not exist shows the page's error and no rows.
    <Fact>
    Public Sub GuiaDeEmbarqueCerradoYDetalleInexistente()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Try
            EmbarqueSurtido(DB, True)
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.Abre("/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx?IDEmbarque=T6EMB&IDDetalleEmbarque=1&Vista=SI")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("<td>T6C1</td><td>T6DS</td><td>1</td>", N.Html)
            Assert.Equal("Registros: 1 Total: 10", Pie(N))
            N.Abre("/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx?IDEmbarque=T6EMB&IDDetalleEmbarque=2&Vista=SI")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.DoesNotContain("T6C1", N.Html)
            Assert.Contains("Falta información en la entidad DetalleEmbarque", DatosSalida.Aviso(N))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
End Class
