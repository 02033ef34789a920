Imports System.Text.RegularExpressions
Imports Xunit

' Trabajos PAR de transporte y calendarios: tipos de transporte por andén y por cajón, rutas, sus
' costos y destinos, periodos de cita, fechas no laborables y calendario de compra; cada lista desde
' su línea del menú de catálogos, con búsqueda, orden y paginación, y sus altas, cambios y bajas por
' su página _ABC. Datos propios: claves "R5..." y números 8500-8599; usuario R5USR.
Public Class RutasCalendariosTests
    Inherits PruebaEnSitio

    Private Const UsuarioR5 As String = "R5USR"

    ' Corre una prueba con sus propios datos y usuario: Limpia antes y después, Alta antes.
    Private Shared Sub ConDatos(ByVal Limpia As String, ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(UsuarioR5)
        Try
            If Alta <> "" Then DB.EjecutaQuery(Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario(UsuarioR5)
        End Try
    End Sub

    ' El error que la página muestra (el texto del script de DisplayError).
    Private Shared Function ErrorMostrado(ByVal N As Navegador) As String
        Return Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "showErrorScript[^<]*").Value)
    End Function

    ' Bodega 8500 con su andén 8500 y los tipos de transporte 8501 a 8511 ("R5 TT 01" a "11").
    Private Const TransportesR5 As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8500, 'Bodega R5', 'Bodega R5');" &
        " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, CargaPiso) Values (8500, 8500, 1, 1, 1, 1, 'Anden R5', 'SI');"
    Private Const LimpiaTransportesR5 As String = "Delete From Bodega Where IDBodega = 8500; Delete From Anden Where IDBodega = 8500;" &
        " Delete From TipoTransporte Where IDTipoTransporte Between 8500 And 8599; Delete From TipoTransporteAnden Where IDBodega = 8500;" &
        " Delete From TipoTransporteCajon Where IDBodega = 8500"

    Private Shared Function TiposTransporteR5() As String
        Dim Alta As String = TransportesR5
        For i As Integer = 1 To 11
            Alta &= " Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (" & (8500 + i) & ", 1, 'R5 TT " & i.ToString("00") & "');"
        Next
        Return Alta
    End Function

    ' PAR-10: desde el menú, la lista de tipos de transporte por andén busca la bodega 8500, ordena
    ' por tipo en ambos sentidos y pagina de diez; un tipo se liga al andén por la página _ABC, que
    ' lo muestra después con Aceptar deshabilitado, y se desliga con Borrar.
    <Fact>
    Public Sub TiposTransporteAndenListaAltaYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = TiposTransporteR5()
        For i As Integer = 1 To 11
            Alta &= " Insert Into TipoTransporteAnden (IDTipoTransporte, IDBodega, IDAnden) Values (" & (8500 + i) & ", 8500, 8500);"
        Next
        ConDatos(LimpiaTransportesR5, Alta & " Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (8520, 1, 'R5 TT Nuevo')",
            Sub(DB)
                Dim N As Navegador = CatalogosBodegaTests.DesdeElMenu("Tipos de transporte por andén", "TipoTransporteAnden", UsuarioR5)
                CatalogosBodegaTests.BuscaOrdenaYPagina(N, "IDBodega", "8500", "IDTipoTransporte", "R5 TT ")

                CatalogosBodegaTests.AltaDesdeLista(N, "IDTipoTransporteAnden_ABC.aspx?IDTipoTransporte=0&IDBodega=0&IDAnden=0",
                    "txtIDTipoTransporte", "8520", "txtIDBodega", "8500", "txtIDAnden", "8500")
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From TipoTransporteAnden Where IDTipoTransporte = 8520 And IDBodega = 8500 And IDAnden = 8500"))

                CatalogosBodegaTests.BorraLiga(DB, N, "TipoTransporteAnden", "IDTipoTransporte", "8520", "IDTipoTransporteAnden_ABC.aspx?IDTipoTransporte=8520&amp;IDBodega=8500&amp;IDAnden=8500",
                    "R5 TT Nuevo", "Select IDAnden From TipoTransporteAnden Where IDTipoTransporte = 8520")
            End Sub)
    End Sub

    ' PAR-10: un tipo de transporte ya ligado al andén lo rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub TipoTransporteAndenRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaTransportesR5, TiposTransporteR5() & " Insert Into TipoTransporteAnden (IDTipoTransporte, IDBodega, IDAnden) Values (8501, 8500, 8500)",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR5)
                N.Abre("/LORSANIX/Catalogos/IDTipoTransporteAnden_ABC.aspx?IDTipoTransporte=0&IDBodega=0&IDAnden=0")
                CatalogosBodegaTests.LlenaYAcepta(N, New String() {"txtIDTipoTransporte", "8501", "txtIDBodega", "8500", "txtIDAnden", "8500"})
                Assert.DoesNotContain("Información agregada", N.Html)
                Assert.NotEqual("", ErrorMostrado(N))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From TipoTransporteAnden Where IDBodega = 8500"))
            End Sub)
    End Sub
    ' PAR-11: desde el menú, la lista de tipos de transporte por cajón busca la bodega 8500, ordena por
    ' tipo en ambos sentidos y pagina de diez (su página de alta y cambio no está en las fuentes).
    <Fact>
    Public Sub TiposTransporteCajonListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        Dim Alta As String = TiposTransporteR5() & " Insert Into AreaCajon (IDBodega, IDAreaCajon, Nombre) Values (8500, 1, 'Area R5');" &
            " Insert Into PasilloCajon (IDBodega, IDAreaCajon, IDPasilloCajon, Nombre) Values (8500, 1, 'R5', 'Pasillo R5');" &
            " Insert Into LadoCajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon) Values (8500, 1, 'R5', 1);" &
            " Insert Into Cajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon, IDEstadoCajon, IDBloqueo) Values (8500, 1, 'R5', 1, 1, 1, 1);"
        For i As Integer = 1 To 11
            Alta &= " Insert Into TipoTransporteCajon (IDTipoTransporte, IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon) Values (" & (8500 + i) & ", 8500, 1, 'R5', 1, 1);"
        Next
        ConDatos(LimpiaTransportesR5 & "; Delete From AreaCajon Where IDBodega = 8500; Delete From PasilloCajon Where IDBodega = 8500;" &
                 " Delete From LadoCajon Where IDBodega = 8500; Delete From Cajon Where IDBodega = 8500", Alta,
            Sub(DB)
                Dim N As Navegador = CatalogosBodegaTests.DesdeElMenu("Tipos de transporte por cajón", "TipoTransporteCajon", UsuarioR5)
                CatalogosBodegaTests.BuscaOrdenaYPagina(N, "IDBodega", "8500", "IDTipoTransporte", "R5 TT ")
                Assert.Contains("Pasillo R5", N.Texto)
            End Sub)
    End Sub
End Class
