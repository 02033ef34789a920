Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of the settings area: system, warehouse, warehouse-company, company, station, equipment,
' inventory, inventory label, product receiving and replenishment settings, each from its line in
' the system menu, through its list and its _ABC page, on rows of ids of its own (R6, 8600-8699).
Public Class ConfiguracionTests
    Inherits PruebaEnSitio

    Private Const UsuarioR6 As String = "R6USR"

    ' Opens the system menu as R6USR and follows the line whose text is Texto to the list page Lista.
    Private Shared Function DesdeElMenu(ByVal Texto As String, ByVal Lista As String) As Navegador
        Return ListaYABC.DesdeElMenu(UsuarioR6, Texto, Lista, "men_IndexSistema")
    End Function

    ' Runs a test on its own rows and user: Limpia before and after, Alta before.
    Private Shared Sub ConDatos(ByVal Limpia As String, ByVal Alta As String, ByVal Prueba As Action(Of LORSANIX.DBNew_Class))
        Dim DB As New LORSANIX.DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(UsuarioR6)
        Try
            If Alta <> "" Then DB.EjecutaQuery(Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario(UsuarioR6)
        End Try
    End Sub

    ' Opens Pagina, fills Campos (id, value, ...) and clicks Aceptar; the page shows no server error.
    Private Shared Function Acepta(ByVal Pagina As String, ByVal ParamArray Campos As String()) As Navegador
        Dim N As Navegador = Navegador.Firmado(UsuarioR6)
        N.Abre("/LORSANIX/Catalogos/" & Pagina)
        Assert.Equal("", N.ErrorServidor)
        LlenaYAcepta(N, Campos)
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Systems 8601 to 8611 (Sistema R6 01 to 11), each with its settings row.
    Private Const LimpiaSistemasR6 As String = "Delete From ConfiguracionSistema Where IDSistema Between 8600 And 8699; Delete From Sistema Where IDSistema Between 8600 And 8699"
    Private Shared Function SistemasR6() As String
        Dim Alta As String = " Insert Into Sistema (IDSistema, Nombre) Values (8620, 'Sistema R6 Nuevo');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into Sistema (IDSistema, Nombre) Values (" & (8600 + i) & ", 'Sistema R6 " & i.ToString("00") & "');" &
                " Insert Into ConfiguracionSistema (IDSistema, DiasVigenciaPassword, MenuAyuda, PasswordSMTP) Values (" & (8600 + i) & ", 30, 'NO', 'clave');"
        Next
        Return Alta
    End Function

    ' Fields of ConfiguracionSistema_ABC, all but the system.
    Private Shared ReadOnly CamposSistema As String() = {"txtDiasVigenciaPassword", "45", "txtAnioInicioCalendario", "2020", "txtMaxAnioCalendario", "2030",
        "txtPaginacionMinima1", "10", "txtPaginacionMinima2", "20", "txtPaginacionMaxima", "50", "txtNumeroDecimales", "2",
        "txtTiempoProcesadorAutomatico", "1.5", "txtTiempoDepuradorResurtido", "2", "txtSemaforoProcesadorAutomatico", "0",
        "txtTiempoTareasSurtidoAutomatico", "3", "txtHora", "23", "txtMinuto", "5", "txtSegundo", "0", "txtServidorSMTP", "smtp.r6.local",
        "txtPuertoSMTP", "25", "txtUsuarioSMTP", "r6", "txtPasswordSMTP", "secreto", "txtCorreoElectronico", "r6@prueba.local"}

    ' From the menu, the system settings list searches by system name, sorts by it both ways
    ' and pages by ten; settings are added for system 8620, shown read-only (Detalle), edited with
    ' the SMTP password left empty (the stored one is kept) and deleted.
    <Fact>
    Public Sub ConfiguracionSistemaListaAltaDetalleCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaSistemasR6, SistemasR6(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración del sistema", "ConfiguracionSistema")
                BuscaOrdenaYPagina(N, "Sistema", "Sistema R6 ", "NombreSistema", "Sistema R6 ")

                AltaDesdeLista(N, "ConfiguracionSistema_ABC.aspx?IDSistema=0", {"txtIDSistema", "8620"}.Concat(CamposSistema).ToArray())
                Dim Consulta As String = "Select Concat(DiasVigenciaPassword, '|', PaginacionMaxima, '|', ServidorSMTP, '|', PasswordSMTP, '|', Hour(HoraCancelacionVencidos)) From ConfiguracionSistema Where IDSistema = 8620"
                Assert.Equal("45|50|smtp.r6.local|secreto|23", DB.ObtienePrimerDato(Consulta))

                N.Abre("/LORSANIX/Catalogos/ConfiguracionSistema.aspx")
                Busca(N, "IDSistema", "8620")
                SigueLiga(N, "ConfiguracionSistema_ABC.aspx?Detalle=SI&amp;IDSistema=8620")
                Assert.Contains("Sistema R6 Nuevo", N.Html)
                Assert.DoesNotContain("id=""cmdAceptar""", N.Html)
                Assert.DoesNotContain("id=""cmdBorrar""", N.Html)

                CambiaYBorra(DB, N, "ConfiguracionSistema", "IDSistema", "8620", "ConfiguracionSistema_ABC.aspx?IDSistema=8620", "Sistema R6 Nuevo", Consulta, "60|50|smtp2.r6.local|secreto|23",
                    "txtDiasVigenciaPassword", "60", "txtServidorSMTP", "smtp2.r6.local", "txtPasswordSMTP", "")
            End Sub)
    End Sub

    ' Adds on the _ABC page Pagina (add mode) the fields Campos of a row whose key is taken: the
    ' database refuses it, the page shows the error and no "Información agregada", and Consulta
    ' still reads Guardado.
    Private Shared Sub RepetidoNoSeAgrega(ByVal DB As LORSANIX.DBNew_Class, ByVal Pagina As String, ByVal Consulta As String, ByVal Guardado As String, ByVal Campos As String())
        Dim N As Navegador = Acepta(Pagina, Campos)
        Assert.Contains("showErrorScript('Error'", N.Html)
        Assert.DoesNotContain("Información agregada", N.Html)
        Assert.Equal(Guardado, DB.ObtienePrimerDato(Consulta))
    End Sub

    ' Warehouses 8601 to 8611 (Bodega R6 01 to 11) and 8620 (Bodega R6 Nueva), with the rows of
    ' each warehouse's settings that AltaPorBodega gives.
    Private Const LimpiaBodegasR6 As String = "Delete From Bodega Where IDBodega Between 8600 And 8699"
    Private Shared Function BodegasR6(ByVal AltaPorBodega As Func(Of Integer, String)) As String
        Dim Alta As String = " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8620, 'Bodega R6 Nueva', 'Razon R6');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (" & (8600 + i) & ", 'Bodega R6 " & i.ToString("00") & "', 'Razon R6');" & AltaPorBodega(8600 + i)
        Next
        Return Alta
    End Function

    Private Const LimpiaConfiguracionBodegaR6 As String = LimpiaBodegasR6 & "; Delete From ConfiguracionBodega Where IDBodega Between 8600 And 8699"
    Private Shared Function ConfiguracionBodegaR6(ByVal IDBodega As Integer) As String
        Return " Insert Into ConfiguracionBodega (IDBodega, IDEtiquetaCargaCamion, IDPrioridadReabasto, SurtirPorEstacion, ModoUbicarReabasto) Values (" & IDBodega & ", 1, 1, 'NO', 'Manual');"
    End Function

    ' From the menu, the warehouse settings list searches by warehouse name, sorts by it
    ' both ways and pages by ten; settings are added for warehouse 8620 (the picking priorities
    ' left empty), edited and deleted.
    <Fact>
    Public Sub ConfiguracionBodegaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionBodegaR6, BodegasR6(AddressOf ConfiguracionBodegaR6),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de bodega", "ConfiguracionBodega")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R6 ", "NombreBodega", "Bodega R6 ")

                AltaDesdeLista(N, "ConfiguracionBodega_ABC.aspx?IDBodega=0", "txtIDBodega", "8620", "txtIDEtiquetaCargaCamion", "1",
                    "txtIDPrioridadReabasto", "1", "dllModoUbicarReabasto", "Manual", "ddlSurtirPorEstacion", "SI")
                Dim Consulta As String = "Select Concat(IDEtiquetaCargaCamion, '|', SurtirPorEstacion, '|', ModoUbicarReabasto, '|', Coalesce(IDPrioridadSurtidoEmbarque, 'nulo')) From ConfiguracionBodega Where IDBodega = 8620"
                Assert.Equal("1|SI|Manual|nulo", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "ConfiguracionBodega", "IDBodega", "8620", "ConfiguracionBodega_ABC.aspx?IDBodega=8620", "Bodega R6 Nueva", Consulta, "1|NO|Automatico|1",
                    "ddlSurtirPorEstacion", "NO", "dllModoUbicarReabasto", "Automatico", "txtIDPrioridadSurtidoEmbarque", "1")
            End Sub)
    End Sub

    ' Settings of warehouse IDBodega with company 1, a warehouse R6USR works in.
    Private Const LimpiaConfiguracionBodegaCompaniaR6 As String = LimpiaBodegasR6 & "; Delete From ConfiguracionBodegaCompania Where IDBodega Between 8600 And 8699"
    Private Shared Function ConfiguracionBodegaCompaniaR6(ByVal IDBodega As Integer) As String
        Return " Insert Into ConfiguracionBodegaCompania (IDBodega, IDCompania, DiasVigenciaDocumento, AplicaModuloCitas) Values (" & IDBodega & ", 1, 30, 'NO');" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & UsuarioR6 & "', " & IDBodega & ", 1, 'NO');"
    End Function

    ' From the menu, the warehouse-company settings list searches by warehouse name, sorts
    ' by it both ways and pages by ten; settings are added for warehouse 8620 and company 1, edited
    ' and deleted.
    <Fact>
    Public Sub ConfiguracionBodegaCompaniaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionBodegaCompaniaR6, BodegasR6(AddressOf ConfiguracionBodegaCompaniaR6) &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & UsuarioR6 & "', 8620, 1, 'NO')",
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de bodega compañía", "ConfiguracionBodegaCompania")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R6 ", "NombreBodega", "Bodega R6 ")

                AltaDesdeLista(N, "ConfiguracionBodegaCompania_ABC.aspx?IDBodega=0&IDCompania=0", "txtIDBodega", "8620", "txtIDCompania", "1",
                    "txtDiasVigenciaDocumento", "15", "ddlAplicaModuloCitas", "SI", "txtIDTipoImpresion", "1")
                Dim Consulta As String = "Select Concat(DiasVigenciaDocumento, '|', AplicaModuloCitas) From ConfiguracionBodegaCompania Where IDBodega = 8620 And IDCompania = 1"
                Assert.Equal("15|SI", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "ConfiguracionBodegaCompania", "IDBodega", "8620", "ConfiguracionBodegaCompania_ABC.aspx?IDBodega=8620&amp;IDCompania=1", "Bodega R6 Nueva",
                    Consulta, "20|NO", "txtDiasVigenciaDocumento", "20", "ddlAplicaModuloCitas", "NO")
            End Sub)
    End Sub

    ' A warehouse-company setting added for warehouse 2400 with a product conversion receipt
    ' type (Tipo Ingreso 2) keeps that type.
    <Fact>
    Public Sub ConfiguracionBodegaCompaniaAltaGuardaTipoIngresoConversion()
        If EnOtroDominio() Then Return
        Const Limpia As String = "Delete From ConfiguracionBodegaCompania Where IDBodega = 2400; Delete From Bodega Where IDBodega = 2400"
        Dim DB As New LORSANIX.DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario("Y1USR")
        Try
            DB.EjecutaQuery("Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (2400, 'Bodega Y1', 'Razon Y1')")
            Dim N As Navegador = Navegador.Firmado("Y1USR")
            N.Abre("/LORSANIX/Catalogos/ConfiguracionBodegaCompania_ABC.aspx?IDBodega=0&IDCompania=0")
            LlenaYAcepta(N, {"txtIDBodega", "2400", "txtIDCompania", "1", "txtDiasVigenciaDocumento", "15", "txtIDTipoImpresion", "1",
                "ddlProductoConversionTipoIngreso", "2"})
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
            Assert.Equal("2", DB.ObtienePrimerDato("Select Coalesce(ProductoConversionTipoIngreso, 'nulo') From ConfiguracionBodegaCompania Where IDBodega = 2400 And IDCompania = 1").ToString())
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario("Y1USR")
        End Try
    End Sub

    ' Companies 8601 to 8611 (Compania R6 01 to 11) with their settings, and 8620 (Compania R6 Nueva).
    Private Const LimpiaConfiguracionCompaniaR6 As String = "Delete From Compania Where IDCompania Between 8600 And 8699; Delete From ConfiguracionCompania Where IDCompania Between 8600 And 8699"
    Private Shared Function ConfiguracionCompaniaR6() As String
        Dim Alta As String = " Insert Into Compania (IDCompania, Nombre, RazonSocial) Values (8620, 'Compania R6 Nueva', 'Razon R6');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into Compania (IDCompania, Nombre, RazonSocial) Values (" & (8600 + i) & ", 'Compania R6 " & i.ToString("00") & "', 'Razon R6');" &
                " Insert Into ConfiguracionCompania (IDCompania, IDTipoCubicacionEmbarque, IDTipoCubicacionEmpaque, IDEtiquetaProducto, VinculadoTMS) Values (" & (8600 + i) & ", 1, 1, 1, 'NO');"
        Next
        Return Alta
    End Function

    ' From the menu, the company settings list searches by company name, sorts by it both
    ' ways and pages by ten; settings are added for company 8620 linked to TMS (the page goes back
    ' to the list), opened with the name of their product label, edited and deleted.
    <Fact>
    Public Sub ConfiguracionCompaniaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionCompaniaR6, ConfiguracionCompaniaR6(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de compañía", "ConfiguracionCompania")
                BuscaOrdenaYPagina(N, "Compania", "Compania R6 ", "NombreCompania", "Compania R6 ")
                ' Opened again, the list is sorted by company, so one click on its header sorts it descending.
                N.Abre("/LORSANIX/Catalogos/ConfiguracionCompania.aspx")
                BuscaOrdenaYPagina(N, "Compania", "Compania R6 ", "IDCompania", "Compania R6 ", Clics:=1)

                SigueBoton(N, "cmdAlta")
                Assert.Equal("Catalogos/ConfiguracionCompania_ABC.aspx?IDCompania=0", N.Pagina)
                LlenaYAcepta(N, {"txtIDCompania", "8620", "ddlTipoCubicacionEmbarque", "2", "txtIDEtiquetaProducto", "1", "ddlVinculadoTMS", "SI"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Catalogos/ConfiguracionCompania.aspx", N.Pagina)
                Dim Consulta As String = "Select Concat(IDTipoCubicacionEmbarque, '|', IDEtiquetaProducto, '|', VinculadoTMS) From ConfiguracionCompania Where IDCompania = 8620"
                Assert.Equal("2|1|SI", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "ConfiguracionCompania", "IDCompania", "8620", "ConfiguracionCompania_ABC.aspx?IDCompania=8620", "Etiqueta 1",
                    Consulta, "2|1|NO", "ddlVinculadoTMS", "NO")
            End Sub)
    End Sub

    ' Warehouse 8600, which R6USR works in, with stations 8601 to 8611 (Estacion R6 01 to 11), each
    ' with the rows AltaPorEstacion gives, and station 8620 (Estacion R6 Nueva).
    Private Const LimpiaEstacionesR6 As String = "Delete From Bodega Where IDBodega = 8600; Delete From Estacion Where IDBodega = 8600"
    Private Shared Function EstacionesR6(ByVal AltaPorEstacion As Func(Of Integer, String)) As String
        Dim Alta As String = " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8600, 'Bodega R6', 'Razon R6');" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & UsuarioR6 & "', 8600, 1, 'NO');" &
            " Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (8600, 8620, 'Estacion R6 Nueva');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (8600, " & (8600 + i) & ", 'Estacion R6 " & i.ToString("00") & "');" & AltaPorEstacion(8600 + i)
        Next
        Return Alta
    End Function

    Private Const LimpiaConfiguracionEstacionR6 As String = LimpiaEstacionesR6 & "; Delete From ConfiguracionEstacion Where IDBodega = 8600"
    Private Shared Function ConfiguracionEstacionR6(ByVal IDEstacion As Integer) As String
        Return " Insert Into ConfiguracionEstacion (IDBodega, IDEstacion, IDPrioridadSurtidoEmbarque, IDPrioridadSurtidoConsolidado, SurtidoConsConEtiqMtra) Values (8600, " & IDEstacion & ", 0, 0, 'NO');"
    End Function

    ' From the menu, the station settings list (first in warehouse and station order)
    ' searches by station name, sorts by it both ways and pages by ten; settings are added for
    ' station 8620 of warehouse 8600 with no picking priorities, edited and deleted.
    <Fact>
    Public Sub ConfiguracionEstacionListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionEstacionR6, EstacionesR6(AddressOf ConfiguracionEstacionR6),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de estación", "ConfiguracionEstacion")
                BuscaOrdenaYPagina(N, "Estacion", "Estacion R6 ", "NombreEstacion", "Estacion R6 ")

                AltaDesdeLista(N, "ConfiguracionEstacion_ABC.aspx?IDBodega=0&IDEstacion=0", "txtIDBodega", "8600", "txtIDEstacion", "8620",
                    "dllSurtidoConsConEtiqMtra", "SI")
                Dim Consulta As String = "Select Concat(SurtidoConsConEtiqMtra, '|', IDPrioridadSurtidoEmbarque) From ConfiguracionEstacion Where IDBodega = 8600 And IDEstacion = 8620"
                Assert.Equal("SI|", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "ConfiguracionEstacion", "IDEstacion", "8620", "ConfiguracionEstacion_ABC.aspx?IDBodega=8600&amp;IDEstacion=8620", "Estacion R6 Nueva",
                    Consulta, "NO|", "dllSurtidoConsConEtiqMtra", "NO")
            End Sub)
    End Sub

    ' Equipment 8601 to 8611 (Equipo R6 01 to 11), each with its settings row 1 for sales line 8600,
    ' and equipment 8620 (Equipo R6 Nuevo) with none.
    Private Const LimpiaConfiguracionEquipoR6 As String = "Delete From Equipo Where IDEquipo Between 8600 And 8699; Delete From LineaVenta Where IDLineaVenta = 8600;" &
        " Delete From ConfiguracionEquipo Where IDEquipo Between 8600 And 8699"
    Private Shared Function ConfiguracionEquipoR6() As String
        Dim Alta As String = " Insert Into LineaVenta (IDLineaVenta, Nombre) Values (8600, 'Linea R6');" &
            " Insert Into Equipo (IDEquipo, Nombre) Values (8620, 'Equipo R6 Nuevo');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into Equipo (IDEquipo, Nombre) Values (" & (8600 + i) & ", 'Equipo R6 " & i.ToString("00") & "');" &
                " Insert Into ConfiguracionEquipo (IDConfiguracionEquipo, IDEquipo, IDLineaVenta, IDTipoTarea, IDTipoMovimiento) Values (1, " & (8600 + i) & ", 8600, 1, 1);"
        Next
        Return Alta
    End Function

    ' From the menu, the equipment settings list (its page written here) searches by
    ' equipment name, sorts by it both ways and pages by ten; settings are added for equipment 8620
    ' with no number (they take the next one of the equipment: 1, then 2), edited and deleted.
    <Fact>
    Public Sub ConfiguracionEquipoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionEquipoR6, ConfiguracionEquipoR6(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de equipo", "ConfiguracionEquipo")
                BuscaOrdenaYPagina(N, "Equipo", "Equipo R6 ", "NombreEquipo", "Equipo R6 ")

                Dim Campos As String() = {"txtIDEquipo", "8620", "txtIDLineaVenta", "8600", "txtIDTipoTarea", "2", "txtIDTipoMovimiento", "1"}
                AltaDesdeLista(N, "ConfiguracionEquipo_ABC.aspx?IDEquipo=0&IDConfiguracionEquipo=0", Campos)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionEquipo.aspx")
                AltaDesdeLista(N, "ConfiguracionEquipo_ABC.aspx?IDEquipo=0&IDConfiguracionEquipo=0", Campos)
                Dim Consulta As String = "Select Concat(Count(*), '|', Max(IDConfiguracionEquipo), '|', Max(IDTipoTarea)) From ConfiguracionEquipo Where IDEquipo = 8620"
                Assert.Equal("2|2|2", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "ConfiguracionEquipo", "IDEquipo", "8620", "ConfiguracionEquipo_ABC.aspx?IDEquipo=8620&amp;IDConfiguracionEquipo=2", "Equipo R6 Nuevo",
                    "Select IDTipoTarea From ConfiguracionEquipo Where IDEquipo = 8620 And IDConfiguracionEquipo = 2", "3", "txtIDTipoTarea", "3")
                Assert.Equal("1|1|2", DB.ObtienePrimerDato(Consulta))
            End Sub)
    End Sub

    ' Products R6P01 to R6P11 of company 1 (Producto R6 01 to 11), each with its settings for the
    ' initial inventory (type 1).
    Private Const LimpiaConfiguracionInventarioR6 As String = "Delete From Producto Where IDCompania = 1 And IDProducto Like 'R6P%'; Delete From ConfiguracionInventario Where IDCompania = 1 And IDProducto Like 'R6P%'"
    Private Shared Function ConfiguracionInventarioR6() As String
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R6P" & i.ToString("00") & "', 'Producto R6 " & i.ToString("00") & "');" &
                " Insert Into ConfiguracionInventario (IDCompania, IDProducto, IDTipoInventario, SolicitaEstadoCalidad, InventarioPorPieza) Values (1, 'R6P" & i.ToString("00") & "', 1, 'NO', 'NO');"
        Next
        Return Alta
    End Function

    ' From the menu, the inventory settings list of the user's company searches by product
    ' name, sorts by it both ways and pages by ten; each row links to its _ABC page by company,
    ' product and inventory type (that page stops at the licence:
    ' CatalogosExternosTests.ConfiguracionInventarioSeDetieneEnLaLicencia).
    <Fact>
    Public Sub ConfiguracionInventarioListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionInventarioR6, ConfiguracionInventarioR6(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de inventario", "ConfiguracionInventario")
                BuscaOrdenaYPagina(N, "Producto", "Producto R6 ", "NombreProducto", "Producto R6 ")
                Assert.Contains("ConfiguracionInventario_ABC.aspx?IDCompania=1&amp;IDProducto=R6P11&amp;IDTipoInventario=1", N.Html)
                Assert.Contains("Inicial", N.Texto)
            End Sub)
    End Sub

    ' Warehouse IDBodega with company 1, and its label (1) for the initial inventory.
    Private Const LimpiaConfiguracionInventarioEtiqR6 As String = LimpiaBodegasR6 & "; Delete From BodegaCompania Where IDBodega Between 8600 And 8699;" &
        " Delete From ConfiguracionInventarioEtiq Where IDBodega Between 8600 And 8699; Delete From Etiqueta Where IDEtiqueta = 8600"
    Private Shared Function ConfiguracionInventarioEtiqR6(ByVal IDBodega As Integer) As String
        Return " Insert Into BodegaCompania (IDBodega, IDCompania) Values (" & IDBodega & ", 1);" &
            " Insert Into ConfiguracionInventarioEtiq (IDBodega, IDCompania, IDTipoInventario, IDEtiqueta) Values (" & IDBodega & ", 1, 1, 1);"
    End Function

    ' From the menu, the list of inventory labels of the user's company searches by
    ' warehouse name, sorts by it both ways and pages by ten; the label of the cyclic inventory of
    ' warehouse 8620 is added, changed to label 8600 and deleted.
    <Fact>
    Public Sub ConfiguracionInventarioEtiqListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionInventarioEtiqR6, BodegasR6(AddressOf ConfiguracionInventarioEtiqR6) &
            " Insert Into BodegaCompania (IDBodega, IDCompania) Values (8620, 1); Insert Into Etiqueta (IDEtiqueta, Nombre) Values (8600, 'Etiqueta R6')",
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de etiqueta de inventario", "ConfiguracionInventarioEtiq")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R6 ", "NombreBodega", "Bodega R6 ")

                AltaDesdeLista(N, "ConfiguracionInventarioEtiq_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoInventario=0", "txtIDBodega", "8620", "txtIDCompania", "1",
                    "txtIDTipoInventario", "2", "txtIDEtiqueta", "1")
                Dim Consulta As String = "Select IDEtiqueta From ConfiguracionInventarioEtiq Where IDBodega = 8620 And IDCompania = 1 And IDTipoInventario = 2"
                Assert.Equal("1", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "ConfiguracionInventarioEtiq", "IDBodega", "8620", "ConfiguracionInventarioEtiq_ABC.aspx?IDBodega=8620&amp;IDCompania=1&amp;IDTipoInventario=2", "Bodega R6 Nueva",
                    Consulta, "8600", "txtIDEtiqueta", "8600")
            End Sub)
    End Sub

    ' Warehouse IDBodega with company 1, and the receiving settings there of product R6P01.
    Private Const LimpiaConfiguracionProductoIngresoR6 As String = LimpiaBodegasR6 & "; Delete From BodegaCompania Where IDBodega Between 8600 And 8699;" &
        " Delete From ConfiguracionProductoIngreso Where IDBodega Between 8600 And 8699; Delete From Producto Where IDCompania = 1 And IDProducto = 'R6P01'"
    Private Shared Function ConfiguracionProductoIngresoR6(ByVal IDBodega As Integer) As String
        Return " Insert Into BodegaCompania (IDBodega, IDCompania) Values (" & IDBodega & ", 1);" &
            " Insert Into ConfiguracionProductoIngreso (IDBodega, IDCompania, IDProducto, IDEstadoCalidad, IDTipoContenedor, IDNivelImpresion, IDCondicionIngreso, IDEtiqueta, PorcentajeReciboAdicional)" &
            " Values (" & IDBodega & ", 1, 'R6P01', 'A', 1, 1, 1, 1, 0);"
    End Function

    ' From the menu, the product receiving settings list of the user's company searches by
    ' warehouse name, sorts by it both ways and pages by ten; the settings of product R6P01 in
    ' warehouse 8620 are added (the quality state typed in lower case is kept in upper case),
    ' edited and deleted.
    <Fact>
    Public Sub ConfiguracionProductoIngresoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionProductoIngresoR6, BodegasR6(AddressOf ConfiguracionProductoIngresoR6) &
            " Insert Into BodegaCompania (IDBodega, IDCompania) Values (8620, 1); Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R6P01', 'Producto R6')",
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de ingreso de producto", "ConfiguracionProductoIngreso")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R6 ", "NombreBodega", "Bodega R6 ")

                AltaDesdeLista(N, "ConfiguracionProductoIngreso_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0", "txtIDBodega", "8620", "txtIDCompania", "1",
                    "txtIDProducto", "R6P01", "txtIDEstadoCalidad", "q", "txtIDTipoContenedor", "1", "txtIDNivelImpresion", "2", "txtIDCondicionIngreso", "1",
                    "txtIDEtiqueta", "1", "txtPorcentajeReciboAdicional", "10", "ddlSolicitaLoteProveedor", "SI")
                Dim Consulta As String = "Select Concat(IDEstadoCalidad, '|', IDNivelImpresion, '|', PorcentajeReciboAdicional, '|', SolicitaLoteProveedor) From ConfiguracionProductoIngreso" &
                    " Where IDBodega = 8620 And IDCompania = 1 And IDProducto = 'R6P01'"
                Assert.Equal("Q|2|10|SI", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "ConfiguracionProductoIngreso", "IDBodega", "8620", "ConfiguracionProductoIngreso_ABC.aspx?IDBodega=8620&amp;IDCompania=1&amp;IDProducto=R6P01", "Bodega R6 Nueva",
                    Consulta, "A|2|15|SI", "txtIDEstadoCalidad", "A", "txtPorcentajeReciboAdicional", "15")
            End Sub)
    End Sub

    ' Warehouse IDBodega, which R6USR works in, with its station 1 and that station's automatic
    ' replenishment.
    Private Const LimpiaConfiguracionReabastoR6 As String = LimpiaBodegasR6 & "; Delete From Estacion Where IDBodega Between 8600 And 8699;" &
        " Delete From ConfiguracionReabasto Where IDBodega Between 8600 And 8699"
    Private Shared Function ConfiguracionReabastoR6(ByVal IDBodega As Integer) As String
        Return EstacionR6(IDBodega) & " Insert Into ConfiguracionReabasto (IDBodega, IDEstacion, IDTipoReabasto, IDPrioridadReabasto, UtilizarContenedor) Values (" & IDBodega & ", 1, 'Automatico', 1, 'NO');"
    End Function

    Private Shared Function EstacionR6(ByVal IDBodega As Integer) As String
        Return " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & UsuarioR6 & "', " & IDBodega & ", 1, 'NO');" &
            " Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (" & IDBodega & ", 1, 'Estacion R6');"
    End Function

    ' From the menu, the replenishment settings list of the user's warehouses searches by
    ' warehouse name, sorts by it both ways and pages by ten; the automatic replenishment of station
    ' 1 of warehouse 8620 is added, edited and deleted.
    <Fact>
    Public Sub ConfiguracionReabastoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionReabastoR6, BodegasR6(AddressOf ConfiguracionReabastoR6) & EstacionR6(8620),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("Configuración de reabasto", "ConfiguracionReabasto")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R6 ", "NombreBodega", "Bodega R6 ")
                ' Opened again, the list is sorted by warehouse, so one click on its header sorts it descending.
                N.Abre("/LORSANIX/Catalogos/ConfiguracionReabasto.aspx")
                BuscaOrdenaYPagina(N, "Bodega", "Bodega R6 ", "IDBodega", "Bodega R6 ", Clics:=1)

                AltaDesdeLista(N, "ConfiguracionReabasto_ABC.aspx?IDBodega=0&IDEstacion=0&IDTipoReabasto=0", "txtIDBodega", "8620", "txtIDEstacion", "1",
                    "txtIDPrioridadReabasto", "1", "ddlUtilizarContenedor", "SI")
                Dim Consulta As String = "Select Concat(IDPrioridadReabasto, '|', UtilizarContenedor) From ConfiguracionReabasto Where IDBodega = 8620 And IDEstacion = 1 And IDTipoReabasto = 'Automatico'"
                Assert.Equal("1|SI", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "ConfiguracionReabasto", "IDBodega", "8620", "ConfiguracionReabasto_ABC.aspx?IDBodega=8620&amp;IDEstacion=1&amp;IDTipoReabasto=Automatico", "Bodega R6 Nueva",
                    Consulta, "1|NO", "ddlUtilizarContenedor", "NO")
            End Sub)
    End Sub

    ' Settings added for a key that already has them (system 8601, warehouse
    ' 8601, warehouse 8601 with company 1) are refused by the database and shown; the stored rows
    ' keep their values.
    <Fact>
    Public Sub ConfiguracionRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaSistemasR6 & ";" & LimpiaConfiguracionBodegaR6 & ";" & LimpiaConfiguracionBodegaCompaniaR6,
            SistemasR6() & BodegasR6(Function(IDBodega) ConfiguracionBodegaR6(IDBodega) & ConfiguracionBodegaCompaniaR6(IDBodega)),
            Sub(DB)
                RepetidoNoSeAgrega(DB, "ConfiguracionSistema_ABC.aspx?IDSistema=0", "Select DiasVigenciaPassword From ConfiguracionSistema Where IDSistema = 8601", "30",
                    {"txtIDSistema", "8601"}.Concat(CamposSistema).ToArray())
                RepetidoNoSeAgrega(DB, "ConfiguracionBodega_ABC.aspx?IDBodega=0", "Select ModoUbicarReabasto From ConfiguracionBodega Where IDBodega = 8601", "Manual",
                    {"txtIDBodega", "8601", "txtIDEtiquetaCargaCamion", "1", "txtIDPrioridadReabasto", "1", "dllModoUbicarReabasto", "Automatico"})
                RepetidoNoSeAgrega(DB, "ConfiguracionBodegaCompania_ABC.aspx?IDBodega=0&IDCompania=0", "Select DiasVigenciaDocumento From ConfiguracionBodegaCompania Where IDBodega = 8601 And IDCompania = 1", "30",
                    {"txtIDBodega", "8601", "txtIDCompania", "1", "txtDiasVigenciaDocumento", "15", "txtIDTipoImpresion", "1"})
            End Sub)
    End Sub

    ' Opens each list (menu line, list page, search field, value) from the menu, searches it and
    ' checks what it shows with Revisa.
    Private Shared Sub EnCadaLista(ByVal Listas As String()(), ByVal Revisa As Action(Of Navegador))
        For Each Lista As String() In Listas
            Dim N As Navegador = DesdeElMenu(Lista(0), Lista(1))
            Busca(N, Lista(2), Lista(3))
            Revisa(N)
        Next
    End Sub

    ' The warehouse-company, station and replenishment settings lists show
    ' only the warehouses the user works in: those of warehouse 8605, which R6USR does not work in,
    ' are not listed.
    <Fact>
    Public Sub ConfiguracionesSoloDeBodegasDelUsuario()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConfiguracionBodegaCompaniaR6 & ";" & LimpiaConfiguracionReabastoR6 & "; Delete From ConfiguracionEstacion Where IDBodega Between 8600 And 8699",
            BodegasR6(Function(IDBodega) ConfiguracionReabastoR6(IDBodega) &
                " Insert Into ConfiguracionBodegaCompania (IDBodega, IDCompania, DiasVigenciaDocumento, AplicaModuloCitas) Values (" & IDBodega & ", 1, 30, 'NO');" &
                " Insert Into ConfiguracionEstacion (IDBodega, IDEstacion, SurtidoConsConEtiqMtra) Values (" & IDBodega & ", 1, 'NO');"),
            Sub(DB)
                DB.EjecutaQuery("Delete From UsuarioBodegaCompania Where IDUsuario = '" & UsuarioR6 & "' And IDBodega = 8605")
                EnCadaLista({New String() {"Configuración de bodega compañía", "ConfiguracionBodegaCompania", "Bodega", "Bodega R6 "},
                             New String() {"Configuración de estación", "ConfiguracionEstacion", "Bodega", "Bodega R6 "},
                             New String() {"Configuración de reabasto", "ConfiguracionReabasto", "Bodega", "Bodega R6 "}},
                    Sub(N)
                        Assert.Contains("Bodega R6 04", N.Texto)
                        Assert.DoesNotContain("Bodega R6 05", N.Texto)
                        Assert.Contains("Registros: 10", N.Texto)
                    End Sub)
            End Sub)
    End Sub

    ' The inventory, inventory label and product receiving settings lists
    ' show only the rows of the user's company (1): those of company 8601 in the same warehouse and
    ' for a product of its own are not listed.
    <Fact>
    Public Sub ConfiguracionesSoloDeLaCompaniaDelUsuario()
        If EnOtroDominio() Then Return
        Dim Alta As String = " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8601, 'Bodega R6 01', 'Razon R6');" &
            " Insert Into Compania (IDCompania, Nombre, RazonSocial) Values (8601, 'Compania R6', 'Razon R6');"
        For Each Fila As String() In {New String() {"1", "R6P01"}, New String() {"8601", "R6P02"}}
            Alta &= " Insert Into BodegaCompania (IDBodega, IDCompania) Values (8601, " & Fila(0) & ");" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (" & Fila(0) & ", '" & Fila(1) & "', 'Producto R6 " & Fila(1) & "');" &
                " Insert Into ConfiguracionInventario (IDCompania, IDProducto, IDTipoInventario) Values (" & Fila(0) & ", '" & Fila(1) & "', 1);" &
                " Insert Into ConfiguracionInventarioEtiq (IDBodega, IDCompania, IDTipoInventario, IDEtiqueta) Values (8601, " & Fila(0) & ", 1, 1);" &
                " Insert Into ConfiguracionProductoIngreso (IDBodega, IDCompania, IDProducto, IDEstadoCalidad, IDTipoContenedor, IDNivelImpresion, IDCondicionIngreso, IDEtiqueta)" &
                " Values (8601, " & Fila(0) & ", '" & Fila(1) & "', 'A', 1, 1, 1, 1);"
        Next
        ConDatos(LimpiaConfiguracionInventarioEtiqR6 & ";" & LimpiaConfiguracionProductoIngresoR6 & ";" & LimpiaConfiguracionCompaniaR6 &
            "; Delete From Producto Where IDProducto In ('R6P01', 'R6P02'); Delete From ConfiguracionInventario Where IDProducto In ('R6P01', 'R6P02')", Alta,
            Sub(DB)
                EnCadaLista({New String() {"Configuración de inventario", "ConfiguracionInventario", "Producto", "Producto R6"},
                             New String() {"Configuración de etiqueta de inventario", "ConfiguracionInventarioEtiq", "Bodega", "Bodega R6"},
                             New String() {"Configuración de ingreso de producto", "ConfiguracionProductoIngreso", "Bodega", "Bodega R6"}},
                    Sub(N)
                        Assert.Contains("Registros: 1", N.Texto)
                        Assert.DoesNotContain("Compania R6", N.Texto)
                        Assert.DoesNotContain("R6P02", N.Texto)
                    End Sub)
            End Sub)
    End Sub
End Class
