Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

' The document, type and user look-ups and the helper pop-ups, opened as their
' calling page opens them (the window.open of its button, with the values of its fields), searched,
' sorted and paged, and what they hand back to the opener (the Selecciona call of the chosen row,
' or the value written into the opener's field).
Public Class VentanasAyudaTests
    Inherits PruebaEnSitio

    ' From the master-label page the shipment look-up finds the test shipments by the start
    ' of their id, pages and sorts them and hands back the one chosen; the internal-movement and
    ' outbound document look-ups find theirs by reference and hand back reference and id.
    <Fact>
    Public Sub DocumentosYEmbarquesBuscanPaginanYDevuelvenElElegido()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Embarque Where IDEmbarque Like 'Q4E%'; Delete From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno Like 'Q4M%';" &
            " Delete From DocumentoSalida Where IDDocumentoSalida Like 'Q4S%'; Delete From Destino Where IDDestino = 'Q4D'"
        DB.EjecutaQuery(Limpia)
        Try
            For I As Integer = 1 To 11
                DB.EjecutaQuery("Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque, Observacion) Values ('Q4E" & I.ToString("00") & "', 1, 1, 1, 'Q4')")
            Next
            DB.EjecutaQuery("Insert Into DocumentoMovimientoInterno (IDDocumentoMovimientoInterno, IDBodega, IDCompania, DocumentoReferencia) Values ('Q4M1', 1, 1, 'Q4 Ajuste 1'), ('Q4M2', 1, 1, 'Q4 Ajuste 2');" &
                " Insert Into Destino (IDDestino, Nombre) Values ('Q4D', 'Q4 Destino');" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, DocumentoReferencia) Values ('Q4S1', 1, 1, 1, 'Q4D', 1, 'Q4 Pedido 1')")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarque.aspx")
            Dim Url As String = N.Ventana("cmdEmbarque")
            Assert.Equal("/LORSANIX/Catalogos/comm_Embarque.aspx", Url)
            N.Abre(Url)
            Assert.Contains("Selección de embarques", N.Texto)
            N.Llena(N.Nombre("txtIDEmbarque"), "Q4E").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal(10, N.Selecciones().Count)
            Assert.Equal("Q4E01", N.Selecciones()(0))
            N.LigaDelGrid(">")
            Assert.Equal({"Q4E11"}, N.Selecciones())
            ' The first click on the id header (the order already shown) sorts descending and keeps
            ' the page: page 2 then holds the lowest id.
            N.LigaDelGrid("IDEmbarque")
            Assert.Equal({"Q4E01"}, N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_DocumentoReferenciaDMI.aspx")
            Assert.Empty(N.Selecciones())
            N.Llena(N.Nombre("txtDocumentoReferencia"), "Q4 Ajuste").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal({"Q4 Ajuste 1|Q4M1", "Q4 Ajuste 2|Q4M2"}, N.Selecciones())
            N.LigaDelGrid("DocumentoReferencia")
            N.LigaDelGrid("DocumentoReferencia")
            Assert.Equal({"Q4 Ajuste 2|Q4M2", "Q4 Ajuste 1|Q4M1"}, N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_DocumentoReferenciaDS.aspx")
            N.Llena(N.Nombre("txtDocumentoReferencia"), "Q4 Pedido").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal({"Q4 Pedido 1|Q4S1"}, N.Selecciones())
            Assert.Contains("Q4 Destino", N.Texto)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' A search that matches nothing leaves each document look-up's grid empty.
    <Fact>
    Public Sub DocumentosYEmbarquesSinCoincidencias()
        Dim N As Navegador = Navegador.Firmado()
        For Each Pagina As String In {"comm_Embarque.aspx|txtIDEmbarque", "comm_DocumentoReferenciaDMI.aspx|txtDocumentoReferencia", "comm_DocumentoReferenciaDS.aspx|txtDocumentoReferencia"}
            Dim Partes As String() = Pagina.Split("|"c)
            N.Abre("/LORSANIX/Catalogos/" & Partes(0))
            N.Llena(N.Nombre(Partes(1)), "Q4 Ninguno").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Empty(N.Selecciones())
        Next
    End Sub

    ' The appointment page opens the free transport-unit look-up of the transport type typed
    ' (paged, searched by name, an assigned unit left out); the transaction-type look-up lists the
    ' classes asked for, the exit/transaction one and the user one find theirs, the reception
    ' sub-type one lists those of its reception type; each row hands back its key and name. The
    ' report-view pop-up of the shipment guide saves the columns left ticked for the user.
    <Fact>
    Public Sub TiposYUsuariosBuscanYDevuelvenElElegido()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Reporte As String = "/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx"
        Dim Limpia As String = "Delete From UnidadTransporte Where IDTipoTransporte = 7400; Delete From TipoTransporte Where IDTipoTransporte = 7400; Delete From ClaseTipoTransporte Where IDClaseTipoTransporte = 7400;" &
            " Delete From LineaTransporte Where IDLineaTransporte = 7400; Delete From ClaseUnidadTransporte Where IDClaseUnidadTransporte = 7400;" &
            " Delete From SalidaTransaccion Where IDTipoTransaccion Between 7400 And 7401; Delete From TipoTransaccion Where IDTipoTransaccion Between 7400 And 7401;" &
            " Delete From ClaseTipoTransaccion Where IDClaseTipoTransaccion = 7400; Delete From SubtipoRecepcion Where IDTipoRecepcion = 7400;" &
            " Delete From TipoRecepcion Where IDTipoRecepcion = 7400; Delete From Usuario Where IDUsuario = 'Q4USR'; Delete From VistaReporte Where IDUsuario = 'Q4USR'"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into ClaseTipoTransporte (IDClaseTipoTransporte, Nombre) Values (7400, 'Q4 Clase'); Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (7400, 7400, 'Q4 Tipo transporte');" &
                " Insert Into LineaTransporte (IDLineaTransporte, Nombre) Values (7400, 'Q4 Linea'); Insert Into ClaseUnidadTransporte (IDClaseUnidadTransporte, Nombre) Values (7400, 'Q4 Clase');" &
                " Insert Into ClaseTipoTransaccion (IDClaseTipoTransaccion, Nombre) Values (7400, 'Q4 Clase');" &
                " Insert Into TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) Values (7400, 7400, 'Q4 Transaccion A'), (7401, 7400, 'Q4 Transaccion B');" &
                " Insert Into SalidaTransaccion (IDTipoSalida, IDTipoTransaccion) Values (1, 7400);" &
                " Insert Into TipoRecepcion (IDTipoRecepcion, Nombre) Values (7400, 'Q4 Recepcion');" &
                " Insert Into SubtipoRecepcion (IDTipoRecepcion, IDSubtipoRecepcion, Nombre) Values (7400, 1, 'Q4 Subtipo B'), (7400, 2, 'Q4 Subtipo A');" &
                " Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Nombre, ApellidoPaterno) Values ('Q4USR', 1, 1, 'Q4 Usuario', 'Q4')")
            ' Units 7401 to 7411 free, 7412 assigned.
            For I As Integer = 1 To 12
                DB.EjecutaQuery("Insert Into UnidadTransporte (IDUnidadTransporte, IDTipoTransporte, IDEstadoUnidadTransporte, IDLineaTransporte, IDClaseUnidadTransporte, Nombre)" &
                    " Values (" & (7400 + I) & ", 7400, " & If(I = 12, 2, 1) & ", 7400, 7400, 'Q4 Unidad " & I.ToString("00") & "')")
            Next
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx?IDCitaTransporte=0&IDBodega=1&IDCompania=1&IDTipoRecepcion=1")
            Dim Url As String = N.Ventana("cmdUnidadTransporte", "txtIDTipoTransporte", "7400")
            Assert.Equal("/LORSANIX/Catalogos/comm_UnidadTransporte.aspx?TipoTransporteID=7400", Url)
            N.Abre(Url)
            Assert.Contains("Q4 Tipo transporte", N.Texto)
            Assert.Equal(10, N.Selecciones().Count)
            Assert.Equal("7401|Q4 Unidad 01", N.Selecciones()(0))
            N.Busca("Nombre", "Q4 Unidad 03")
            Assert.Equal({"7403|Q4 Unidad 03"}, N.Selecciones())
            N.Llena(N.Nombre("txtBusqueda"), "").Clic(N.Nombre("cmdAplicaFiltro"))
            N.LigaDelGrid(">")
            Assert.Equal({"7411|Q4 Unidad 11"}, N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_TipoTransaccion.aspx?ListaClaseTipoTransaccion=7400")
            Assert.Equal({"7400|Q4 Transaccion A", "7401|Q4 Transaccion B"}, N.Selecciones())
            N.Busca("Nombre", "Q4 Transaccion B")
            Assert.Equal({"7401|Q4 Transaccion B"}, N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_SalidaTransaccion.aspx")
            N.Busca("NombreTipoTransaccion", "Q4")
            Assert.Equal({"1|General|7400|Q4 Transaccion A"}, N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_SubtipoRecepcion.aspx?IDTipoRecepcion=7400")
            Assert.Contains("Q4 Recepcion", N.Texto)
            Assert.Equal({"1|Q4 Subtipo B", "2|Q4 Subtipo A"}, N.Selecciones())
            N.LigaDelGrid("Nombre")
            Assert.Equal({"2|Q4 Subtipo A", "1|Q4 Subtipo B"}, N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_Usuario.aspx")
            N.Busca("IDUsuario", "Q4")
            Assert.Equal({"Q4USR|Q4 Usuario"}, N.Selecciones())

            ' The guide hands its report name and the positions and headers of its columns.
            N.Abre("/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=Q4USR&NombreReporte=" & Reporte & "&Posiciones=0,1,2&NombreColumnas=Conjunto,Documento,Referencia")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal(3, Regex.Matches(N.Html, "chkVisible""[^>]*checked").Count)
            ' The box of position 1 cleared, the others left ticked as the browser posts them.
            Dim Casillas = Regex.Matches(N.Html, "name=""([^""]*chkVisible)""")
            N.Llena(Casillas(0).Groups(1).Value, "on").Llena(Casillas(1).Groups(1).Value, "").Llena(Casillas(2).Groups(1).Value, "on").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("completado con exito", N.Html)
            Assert.Equal("NO", DB.ObtienePrimerDato("Select Visible From VistaReporte Where IDUsuario = 'Q4USR' And NombreReporte = '" & Reporte & "' And Posicion = 1"))
            Assert.Equal(2, Regex.Matches(N.Html, "chkVisible""[^>]*checked").Count)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The transport-unit and reception sub-type look-ups opened without their type stop with
    ' the error page; a user search that matches nothing leaves the grid empty; the report view with
    ' every box cleared asks for at least one column and leaves the columns stored visible.
    <Fact>
    Public Sub TiposSinLlaveSinCoincidenciasYVistaSinColumnas()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From VistaReporte Where IDUsuario = 'Q4VISTA'"
        DB.EjecutaQuery(Limpia)
        Try
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/comm_UnidadTransporte.aspx")
            Assert.Contains("InvalidCastException", N.ErrorServidor)
            N.Abre("/LORSANIX/Catalogos/comm_SubtipoRecepcion.aspx")
            Assert.Contains("InvalidCastException", N.ErrorServidor)
            N.Abre("/LORSANIX/Catalogos/comm_Usuario.aspx")
            Assert.NotEmpty(N.Selecciones())
            N.Busca("IDUsuario", "Q4 Ninguno")
            Assert.Equal("", N.ErrorServidor)
            Assert.Empty(N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=Q4VISTA&NombreReporte=Q4&Posiciones=0,1&NombreColumnas=Conjunto,Documento")
            For Each Casilla As Match In Regex.Matches(N.Html, "name=""([^""]*chkVisible)""")
                N.Llena(Casilla.Groups(1).Value, "")
            Next
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("Seleccionar al menos una columna", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From VistaReporte Where IDUsuario = 'Q4VISTA' And Visible = 'NO'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The adjustments page opens the long-text editor on its observation with the text typed
    ' and the calendar on its start and end dates; the editor titles the field and hands its text
    ' back to the opener's field it names; the calendar lays out the month chosen from its first
    ' weekday and hands back the day clicked into the field it was opened for.
    <Fact>
    Public Sub TextoYCalendarioDesdeLosAjustes()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/MovimientoInterno/mi_Ajustes.aspx")
        Dim Texto As String = N.Ventana("cmdObservacion", "txtObservacion", "Q4 revisar tarima")
        Dim Inicio As String = N.Ventana("cmdFechaInicio")
        Assert.Equal("/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal", N.Ventana("cmdFechaFin"))
        N.Abre(Texto)
        Assert.Equal("", N.ErrorServidor)
        Assert.Matches("<h3><span id=""lblTitulo"">Observación</span></h3>", N.Html)
        Assert.Contains("Observación:", N.Texto)
        Assert.Matches("<textarea[^>]*>\s*Q4 revisar tarima</textarea>", N.Html)
        Assert.Matches("id=""lblCampo""[^>]*>txtObservacion<", N.Html)
        Assert.Contains("onclick=""return Acepta()""", N.Html)

        N.Abre(Inicio)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Campo=txtFechaInicial", Inicio)
        ' March 2030 begins on a Friday and has 31 days.
        N.Llena(N.Nombre("ddlAno"), "2030").Evento(N.Nombre("ddlAno"))
        N.Llena(N.Nombre("ddlMeses"), "Marzo").Evento(N.Nombre("ddlMeses"))
        Assert.Equal({"", "", "", "", "", "1", "2"}, Dias(N).GetRange(0, 7))
        Assert.Equal("31", Dias(N)(35))
        Assert.Equal("", Dias(N)(36))
        Assert.Contains("onclick=""return Dia(this)""><span id=""Label6"">1</span>", N.Html)
        ' A leap February ends on the 29th, the next year's on the 28th.
        N.Llena(N.Nombre("ddlAno"), "2028").Llena(N.Nombre("ddlMeses"), "Febrero").Evento(N.Nombre("ddlMeses"))
        Assert.Contains("29", Dias(N))
        N.Llena(N.Nombre("ddlAno"), "2029").Evento(N.Nombre("ddlAno"))
        Assert.Contains("28", Dias(N))
        Assert.DoesNotContain("29", Dias(N))
    End Sub

    ' The editor opened for a field it does not title (Nota2 titled, a name it does not know
    ' left blank) still hands its text back to that field.
    <Fact>
    Public Sub TextoSoloTitulaSusCampos()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Catalogos/comm_Texto.aspx?campoID=txtNota2&campoDesc=Q4")
        Assert.Contains("Nota2 txtNota2 Nota2: Q4", N.Texto)
        N.Abre("/LORSANIX/Catalogos/comm_Texto.aspx?campoID=txtQ4&campoDesc=Q4")
        Assert.Equal("", N.ErrorServidor)
        Assert.Matches("<h3><span id=""lblTitulo""></span></h3>", N.Html)
        Assert.Matches("id=""lblCampo""[^>]*>txtQ4<", N.Html)
    End Sub

    ' The calendar's 42 day cells in order (Label1 to Label42), "" where blank.
    Private Shared Function Dias(ByVal N As Navegador) As List(Of String)
        Dim Lista As New List(Of String)
        For I As Integer = 1 To 42
            Lista.Add(Regex.Match(N.Html, "<span id=""Label" & I & """>([^<]*)</span>").Groups(1).Value)
        Next
        Return Lista
    End Function
End Class
