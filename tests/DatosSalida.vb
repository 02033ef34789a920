' The small shipment the shipment tests start from, for key prefix P (its strings), number B
' (its numbers: B and B + 1) and office user U.
Public Module DatosSalida

    ' User U (a copy of ADMIN) and the shipment P & "EMB"/1 (shipment type 1, state 2) ready for release
    ' at dock B: document P & "DS" (destination P & "D", mail cliente@localhost, output type B with
    ' alerts on) asks 10 of P & "P", all assigned from pallet P & "C1" (2 boxes of 5) in storage
    ' location B + 1 of warehouse 1.
    Public Function Embarque(ByVal P As String, ByVal B As Integer, ByVal U As String) As String
        ' The fixture is written with the literal keys E7ADMIN, E7, 9501 and 9500, and Claves
        ' rewrites every occurrence, names included ('Zona E7' becomes 'Zona ' & P). For
        ' Embarque("U4", 4610, "U4EMBUSR") the user is U4EMBUSR, the shipment U4EMB, the output
        ' type and dock 4610 and the rack location 4611. The quantities agree on 10 everywhere:
        ' required and assigned on the line, the assignment row, the generic InventarioBodega row
        ' (-1 container and box counts, lot GENERICO) and the pallet's 2 boxes of 5. The user
        ' copies ADMIN's row, so without ADMIN no user row is inserted.
        Return Claves("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Select 'E7ADMIN', IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'ADMIN';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('E7ADMIN', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('E7ADMIN', 1);" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('E7ADMIN', 1, 1, 'SI');" &
            " Insert Into Zona (IDZona, Nombre) Values (9500, 'Zona E7');" &
            " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial, CorreoElectronico) Values ('E7D', 1, 4, 3, 9500, 'Tienda Norte', 'Tienda Norte SA', 'cliente@localhost');" &
            " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9500, 'Salida E7');" &
            " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9500, 'Salida E7', 5, '.txt');" &
            " Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, IDEstadoCalidad, IDTipoSurtido, IDEtiqueta, IDTipoEmbarque, EnviarAlerta, AplicaModuloCitas, AplicaModuloPatios," &
            " CreaDocumentoAutomatico, AsignaExistencias, ArmadoEmbarque, LiberacionEmbarque, SurtidoInterno, SurtidoEmbarque, VerificacionUbicacion, VerificacionSurtido, SeleccionaPrioridad," &
            " CancelaSurtido, CierreEmbarque, AsignaExistenciaAutomatico, ArmaEmbarqueAutomatico, LiberaEmbarqueAutomatico, SurteEmbarqueAutomatico, CierraEmbarqueAutomatico, DistribucionSalida," &
            " ForzarReabastoEnSurtido, Empaque, VerificaEquipo, EmpaqueMultipleEtiqueta, SolicitaDatosTransporteEmb)" &
            " Values (1, 1, 9500, 'A', 2, 9500, 1, 'SI', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values (9500, 1, 'Tipo E7'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (9500, 'Linea E7');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('9500', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values (9500, 1, 'Almacenaje E7');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (9500, 30, 60);" &
            " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta, ProductoActivo)" &
            " Values (1, 'E7P', 9500, 9500, '9500', 9500, 9500, 2, 'Aceite', 1, 0.5, 'NO', 'NO', 'ACTIVO');" &
            " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja) Values (9500, 1, 'E7P', 2, 5);" &
            " Insert Into CriterioSurtido (IDCompania, IDProducto, Pesar, GeneraMovPiezas, SurtidoConCajas, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad," &
            " EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, VerificaProductoSurtido, VerificaProductoCarga," &
            " SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido) Values (1, 'E7P', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
            " Values ('E7DS', 1, 1, 9500, 'E7D', 1, 'E7REF', '2024-03-05', '2024-03-05', '2024-03-06');" &
            " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEstadoCalidad, IDEstadoAsignacion, UnidadXCaja, CajaXConjunto, IDEmbarque, IDDetalleEmbarque, SecuenciaCarga, CantidadRequerida, CantidadAsignada)" &
            " Values ('E7DS', 1, 0, 1, 'E7P', 'A', 2, 5, 2, 'E7EMB', 1, 1, 10, 10);" &
            " Insert Into DetalleAsignaExistencia (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDDetalleAsignaExistencia, IDBodega, IDCompania, IDProducto, IDEstadoCalidad, UnidadXCaja, CajaXConjunto, CantidadAsignada)" &
            " Values ('E7DS', 1, 0, 1, 1, 1, 'E7P', 'A', 5, 2, 10);" &
            " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque) Values ('E7EMB', 1, 1, 1);" &
            " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDTipoAgrupacion, IDBodega, IDAnden, AplicaSurtidoConsolidado, CargaCamion) Values ('E7EMB', 1, 2, 1, 1, 9500, 'NO', 'NO');" &
            " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, PesoMaximo, VolumenMaximo, CargaPiso) Values (1, 9500, 4, 1, 2, 1, 'Anden E7', 1000, 1000, 'NO');" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 9500, 9500, 1, 1, 'AN', 1, 1, 9500, 9500, 1, 1, 1, 1, 1, 10, 'ANDEN-E7'), (1, 9501, 9500, 1, 1, 'E7', 1, 1, 9500, 9500, 1, 1, 1, 3, 4, 10, 'RACK-E7-01');" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (9500, 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (9500, 'Grupo E7');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 9500, 1, 1, 'E7', 1), (1, 9500, 1, 1, 'AN', 1);" &
            " Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 9500, 'Nave E7'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 9500, 1, 'Area E7');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 9500, 1, 1, 'Sector E7');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 9500, 1, 1, 'E7', 'Pasillo E7'), (1, 9500, 1, 1, 'AN', 'Andenes E7');" &
            " Insert Into UbicacionAnden (IDBodega, IDUbicacion, IDAnden) Values (1, 9500, 9500);" &
            " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario) Values (1, 1, 'E7P', -1, 'A', 'GENERICO', -1, -1, 10, 10);" &
            " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, DocumentoReferencia, FechaDocumento) Values ('E7DI', 1, 1, 1, 3, 'REF-E7', '2024-01-01');" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, UnidadXCaja, CajaXConjunto, IDDocumentoIngreso, IDDetalleIngreso," &
            " LoteInterno, LoteProveedor, LoteFabricante, FechaCaducidad, FechaReanalisis, FechaFabricacion, Posicion)" &
            " Values ('E7C1', 1, 'E7P', 1, 9501, 'A', 1, 'PZA', 10, 5, 2, 'E7DI', 1, 'E7L', 'E7LP', 'E7LF', '2030-01-01', '2030-01-01', '2024-01-01', 1)", P, B, U)
    End Function

    ' The picking row of line Linea of P & "DS" (Embarque), picked at Hora: Cantidad of P & "P" from pallet
    ' Conjunto under master label P & "EM1", placed at dock B and pending load.
    Public Function Surtida(ByVal P As String, ByVal B As Integer, ByVal Linea As Integer, ByVal Hora As String, ByVal Cantidad As Integer, ByVal Conjunto As String) As String
        ' Unlike Embarque, the keys are built by concatenation from P and B, not through Claves,
        ' so no literal here is rewritten. Hora is the hour and minute, with seconds ":00"
        ' appended. Surtida("U4", 4610, 1, "10:15", 10, "U4C1") gives a picking row at 10:15:00 on
        ' the fixture's day, at dock 4610, of 10 pieces from pallet U4C1. The leading space lets
        ' this text follow another statement when the two are concatenated, as after Embarque's
        ' text.
        Return " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDEquipo, IDEmbarque, IDDetalleEmbarque, IDBodega," &
            " CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDEstadoCalidad, IDTipoContenedor, UnidadXCaja, CajaXConjunto, IDAnden, IDConjunto, AsignaExistencias, SurtidoInterno)" &
            " Values ('" & P & "DS', " & Linea & ", 0, '2024-03-05 " & Hora & ":00', 1, '" & P & "P', 1, '" & P & "EMB', 1, 1, " & Cantidad & ", 5, '" & P & "EM1', 'A', 1, 5, 2, " & B & ", '" & Conjunto & "', 'SI', 'NO')"
    End Function

    ' Removes the rows of Embarque and what the shipment processes made of them.
    Public Function BorraEmbarque(ByVal P As String, ByVal B As Integer, ByVal U As String) As String
        ' Runs through Claves with the same literal keys as Embarque, so it deletes exactly the
        ' keys that the call with the same P, B and U inserted. Deleting absent rows does nothing,
        ' so it can run before the fixture as well as after it. Rows found through DetalleSalida
        ' and DetalleTareaSurtido (master labels, tasks) are deleted before those tables' own
        ' rows, which come later in the batch; in the other order their subqueries would find
        ' nothing. RegistroSurtido is deleted by shipment, so rows added by Surtida go too.
        Return Claves("Delete From Usuario Where IDUsuario = 'E7ADMIN'; Delete From UsuarioRol Where IDUsuario = 'E7ADMIN'; Delete From PermisoBodega Where IDUsuario = 'E7ADMIN';" &
        " Delete From UsuarioBodegaCompania Where IDUsuario = 'E7ADMIN'; Delete From Sesion Where IDUsuario = 'E7ADMIN'; Delete From VariablesPC Where IDUsuario = 'E7ADMIN';" &
        " Delete From Zona Where IDZona = 9500; Delete From Destino Where IDDestino = 'E7D'; Delete From CargaEmbarque Where IDDestino = 'E7D';" &
        " Delete From TipoSalida Where IDTipoSalida = 9500; Delete From ConfiguracionSurtido Where IDTipoSalida = 9500; Delete From Etiqueta Where IDEtiqueta = 9500;" &
        " Delete From Producto Where IDCompania = 1 And IDProducto = 'E7P'; Delete From Armado Where IDArmado = 9500;" &
        " Delete From TipoProducto Where IDTipoProducto = 9500; Delete From LineaVenta Where IDLineaVenta = 9500; Delete From UnidadProducto Where IDUnidadProducto = '9500';" &
        " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 9500; Delete From Caducidad Where IDCaducidad = 9500;" &
        " Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = 'E7P';" &
        " Delete From DocumentoSalida Where IDDocumentoSalida = 'E7DS';" &
        " Delete From DetalleAsignaExistencia Where IDDocumentoSalida = 'E7DS';" &
        " Delete From Embarque Where IDEmbarque = 'E7EMB'; Delete From DetalleEmbarque Where IDEmbarque = 'E7EMB';" &
        " Delete From Anden Where IDBodega = 1 And IDAnden = 9500; Delete From UbicacionAnden Where IDBodega = 1 And IDAnden = 9500;" &
        " Delete From Ubicacion Where IDBodega = 1 And IDUbicacion In (9500, 9501); Delete From Nave Where IDBodega = 1 And IDNave = 9500;" &
        " Delete From Area Where IDBodega = 1 And IDNave = 9500; Delete From Sector Where IDBodega = 1 And IDNave = 9500; Delete From Pasillo Where IDBodega = 1 And IDNave = 9500;" &
        " Delete From Lado Where IDBodega = 1 And IDNave = 9500; Delete From Volumen Where IDVolumen = 9500; Delete From GrupoUbicacion Where IDGrupoUbicacion = 9500;" &
        " Delete From InventarioBodega Where IDBodega = 1 And IDProducto = 'E7P'; Delete From TransConjunto Where IDConjunto = 'E7C1'; Delete From HistTransConjunto Where IDConjunto = 'E7C1';" &
        " Delete From RegistroSurtido Where IDEmbarque = 'E7EMB'; Delete From HistRegistroSurtido Where IDEmbarque = 'E7EMB'; Delete From DocumentoSalidaExportacion Where IDDocumentoSalida = 'E7DS'; Delete From DetalleSalidaExportacion Where IDDocumentoSalida = 'E7DS';" &
        " Delete From EtiquetaMaestra Where EtiquetaMaestra In (Select EtiquetaMaestra From DetalleSalida Where IDDocumentoSalida = 'E7DS');" &
        " Delete From DocumentoIngreso Where IDDocumentoIngreso = 'E7DI'; Delete From Conjunto Where IDConjunto = 'E7C1'; Delete From ConjuntoTarea Where IDConjunto = 'E7C1';" &
        " Delete From EtiquetaMaestra Where EtiquetaMaestra In (Select EtiquetaMaestra From DetalleTareaSurtido Where IDEmbarque = 'E7EMB');" &
        " Delete From Tarea Where IDTarea In (Select IDTarea From DetalleTareaSurtido Where IDEmbarque = 'E7EMB');" &
        " Delete From DesgloseDetalleTareaSurtido Where IDDocumentoSalida = 'E7DS'; Delete From DetalleTareaSurtido Where IDEmbarque = 'E7EMB';" &
        " Delete From DetalleSalida Where IDDocumentoSalida = 'E7DS'", P, B, U)
    End Function

    ' Runs Prueba with the equipment the web picks with (IDEquipo -1): when missing, it is made of
    ' equipment type B and removed after.
    Public Sub ConEquipoWeb(ByVal DB As LORSANIX.DBNew_Class, ByVal B As Integer, ByVal Prueba As Action)
        ' Count(*) comes back as text, so EquipoWeb is True only when no equipment -1 exists; an
        ' existing one is used as it is and never deleted.
        Dim EquipoWeb As Boolean = DB.ObtienePrimerDato("Select Count(*) From Equipo Where IDEquipo = -1") = "0"
        Try
            ' Type B is deleted before it is inserted, so one left by an interrupted run does not
            ' break the insert; it is removed afterwards whether or not it existed before.
            DB.EjecutaQuery("Delete From TipoEquipo Where IDTipoEquipo = " & B & "; Insert Into TipoEquipo (IDTipoEquipo, Nombre) Values (" & B & ", 'Web')")
            ' The equipment made here points at type B, which must exist first.
            If EquipoWeb Then DB.EjecutaQuery("Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroContenedores) Values (-1, " & B & ", 1, 'LORSANIX', 1)")
            ' Prueba runs while both the type and the equipment exist.
            Prueba()
        Finally
            ' The Finally runs even when Prueba fails an assertion; the equipment goes before its
            ' type, the reverse of the inserts.
            If EquipoWeb Then DB.EjecutaQuery("Delete From Equipo Where IDEquipo = -1")
            DB.EjecutaQuery("Delete From TipoEquipo Where IDTipoEquipo = " & B)
        End Try
    End Sub

    ' The last message a page shows (its errors come this way).
    Public Function Aviso(ByVal N As Navegador) As String
        ' RightToLeft makes the search start from the end of the page, so the match is the last
        ' script block; the lazy quantifier keeps it from reaching back to an earlier opening tag.
        ' A block with more than 3000 characters between its tags cannot match, and then an
        ' earlier block is returned. With no block at all the result is an empty string. Libera
        ' and Surte pass it as an assertion's message.
        Return Text.RegularExpressions.Regex.Match(N.Html, "<script[^>]*>[\s\S]{0,3000}?</script>", Text.RegularExpressions.RegexOptions.RightToLeft).Value
    End Function

    ' Releases the shipment of Embarque (prefix P) on sld_LiberacionSurtido signed in as U, as the user
    ' does, checking the page's answer.
    Public Function Libera(ByVal P As String, ByVal U As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(U)
        ' The query string names shipment P & "EMB", detail 1, shipment type 1 and warehouse 1,
        ' the values of Embarque's rows, so this works only on that fixture.
        N.Abre("/LORSANIX/Salidas/sld_LiberacionSurtido.aspx?embarqueID=" & P & "EMB&detalleEmbarqueID=1&tipoEmbarqueID=1&BodegaID=1")
        ' The server error is checked before the page text, so a failed page reports its error
        ' rather than a missing product.
        Xunit.Assert.Equal("", N.ErrorServidor)
        ' Product P & "P" in the text shows that the document's line is listed.
        Xunit.Assert.Contains(P & "P", N.Texto)
        N.Clic(N.Nombre("cmdGenerarSurtido"))
        Xunit.Assert.Equal("", N.ErrorServidor)
        ' When the success text is missing, the page's last script, where it shows its errors,
        ' becomes the failure message.
        Xunit.Assert.True(N.Html.Contains("Liberacion de surtido completado con exito"), Aviso(N))
        ' The browser is returned on the page after the release, still signed in, for the caller
        ' to go on.
        Return N
    End Function

    ' Picks the released shipment (prefix P) from sld_SurtidoDocumentoSalidaDet as user U does: the
    ' automatic processor reserves pallet P & "C1" and the pick registers it (closing too when the
    ' output type says so); Antes runs just before Aceptar.
    Public Sub Surte(ByVal P As String, ByVal U As String, ByVal Antes As Action)
        Dim N As Navegador = Navegador.Firmado(U)
        ' The page is opened by document P & "DS" alone; the check on P & "EMB" below proves the
        ' page found that document's shipment.
        N.Abre("/LORSANIX/Salidas/sld_SurtidoDocumentoSalidaDet.aspx?IDDocumentoSalida=" & P & "DS")
        Xunit.Assert.Equal("", N.ErrorServidor)
        Xunit.Assert.Contains(P & "EMB", N.Html)
        ' Antes runs after the page is loaded and before it is posted, so the caller can change
        ' the database or the page's fields that the post will read.
        Antes()
        N.Clic(N.Nombre("cmdAceptar"))
        ' Assert.True with the error as its message, so a failure shows the server's error text.
        Xunit.Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        ' The success message names the shipment, so a message for another shipment does not pass.
        Xunit.Assert.True(N.Html.Contains("Surtido del embarque " & P & "EMB completado con exito"), Aviso(N))
    End Sub

    ' The fixture's text with its keys E7ADMIN, E7, 9501 and 9500 made U, P, B + 1 and B.
    Private Function Claves(ByVal Sql As String, ByVal P As String, ByVal B As Integer, ByVal U As String) As String
        ' Plain substring replacements in this order: E7ADMIN must go before E7, or the user key
        ' would become P & "ADMIN" and U would never be applied. For P = "U4", B = 4610 and U =
        ' "U4EMBUSR": 'E7ADMIN' becomes 'U4EMBUSR', 'E7DS' becomes 'U4DS', 9501 becomes 4611 and
        ' 9500 becomes 4610. Every occurrence is replaced, in names and values as well as keys.
        Return Sql.Replace("E7ADMIN", U).Replace("E7", P).Replace("9501", CStr(B + 1)).Replace("9500", CStr(B))
    End Function

    ' Box P & "EE" & N of shipment P & "EMB" & N (detail 1, state 5, no truck loading) in warehouse 1,
    ' company 1, weighing Peso (a number, or NULL): its picking row in state Estado at dock 1 holds 6 of
    ' product P & "P" & N (pallet P & "C" & N) for line 1 of document P & "DS" & N, destination P & "D" & N.
    Public Function CajaEmpacada(ByVal P As String, ByVal N As Integer, ByVal Estado As Integer, ByVal Peso As String) As String
        ' Peso goes into the text as it is, so it must be a SQL literal such as 2.5 or NULL. State
        ' 2 leaves the picking row's EtiquetaEmpaque NULL; any other state sets it to the box. The
        ' catalog rows (product type, sales line, unit, storage definition, expiry) are keyed by N
        ' alone, so two calls with the same N collide even with different P. For P = "X", N = 3,
        ' Estado = 2 the result is box XEE3, shipment XEMB3, product XP3 with EAN13 '750000003',
        ' catalog keys 3, and a picking row with no box label.
        Return ClavesCaja("Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, Peso, CantidadEmpaque) Values ('{P}EE{N}', 1, '{P}EMB{N}', " & Peso & ", 1);" &
            " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, EtiquetaEmpaque, IDConjunto)" &
            " Values ('{P}DS{N}', 1, 0, '2024-03-05 10:00:00', 1, '{P}P{N}', '{P}EMB{N}', 1, 1, 1, 6, " & Estado & ", '{P}EE{N}', " & If(Estado = 2, "NULL", "'{P}EE{N}'") & ", '{P}C{N}');" &
            " Insert Into Conjunto (IDConjunto, IDBodega, IDCompania, IDProducto, Cantidad, UnidadXCaja, IDTipoContenedor) Values ('{P}C{N}', 1, 1, '{P}P{N}', 6, 6, 1);" &
            " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega, IDAnden, CargaCamion) Values ('{P}EMB{N}', 1, 5, 1, 1, 'NO');" &
            " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('{P}DS{N}', 1, 1, 1, '{P}D{N}');" &
            " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('{P}D{N}', 1, 'Tienda {P}');" &
            " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values ({N}, 1, 'Tipo {P}'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values ({N}, 'Linea {P}');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('{N}', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values ({N}, 1, 'Almacenaje {P}');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values ({N}, 30, 60);" &
            " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, EAN13, SeEmpaca, Etiqueta, ProductoActivo)" &
            " Values (1, '{P}P{N}', {N}, {N}, '{N}', {N}, {N}, 1, 'Libro {P}', '75000000{N}', 'SI', 'NO', 'ACTIVO')", P, N)
    End Function

    ' Removes the rows of CajaEmpacada(P, N) and the transactions on its pallet.
    Public Function BorraCajaEmpacada(ByVal P As String, ByVal N As Integer) As String
        ' Deletes by the same placeholders as CajaEmpacada. Picking rows go by shipment, so every
        ' row of shipment P & "EMB" & N is removed. The catalog rows keyed by N go whatever P made
        ' them.
        Return ClavesCaja("Delete From EtiquetaEmpaque Where EtiquetaEmpaque = '{P}EE{N}'; Delete From RegistroSurtido Where IDEmbarque = '{P}EMB{N}';" &
            " Delete From Conjunto Where IDConjunto = '{P}C{N}'; Delete From TransConjunto Where IDConjunto = '{P}C{N}';" &
            " Delete From HistEtiquetaEmpaque Where EtiquetaEmpaque = '{P}EE{N}';" &
            " Delete From DetalleEmbarque Where IDEmbarque = '{P}EMB{N}'; Delete From DocumentoSalida Where IDDocumentoSalida = '{P}DS{N}';" &
            " Delete From Destino Where IDDestino = '{P}D{N}'; Delete From Producto Where IDCompania = 1 And IDProducto = '{P}P{N}';" &
            " Delete From TipoProducto Where IDTipoProducto = {N}; Delete From LineaVenta Where IDLineaVenta = {N}; Delete From UnidadProducto Where IDUnidadProducto = '{N}';" &
            " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = {N}; Delete From Caducidad Where IDCaducidad = {N}", P, N)
    End Function

    ''' <summary>
    ''' Replaces only the braced placeholders, which appear nowhere else in the fixture's text, so
    ''' unlike Claves no name or value is rewritten by accident.
    ''' </summary>
    Private Function ClavesCaja(ByVal Sql As String, ByVal P As String, ByVal N As Integer) As String
        Return Sql.Replace("{P}", P).Replace("{N}", CStr(N))
    End Function
End Module
