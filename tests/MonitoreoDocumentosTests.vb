Imports System.Text.RegularExpressions
Imports Xunit

' Trabajos del monitoreo: documentos de entrada y de salida en proceso, embarques,
' tareas, carga por etiqueta maestra, citas de transporte y rastreo de documentos de entrada; cada uno
' desde su línea del menú de visualización. Datos propios: claves "U1..." y números 4300-4399;
' usuario U1USR.
Public Class MonitoreoDocumentosTests
    Inherits PruebaEnSitio

    Private Const UsuarioU1 As String = "U1USR"
    Private Const MenuVisualizacion As String = "men_IndexVisualizacion"

    ' La recepción U1 (DatosPrueba.RecepcionEnAnden: documento U1DI1 del proveedor U1PROV, partida 1 de
    ' 10 piezas de U1P1, recibidas) en el andén 4300, con U1DI1 recibido en ese andén el 05/03/2024
    ' 10:00; el documento U1DI2 del mismo proveedor, por recibir, sin andén (partida 1: 4 de U1P1); el
    ' destino U1DEST de ambos y de los documentos de salida del proveedor U1PROV: U1DS1 (5 de U1P1,
    ' asignadas) y U1DS2 (partida 1: 8 pedidas, 3 asignadas).
    Private Shared ReadOnly DatosDocumentos As String =
        DatosPrueba.RecepcionEnAnden("U1", 4300) &
        " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('U1RT1', 'U1DI1');" &
        " Insert Into TransDetalleIngreso (FechaHora, IDUsuario, IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadRecibida)" &
        " Values ('20240305 10:00:00', 'U1USR', 'U1DI1', 1, 1, 'U1P1', 10);" &
        " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento)" &
        " Values ('U1DI2', 1, 1, 4300, 1, 2, 'U1PROV', 3, 'FAC-U1B', '2024-03-06');" &
        " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, IDEstadoIngreso, IDEstadoCalidad, CajaXConjunto, UnidadXCaja)" &
        " Values ('U1DI2', 1, 1, 'U1P1', 4, 1, 'A', 1, 4);" &
        " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('U1DEST', 1, 'Tienda U1');" &
        " Update DocumentoIngreso Set IDDestino = 'U1DEST' Where IDDocumentoIngreso In ('U1DI1', 'U1DI2');" &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDTipoBackOrder, IDOrigen, IDDestino, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
        " Values ('U1DS1', 1, 1, 1, 1, 'U1PROV', 'U1DEST', 'PED-U1A', '2024-03-05', '2024-03-05', '2099-12-31');" &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDTipoBackOrder, IDOrigen, IDDestino, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
        " Values ('U1DS2', 1, 1, 1, 1, 'U1PROV', 'U1DEST', 'PED-U1B', '2024-03-05', '2024-03-05', '2099-12-31');" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDProcedencia, CantidadRequerida, CantidadAsignada)" &
        " Values ('U1DS1', 1, 1, 1, 'U1P1', 2, 5, 5);" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDProcedencia, CantidadRequerida, CantidadAsignada)" &
        " Values ('U1DS2', 1, 1, 1, 'U1P1', 2, 8, 3);"

    Private Shared ReadOnly LimpiaDocumentos As String =
        " Delete From DetalleSalida Where IDDocumentoSalida Like 'U1%'; Delete From DocumentoSalida Where IDDocumentoSalida Like 'U1%';" &
        " Delete From Destino Where IDDestino = 'U1DEST'; Delete From TransDetalleIngreso Where IDDocumentoIngreso Like 'U1%';" &
        DatosPrueba.LimpiaRecepcionEnAnden("U1", 4300)

    ' Además de DatosDocumentos, el destino U1O'BRIEN ("Tienda O'Brien") con dos documentos de salida del
    ' proveedor U1PROV: U1O'BRIEN1 (2 de U1P1, asignadas) y U1O'BRIEN2 (4 pedidas, 1 asignada).
    Private Shared ReadOnly DatosOBrien As String = DatosDocumentos &
        " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('U1O''BRIEN', 1, 'Tienda O''Brien');" &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDTipoBackOrder, IDOrigen, IDDestino, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
        " Values ('U1O''BRIEN1', 1, 1, 1, 1, 'U1PROV', 'U1O''BRIEN', 'PED-U1D', '2024-03-05', '2024-03-05', '2099-12-31'), ('U1O''BRIEN2', 1, 1, 1, 1, 'U1PROV', 'U1O''BRIEN', 'PED-U1E', '2024-03-05', '2024-03-05', '2099-12-31');" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDProcedencia, CantidadRequerida, CantidadAsignada)" &
        " Values ('U1O''BRIEN1', 1, 1, 1, 'U1P1', 2, 2, 2), ('U1O''BRIEN2', 1, 1, 1, 'U1P1', 2, 4, 1);"

    Private Shared ReadOnly LimpiaOBrien As String = LimpiaDocumentos & " Delete From Destino Where IDDestino = 'U1O''BRIEN';"

    ' El embarque U1E1 de la bodega 4300 (DatosMovimiento.Bodega), partida 1 surtiendo (por cargar, placas
    ' U1-PLACA) en su andén 4300, con el documento de salida U1DS3 al destino U1DEST (partida 1: 6 de U1P1
    ' asignadas, 4 surtidas); la tarima U1CJ1 de U1DI1 surtió 4 piezas a U1DS3 el 07/03/2024 09:00 y salió
    ' a las 10:00; la tarea de surtido U1T1 de U1USR (en proceso: 6 requeridas, 4 surtidas) y su registro
    ' de surtido de las 09:00 en la etiqueta maestra U1EM1, por cargar (ya sin usuario).
    Private Shared ReadOnly DatosEmbarque As String =
        DatosMovimiento.Bodega(4300, "U1", Nothing) &
        " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque) Values ('U1E1', 4300, 1, 1);" &
        " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDBodega, IDTipoAgrupacion, IDEstadoEmbarque, IDEstadoSurtido, IDEstadoCarga, Placas)" &
        " Values ('U1E1', 1, 4300, 1, 4, 5, 1, 'U1-PLACA');" &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDTipoBackOrder, IDOrigen, IDDestino, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
        " Values ('U1DS3', 4300, 1, 1, 1, 'U1PROV', 'U1DEST', 'PED-U1C', '2024-03-07', '2024-03-07', '2099-12-31');" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDProcedencia, CantidadRequerida, CantidadAsignada, CantidadSurtida, IDEmbarque, IDDetalleEmbarque, SecuenciaCarga)" &
        " Values ('U1DS3', 1, 1, 1, 'U1P1', 2, 6, 6, 4, 'U1E1', 1, 1);" &
        MovimientoU1CJ1(5, "09:00") & MovimientoU1CJ1(7, "10:00") &
        " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, CargaPiso) Values (4300, 4300, 4, 2, 2, 1, 'Anden U1', 'NO');" &
        " Update DetalleEmbarque Set IDAnden = 4300 Where IDEmbarque = 'U1E1';" &
        " Insert Into Tarea (IDTarea, IDBodega, IDCompania, IDTipoTarea, IDEstadoTarea, IDUsuario, FechaHora) Values ('U1T1', 4300, 1, 5, 5, 'U1USR', '20240307 08:30:00');" &
        " Insert Into DetalleTareaSurtido (IDTarea, IDBodega, IDCompania, IDTipoMovimiento, IDEstadoTarea, IDProducto, CantidadRequerida, CantidadSurtida, IDUsuario, IDDocumentoSalida," &
        " IDEmbarque, IDDetalleEmbarque, IDUbicacionOrigen, IDAnden, EtiquetaMaestra) Values ('U1T1', 4300, 1, 1, 5, 'U1P1', 6, 4, 'U1USR', 'U1DS3', 'U1E1', 1, 4300, 4300, 'U1EM1');" &
        " Insert Into DesgloseDetalleTareaSurtido (IDTarea, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, CantidadRequerida, CantidadSurtida) Values ('U1T1', 'U1DS3', 1, 1, 6, 4);" &
        " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDUsuario, IDEmbarque, IDDetalleEmbarque," &
        " IDBodega, CantidadSurtida, CantidadCargada, IDEstadoRegistroSurtido, EtiquetaMaestra, IDAnden, IDUbicacionDestino)" &
        " Values ('U1DS3', 1, 1, '20240307 09:00:00', 1, 'U1P1', NULL, 'U1E1', 1, 4300, 4, 0, 5, 'U1EM1', 4300, 4300);"

    Private Shared ReadOnly LimpiaEmbarque As String =
        " Delete From DetalleEmbarque Where IDEmbarque Like 'U1%'; Delete From Embarque Where IDEmbarque Like 'U1%';" &
        " Delete From Tarea Where IDTarea Like 'U1%'; Delete From DetalleTareaSurtido Where IDTarea Like 'U1%'; Delete From DesgloseDetalleTareaSurtido Where IDTarea Like 'U1%';" &
        " Delete From RegistroSurtido Where IDDocumentoSalida Like 'U1%'; Delete From Anden Where IDBodega = 4300;" &
        LimpiaDocumentos & DatosMovimiento.BorraBodega(4300, "U1", Nothing)

    ' La transacción Tipo de la tarima U1CJ1 (4 piezas de U1P1, de U1DI1 partida 1, para U1DS3) el
    ' 07/03/2024 a la hora Hora.
    Private Shared Function MovimientoU1CJ1(ByVal Tipo As Integer, ByVal Hora As String) As String
        Return " Insert Into HistTransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania, IDTipoContenedor, IDDocumentoIngreso, IDDetalleIngreso," &
            " IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDEstadoCalidad, IDProducto, IDUnidadMedida, IDDestino, Cantidad)" &
            " Values ('U1CJ1', '20240307 " & Hora & ":00', 'U1USR', " & Tipo & ", 1, 1, 1, 'U1DI1', 1, 'U1DS3', 1, 1, 'A', 'U1P1', 'PZA', 'U1DEST', 4);"
    End Function

    ' Desde la línea Linea del menú de visualización, la página con la bodega Bodega y los campos Campos
    ' (id, valor, ...): Aplicar filtro.
    Private Shared Function DesdeMenuConBodega(ByVal Linea As String, ByVal Bodega As String, ByVal ParamArray Campos As String()) As Navegador
        Dim N As Navegador = Navegador.Firmado(UsuarioU1).DesdeMenu(MenuVisualizacion, Linea)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), Bodega)
        For i As Integer = 0 To Campos.Length - 1 Step 2
            N.Llena(N.Nombre(Campos(i)), Campos(i + 1))
        Next
        N.Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Return N
    End Function

    ' El resumen de documentos de salida en proceso de la bodega 1, el proveedor U1PROV y el destino
    ' U1DEST (Aplicar filtro guarda esos filtros para las consultas que abre; los totales cuentan por
    ' bodega, proveedor y destino).
    Private Shared Function ResumenSalidas() As Navegador
        Return DesdeMenuConBodega("Documentos de salida en proceso", "1", "txtIDOrigen", "U1PROV", "txtIDDestino", "U1DEST")
    End Function

    ' Con los filtros de ResumenSalidas guardados, desde el menú los documentos de entrada en proceso.
    Private Shared Function EntradasEnProceso() As Navegador
        Dim N As Navegador = ResumenSalidas().DesdeMenu(MenuVisualizacion, "Documentos de entrada en proceso")
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Return N
    End Function

    ' Clic en el botón Boton de la página de N: no falla y la página muestra Mensaje.
    Private Shared Sub ClicConMensaje(ByVal N As Navegador, ByVal Boton As String, ByVal Mensaje As String)
        N.Clic(N.Nombre(Boton))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Contains(Mensaje, N.Html)
    End Sub

    ' Abre Url en N y revisa que no falle.
    Private Shared Sub Abre(ByVal N As Navegador, ByVal Url As String)
        N.Abre(Url)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' Con la bodega 1, el proveedor U1PROV y el destino U1DEST elegidos, desde el menú los
    ' documentos de entrada en proceso muestran U1DI1 y U1DI2 con sus cantidades (pedidas 10 y 4,
    ' recibidas 10) y la última recepción de U1DI1; sus partidas: la 1 de U1P1, 10 recibidas.
    <Fact>
    Public Sub DocumentosDeEntradaEnProcesoYSusPartidas()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaDocumentos, DatosDocumentos,
            Sub(DB)
                Dim N As Navegador = EntradasEnProceso()
                Assert.Equal("Proveedor U1", N.Valor("txtNombreOrigen"))
                Assert.Contains("Todos los estados", N.Html)
                Assert.Contains("U1DI1", N.Texto)
                Assert.Contains("U1DI2", N.Texto)
                Assert.Contains("05/03/2024 10:00", N.Texto)
                Assert.Contains("Registros: 2 0 14 10", N.Texto)

                N.Sigue("mon_MonitoreoDocEntEnProcesoDetEnt.aspx?IDDocumentoIngreso=U1DI1")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("FAC-U1", N.Valor("txtDocumentoReferencia"))
                Assert.Contains("Caja U1", N.Texto)
                Assert.Contains("Registros: 1", N.Texto)
                Assert.Contains("05/03/2024 10:00", N.Texto)
            End Sub)
    End Sub

    ' "Andén" deja sólo los documentos recibidos en un andén (U1DI1, andén 4300; U1DI2 no), y
    ' la búsqueda por documento deja sólo el buscado.
    <Fact>
    Public Sub DocumentosDeEntradaPorAndenYBusqueda()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaDocumentos, DatosDocumentos,
            Sub(DB)
                Dim N As Navegador = EntradasEnProceso()
                N.Llena(N.Nombre("chkAnden"), "on").Evento(N.Nombre("chkAnden"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("U1DI1", N.Texto)
                Assert.DoesNotContain("U1DI2", N.Texto)
                Assert.Contains("Por Recibir 05/03/2024 4300", N.Texto)

                N.Llena(N.Nombre("chkAnden"), "").Evento(N.Nombre("chkAnden"))
                N.Busca("IDDocumentoIngreso", "U1DI2")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("U1DI2", N.Texto)
                Assert.DoesNotContain("U1DI1", N.Texto)
            End Sub)
    End Sub

    ' Desde el menú, el resumen de documentos de salida de la bodega 1 y el destino U1DEST
    ' cuenta 2 documentos, 1 asignado y 1 con faltante de asignación; "Faltantes de asignación" lista
    ' sólo U1DS2 y su liga muestra su partida (8 pedidas, 3 asignadas); el total lista ambos.
    <Fact>
    Public Sub DocumentosDeSalidaEnProcesoResumenDocumentosYPartidas()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaDocumentos, DatosDocumentos,
            Sub(DB)
                Dim N As Navegador = ResumenSalidas()
                Assert.Equal("2", N.Valor("txtTotal"))
                Assert.Equal("1", N.Valor("txtAsignados"))
                Assert.Equal("1", N.Valor("txtFaltanteAsignados"))
                Assert.Equal("0", N.Valor("txtFacturados"))
                Dim Total As String = N.Destino("cmdTotal")

                Abre(N, N.Destino("cmdFaltanteAsignados"))
                Assert.Contains("U1DS2", N.Texto)
                Assert.DoesNotContain("U1DS1", N.Texto)
                N.Sigue("mon_MonitoreoDocSalEnProcesoDetSal.aspx?IDDocumentoSalida=U1DS2")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("PED-U1B", N.Valor("txtDocumentoReferencia"))
                Assert.Contains("U1P1 Caja U1 0 8 3", N.Texto)

                Abre(N, Total)
                Assert.Contains("Registros: 2", N.Texto)
                N.Ordena("IDDocumentoSalida", "U1DS1", "U1DS2")
            End Sub)
    End Sub

    ' En las partidas de un documento del total, la opción "Faltantes de asignación" deja
    ' fuera la partida ya asignada de U1DS1, y "Asignadas" la muestra.
    <Fact>
    Public Sub PartidasDeSalidaPorOpcion()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaDocumentos, DatosDocumentos,
            Sub(DB)
                Dim N As Navegador = ResumenSalidas()
                Abre(N, N.Destino("cmdTotal"))
                N.Sigue("mon_MonitoreoDocSalEnProcesoDetSal.aspx?IDDocumentoSalida=U1DS1")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("U1P1 Caja U1 0 5 5", N.Texto)
                N.Llena(N.Nombre("rblOpcion"), "3").Evento(N.Nombre("rblOpcion") & "$2")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.DoesNotContain("U1P1", N.Texto)
                N.Llena(N.Nombre("rblOpcion"), "2").Evento(N.Nombre("rblOpcion") & "$1")
                Assert.Contains("U1P1 Caja U1 0 5 5", N.Texto)
            End Sub)
    End Sub

    ' Sin bodega, Aplicar filtro no cuenta documentos ni guarda filtros: los totales quedan
    ' vacíos.
    <Fact>
    Public Sub ResumenDeSalidasSinBodegaNoCuenta()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaDocumentos, DatosDocumentos,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioU1).DesdeMenu(MenuVisualizacion, "Documentos de salida en proceso")
                N.Llena(N.Nombre("txtIDOrigen"), "U1PROV").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("", N.Valor("txtTotal"))
                Assert.Equal("", N.Valor("txtNombreBodega"))
                Assert.Equal("", DB.ObtienePrimerDato("Select Valor From VariablesPC Where IDUsuario = 'U1USR' And NombreVariable Like '%.IDOrigen'"))
            End Sub)
    End Sub

    ' La búsqueda por documento "U1O'BRIEN" (guardada para todas las listas del resumen) deja en el
    ' total ambos documentos de O'Brien, en los asignados U1O'BRIEN1, en los faltantes de asignación
    ' U1O'BRIEN2 y en proceso sin embarque ambos; ningún otro documento.
    <Fact>
    Public Sub DocumentosDeSalidaBuscaDocumentoConApostrofe()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaOBrien, DatosOBrien,
            Sub(DB)
                Dim N As Navegador = DesdeMenuConBodega("Documentos de salida en proceso", "1")
                Dim Listas As String() = {N.Destino("cmdTotal"), N.Destino("cmdAsignados"), N.Destino("cmdFaltanteAsignados"), N.Destino("cmdProcesoNoEmbarque")}
                Abre(N, Listas(0))
                N.Busca("IDDocumentoSalida", "U1O'BRIEN")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                For Each Caso As String() In {New String() {Listas(0), "U1O'BRIEN1 U1O'BRIEN2"}, New String() {Listas(1), "U1O'BRIEN1"},
                                               New String() {Listas(2), "U1O'BRIEN2"}, New String() {Listas(3), "U1O'BRIEN1 U1O'BRIEN2"}}
                    Abre(N, Caso(0))
                    For Each Docto As String In {"U1O'BRIEN1", "U1O'BRIEN2", "U1DS1", "U1DS2"}
                        Assert.True(Caso(1).Contains(Docto) = N.Texto.Contains(Docto), Caso(0) & ": " & Docto)
                    Next
                Next
            End Sub)
    End Sub

    ' Con el destino U1O'BRIEN, el resumen cuenta sus 2 documentos y el total lista ambos.
    <Fact>
    Public Sub DocumentosDeSalidaDeDestinoConApostrofe()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaOBrien, DatosOBrien,
            Sub(DB)
                Dim N As Navegador = DesdeMenuConBodega("Documentos de salida en proceso", "1", "txtIDDestino", "U1O'BRIEN")
                Assert.Equal("2", N.Valor("txtTotal"))
                Abre(N, N.Destino("cmdTotal"))
                Assert.Contains("U1O'BRIEN1", N.Texto)
                Assert.Contains("U1O'BRIEN2", N.Texto)
                Assert.DoesNotContain("U1DS1", N.Texto)
            End Sub)
    End Sub

    ' El rastreo de documentos de entrada de la bodega 1 con los filtros Filtros (campo, valor, ...).
    Private Shared Function Rastreo(ByVal ParamArray Filtros As String()) As Navegador
        Return DesdeMenuConBodega("Rastreo de documentos de entrada", "1", Filtros)
    End Function

    ' Desde el menú, el rastreo de U1DI1 muestra el documento y sus partidas; la partida 1 lleva
    ' a su tarima U1CJ1 (10 piezas), a dónde se surtió (4 a U1DS3, destino U1DEST, embarque U1E1 con
    ' placas U1-PLACA) y a sus movimientos: el surtido de las 09:00 y, con "Salida de tarimas", la
    ' salida de las 10:00.
    <Fact>
    Public Sub RastreoDeDocumentoDeEntradaHastaSuSurtido()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = Rastreo("txtDocumentoIngresoID", "U1DI1")
                Assert.Equal("U1DI1", N.Valor("txtIDDocumentoIngreso"))
                Assert.Contains("FAC-U1", N.Texto)
                Assert.Contains("Caja U1 Por Recibir 10 10", N.Texto)

                N.Sigue("mon_MonitoreoRastreoDocEntSurtido.aspx?IDDocumentoIngreso=U1DI1&amp;IDDetalleIngreso=1")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("U1P1", N.Valor("txtIDProducto"))
                Assert.Equal("Proveedor U1", N.Valor("txtNombreOrigen"))
                Assert.Contains("U1CJ1 1 U1P1 U1L1", N.Texto)
                Assert.Contains("U1DS3 1 U1DEST Tienda U1 U1E1 U1-PLACA 4", N.Texto)
                Assert.Contains("07/03/2024 09:00 U1USR Surtido U1DS3", N.Texto)
                Assert.DoesNotContain("10:00", N.Texto)

                N.Llena(N.Nombre("rblTipo"), "1").Evento(N.Nombre("rblTipo") & "$1")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("07/03/2024 10:00 U1USR Salida U1DS3", N.Texto)
            End Sub)
    End Sub

    ' Por proveedor el rastreo lista U1DI1 y U1DI2 y muestra las partidas del primero;
    ' "Partidas" de U1DI2 muestra las suyas (4 pedidas); los filtros se recuerdan en la siguiente visita.
    <Fact>
    Public Sub RastreoPorProveedorEligeDocumentoYRecuerdaFiltros()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos,
            Sub(DB)
                Dim N As Navegador = Rastreo("txtIDOrigen", "U1PROV")
                Assert.Contains("U1DI2", N.Texto)
                Assert.Equal("U1DI1", N.Valor("txtIDDocumentoIngreso"))
                N.Evento(Regex.Match(N.Html, "U1DI2</td>\s*<td>\s*<a[^>]*__doPostBack\((?:'|&#39;)([^'&]*)").Groups(1).Value)
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("U1DI2", N.Valor("txtIDDocumentoIngreso"))
                Assert.Contains("Caja U1 Por Recibir 4", N.Texto)

                N = Navegador.Firmado(UsuarioU1).DesdeMenu(MenuVisualizacion, "Rastreo de documentos de entrada")
                Assert.Equal("U1PROV", N.Valor("txtIDOrigen"))
                Assert.Contains("U1DI2", N.Texto)
            End Sub)
    End Sub

    ' En la bodega 4300 (DatosMovimiento.Bodega) las citas de descarga U1CT1, programada el 08/03/2024
    ' 09:00 en el andén 4300, y U1CT2, cumplida a tiempo (entró a las 10:05, placas U1-TRACTO), con su
    ' historial: programada el 07/03/2024 y cumplida el 08/03/2024.
    Private Shared ReadOnly DatosCitas As String =
        DatosMovimiento.Bodega(4300, "U1", Nothing) &
        " Insert Into CitaTransporte (IDCitaTransporte, IDBodega, IDCompania, IDTipoRecepcion, IDEstadoCita, IDAnden, FechaHoraInicio, FechaHoraFin)" &
        " Values ('U1CT1', 4300, 1, 1, 1, 4300, '20240308 09:00:00', '20240308 10:00:00');" &
        " Insert Into CitaTransporte (IDCitaTransporte, IDBodega, IDCompania, IDTipoRecepcion, IDEstadoCita, FechaHoraInicio, FechaHoraFin, FechaHoraEntrada, PlacaTractor)" &
        " Values ('U1CT2', 4300, 1, 1, 2, '20240308 10:00:00', '20240308 11:00:00', '20240308 10:05:00', 'U1-TRACTO');" &
        " Insert Into HistTransCitaTransporte (FechaHora, IDUsuario, IDTipoTransaccion, IDCitaTransporte, IDBodega, IDCompania, IDEstadoCita, IDTipoRecepcion, FechaHoraInicio)" &
        " Values ('20240307 12:00:00', 'U1USR', 44, 'U1CT2', 4300, 1, 1, 1, '20240308 10:00:00');" &
        " Insert Into HistTransCitaTransporte (FechaHora, IDUsuario, IDTipoTransaccion, IDCitaTransporte, IDBodega, IDCompania, IDEstadoCita, IDTipoRecepcion, FechaHoraInicio, FechaHoraEntrada)" &
        " Values ('20240308 10:05:00', 'U1USR', 45, 'U1CT2', 4300, 1, 2, 1, '20240308 10:00:00', '20240308 10:05:00');"

    Private Shared ReadOnly LimpiaCitas As String =
        " Delete From HistTransCitaTransporte Where IDCitaTransporte Like 'U1%'; Delete From CitaTransporte Where IDCitaTransporte Like 'U1%';" &
        DatosMovimiento.BorraBodega(4300, "U1", Nothing)

    ' El monitoreo de citas de la bodega 4300 del tipo Tipo (Vigente o Histórico).
    Private Shared Function MonitoreoCitas(ByVal Tipo As String) As Navegador
        Dim N As Navegador = DesdeMenuConBodega("Monitoreo de citas de transporte", "4300", "ddlTipo", Tipo)
        Assert.Equal("Bodega U1", N.Valor("txtNombreBodega"))
        Return N
    End Function

    ' Desde el menú, las citas vigentes de la bodega 4300 son 2: 1 programada (50%) y 1
    ' cumplida a tiempo; las cumplidas a tiempo llevan a U1CT2 (con su entrada y placas) y al historial
    ' de la bodega (U1CT2 programada y cumplida); las programadas, a U1CT1 en el andén 4300.
    <Fact>
    Public Sub CitasPorEstadoYSuHistorial()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaCitas, DatosCitas,
            Sub(DB)
                Dim N As Navegador = MonitoreoCitas("Vigente")
                Assert.Equal("2", N.Valor("txtGeneral"))
                Assert.Equal("1", N.Valor("txtProgramadas"))
                Assert.Equal("50%", N.Valor("txtPorcentajeProgramadas"))
                Assert.Equal("1", N.Valor("txtCumplidasATiempo"))
                Assert.Equal("0", N.Valor("txtCanceladas"))
                Dim Programadas As String = N.Ventana("cmdProgramada")

                Abre(N, N.Ventana("cmdCumplidaATiempo"))
                Assert.Equal("Cumplida ATiempo", N.Valor("txtNombreEstadoCita"))
                Assert.Contains("U1CT2 Descarga Cumplida ATiempo 08/03/2024 10:00 08/03/2024 11:00 08/03/2024 10:05 U1-TRACTO", N.Texto)
                Assert.Contains("U1CT2 Descarga Programada 08/03/2024 10:00", N.Texto)
                Assert.Contains("Registros: 3", N.Texto)
                Assert.DoesNotContain("U1CT1", N.Texto)

                Abre(N, Programadas)
                Assert.Contains("U1CT1 Descarga Programada 4300 08/03/2024 09:00", N.Texto)
                Assert.Contains("U1CT2 Descarga Programada", N.Texto)
            End Sub)
    End Sub

    ' El histórico cuenta las citas con historial (sólo U1CT2, programada y cumplida a tiempo),
    ' y la bodega y el tipo elegidos se recuerdan en la siguiente visita.
    <Fact>
    Public Sub CitasHistoricasYFiltrosRecordados()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaCitas, DatosCitas,
            Sub(DB)
                Dim N As Navegador = MonitoreoCitas("Histórico")
                Assert.Equal("1", N.Valor("txtGeneral"))
                Assert.Equal("1", N.Valor("txtProgramadas"))
                Assert.Equal("1", N.Valor("txtCumplidasATiempo"))
                Assert.Equal("100%", N.Valor("txtPorcentajeCumplidasATiempo"))

                N = Navegador.Firmado(UsuarioU1).DesdeMenu(MenuVisualizacion, "Monitoreo de citas de transporte")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("4300", N.Valor("txtIDBodega"))
                Assert.Equal("1", N.Valor("txtGeneral"))
            End Sub)
    End Sub

    ' Desde la línea Linea del menú, el monitoreo de embarques de la bodega 4300.
    Private Shared Function MonitoreoEmbarques(Optional ByVal Linea As String = "Monitoreo de embarques") As Navegador
        Return DesdeMenuConBodega(Linea, "4300")
    End Function

    ' Del monitoreo de embarques de la bodega 4300, los embarques surtiendo y de ahí los documentos y
    ' tareas de U1E1.
    Private Shared Function DocumentosDelEmbarque() As Navegador
        Dim N As Navegador = MonitoreoEmbarques()
        Abre(N, N.Ventana("cmdSurtiendo"))
        N.Sigue("mon_MonitoreoEmbarqueDetDocumento.aspx?IDBodega=4300&amp;IDEmbarque=U1E1")
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Return N
    End Function

    ' Desde el menú, la bodega 4300 tiene 1 embarque, surtiendo (100%); su lista muestra U1E1 en
    ' el andén 4300 con placas U1-PLACA y 6 asignadas; de ahí su documento U1DS3, su partida (6
    ' asignadas, 4 surtidas), la tarea U1T1 de U1USR, su detalle y el registro de surtido en U1EM1.
    <Fact>
    Public Sub EmbarqueHastaSusDocumentosYTareas()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = MonitoreoEmbarques()
                Assert.Equal("1", N.Valor("txtGeneral"))
                Assert.Equal("1", N.Valor("txtSurtiendo"))
                Assert.Equal("100%", N.Valor("txtPorcentajeSurtiendo"))
                Assert.Equal("0", N.Valor("txtCreados"))

                Abre(N, N.Ventana("cmdSurtiendo"))
                Assert.Contains("U1E1 1 Surtiendo Surtiendo Por Cargar 4300 Anden U1 U1-PLACA 6", N.Texto)
                N.Sigue("mon_MonitoreoEmbarqueDetDocumento.aspx?IDBodega=4300&amp;IDEmbarque=U1E1")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("Anden U1", N.Valor("txtNombreAnden"))
                Assert.Contains("U1DS3 Partidas PED-U1C U1DEST Tienda U1", N.Texto)
                Assert.Contains("U1P1 Caja U1", N.Texto)
                Assert.Contains("6 6 4 0", N.Texto)
                Assert.Contains("U1T1 Tarea", N.Texto)
                Assert.Contains("Surtido Apartado XSurtido En Proceso Usuario U1USR", N.Texto)
                Assert.Contains("U1P1 Caja U1 En Proceso Usuario 6 4 4300 Anden U1 U1EM1", N.Texto)
                Assert.Contains("07/03/2024 09:00 U1P1 Caja U1 Estado Registro Surtido 5 U1EM1 1 4", N.Texto)
            End Sub)
    End Sub

    ' Abierto con la bodega 4300 en la liga, el monitoreo de embarques cuenta los de esa bodega.
    <Fact>
    Public Sub EmbarquesDeLaBodegaDeLaLiga()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioU1)
                Abre(N, "/LORSANIX/Monitoreo/mon_MonitoreoEmbarque.aspx?IDBodega=4300")
                Assert.Equal("4300", N.Valor("txtIDBodega"))
                Assert.Equal("1", N.Valor("txtSurtiendo"))
            End Sub)
    End Sub

    ' Mientras la tarea surte, "Revisa estado" no pasa el embarque a listo para cierre; con la
    ' tarea terminada (estado 8) lo pasa (estado 6).
    <Fact>
    Public Sub EmbarqueSurtiendoNoPasaAListoParaCierre()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = DocumentosDelEmbarque()
                ClicConMensaje(N, "cmdRevisaEstado", "todavia surtiendo, no puede pasar a listo para cierre")
                Assert.Equal("4", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'U1E1'"))

                DB.EjecutaQuery("Update DetalleTareaSurtido Set IDEstadoTarea = 8 Where IDTarea = 'U1T1'")
                ClicConMensaje(N, "cmdRevisaEstado", "El embarque paso al estado listo para cierre con exito")
                Assert.Equal("6", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'U1E1'"))
            End Sub)
    End Sub

    ' "Cancela surtido" cancela la tarea de surtido del embarque y su detalle (estado 13).
    <Fact>
    Public Sub CancelaElSurtidoDelEmbarque()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = DocumentosDelEmbarque()
                ClicConMensaje(N, "cmdCancelaSurtido", "Se cancelo el surtido del embarque con exito")
                Assert.DoesNotContain("id=""cmdCancelaSurtido""", N.Html)
                Assert.Equal("13|13", DB.ObtienePrimerDato("Select Concat(T.IDEstadoTarea, '|', D.IDEstadoTarea) From Tarea T, DetalleTareaSurtido D Where T.IDTarea = 'U1T1' And D.IDTarea = 'U1T1'"))
            End Sub)
    End Sub

    ' Del monitoreo de embarques de la bodega 4300, las etiquetas maestras
    ' de U1E1 en su andén y el detalle de U1EM1.
    Private Shared Function DetalleDeEtiqueta() As Navegador
        Dim N As Navegador = MonitoreoEmbarques("Monitoreo de carga por etiqueta maestra")
        Abre(N, N.Ventana("cmdSurtiendo"))
        N.Sigue("mon_MonitoreoCargaEtiquetaMaestra.aspx?IDBodega=4300&amp;IDAnden=4300&amp;IDEmbarque=U1E1")
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal("Anden U1", N.Valor("txtNombreAnden"))
        Assert.Contains("U1EM1 Estado Registro Surtido 5 U1DEST Tienda U1 1", N.Texto)
        N.Sigue("mon_MonitoreoCargaEtiquetaMaestraDet.aspx?")
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal("U1EM1", N.Valor("txtEtiquetaMaestra"))
        Return N
    End Function

    ' La línea del menú lleva a los embarques de la bodega 4300; del embarque U1E1 en su andén,
    ' sus etiquetas maestras: U1EM1 por cargar (estado 5) al destino U1DEST, secuencia 1; su detalle,
    ' 4 surtidas de U1P1, 0 cargadas, con "Registra carga" disponible y "Llevar al andén" no.
    <Fact>
    Public Sub CargaPorEtiquetaMaestraDelEmbarque()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = DetalleDeEtiqueta()
                Assert.Contains("U1P1 Caja U1 4300 4 0 5 Estado Registro Surtido 5 U1DS3", N.Texto)
                Assert.DoesNotMatch("id=""cmdRegistraCarga""[^>]*disabled", N.Html)
                Assert.Matches("id=""cmdLlevarAnden""[^>]*disabled", N.Html)
            End Sub)
    End Sub

    ' Una etiqueta maestra que el surtidor aún tiene (su registro con usuario) no se registra
    ' como cargada: la página lo dice y el registro sigue por cargar, sin cantidad cargada.
    <Fact>
    Public Sub EtiquetaEnSurtidoNoSeRegistraCarga()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque & " Update RegistroSurtido Set IDUsuario = 'U1USR' Where EtiquetaMaestra = 'U1EM1';",
            Sub(DB)
                Dim N As Navegador = DetalleDeEtiqueta()
                ClicConMensaje(N, "cmdRegistraCarga", "La etiqueta no pertenece al surtido del anden indicado o aun esta en proceso de surtido")
                Assert.Equal("5|0", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', CantidadCargada) From RegistroSurtido Where EtiquetaMaestra = 'U1EM1'"))
            End Sub)
    End Sub

    ' Desde el menú, las tareas de la bodega 4300 cuentan 1 tarea en proceso de surtido, ninguna
    ' por surtir ni por reabastecer, y 1 tarima por cargar; sus detalles muestran la tarea U1T1 de U1USR
    ' y la etiqueta maestra U1EM1 por cargar.
    <Fact>
    Public Sub TareasPorTipoYSuDetalle()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = DesdeMenuConBodega("Monitoreo de tareas", "4300")
                Assert.Equal("1", N.Valor("txtTareasProcesoSurtido"))
                Assert.Equal("0", N.Valor("txtTareasPorSurtir"))
                Assert.Equal("0", N.Valor("txtTareasPorReabastecer"))
                Assert.Equal("1", N.Valor("txtConjuntosPorCargar"))
                Dim PorCargar As String = N.Ventana("cmdConjuntosPorCargar")

                Abre(N, N.Ventana("cmdTareasProcesoSurtido"))
                Assert.Contains("Actividades en proceso de surtido", N.Texto)
                Assert.Contains("U1T1 Surtir En Unidades En Proceso Usuario U1P1 Caja U1 2 4300 Registros: 1", N.Texto)
                Abre(N, PorCargar)
                Assert.Contains("Pallets en proceso por cargar", N.Texto)
                Assert.Contains("U1EM1 U1P1 Caja U1 4300 4 0 Registros: 1", N.Texto)
                N.Busca("EtiquetaMaestra", "U1EM9")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.DoesNotContain("U1EM1", N.Texto)
            End Sub)
    End Sub

    ' Las tarimas por confirmar U1CJ7 y U1CJ8 van a las ubicaciones 4301 y 4302, y las tarimas por
    ' subir U1CJ9 y U1CJ10 van ambas a la 4301: el monitoreo de tareas de la bodega 4300 cuenta 2
    ' ubicaciones por confirmar y 1 por subir.
    <Fact>
    Public Sub TareasDeIngresoCuentanUbicacionesDistintas()
        If EnOtroDominio() Then Return
        Dim Tarimas As String = " Delete From ConjuntoTarea Where IDConjunto In ('U1CJ7', 'U1CJ8', 'U1CJ9', 'U1CJ10'); Delete From Conjunto Where IDConjunto In ('U1CJ7', 'U1CJ8', 'U1CJ9', 'U1CJ10');"
        ConDatos(UsuarioU1, Tarimas & LimpiaEmbarque, DatosDocumentos & DatosEmbarque &
            " Insert Into Conjunto (IDConjunto, IDBodega, IDCompania, IDProducto, Cantidad, UnidadXCaja, IDTipoContenedor)" &
            " Values ('U1CJ7', 4300, 1, 'U1P1', 1, 1, 1), ('U1CJ8', 4300, 1, 'U1P1', 1, 1, 1), ('U1CJ9', 4300, 1, 'U1P1', 1, 1, 1), ('U1CJ10', 4300, 1, 'U1P1', 1, 1, 1);" &
            " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDUbicacionFinal)" &
            " Values ('U1CJ7', 3, 4300, 4300, 4301), ('U1CJ8', 3, 4300, 4300, 4302), ('U1CJ9', 4, 4300, 4300, 4301), ('U1CJ10', 4, 4300, 4300, 4301);",
            Sub(DB)
                Dim N As Navegador = DesdeMenuConBodega("Monitoreo de tareas", "4300")
                Assert.Equal("2|2", N.Valor("txtConjuntosPorConfirmar") & "|" & N.Valor("txtUbicacionesPorConfirmar"))
                Assert.Equal("2|1", N.Valor("txtConjuntosPorSubir") & "|" & N.Valor("txtUbicacionesPorSubir"))
            End Sub)
    End Sub

    ' Sin bodega, Aplicar filtro del monitoreo de tareas no falla ni cuenta tareas.
    <Fact>
    Public Sub TareasPorTipoSinBodega()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = DesdeMenuConBodega("Monitoreo de tareas", "")
                Assert.Equal("", N.Valor("txtTareasProcesoSurtido"))
            End Sub)
    End Sub

    ' Sin bodega, Aplicar filtro de la lista de tareas no falla y no lista tareas.
    <Fact>
    Public Sub ListaDeTareasSinBodega()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                DB.EjecutaQuery("Update Tarea Set Mensaje = 'Ubicacion vacia U1' Where IDTarea = 'U1T1'")
                Dim N As Navegador = DesdeMenuConBodega("Lista de tareas", "")
                Assert.DoesNotContain("U1T1", N.Texto)
            End Sub)
    End Sub

    ' La lista de tareas de la bodega 4300 muestra sólo las tareas con mensaje: U1T1 aparece
    ' cuando lleva uno, con su producto, embarque y andén.
    <Fact>
    Public Sub ListaDeTareasConMensaje()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaEmbarque, DatosDocumentos & DatosEmbarque,
            Sub(DB)
                Dim N As Navegador = DesdeMenuConBodega("Lista de tareas", "4300")
                Assert.Equal("Bodega U1", N.Valor("txtNombreBodega"))
                Assert.DoesNotContain("U1T1", N.Texto)

                DB.EjecutaQuery("Update Tarea Set Mensaje = 'Ubicacion vacia U1' Where IDTarea = 'U1T1'")
                N.Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Contains("U1T1 07/03/2024 08:30 Ubicacion vacia U1 En Proceso Usuario U1P1 6 U1E1 1 4300", N.Texto)
            End Sub)
    End Sub

    ' Con el documento U1DS9 de otro proveedor (U1OTRO) al mismo destino, el resumen de U1PROV y
    ' U1DEST cuenta sólo los 2 documentos de U1PROV.
    <Fact>
    Public Sub ResumenDeSalidasCuentaPorProveedor()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioU1, LimpiaDocumentos, DatosDocumentos & " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDTipoBackOrder, IDOrigen, IDDestino," &
                 " DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin) Values ('U1DS9', 1, 1, 1, 1, 'U1OTRO', 'U1DEST', 'PED-U1F', '2024-03-05', '2024-03-05', '2099-12-31')",
            Sub(DB)
                Assert.Equal("2", ResumenSalidas().Valor("txtTotal"))
            End Sub)
    End Sub
End Class
