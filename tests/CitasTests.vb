Imports System.Data
Imports System.Text.RegularExpressions
Imports LORSANIX
Imports Xunit

' Transport appointments, receiving by appointment and the truck at the gate, on
' warehouse 9700 of the tests' own with the appointment module on: a supplier, an inbound document,
' one appointment period a day of the appointment's weekday taking one appointment at a time.
Public Class CitasTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "S2USR"
    ' The appointment's day: next week, never today's weekday (the period list hides today's past hours).
    Private ReadOnly Fecha As Date = Date.Today.AddDays(8)

    Private Const Limpia As String = "Delete From Bodega Where IDBodega = 9700; Delete From BodegaCompania Where IDBodega = 9700;" &
        " Delete From ConfiguracionBodegaCompania Where IDBodega = 9700;" &
        " Delete From ConfiguracionCita Where IDBodega = 9700; Delete From SecuenciaCitaTransporte Where IDBodega = 9700; Delete From ConfiguracionSecuencia Where IDBodega = 9700;" &
        " Delete From PeriodoCita Where IDPeriodoCita In (9700, 9701); Delete From ConfiguracionDocumentoCita Where IDBodega = 9700; Delete From Origen Where IDOrigen = 'S2ORI';" &
        " Delete From ConfiguracionIngreso Where IDBodega = 9700; Delete From DocumentoIngreso Where IDBodega = 9700;" &
        " Delete From CitaDoctoIngreso Where IDCitaTransporte In (Select IDCitaTransporte From CitaTransporte Where IDBodega = 9700);" &
        " Delete From TransCitaTransporte Where IDCitaTransporte In (Select IDCitaTransporte From CitaTransporte Where IDBodega = 9700);" &
        " Delete From HistTransCitaTransporte Where IDCitaTransporte Like 'S2C%'; Delete From CitaTransporte Where IDBodega = 9700;" &
        " Delete From FechaNoLaborable Where IDFechaNoLaborable = 9700; Delete From RecepcionTransporte Where IDBodega = 9700;" &
        " Delete From TransRecepcionTransporte Where IDRecepcionTransporte Like 'S2R%'; Delete From HistTransRecepcionTransporte Where IDRecepcionTransporte Like 'S2R%';" &
        " Delete From RecepcionDoctoIngreso Where IDRecepcionTransporte Like 'S2R%'; Delete From Anden Where IDBodega = 9700;" &
        " Delete From VariablesPC Where IDUsuario = '" & Usuario & "'"

    ' Warehouse 9700 for company 1 as warehouse 1 is but with the appointment module, the test's user in it.
    Private Sub CreaBodega(ByVal DB As DBNew_Class)
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(Usuario)
        Dim Resultado As String = DB.EjecutaQuery("Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (9700, 'Bodega S2', 'Bodega S2');" &
            " Insert Into BodegaCompania (IDBodega, IDCompania) Values (9700, 1);" &
            " Insert Into ConfiguracionBodegaCompania Select 9700, 1, IDSurtidoSeleccion, IDEtiquetaEmpaque, ProductoConversionTipoIngreso, IDEtiquetaEmpaqueReimpresion, InventarioInicialAUnConteo, CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, 'SI', AplicaModuloPatios, SurteCjPzaDeAlmacenGral, CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia, DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual, CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1;" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & Usuario & "', 9700, 1, 'SI');" &
            " Insert Into ConfiguracionCita (IDBodega, IDCompania, IDTipoRecepcion, IDUnidadTiempo, TiempoTolerancia, TiempoCancelacion, AsignaAnden, AsociaDoctoIngreso, AsociaDoctoSalida, AsociaEmbarque, IngresoIncumplida, ModificaIncumplida, EliminaIncumplida, CitasSimultaneas)" &
            " Values (9700, 1, 1, 2, 1, 1, 'SI', 'SI', 'NO', 'NO', 'NO', 'NO', 'NO', 1);" &
            " Insert Into SecuenciaCitaTransporte (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9700, 1, 1, 0, '2024-01-01', 'S2C', 0);" &
            " Insert Into PeriodoCita (IDPeriodoCita, Nombre, Dia, Hora) Values (9700, 'Periodo S2', '" & Common_Class.DiaDeSemana(Weekday(Fecha)) & "', '10:00:00');" &
            " Insert Into Origen (IDOrigen, IDTipoOrigen, IDPrioridad, IDZona, IDCompania, Nombre, RazonSocial, CorreoElectronico) Values ('S2ORI', 1, 1, 1, 1, 'Proveedor S2', 'Proveedor S2 SA', 's2proveedor@localhost');" &
            " " & DatosPrueba.ConfiguracionIngreso(1, 1, 1, 1, "NO", 9700, "SI") & ";" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia)" &
            " Values ('S2DI1', 9700, 1, 1, 1, 2, 'S2ORI', 1, 'Factura S2')")
        Assert.Matches("^[0-9]+$", Resultado)
    End Sub

    Private Sub SinError(ByVal N As Navegador)
        Assert.True(N.ErrorServidor = "", N.Pagina & ": " & N.ErrorServidor)
    End Sub

    Private Sub Borra(ByVal DB As DBNew_Class)
        DB.EjecutaQuery(Limpia)
        DatosPrueba.BorraUsuario(Usuario)
    End Sub

    ' The appointment's page for a new Descarga appointment of warehouse 9700, reached from the list's
    ' Alta and the reception type chosen (the link takes the warehouse chosen in the page's list).
    Private Function NuevaCita() As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.DesdeMenu("men_IndexTransporte", "Citas de transporte")
        SinError(N)
        N.Abre(N.Destino("cmdAlta"))
        SinError(N)
        Dim Liga As Match = Regex.Match(N.Html, "href=""([^""]*IDTipoRecepcion=1&amp;[^""]*)""")
        Assert.True(Liga.Success, "Sin liga del tipo de recepción 1")
        N.Abre(Web.HttpUtility.HtmlDecode(Liga.Groups(1).Value) & "&IDBodega=9700")
        SinError(N)
        Return N
    End Function

    ' From the appointment's page, its period on the appointment's day (cmdAnden, choose the period, Aceptar).
    Private Sub EligeHorario(ByVal N As Navegador)
        N.Llena(N.Nombre("txtFechaCita"), Fecha.ToString("dd/MM/yyyy")).Clic(N.Nombre("cmdAnden"))
        SinError(N)
        Assert.Contains("cit_PeriodoCitaAnden.aspx", N.Pagina)
        N.LigaDelGrid("Seleccionar", "DGDatos1")
        Assert.Equal("9700", N.Valor("txtIDPeriodoCita"))
        N.Clic(N.Nombre("cmdAceptar"))
        SinError(N)
        Assert.Contains("cit_CitaTransporte_ABC.aspx", N.Pagina)
    End Sub

    ' A Descarga appointment for the supplier at 10:00 on its day, from the menu: added (the
    ' supplier mailed), found in the list, its inbound document associated, changed, seen in its
    ' detail and deleted (its documents let go, its moves kept in history).
    <Fact>
    Public Sub CitaSeAgregaAsociaCambiaYBorra()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim N As Navegador = NuevaCita()
            Assert.Equal("Descarga", N.Valor("txtNombreTipoRecepcion"))
            EligeHorario(N)
            N.Llena(N.Nombre("txtIDOrigen"), "S2ORI").Llena(N.Nombre("txtPlacaTractor"), "S2-111").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Dim Cita As DataTable = DB.ObtienConsulta("Select IDCitaTransporte, IDEstadoCita, IDPeriodoCita, FechaHoraInicio, FechaHoraFin, PlacaTractor From CitaTransporte Where IDBodega = 9700").Tables(0)
            Assert.Equal(1, Cita.Rows.Count)
            Dim IDCita As String = CStr(Cita.Rows(0)("IDCitaTransporte"))
            Assert.Contains("Ingreso de cita terminada con exito con clave " & IDCita, N.Html)
            Assert.Equal("1", CStr(Cita.Rows(0)("IDEstadoCita")))
            Assert.Equal(Fecha.AddHours(10), CDate(Cita.Rows(0)("FechaHoraInicio")))
            Assert.Equal(Fecha.AddHours(11), CDate(Cita.Rows(0)("FechaHoraFin")))
            Assert.Equal("S2-111", CStr(Cita.Rows(0)("PlacaTractor")))

            N.DesdeMenu("men_IndexTransporte", "Citas de transporte")
            N.Llena(N.Nombre("txtIDBodega"), "9700").Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
            Assert.Contains("Periodo S2", N.Html)
            N.Abre(Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "href=""([^""]*cit_CitaTransporte_ABC[^""]*)""").Groups(1).Value))
            Assert.Equal(IDCita, N.Valor("txtIDCitaTransporte"))
            N.Clic(N.Nombre("cmdDoctoEntrada"))
            SinError(N)
            Assert.Contains("cit_DocumentoIngresoCita.aspx", N.Pagina)
            N.Llena(N.Nombre("chkAsocia"), "on").Clic(N.Nombre("cmdAsocia"))
            SinError(N)
            Assert.Equal("S2DI1", DB.ObtienePrimerDato("Select IDDocumentoIngreso From CitaDoctoIngreso Where IDCitaTransporte = '" & IDCita & "'"))
            N.Abre(N.Destino("cmdRegresar"))
            SinError(N)
            Assert.Equal("S2DI1", N.Valor("txtDocumento"))
            N.Llena(N.Nombre("txtPlacaTractor"), "S2-222").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Equal("S2-222", DB.ObtienePrimerDato("Select PlacaTractor From CitaTransporte Where IDCitaTransporte = '" & IDCita & "'"))

            N.Llena(N.Nombre("txtIDBodega"), "9700").Clic(N.Nombre("cmdAplicaFiltro"))
            N.Abre(Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "href=""([^""]*cit_CitaTransporteDet[^""]*)""").Groups(1).Value))
            SinError(N)
            Assert.Equal("S2-222", N.Valor("txtPlacaTractor"))
            Assert.Equal("S2ORI", N.Valor("txtIDOrigen"))
            Assert.Equal("Periodo S2", N.Valor("txtNombrePeriodoCita"))

            N.Abre("/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx?IDCitaTransporte=" & IDCita & "&IDBodega=9700&IDCompania=1&IDTipoRecepcion=1")
            N.Clic(N.Nombre("cmdBorrar"))
            SinError(N)
            Assert.Contains("cit_CitaTransporte.aspx", N.Pagina)
            ' The appointment row stays for the history reports; its documents are let go and its moves go to history.
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From CitaDoctoIngreso Where IDCitaTransporte = '" & IDCita & "'"))
            Assert.NotEqual("0", DB.ObtienePrimerDato("Select Count(*) From HistTransCitaTransporte Where IDCitaTransporte = '" & IDCita & "'"))
        Finally
            Borra(DB)
        End Try
    End Sub

    ' With the sequence configured to the company mnemonic, the appointment's key carries company
    ' 1's mnemonic (CIA1), not that of warehouse 1 (BOD1).
    <Fact>
    Public Sub CitaLlevaNmonicoDeCompania()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            DB.EjecutaQuery("Insert Into ConfiguracionSecuencia (IDBodega, IDCompania, IDTipoSecuencia, Anio, Mes, Dia, NmonicoBodega, NmonicoCompania) Values (9700, 1, 1, 'NO', 'NO', 'NO', 'NO', 'SI')")
            Dim N As Navegador = NuevaCita()
            EligeHorario(N)
            N.Llena(N.Nombre("txtIDOrigen"), "S2ORI").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Equal("S2CCIA1000000000", DB.ObtienePrimerDato("Select IDCitaTransporte From CitaTransporte Where IDBodega = 9700"))
        Finally
            Borra(DB)
        End Try
    End Sub

    ' An appointment is not made on a past day (cmdAnden) nor on a non-working day (Aceptar), and
    ' a warehouse without the appointment module lists none.
    <Fact>
    Public Sub CitaEnFechaPasadaONoLaborableNoSeAgrega()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim N As Navegador = NuevaCita()
            N.Llena(N.Nombre("txtFechaCita"), Date.Today.AddDays(-1).ToString("dd/MM/yyyy")).Clic(N.Nombre("cmdAnden"))
            SinError(N)
            Assert.Contains("La fecha de la cita no puede ser menor al dia de hoy", N.Html)
            Assert.Contains("cit_CitaTransporte_ABC.aspx", N.Pagina)

            DB.EjecutaQuery("Insert Into FechaNoLaborable (IDFechaNoLaborable, FechaNoLaborable) Values (9700, '" & Fecha.ToString("yyyy-MM-dd") & "')")
            EligeHorario(N)
            N.Llena(N.Nombre("txtIDOrigen"), "S2ORI").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("La fecha no es laborable", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From CitaTransporte Where IDBodega = 9700"))

            N.DesdeMenu("men_IndexTransporte", "Citas de transporte")
            N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
            Assert.Contains("Para esta bodega/compania no aplica modulo de citas", N.Html)
        Finally
            Borra(DB)
        End Try
    End Sub

    ' A field's default value from the appointment's field configuration is put in its box on
    ' a new appointment; Aplica filtro on the list with no warehouse lists nothing, with no error.
    <Fact>
    Public Sub ValorPorOmisionYListaSinBodega()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            DB.EjecutaQuery("Insert Into ConfiguracionDocumentoCita (IDBodega, IDCompania, IDTipoRecepcion, Entidad, Campo, Visible, Editable, Modificable, ValorDefault, Obligatorio)" &
                " Values (9700, '1', 1, 'Cita', 'PlacaTractor', 'SI', 'SI', 'SI', 'S2-DEF', 'NO')")
            Assert.Equal("S2-DEF", NuevaCita().Valor("txtPlacaTractor"))
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.DesdeMenu("men_IndexTransporte", "Citas de transporte").Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
        Finally
            Borra(DB)
        End Try
    End Sub

    ' A period of today's weekday earlier than now is offered for the same weekday next week.
    <Fact>
    Public Sub HorarioTempranoSeOfreceLaSemanaSiguiente()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            DB.EjecutaQuery("Insert Into PeriodoCita (IDPeriodoCita, Nombre, Dia, Hora) Values (9701, 'Periodo S2 temprano', '" & Common_Class.DiaDeSemana(Weekday(Date.Today)) & "', '00:00:00')")
            Dim N As Navegador = NuevaCita()
            N.Llena(N.Nombre("txtFechaCita"), Date.Today.AddDays(7).ToString("dd/MM/yyyy")).Clic(N.Nombre("cmdAnden"))
            SinError(N)
            Assert.Contains("Periodo S2 temprano", N.Html)
        Finally
            Borra(DB)
        End Try
    End Sub

    ' The supplier's Descarga appointment at 10:00 on its day with its inbound document, made by
    ' Cita_Class (at dock IDAnden when given).
    Private Function CreaCita(Optional ByVal IDAnden As Integer = 0) As String
        Dim Cita As New Cita_Class
        Cita.IDBodega = 9700 : Cita.IDCompania = 1 : Cita.IDTipoRecepcion = 1 : Cita.IDEstadoCita = 1
        Cita.IDOrigen = "S2ORI" : Cita.IDPeriodoCita = 9700 : Cita.IDAnden = IDAnden
        Cita.FechaHoraInicio = Fecha.AddHours(10) : Cita.FechaHoraFin = Fecha.AddHours(11)
        Dim IDCita As String = Nothing
        Cita.AgregaCita(Usuario, 1, "S2DI1", IDCita)
        Assert.False(Cita.Err, Cita.ErrorStr)
        Return IDCita
    End Function

    ' With the period's one appointment of the day taken (made by Cita_Class with the supplier's
    ' document), a new appointment is not offered that period, and the document is no longer pending.
    <Fact>
    Public Sub HorarioYDocumentoOcupadosNoSeOfrecen()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim IDCita As String = CreaCita()

            Dim N As Navegador = NuevaCita()
            N.Llena(N.Nombre("txtFechaCita"), Fecha.ToString("dd/MM/yyyy")).Clic(N.Nombre("cmdAnden"))
            SinError(N)
            Assert.Contains("cit_PeriodoCitaAnden.aspx", N.Pagina)
            Assert.DoesNotContain("Periodo S2", N.Html)

            N.Abre("/LORSANIX/Cita/cit_DocumentoIngresoCita.aspx?IDBodega=9700&IDCitaTransporte=" & IDCita & "&IDOrigen=S2ORI")
            SinError(N)
            Assert.DoesNotContain("chkAsocia", N.Html)
            Assert.Contains("chkDesasocia", N.Html)
        Finally
            Borra(DB)
        End Try
    End Sub

    ' A truck of the tests' own in warehouse 9700's yard (the yard module on), made with
    ' RecepcionTransporte_Class: a Descarga reception in state Estado and operation state Operacion.
    Private Sub CreaRecepcion(ByVal ID As String, ByVal Estado As Integer, ByVal Operacion As Integer, ByVal Placa As String)
        Dim R As New RecepcionTransporte_Class
        R.IDRecepcionTransporte = ID : R.IDBodega = 9700 : R.IDCompania = 1 : R.IDTipoRecepcion = 1 : R.IDSubTipoRecepcion = -1
        R.IDEstadoRecepcion = Estado : R.IDEstadoOperacion = Operacion : R.PlacaTractor = Placa
        R.Agrega()
        Assert.False(R.Err, R.ErrorStr)
    End Sub

    ' The truck exit page of the menu for warehouse 9700, all its receptions listed.
    Private Function SalidaDeBodega(ByVal Opcion As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.DesdeMenu("men_IndexTransporte", "Salida de recepción")
        SinError(N)
        N.Llena(N.Nombre("txtIDBodega"), "9700").Llena(N.Nombre("ddlOpcion"), Opcion).Clic(N.Nombre("cmdAplicaFiltro"))
        SinError(N)
        Return N
    End Function

    ' An unloaded truck waiting in the yard is listed ready to leave, its detail opens, and its
    ' exit is registered: the reception goes, its moves kept in history.
    <Fact>
    Public Sub CamionDescargadoRegistraSalida()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            DB.EjecutaQuery("Update ConfiguracionBodegaCompania Set AplicaModuloPatios = 'SI' Where IDBodega = 9700")
            CreaRecepcion("S2REC1", 6, 2, "S2-333")
            Dim N As Navegador = SalidaDeBodega("Lista para salir")
            Assert.Contains("S2-333", N.Html)
            N.Abre(Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "href=""([^""]*rec_RecepcionDet[^""]*)""").Groups(1).Value))
            SinError(N)
            Assert.Equal("Espera Anden Cajon", N.Valor("txtNombreEstadoRecepcion"))
            Assert.Equal("S2-333", N.Valor("txtPlacaTractor"))
            N = SalidaDeBodega("Lista para salir")
            N.Llena(N.Nombre("chkSalida"), "on").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("Salida de la unidad de transporte terminada con exito", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RecepcionTransporte Where IDRecepcionTransporte = 'S2REC1'"))
            Assert.NotEqual("0", DB.ObtienePrimerDato("Select Count(*) From HistTransRecepcionTransporte Where IDRecepcionTransporte = 'S2REC1'"))
        Finally
            Borra(DB)
        End Try
    End Sub

    ' A truck still unloading may not leave; one still loaded leaves only once the user
    ' confirms; none ticked, nothing done; a warehouse without the yard module lists none.
    <Fact>
    Public Sub SalidaSoloEnEsperaYConfirmada()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim N As Navegador = SalidaDeBodega("Todas")
            Assert.Contains("Para esta bodega/compania no aplica modulo de anden/patio", N.Html)
            DB.EjecutaQuery("Update ConfiguracionBodegaCompania Set AplicaModuloPatios = 'SI' Where IDBodega = 9700")
            CreaRecepcion("S2REC2", 3, 1, "S2-444")
            N = SalidaDeBodega("Todas")
            N.Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("Seleccionar al menos una unidad de transporte", N.Html)
            N.Llena(N.Nombre("chkSalida"), "on").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Contains("El estado de la unidad de transporte con placas S2-444 es Comienza Descarga por lo cual no se puede registrar su salida", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From RecepcionTransporte Where IDRecepcionTransporte = 'S2REC2'"))

            DB.EjecutaQuery("Update RecepcionTransporte Set IDEstadoRecepcion = 6 Where IDRecepcionTransporte = 'S2REC2'")
            N = SalidaDeBodega("Todas")
            N.Llena(N.Nombre("chkSalida"), "on").Clic(N.Nombre("cmdAceptar"))
            SinError(N)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From RecepcionTransporte Where IDRecepcionTransporte = 'S2REC2'"))
            N.Llena(N.Nombre("chkSalida"), "on").Llena(N.Nombre("txtConfirma"), "SI").Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
            Assert.Contains("Salida de la unidad de transporte terminada con exito", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RecepcionTransporte Where IDRecepcionTransporte = 'S2REC2'"))
        Finally
            Borra(DB)
        End Try
    End Sub

    ' The appointments to fulfil of warehouse 9700 on the menu's receiving by appointment page, with
    ' the supplier's appointment IDCita at the warehouse's dock 9750, free.
    Private Function IngresoPorCita(ByVal DB As DBNew_Class, ByRef IDCita As String) As Navegador
        IDCita = CreaCita(9750)
        DB.EjecutaQuery("Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, PesoMaximo, VolumenMaximo, CargaPiso) Values (9700, 9750, 4, 1, 1, 1, 'Anden S2', 0, 0, '')")
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.DesdeMenu("men_IndexTransporte", "Ingreso por cita")
        SinError(N)
        N.Llena(N.Nombre("txtIDBodega"), "9700").Clic(N.Nombre("cmdAplicaFiltro"))
        SinError(N)
        Return N
    End Function

    ' The supplier's appointment at dock 9750 is listed to fulfil, its inbound document is
    ' shown ready to receive, and its link goes on to dock receiving with the appointment and the
    ' dock; the page keeps the appointment for the user's next visit.
    <Fact>
    Public Sub IngresoPorCitaLlevaALaRecepcionEnAnden()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim IDCita As String = Nothing
            Dim N As Navegador = IngresoPorCita(DB, IDCita)
            Assert.Contains("Periodo S2", N.Html)
            N.Sigue("cit_DoctosEntradaEnCita.aspx?IDCitaTransporte=" & IDCita)
            SinError(N)
            Assert.Equal(IDCita, N.Valor("txtIDCitaTransporte"))
            Assert.Equal("Anden S2", N.Valor("txtNombreAnden"))
            Assert.Contains("Factura S2", N.Html)
            Assert.Equal("/LORSANIX/Entradas/ent_RecepcionDocto.aspx?IDDocumentoIngreso=S2DI1&IDCitaTransporte=" & IDCita & "&IDAnden=9750&Url=/LORSANIX/Cita/cit_DoctosEntradaEnCita.aspx",
                         Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "href=""([^""]*ent_RecepcionDocto[^""]*)""").Groups(1).Value))
            N.Abre("/LORSANIX/Cita/cit_DoctosEntradaEnCita.aspx")
            Assert.Equal(IDCita, N.Valor("txtIDCitaTransporte"))
            N.Abre(N.Destino("cmdRegresar3"))
            SinError(N)
            Assert.Equal("9700", N.Valor("txtIDBodega"))
            Assert.Contains("Periodo S2", N.Html)
        Finally
            Borra(DB)
        End Try
    End Sub

    ' A date search is checked for its format; with the appointment's dock taken, its
    ' document is shown but not offered for receiving.
    <Fact>
    Public Sub IngresoPorCitaFechaMalYAndenOcupado()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim IDCita As String = Nothing
            Dim N As Navegador = IngresoPorCita(DB, IDCita)
            N.Busca("FechaCita", "31-31-2026")
            Assert.Contains("El formato de la fecha de cita es incorrecto", N.Html)
            N.Busca("FechaCita", Fecha.ToString("dd/MM/yyyy"))
            SinError(N)
            Assert.Contains(IDCita, N.Html)

            DB.EjecutaQuery("Update Anden Set IDEstadoAnden = 2 Where IDBodega = 9700 And IDAnden = 9750")
            N.Sigue("cit_DoctosEntradaEnCita.aspx?IDCitaTransporte=" & IDCita)
            SinError(N)
            Assert.Contains("El anden 9750 se encuentra ocupado", N.Html)
            Assert.Contains("Factura S2", N.Html)
            Assert.DoesNotContain("ent_RecepcionDocto", N.Html)
        Finally
            Borra(DB)
        End Try
    End Sub

    ' The dock given to an appointment without one when its truck arrives
    ' (Cita_Class.AgregaAndenACita) is the one stored on the appointment.
    <Fact>
    Public Sub AndenAsignadoALaLlegadaQuedaEnLaCita()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Quita As String = "Delete From TransCitaTransporte Where IDCitaTransporte = 'W6C1'; Delete From CitaTransporte Where IDCitaTransporte = 'W6C1'"
        DB.EjecutaQuery(Quita)
        Try
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery("Insert Into CitaTransporte (IDCitaTransporte, IDBodega, IDCompania, IDTipoRecepcion, IDEstadoCita, FechaHoraInicio, FechaHoraFin)" &
                " Values ('W6C1', 1, 1, 1, '1', '" & Fecha.ToString("yyyy-MM-dd") & " 10:00:00', '" & Fecha.ToString("yyyy-MM-dd") & " 11:00:00')"))
            Dim Cita As New Cita_Class
            Cita.AgregaAndenACita("W6C1", "W6USR", "1900", "W6R1")
            Assert.False(Cita.Err, Cita.ErrorStr)
            Assert.Equal("1900", DB.ObtienePrimerDato("Select IDAnden From CitaTransporte Where IDCitaTransporte = 'W6C1'"))
        Finally
            DB.EjecutaQuery(Quita)
        End Try
    End Sub

    ' The appointment monitor of the menu for warehouse 9700 (dates From..To when given).
    Private Function Monitoreo(ByVal IDBodega As String, Optional ByVal Desde As String = "", Optional ByVal Hasta As String = "") As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.DesdeMenu("men_IndexTransporte", "Monitoreo de citas")
        SinError(N)
        N.Llena(N.Nombre("txtIDBodega"), IDBodega).Llena(N.Nombre("txtFechaInicio"), Desde).Llena(N.Nombre("txtFechaFinal"), Hasta).Clic(N.Nombre("cmdAplicaFiltro"))
        SinError(N)
        Return N
    End Function

    ' The supplier with its one programmed appointment, then its appointment, then the
    ' appointment's inbound document, each grid from the row chosen in the one before.
    <Fact>
    Public Sub MonitoreoDeProveedorCitaYDocumentos()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim IDCita As String = CreaCita()
            Dim N As Navegador = Monitoreo("9700")
            Assert.Matches("S2ORI</td><td>Proveedor S2</td><td>1</td><td>0</td><td>0</td><td>0</td><td>0</td><td>1</td>", N.Html)
            Assert.DoesNotContain(IDCita, N.Html)
            N.LigaDelGrid("Seleccionar", "DGDatos1")
            SinError(N)
            Assert.Equal("S2ORI", N.Valor("txtOrigenID"))
            Assert.Contains(IDCita, N.Html)
            Assert.DoesNotContain("S2DI1", N.Html)
            N.LigaDelGrid("Seleccionar", "DGDatos2")
            SinError(N)
            Assert.Equal(IDCita, N.Valor("txtIDCitaTransporte"))
            Assert.Contains("S2DI1", N.Html)
            Assert.Contains("cit_TipoRecepcion.aspx", N.Destino("cmdAlta"))
        Finally
            Borra(DB)
        End Try
    End Sub

    ' Appointments outside the dates are not counted; a warehouse without the appointment
    ' module shows none and may not add one.
    <Fact>
    Public Sub MonitoreoFueraDeFechasOSinModulo()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            CreaCita()
            Dim N As Navegador = Monitoreo("9700", Fecha.AddDays(1).ToString("dd/MM/yyyy"), Fecha.AddDays(2).ToString("dd/MM/yyyy"))
            Assert.DoesNotContain("Proveedor S2", N.Html)
            N = Monitoreo("1")
            Assert.Contains("Para esta bodega/compania no aplica modulo de citas", N.Html)
            Assert.Matches("<input[^>]*id=""cmdAlta""[^>]*disabled", N.Html)
        Finally
            Borra(DB)
        End Try
    End Sub

    ' The inbound document page of a reception at the gate (as the truck entry page opens it) or,
    ' with Recepcion, of that reception in the yard; warehouse 9700's documents under the yard module.
    Private Function DocumentosDeRecepcion(ByVal DB As DBNew_Class, Optional ByVal Recepcion As String = "") As Navegador
        DB.EjecutaQuery("Update ConfiguracionIngreso Set AplicaModuloPatios = 'SI' Where IDBodega = 9700")
        Dim N As Navegador = Navegador.Firmado(Usuario)
        If Recepcion = "" Then
            ' The truck entry page keeps the truck's list of documents, empty at first.
            Dim Lista As New VariablesPC_Class
            Lista.Escribe(Usuario, "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Documento", "")
            Assert.False(Lista.Err, Lista.ErrorStr)
            N.Abre("/LORSANIX/Recepcion/rec_DocumentoIngreso.aspx?IDBodega=9700")
        Else
            N.Abre("/LORSANIX/Recepcion/rec_DocumentoIngresoPatio.aspx?IDRecepcion=" & Recepcion & "&IDBodega=9700")
        End If
        SinError(N)
        Return N
    End Function

    ' Ticks the document's box (chkAsocia or chkDesasocia) and clicks Boton.
    Private Sub MarcaYClic(ByVal N As Navegador, ByVal Casilla As String, ByVal Boton As String)
        N.Llena(N.Nombre(Casilla), "on").Clic(N.Nombre(Boton))
        SinError(N)
    End Sub

    ' From the menu the reception type is chosen (on to the truck entry page); at the gate
    ' the supplier's document goes into the truck's list and back out; in the yard it is
    ' associated with the reception and dissociated, and the page returns to the receptions with
    ' their read-only detail.
    <Fact>
    Public Sub DocumentosSeAsocianALaRecepcionEnPuertaYPatio()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim N As Navegador = Navegador.Firmado(Usuario)
            N.DesdeMenu("men_IndexTransporte", "Recepción de transporte")
            SinError(N)
            Assert.Contains("Descarga", N.Html)
            Assert.Contains("/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx?IDTipoRecepcion=1""", N.Html)

            N = DocumentosDeRecepcion(DB)
            Assert.Contains("Factura S2", N.Html)
            MarcaYClic(N, "chkAsocia", "cmdAsocia")
            Assert.Equal("S2DI1", DB.ObtienePrimerDato("Select Valor From VariablesPC Where IDUsuario = '" & Usuario & "' And NombreVariable = '/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Documento'"))
            Assert.DoesNotContain("chkAsocia", N.Html)
            MarcaYClic(N, "chkDesasocia", "cmdDesasocia")
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From VariablesPC Where IDUsuario = '" & Usuario & "' And Valor = 'S2DI1'"))
            Assert.DoesNotContain("chkDesasocia", N.Html)
            Assert.Equal("/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx", N.Destino("cmdRegresar"))

            DB.EjecutaQuery("Update ConfiguracionBodegaCompania Set AplicaModuloPatios = 'SI' Where IDBodega = 9700")
            CreaRecepcion("S2REC3", 6, 2, "S2-555")
            N = DocumentosDeRecepcion(DB, "S2REC3")
            Assert.Equal("S2REC3", N.Valor("txtIDRecepcion"))
            MarcaYClic(N, "chkAsocia", "cmdAsocia")
            Assert.Equal("S2DI1", DB.ObtienePrimerDato("Select IDDocumentoIngreso From RecepcionDoctoIngreso Where IDRecepcionTransporte = 'S2REC3'"))
            Assert.Contains("chkDesasocia", N.Html)
            MarcaYClic(N, "chkDesasocia", "cmdDesasocia")
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RecepcionDoctoIngreso Where IDRecepcionTransporte = 'S2REC3'"))
            Assert.Contains("chkAsocia", N.Html)

            N.Abre(N.Destino("cmdRegresar"))
            N.Llena(N.Nombre("txtIDBodega"), "9700").Clic(N.Nombre("cmdAplicaFiltro"))
            N.Sigue("rec_RecepcionDet.aspx?IDRecepcionTransporte=S2REC3")
            SinError(N)
            Assert.Equal("S2-555", N.Valor("txtPlacaTractor"))
        Finally
            Borra(DB)
        End Try
    End Sub

    ' Asocia or Desasocia with no document ticked does nothing; a document whose inbound type
    ' is not under the yard module is not offered.
    <Fact>
    Public Sub AsociaSinDocumentoOFueraDelModuloPatios()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        CreaBodega(DB)
        Try
            Dim N As Navegador = DocumentosDeRecepcion(DB)
            N.Clic(N.Nombre("cmdAsocia"))
            Assert.Contains("Seleccionar al menos de documento de ingreso", N.Html)
            N.Clic(N.Nombre("cmdDesasocia"))
            Assert.Contains("Seleccionar al menos un documento de ingreso", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From VariablesPC Where IDUsuario = '" & Usuario & "' And Valor = 'S2DI1'"))
            DB.EjecutaQuery("Update ConfiguracionIngreso Set AplicaModuloPatios = 'NO' Where IDBodega = 9700")
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            SinError(N)
            Assert.DoesNotContain("Factura S2", N.Html)
        Finally
            Borra(DB)
        End Try
    End Sub
End Class
