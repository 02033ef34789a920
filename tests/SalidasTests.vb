Imports System.Text.RegularExpressions
Imports Xunit

' Outbound jobs (shipments, stock assignment, release, pick lists, web picking) through their pages, on
' the small shipment of DatosSalida with prefix T4, number 5400 and user T4USR.
Public Class SalidasTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T4USR"
    Private Shared ReadOnly Limpia As String = DatosSalida.BorraEmbarque("T4", 5400, Usuario) &
        "; Delete From Embarque Where IDEmbarque = 'T4EMB2'; Delete From DetalleEmbarque Where IDEmbarque = 'T4EMB2';" &
        " Delete From Estacion Where IDBodega = 1 And IDEstacion = 5400; Delete From EstacionUbicacion Where IDBodega = 1 And IDEstacion = 5400;" &
        " Delete From ConfiguracionSurtidoPC Where IDBodega = 1 And IDProducto = 'T4P';" &
        " Delete From Embarque Where IDEmbarque Like 'T4L%'; Delete From DetalleEmbarque Where IDEmbarque Like 'T4L%'"

    ' Runs Prueba on the shipment of DatosSalida (after Cambios, SQL on its rows), removing it after.
    Private Shared Sub ConEmbarque(ByVal Cambios As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        Try
            DB.EjecutaQuery(Limpia)
            DB.EjecutaQuery(DatosSalida.Embarque("T4", 5400, Usuario))
            If Cambios <> "" Then DB.EjecutaQuery(Cambios)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The document T4DS outside any shipment, current (from yesterday to next month) and its output
    ' type building shipments by hand; the shipment T4EMB removed.
    Private Const SinEmbarque As String =
        "Update DetalleSalida Set IDEmbarque = Null, IDDetalleEmbarque = Null, SecuenciaCarga = Null Where IDDocumentoSalida = 'T4DS';" &
        " Update DocumentoSalida Set FechaInicio = DateAdd(day, -1, GetDate()), FechaFin = DateAdd(day, 30, GetDate()) Where IDDocumentoSalida = 'T4DS';" &
        " Update ConfiguracionSurtido Set ArmadoEmbarque = 'SI' Where IDTipoSalida = 5400;" &
        " Delete From Embarque Where IDEmbarque = 'T4EMB'; Delete From DetalleEmbarque Where IDEmbarque = 'T4EMB'"

    ' The document T4DS outside any shipment with nothing assigned, its output type assigning stock
    ' by hand (the 10 pieces of pallet T4C1 free).
    Private Const SinAsignar As String = SinEmbarque &
        "; Update DetalleSalida Set CantidadAsignada = Null, IDEstadoAsignacion = 1 Where IDDocumentoSalida = 'T4DS';" &
        " Delete From DetalleAsignaExistencia Where IDDocumentoSalida = 'T4DS'; Update InventarioBodega Set Asignado = 0 Where IDBodega = 1 And IDProducto = 'T4P';" &
        " Update ConfiguracionSurtido Set AsignaExistencias = 'SI' Where IDTipoSalida = 5400"

    ' Runs Prueba with stock assignment on for company 1 (ConfiguracionCompania) and assigning quality
    ' A stock in warehouse 1 (ConfiguracionBodegaCompania), both restored after.
    Private Shared Sub ConAsignacion(ByVal DB As DBNew_Class, ByVal Prueba As Action)
        Dim Asigna As String = DB.ObtienePrimerDato("Select AsignaExistencias From ConfiguracionCompania Where IDCompania = 1")
        Dim Calidad As String = DB.ObtienePrimerDato("Select EstadoCalidadAsignaExistencia From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1")
        Try
            DB.EjecutaQuery("Update ConfiguracionCompania Set AsignaExistencias = 'SI' Where IDCompania = 1;" &
                " Update ConfiguracionBodegaCompania Set EstadoCalidadAsignaExistencia = 'A' Where IDBodega = 1 And IDCompania = 1")
            Prueba()
        Finally
            DB.EjecutaQuery("Update ConfiguracionCompania Set AsignaExistencias = '" & Asigna & "' Where IDCompania = 1;" &
                " Update ConfiguracionBodegaCompania Set EstadoCalidadAsignaExistencia = '" & Calidad & "' Where IDBodega = 1 And IDCompania = 1")
        End Try
    End Sub

    ' Opens the page Liga of the physical-handling menu for warehouse 1, ticks T4DS and clicks Boton:
    ' the page says Exito.
    Private Shared Sub MarcaYProcesa(ByVal N As Navegador, ByVal Liga As String, ByVal Boton As String, ByVal Exito As String)
        N.DesdeMenu("men_IndexManejoFisico", Liga)
        N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        N.Llena(EnFila(N, "T4REF", "chkSelecciona"), "on").Clic(N.Nombre(Boton))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.True(N.Html.Contains(Exito), Aviso(N))
    End Sub

    ' Follows the transport menu to its shipment sub-menu and its image Imagen, which leads to Pagina,
    ' and lists warehouse 1 there (its button Boton).
    Private Shared Function DesdeEmbarques(ByVal Imagen As String, ByVal Pagina As String, ByVal Boton As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.Abre("/LORSANIX/Menu/men_IndexTransporte.aspx").ClicImagen("ImgEmbarque").ClicImagen(Imagen)
        Assert.Contains(Pagina, N.Pagina)
        N.Llena(N.Nombre("txtBodegaID"), "1").Clic(N.Nombre(Boton))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The last message the page shows (its errors come this way).
    Private Shared Function Aviso(ByVal N As Navegador) As String
        Return Regex.Match(N.Html, "<script[^>]*>[\s\S]{0,3000}?</script>", RegexOptions.RightToLeft).Value
    End Function

    ' The posted name of the grid control whose id is Id in the row whose text holds Texto.
    Private Shared Function EnFila(ByVal N As Navegador, ByVal Texto As String, ByVal Id As String) As String
        For Each Fila As Match In Regex.Matches(N.Html, "<tr\b[\s\S]*?</tr>")
            If Fila.Value.Contains(Texto) Then
                Dim M As Match = Regex.Match(Fila.Value, "name=""([^""]*\$" & Id & ")""")
                If M.Success Then Return M.Groups(1).Value
                M = Regex.Match(Fila.Value, "__doPostBack\(&#39;([^&]*)&#39;|__doPostBack\('([^']*)'")
                If M.Success Then Return M.Groups(1).Value & M.Groups(2).Value
            End If
        Next
        Throw New Exception("No hay fila con " & Texto & " en " & N.Pagina & " " & Aviso(N) & N.Texto)
    End Function

    ' From the transport menu's shipment sub-menu, a new shipment of type 1 in warehouse 1:
    ' its header, a second detail line added (Borrar stays off with no line selected) and deleted,
    ' the detail's inquiry page, the document T4DS added to detail 1 and taken out again (assembly
    ' report and products on the way), the header's inquiry page, the header changed and deleted.
    <Fact>
    Public Sub ArmadoDeEmbarque()
        If EnOtroDominio() Then Return
        ConEmbarque(SinEmbarque,
            Sub(DB)
                Dim N As Navegador = DesdeEmbarques("ImgArmadoEmbarque", "sld_Embarques.aspx", "cmdAplicaFiltro")
                N.Abre(N.Destino("cmdNew"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Con Unidad", N.Texto)
                ' The type's link takes the warehouse chosen in ddlBodega (its onclick adds it).
                N.Abre(Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "href=""([^""]*sld_ArmaEmbarqueHea\.aspx\?IDEmbarque=0[^""]*IDTipoEmbarque=1&[^""]*)""").Groups(1).Value) & "1")
                Assert.Equal("", N.ErrorServidor)
                N.Acepta("txtEmbarque", "T4EMB2")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("sld_DetalleEmbarque.aspx?EmbarqueID=T4EMB2&BodegaID=1&TipoEmbarqueID=1", N.Pagina)
                Assert.Equal("1|1", DB.ObtienePrimerDato("Select Concat(E.IDTipoEmbarque, '|', D.IDEstadoEmbarque) From Embarque E Join DetalleEmbarque D On D.IDEmbarque = E.IDEmbarque Where E.IDEmbarque = 'T4EMB2' And D.IDDetalleEmbarque = 1"))

                ' A second line, then deleted from the grid.
                N.Acepta("txtDetalleEmbarque", "2", "txtTipoAgrupacionID", "1", "txtPlacas", "T4-PLACA")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("T4-PLACA", DB.ObtienePrimerDato("Select Placas From DetalleEmbarque Where IDEmbarque = 'T4EMB2' And IDDetalleEmbarque = 2"))
                Assert.Matches("<input[^>]*id=""cmdBorrar""[^>]*disabled", N.Html)
                N.Evento(EnFila(N, "T4-PLACA", "Seleccionar"))
                Assert.Equal("2", N.Valor("txtDetalleEmbarque"))
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleEmbarque Where IDEmbarque = 'T4EMB2' And IDDetalleEmbarque = 2"))

                ' The detail's inquiry page, then the document added to line 1.
                Dim Detalles As String = "/LORSANIX/" & N.Pagina
                N.Sigue("sld_DetalleEmbarqueDet.aspx?IDEmbarque=T4EMB2&amp;DetalleID=1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Consolidado", N.Valor("txtNombreTipoAgrupacion"))
                Assert.Equal("/LORSANIX/Salidas/sld_DetalleEmbarque.aspx?EmbarqueID=T4EMB2&BodegaID=1&TipoEmbarqueID=1", N.Valor("txtUrl"))
                N.Abre(Detalles).Sigue("sld_ArmaEmbarqueDet.aspx?EmbarqueID=T4EMB2&amp;DetalleEmbarqueID=1")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(EnFila(N, "T4REF", "chkAgrega"), "on").Clic(N.Nombre("cmdAgrega"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("T4EMB2|1", DB.ObtienePrimerDato("Select Concat(IDEmbarque, '|', IDDetalleEmbarque) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                Dim Armado As String = "/LORSANIX/" & N.Pagina
                N.Abre(N.Ventana("cmdReporteArmado"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("T4P", N.Texto)
                N.Abre("/LORSANIX/Salidas/sld_EmbarquesDetProductos.aspx?IDEmbarque=T4EMB2&IDDetalleEmbarque=1")
                Assert.Contains("T4REF", N.Texto)
                N.Abre(Armado)
                N.Evento(EnFila(N, "T4REF", "Quitar"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("", DB.ObtienePrimerDato("Select Coalesce(IDEmbarque, '') From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))

                ' The header's inquiry page from the list, then the header changed and deleted.
                N.Abre("/LORSANIX/Salidas/sld_Embarques.aspx?BodegaID=1").Sigue("sld_EmbarquesDet.aspx?IDDocumento=T4EMB2")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Con Unidad", N.Valor("txtTipoEmbarqueDesc"))
                Assert.Equal("/LORSANIX/Salidas/sld_Embarques.aspx?BodegaID=1", N.Valor("txtUrl"))
                N.Abre(N.Valor("txtUrl")).Sigue("sld_ArmaEmbarqueHea.aspx?IDEmbarque=T4EMB2")
                N.Acepta("txtObs", "Embarque T4")
                Assert.Equal("Embarque T4", DB.ObtienePrimerDato("Select Observacion From Embarque Where IDEmbarque = 'T4EMB2'"))
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Contains("sld_Embarques.aspx", N.Pagina)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Embarque Where IDEmbarque = 'T4EMB2'"))
            End Sub)
    End Sub

    ' A role without the shipments permission (1.1.4) that opens the products of a shipment
    ' detail goes to the access-denied page, as on the shipment's other inquiry pages.
    <Fact>
    Public Sub ProductosDelEmbarqueSinPermisoLlevaAAccesoInvalido()
        If EnOtroDominio() Then Return
        ConEmbarque("",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.PonSesion("Rol", 999L)
                N.Abre("/LORSANIX/Salidas/sld_EmbarquesDetProductos.aspx?IDEmbarque=T4EMB&IDDetalleEmbarque=1")
                Assert.Equal("Personal/prs_InvalidAccess.aspx", N.Pagina)
            End Sub)
    End Sub

    ' Shipments T4L01 to T4L11 of warehouse 1, each with a scheduled line (state 2).
    Private Shared ReadOnly Programados As String =
        DatosPrueba.Filas("Embarque", "IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque", 1, 11, Function(n) "'T4L" & n.ToString("00") & "', 1, 1, 1") &
        DatosPrueba.Filas("DetalleEmbarque", "IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDTipoAgrupacion, IDBodega", 1, 11, Function(n) "'T4L" & n.ToString("00") & "', 1, 2, 1, 1")

    ' The shipments being built in warehouse 1 (T4L01 to T4L11, each with a scheduled
    ' line) are searched by their key, sorted and paged; a picking date typed in the wrong format
    ' is not searched.
    <Fact>
    Public Sub ListaDeEmbarquesBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        ConEmbarque(Programados,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Salidas/sld_Embarques.aspx?BodegaID=1")
                ListaYABC.BuscaOrdenaYPagina(N, "IDEmbarque", "T4L", "IDEmbarque", "T4L", Clics:=1)
                ListaYABC.Busca(N, "FechaSurtido", "31-31-2024")
                Assert.Contains("El formato de la fecha de surtido es incorrecto", N.Html)
            End Sub)
    End Sub

    ' A header whose picking date falls after its delivery date is refused and not saved;
    ' adding documents with none ticked only asks for one.
    <Fact>
    Public Sub ArmadoPideFechasEnOrdenYUnDocumento()
        If EnOtroDominio() Then Return
        ConEmbarque(SinEmbarque,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Salidas/sld_ArmaEmbarqueHea.aspx?IDEmbarque=0&IDCompania=1&IDTipoEmbarque=1&NombreTipoEmbarque=Con%20Unidad&IDBodega=1")
                N.Acepta("txtEmbarque", "T4EMB2", "txtFechaSurtido", "10/03/2024", "txtFechaEntrega", "09/03/2024")
                Assert.Contains("La fecha de surtido debe ser menor o igual a la fecha de entrega", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Embarque Where IDEmbarque = 'T4EMB2'"))
                DB.EjecutaQuery("Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque) Values ('T4EMB2', 1, 1, 1);" &
                    " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDTipoAgrupacion, IDBodega) Values ('T4EMB2', 1, 1, 1, 1)")
                N.Abre("/LORSANIX/Salidas/sld_ArmaEmbarqueDet.aspx?EmbarqueID=T4EMB2&DetalleEmbarqueID=1&BodegaID=1&TipoEmbarqueID=1")
                Assert.Contains("T4REF", N.Texto)
                N.Clic(N.Nombre("cmdAgrega"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Seleccionar al menos un documento de salida", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select Coalesce(IDEmbarque, '') From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
            End Sub)
    End Sub

    ' A shipment line already being picked (state 4) is neither changed from the detail list
    ' nor given documents: its assembly page sends the user back to the list.
    <Fact>
    Public Sub DetalleEnSurtidoNoSeModifica()
        If EnOtroDominio() Then Return
        ConEmbarque("Update DetalleEmbarque Set IDEstadoEmbarque = 4 Where IDEmbarque = 'T4EMB'",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Salidas/sld_DetalleEmbarque.aspx?EmbarqueID=T4EMB&BodegaID=1&TipoEmbarqueID=1")
                Assert.Equal("", N.ErrorServidor)
                N.Evento(EnFila(N, "Surtiendo", "Seleccionar"))
                Assert.Contains("No se puede modificar el detalle de embarque porque esta surtiendose", N.Html)
                Assert.DoesNotContain("value=""Modificar""", N.Html)
                N.Abre("/LORSANIX/Salidas/sld_ArmaEmbarqueDet.aspx?EmbarqueID=T4EMB&DetalleEmbarqueID=1&BodegaID=1&TipoEmbarqueID=1")
                Assert.Contains("sld_DetalleEmbarque.aspx?EmbarqueID=T4EMB", N.Pagina)
            End Sub)
    End Sub

    ' From the physical-handling menu, warehouse 1's unassigned document T4DS (its lines on
    ' the detail page) gets its 10 pieces assigned, then from the unassignment pages its line is
    ' released again.
    <Fact>
    Public Sub AsignacionYDesasignacionDeExistencias()
        If EnOtroDominio() Then Return
        ConEmbarque(SinAsignar,
            Sub(DB) ConAsignacion(DB,
                Sub()
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    N.DesdeMenu("men_IndexManejoFisico", "Asignación de existencias")
                    N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    N.Sigue("asg_AsignacionExistenciaDet.aspx?documentoSalidaID=T4DS")
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains("T4P", N.Texto)
                    MarcaYProcesa(N, "Asignación de existencias", "cmdAsigna", "Exito en el proceso de asignación de existencias")
                    Assert.Equal("10|2", DB.ObtienePrimerDato("Select Concat(CantidadAsignada, '|', IDEstadoAsignacion) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                    Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(CantidadAsignada) From DetalleAsignaExistencia Where IDDocumentoSalida = 'T4DS'"))

                    N.DesdeMenu("men_IndexManejoFisico", "Desasignación de existencias")
                    N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    N.Sigue("asg_DesAsignacionExistenciaDet.aspx?DocumentoSalidaID=T4DS")
                    Assert.Equal("", N.ErrorServidor)
                    N.Llena(EnFila(N, "T4P", "chkDesasigna"), "on").Clic(N.Nombre("cmdDesasigna"))
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Assert.True(N.Html.Contains("Exito en el proceso de desasignación de existencias"), Aviso(N))
                    Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleAsignaExistencia Where IDDocumentoSalida = 'T4DS'"))
                    Assert.Equal("0|1", DB.ObtienePrimerDato("Select Concat(Coalesce(CantidadAsignada, 0), '|', IDEstadoAsignacion) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                End Sub))
    End Sub

    ' With T4DS's output type assigning stock but building no shipment, accepting the
    ' unassigned document on its picking page assigns its 10 pieces and keeps them.
    <Fact>
    Public Sub SurtidoDeDocumentoSoloAsignaExistencias()
        If EnOtroDominio() Then Return
        ConEmbarque(SinAsignar & "; Update ConfiguracionSurtido Set ArmadoEmbarque = 'NO' Where IDTipoSalida = 5400",
            Sub(DB) ConAsignacion(DB,
                Sub()
                    Dim N As Navegador = Navegador.Firmado(Usuario).Abre("/LORSANIX/Salidas/sld_SurtidoDocumentoSalidaDet.aspx?IDDocumentoSalida=T4DS")
                    Assert.Equal("", N.ErrorServidor)
                    N.Clic(N.Nombre("cmdAceptar"))
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Assert.Equal("10|2", DB.ObtienePrimerDato("Select Concat(CantidadAsignada, '|', IDEstadoAsignacion) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                End Sub))
    End Sub

    ' With its shipment line being picked (state 3, a finished picking task of T4USR), the
    ' assigned document T4DS is not offered for stock release.
    <Fact>
    Public Sub DesasignacionNoOfreceDocumentoEnSurtido()
        If EnOtroDominio() Then Return
        ConEmbarque("Update DetalleEmbarque Set IDEstadoEmbarque = 3 Where IDEmbarque = 'T4EMB';" &
                    " Insert Into DetalleTareaSurtido (IDTarea, IDBodega, IDCompania, IDEstadoTarea, IDUsuario, IDEmbarque, IDDetalleEmbarque) Values ('K5T1', 1, 1, 5, 'T4USR', 'T4EMB', 1)",
            Sub(DB) ConAsignacion(DB,
                Sub()
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    N.DesdeMenu("men_IndexManejoFisico", "Desasignación de existencias")
                    N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAceptar"))
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Assert.DoesNotContain("DocumentoSalidaID=T4DS", N.Html)
                End Sub))
    End Sub

    ' Assigning with no document ticked only asks for one; a whole-document back order (type
    ' 1) asking 20 pieces when 10 are in stock gets nothing and stays listed to assign.
    <Fact>
    Public Sub AsignacionPideUnDocumentoYNoPasaDeLaExistencia()
        If EnOtroDominio() Then Return
        ConEmbarque(SinAsignar & "; Update DetalleSalida Set CantidadRequerida = 20 Where IDDocumentoSalida = 'T4DS'",
            Sub(DB) ConAsignacion(DB,
                Sub()
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    N.Abre("/LORSANIX/Salidas/asg_AsignacionExistencia.aspx")
                    N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAceptar"))
                    N.Clic(N.Nombre("cmdAsigna"))
                    Assert.Contains("Seleccionar al menos un documento de salida", N.Html)
                    Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoAsignacion From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                    N.Llena(EnFila(N, "T4REF", "chkSelecciona"), "on").Clic(N.Nombre("cmdAsigna"))
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Assert.Equal("0|1", DB.ObtienePrimerDato("Select Concat(Coalesce(CantidadAsignada, 0), '|', IDEstadoAsignacion) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                    Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleAsignaExistencia Where IDDocumentoSalida = 'T4DS'"))
                    Assert.Contains("T4REF", N.Texto)
                End Sub))
    End Sub

    ' With warehouse 1 assigning by internal lot, the lot assignment splits T4DS's base line
    ' (subdetail 1) into a subdetail of lot T4L for the 10 pieces of pallet T4C1; the lot
    ' unassignment joins them back into the base line.
    <Fact>
    Public Sub AsignacionYDesasignacionDeLote()
        If EnOtroDominio() Then Return
        ConEmbarque(SinEmbarque & "; Update DetalleSalida Set IDSubDetalleSalida = 1 Where IDDocumentoSalida = 'T4DS'",
            Sub(DB)
                Dim Lote As String = DB.ObtienePrimerDato("Select LoteAsignaExistencia From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1")
                Dim Calidad As String = DB.ObtienePrimerDato("Select EstadoCalidadAsignaExistencia From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1")
                Try
                    DB.EjecutaQuery("Update ConfiguracionBodegaCompania Set LoteAsignaExistencia = 'LoteInterno', EstadoCalidadAsignaExistencia = 'A' Where IDBodega = 1 And IDCompania = 1")
                    Dim N As Navegador = Navegador.Firmado(Usuario)
                    MarcaYProcesa(N, "Asignación de lote", "cmdAsigna", "Exito en el proceso de asignación de lote")
                    Assert.Equal("0", DB.ObtienePrimerDato("Select Round(CantidadRequerida, 0) From DetalleSalida Where IDDocumentoSalida = 'T4DS' And IDSubDetalleSalida = 1"))
                    Assert.Equal("10|T4L", DB.ObtienePrimerDato("Select Concat(Round(CantidadRequerida, 0), '|', Lote) From DetalleSalida Where IDDocumentoSalida = 'T4DS' And IDSubDetalleSalida = 2"))

                    MarcaYProcesa(N, "Desasignación de lote", "cmdAsigna", "Exito en el proceso de desasignación de lote")
                    Assert.Equal("1|10", DB.ObtienePrimerDato("Select Concat(Count(*), '|', Round(Sum(CantidadRequerida), 0)) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                Finally
                    DB.EjecutaQuery("Update ConfiguracionBodegaCompania Set LoteAsignaExistencia = '" & Lote & "', EstadoCalidadAsignaExistencia = '" & Calidad & "' Where IDBodega = 1 And IDCompania = 1")
                End Try
            End Sub)
    End Sub

    ' Opens sld_LiberacionSurtido for T4EMB/1 as its list links it.
    Private Shared Function AbreLiberacion() As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.Abre("/LORSANIX/Salidas/sld_LiberacionSurtido.aspx?embarqueID=T4EMB&detalleEmbarqueID=1&tipoEmbarqueID=1&BodegaID=1")
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Releases T4EMB/1 from its sld_LiberacionSurtido as it stands.
    Private Shared Function Libera() As Navegador
        Dim N As Navegador = AbreLiberacion()
        N.Clic(N.Nombre("cmdGenerarSurtido"))
        Assert.True(N.Html.Contains("Liberacion de surtido completado con exito"), Aviso(N))
        Return N
    End Function

    ' From the transport menu's shipment sub-menu, the releasable shipment T4EMB/1 of
    ' warehouse 1 (grouped as consolidated) is released grouped by sequence instead, with the first
    ' load sequence type (the page then lists its destinations), destination T4D given load
    ' sequence 7: the line is released (state 3) at dock 5400, now occupied, with that sequence and
    ' its picking task made.
    <Fact>
    Public Sub LiberacionPorSecuenciaDeCarga()
        If EnOtroDominio() Then Return
        ConEmbarque("",
            Sub(DB)
                Dim N As Navegador = DesdeEmbarques("ImgLiberacionSurtido", "sld_LiberacionEmbarques.aspx", "cmdAceptar")
                N.Sigue("sld_LiberacionSurtido.aspx?embarqueID=T4EMB&amp;detalleEmbarqueID=1")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("ddlTipoAgrupacion"), "2").Evento(N.Nombre("ddlTipoAgrupacion"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("ddlTipoSecuenciaCarga"), "1").Evento(N.Nombre("ddlTipoSecuenciaCarga"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(EnFila(N, "Tienda Norte", "txtSecuenciaCarga"), "7").Clic(N.Nombre("cmdGenerarSurtido"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.True(N.Html.Contains("Liberacion de surtido completado con exito"), Aviso(N))
                Assert.Equal("3|2|1|5400", DB.ObtienePrimerDato("Select Concat(IDEstadoEmbarque, '|', IDTipoAgrupacion, '|', IDTipoSecuenciaCarga, '|', IDAnden) From DetalleEmbarque Where IDEmbarque = 'T4EMB' And IDDetalleEmbarque = 1"))
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoAnden From Anden Where IDBodega = 1 And IDAnden = 5400"))
                Assert.Equal("7", DB.ObtienePrimerDato("Select SecuenciaCarga From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                Assert.Equal("10", DB.ObtienePrimerDato("Select Round(Sum(CantidadRequerida), 0) From DetalleTareaSurtido Where IDEmbarque = 'T4EMB'"))
            End Sub)
    End Sub

    ' The shipment's transport unit 5400 (assigned) cleared on the release page is released
    ' with the shipment and set back to unassigned (state 1).
    <Fact>
    Public Sub LiberacionSinUnidadLiberaLaUnidadAnterior()
        If EnOtroDominio() Then Return
        Dim Unidad As String = "Delete From UnidadTransporte Where IDUnidadTransporte = 5400; Delete From TipoTransporte Where IDTipoTransporte = 5400; Delete From LineaTransporte Where IDLineaTransporte = 5400"
        ConEmbarque(Unidad & "; Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (5400, 1, 'Tipo T4'); Insert Into LineaTransporte (IDLineaTransporte, Nombre) Values (5400, 'Linea T4');" &
            " Insert Into UnidadTransporte (IDUnidadTransporte, IDTipoTransporte, IDEstadoUnidadTransporte, IDLineaTransporte, IDClaseUnidadTransporte, Nombre, Placas, Refrigerador) Values (5400, 5400, 2, 5400, 8, 'Camion T4', 'T4-1', 'NO');" &
            " Update DetalleEmbarque Set IDUnidadTransporte = 5400 Where IDEmbarque = 'T4EMB'",
            Sub(DB)
                Try
                    Dim N As Navegador = AbreLiberacion()
                    N.Llena(N.Nombre("txtUnidadID"), "").Clic(N.Nombre("cmdGenerarSurtido"))
                    Assert.True(N.Html.Contains("Liberacion de surtido completado con exito"), Aviso(N))
                    Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoUnidadTransporte From UnidadTransporte Where IDUnidadTransporte = 5400"))
                Finally
                    DB.EjecutaQuery(Unidad)
                End Try
            End Sub)
    End Sub

    ' With T4P picked on the PC and its code also used by another company (4700), the release
    ' makes picking tasks for the 10 pieces assigned, not for 10 per company.
    <Fact>
    Public Sub LiberacionConPesoNoSumaElProductoDeOtraCompania()
        If EnOtroDominio() Then Return
        Dim OtraCompania As String = "Delete From Producto Where IDCompania = 4700 And IDProducto = 'T4P'"
        ConEmbarque(SurtidoEnPC & "; " & OtraCompania & "; Insert Into Producto (IDCompania, IDProducto, Nombre, ProductoActivo) Values (4700, 'T4P', 'Aceite K1', 'ACTIVO')",
            Sub(DB)
                Try
                    Libera()
                    Assert.Equal("10", DB.ObtienePrimerDato("Select Round(Sum(CantidadRequerida), 0) From DetalleTareaSurtido Where IDEmbarque = 'T4EMB'"))
                Finally
                    DB.EjecutaQuery(OtraCompania)
                End Try
            End Sub)
    End Sub

    ' The releasable shipments of warehouse 1 (T4L01 to T4L11, scheduled) sorted by shipment
    ' descending keep that order when paged: T4L11 on the first page, T4L01 on the second. Moved to
    ' warehouse 5400, that warehouse's list (as linked with its BodegaID) still lists them when sorted.
    <Fact>
    Public Sub ListaDeLiberacionOrdenaYPagina()
        If EnOtroDominio() Then Return
        ConEmbarque("Delete From Embarque Where IDEmbarque = 'T4EMB'; Delete From DetalleEmbarque Where IDEmbarque = 'T4EMB';" & Programados,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Salidas/sld_LiberacionEmbarques.aspx?BodegaID=1")
                Assert.Contains("Registros: 11", N.Texto)
                ListaYABC.ClicEnGrid(N, "IDEmbarque")
                Assert.True(N.Texto.IndexOf("T4L11") < N.Texto.IndexOf("T4L01"), N.Texto)
                N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
                Assert.Contains("T4L11", N.Texto)
                Assert.DoesNotContain("T4L01", N.Texto)
                ListaYABC.ClicEnGrid(N, "2")
                Assert.Contains("T4L01", N.Texto)
                Assert.DoesNotContain("T4L11", N.Texto)
                DB.EjecutaQuery("Update Embarque Set IDBodega = 5400 Where IDEmbarque Like 'T4L%';" &
                    " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('T4USR', 5400, 1, 'SI')")
                N.Abre("/LORSANIX/Salidas/sld_LiberacionEmbarques.aspx?BodegaID=5400")
                ListaYABC.ClicEnGrid(N, "IDEmbarque")
                Assert.Contains("T4L11", N.Texto)
            End Sub)
    End Sub

    ' A dock with no location is refused and the shipment stays scheduled; a shipment line
    ' already being picked is no longer listed to release, and releasing it from its page is refused.
    <Fact>
    Public Sub LiberacionPideAndenConUbicacionYNoRepiteSurtido()
        If EnOtroDominio() Then Return
        ConEmbarque("",
            Sub(DB)
                Dim N As Navegador = AbreLiberacion()
                N.Llena(N.Nombre("txtAndenID"), "5499").Clic(N.Nombre("cmdGenerarSurtido"))
                Assert.True(N.Html.Contains("Falta ubicacion en la bodega 1, anden 5499"), Aviso(N))
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'T4EMB' And IDDetalleEmbarque = 1"))
                DB.EjecutaQuery("Update DetalleEmbarque Set IDEstadoEmbarque = 4 Where IDEmbarque = 'T4EMB'")
                N.Abre("/LORSANIX/Salidas/sld_LiberacionEmbarques.aspx?BodegaID=1")
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("T4EMB", N.Texto)
                N = AbreLiberacion()
                N.Clic(N.Nombre("cmdGenerarSurtido"))
                Assert.True(N.Html.Contains("El embarque T4EMB ya se encuentra surtiendo"), Aviso(N))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleTareaSurtido Where IDEmbarque = 'T4EMB'"))
            End Sub)
    End Sub

    ' A shipment whose product T4P has no picking criterion is not released: the page names
    ' the product and the line stays scheduled (state 2).
    <Fact>
    Public Sub LiberacionPideCriterioDeSurtido()
        If EnOtroDominio() Then Return
        ConEmbarque("Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = 'T4P'",
            Sub(DB)
                Dim N As Navegador = AbreLiberacion()
                N.Clic(N.Nombre("cmdGenerarSurtido"))
                Assert.True(N.Html.Contains("no tienen configuración en criterio surtido: T4P"), Aviso(N))
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'T4EMB' And IDDetalleEmbarque = 1"))
            End Sub)
    End Sub

    ' Station 5400 of warehouse 1 over the pallet's location 5401, and the product's storage class 2
    ' (one the class list offers).
    Private Const ConEstacion As String =
        "Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (1, 5400, 'Estacion T4'); Insert Into EstacionUbicacion (IDBodega, IDEstacion, IDUbicacion) Values (1, 5400, 5401);" &
        " Update DefinicionAlmacenaje Set IDClaseDefinicionAlmacenaje = 2 Where IDDefinicionAlmacenaje = 5400"

    ' Opens the page Liga of the physical-handling menu and applies its filter for warehouse 1 (and
    ' the fields Campos: id, value, ...).
    Private Shared Function Filtra(ByVal N As Navegador, ByVal Liga As String, ByVal ParamArray Campos As String()) As Navegador
        N.DesdeMenu("men_IndexManejoFisico", Liga)
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), "1")
        For i As Integer = 0 To Campos.Length - 1 Step 2
            N.Llena(N.Nombre(Campos(i)), Campos(i + 1))
        Next
        N.Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Return N
    End Function

    ' Once T4EMB/1 is released at dock 5400, the pick list of the dock shows its task (10
    ' of T4P, with totals), the pending picks of the dock its document, and the pending picks by
    ' station (tasks without station included) the shipment, whose picking report lists the task.
    <Fact>
    Public Sub VistasDeSurtidoDelEmbarqueLiberado()
        If EnOtroDominio() Then Return
        ConEmbarque(ConEstacion,
            Sub(DB)
                Dim N As Navegador = Libera()
                Filtra(N, "Lista de surtido", "txtIDAnden", "5400")
                Assert.Contains("T4P Aceite 10", N.Texto)
                Assert.Contains("Total:", N.Texto)
                Filtra(N, "Surtido pendiente por andén", "txtIDAnden", "5400")
                Assert.Contains("T4DS T4REF T4D Tienda Norte T4P Aceite", N.Texto)
                Filtra(N, "Surtido pendiente por estación", "chkEstacion", "on")
                N.Sigue("sld_ReporteSurtido.aspx?EmbarqueID=T4EMB&amp;DetalleEmbarqueID=1&amp;BodegaID=1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("T4P Aceite 10", N.Texto)
            End Sub)
    End Sub

    ' Asking for chosen storage classes (pending by dock) or chosen stations (pending by
    ' station) with none chosen lists nothing and says what is missing.
    <Fact>
    Public Sub VistasPorSeleccionPidenUnaSeleccion()
        If EnOtroDominio() Then Return
        ConEmbarque(ConEstacion,
            Sub(DB)
                Dim N As Navegador = Libera()
                Filtra(N, "Surtido pendiente por andén", "txtIDAnden", "5400", "rblOpcion", "1")
                Assert.Contains("Falta seleccionar una clase", N.Html)
                Assert.DoesNotContain("T4REF", N.Texto)
                Filtra(N, "Surtido pendiente por estación", "chkEstacion", "on", "rblOpcion", "1")
                Assert.Contains("Falta seleccionar una estacion", N.Html)
                Assert.DoesNotContain("Tienda Norte", N.Texto)
            End Sub)
    End Sub

    ' In a warehouse with no stations, the pending picks by station (all stations) list the
    ' released shipment.
    <Fact>
    Public Sub VistaPorEstacionSinEstacionesListaElEmbarque()
        If EnOtroDominio() Then Return
        ConEmbarque("",
            Sub(DB)
                Dim N As Navegador = Libera()
                Filtra(N, "Surtido pendiente por estación")
                Assert.Contains("T4EMB", N.Texto)
            End Sub)
    End Sub

    ' Product T4P picked on the PC in warehouse 1: its release leaves the picking task in manual
    ' process (state 12).
    Private Const SurtidoEnPC As String = "Insert Into ConfiguracionSurtidoPC (IDBodega, IDCompania, IDProducto) Values (1, 1, 'T4P')"

    ' Opens the released T4EMB/1 from the shipments pending picking by document.
    Private Shared Function SurtidoPorDocumento() As Navegador
        Dim N As Navegador = Libera()
        N.DesdeMenu("men_IndexManejoFisico", "Surtido de embarques por documento")
        N.Llena(N.Nombre("txtBodegaID"), "1").Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        N.Sigue("sld_SurtidoDetalleSalida.aspx?embarqueID=T4EMB&amp;detalleEmbarqueID=1")
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The shipment released with T4P picked on the PC is pending picking by document; 6 of
    ' its 10 pieces are registered as picked, then the line's picking is closed (confirmed): its task
    ' ends (state 13) with the 6 picked and the line leaves the list.
    <Fact>
    Public Sub SurtidoPorDocumentoRegistraYCierra()
        If EnOtroDominio() Then Return
        ConEmbarque(SurtidoEnPC,
            Sub(DB)
                Dim N As Navegador = SurtidoPorDocumento()
                Assert.Equal("10", N.Valor(EnFila(N, "T4REF", "txtCantidad")))
                N.Llena(EnFila(N, "T4REF", "txtCantidad"), "6").Llena(EnFila(N, "T4REF", "chkSelect"), "on").Clic(N.Nombre("cmdRegistraSurtido"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.True(N.Html.Contains("Surtido de producto completado con exito"), Aviso(N))
                Assert.Equal("6", DB.ObtienePrimerDato("Select Round(CantidadSurtida, 0) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                N.Evento(EnFila(N, "T4REF", "Cerrar"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtConfirma"), "SI").Evento("")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.True(N.Html.Contains("Cierre de surtido de producto completado con exito"), Aviso(N))
                Assert.Equal("13|6", DB.ObtienePrimerDato("Select Concat(IDEstadoTarea, '|', Round(CantidadSurtida, 0)) From DetalleTareaSurtido Where IDEmbarque = 'T4EMB'"))
                Assert.DoesNotContain("T4REF", N.Texto)
                N.Clic(N.Nombre("cmdRegistraSurtido"))
                Assert.Contains("Seleccionar al menos un producto", N.Html)
                Assert.DoesNotContain("Cierre de surtido de producto completado con exito", N.Html)
            End Sub)
    End Sub

    ' Registering with no line ticked only asks for one; registering more than the line asks
    ' (11 of 10) is refused and nothing is picked.
    <Fact>
    Public Sub SurtidoPorDocumentoPideLineaYNoPasaDeLoRequerido()
        If EnOtroDominio() Then Return
        ConEmbarque(SurtidoEnPC,
            Sub(DB)
                Dim N As Navegador = SurtidoPorDocumento()
                N.Clic(N.Nombre("cmdRegistraSurtido"))
                Assert.Contains("Seleccionar al menos un producto", N.Html)
                N.Llena(EnFila(N, "T4REF", "txtCantidad"), "11").Llena(EnFila(N, "T4REF", "chkSelect"), "on").Clic(N.Nombre("cmdRegistraSurtido"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("No se puede surtir mas de la cantidad requerida o asignada para el detalle de salida", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Round(Coalesce(CantidadSurtida, 0), 0) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
            End Sub)
    End Sub

    ' Once the automatic processor has given the released shipment's task its location, the
    ' shipment is pending by pick list (reached from the menu); registering with no task ticked only
    ' asks for one, and taking 20 when pallet T4C1 holds 10 picks those 10, refuses the rest (no more
    ' product in the location) and hands the task back to be done (state 4).
    <Fact>
    Public Sub SurtidoPorListaPideTareaYNoPasaDelConjunto()
        If EnOtroDominio() Then Return
        ConEmbarque("",
            Sub(DB) DatosSalida.ConEquipoWeb(DB, 5400,
                Sub()
                    Dim N As Navegador = Libera()
                    Dim Procesador As New Salida_Class(Salida_Class.TipoConstructor.ProcesadorAutomatico)
                    Procesador.ProcesadorAutomatico("T4EMB", 1)
                    Assert.False(Procesador.Err, Procesador.ErrorStr)
                    N.DesdeMenu("men_IndexManejoFisico", "Surtido de embarques por lista de surtido")
                    N.Llena(N.Nombre("txtBodegaID"), "1").Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    N.Sigue("sld_SurtidoListaSurtido.aspx?embarqueID=T4EMB&amp;detalleEmbarqueID=1")
                    Assert.Equal("", N.ErrorServidor)
                    N.Clic(N.Nombre("cmdRegistraSurtido"))
                    Assert.Contains("Seleccionar al menos un producto", N.Html)
                    N.Llena(EnFila(N, "T4P", "txtCantidad"), "20").Llena(EnFila(N, "T4P", "chkSelect"), "on").Clic(N.Nombre("cmdRegistraSurtido"))
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Assert.True(N.Html.Contains("Ya no hay producto disponible en la ubicacion"), Aviso(N))
                    Assert.Equal("10|4", DB.ObtienePrimerDato("Select Concat(Round(CantidadSurtida, 0), '|', IDEstadoTarea) From DetalleTareaSurtido Where IDEmbarque = 'T4EMB'"))
                    Assert.Equal("10", DB.ObtienePrimerDato("Select Round(CantidadSurtida, 0) From DetalleSalida Where IDDocumentoSalida = 'T4DS'"))
                End Sub))
    End Sub

    ' The pick list's filter applied with the warehouse box empty, then with only the warehouse,
    ' lists nothing and shows no error.
    <Fact>
    Public Sub ListaDeSurtidoSinBodegaOSinAndenNoFalla()
        Dim N As Navegador = Navegador.Firmado().DesdeMenu("men_IndexManejoFisico", "Lista de surtido")
        N.Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
    End Sub
End Class
