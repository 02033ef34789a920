Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

' Shipment jobs (SAL) with an outside need, through their pages: each test turns the switch on with
' its own rows or settings, restores them after, and checks what the stand-in received. They share
' one small shipment: one outbound document of one product, one pallet in a location, one dock.
Public Class SalidasExternosTests
    Inherits PruebaEnSitio

    Private Const Correo As String = "/tmp/lorsanix/mail"
    Private Const Embarque As String = "E7EMB"
    Private Const Documento As String = "E7DS"
    Private Const Liberacion As String = "/LORSANIX/Salidas/sld_LiberacionSurtido.aspx?embarqueID=E7EMB&detalleEmbarqueID=1&tipoEmbarqueID=1&BodegaID=1"

    Private Shared ReadOnly Limpia As String =
        "Delete From Zona Where IDZona = 9500; Delete From Destino Where IDDestino = 'E7D';" &
        " Delete From TipoSalida Where IDTipoSalida = 9500; Delete From ConfiguracionSurtido Where IDTipoSalida = 9500; Delete From Etiqueta Where IDEtiqueta = 9500;" &
        " Delete From Producto Where IDCompania = 1 And IDProducto = 'E7P'; Delete From Armado Where IDArmado = 9500;" &
        " Delete From CriterioSurtido Where IDCompania = 1 And IDProducto = 'E7P';" &
        " Delete From DocumentoSalida Where IDDocumentoSalida = 'E7DS'; Delete From DetalleSalida Where IDDocumentoSalida = 'E7DS';" &
        " Delete From DetalleAsignaExistencia Where IDDocumentoSalida = 'E7DS';" &
        " Delete From Embarque Where IDEmbarque = 'E7EMB'; Delete From DetalleEmbarque Where IDEmbarque = 'E7EMB';" &
        " Delete From Anden Where IDBodega = 1 And IDAnden = 9500; Delete From UbicacionAnden Where IDBodega = 1 And IDAnden = 9500;" &
        " Delete From Ubicacion Where IDBodega = 1 And IDUbicacion In (9500, 9501); Delete From Conjunto Where IDConjunto = 'E7C1';" &
        " Delete From Tarea Where IDTarea In (Select IDTarea From DetalleTareaSurtido Where IDEmbarque = 'E7EMB');" &
        " Delete From DesgloseDetalleTareaSurtido Where IDDocumentoSalida = 'E7DS'; Delete From DetalleTareaSurtido Where IDEmbarque = 'E7EMB'"

    ' The shipment E7EMB/1 ready for release at dock 9500: document E7DS (destination E7D, mail
    ' cliente@localhost, output type 9500 with alerts on) asks 10 of E7P, all assigned from pallet E7C1
    ' (2 boxes of 5) in location 9501.
    Private Shared Sub CreaEmbarque(ByVal DB As DBNew_Class)
        DB.EjecutaQuery(Limpia)
        DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre) Values (9500, 'Zona E7');" &
            " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial, CorreoElectronico) Values ('E7D', 1, 4, 3, 9500, 'Tienda Norte', 'Tienda Norte SA', 'cliente@localhost');" &
            " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9500, 'Salida E7');" &
            " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9500, 'Salida E7', 5, '.txt');" &
            " Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, IDEstadoCalidad, IDTipoSurtido, IDEtiqueta, IDTipoEmbarque, EnviarAlerta, AplicaModuloCitas, AplicaModuloPatios," &
            " CreaDocumentoAutomatico, AsignaExistencias, ArmadoEmbarque, LiberacionEmbarque, SurtidoInterno, SurtidoEmbarque, VerificacionUbicacion, VerificacionSurtido, SeleccionaPrioridad," &
            " CancelaSurtido, CierreEmbarque, AsignaExistenciaAutomatico, ArmaEmbarqueAutomatico, LiberaEmbarqueAutomatico, SurteEmbarqueAutomatico, CierraEmbarqueAutomatico, DistribucionSalida," &
            " ForzarReabastoEnSurtido, Empaque, VerificaEquipo, EmpaqueMultipleEtiqueta, SolicitaDatosTransporteEmb)" &
            " Values (1, 1, 9500, 'A', 2, 9500, 1, 'SI', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
            " Insert Into Producto (IDCompania, IDProducto, Nombre, Peso, Volumen, ProductoActivo) Values (1, 'E7P', 'Aceite', 1, 0.5, 'ACTIVO');" &
            " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja) Values (9500, 1, 'E7P', 2, 5);" &
            " Insert Into CriterioSurtido (IDCompania, IDProducto, Pesar, GeneraMovPiezas, SurtidoConCajas) Values (1, 'E7P', 'NO', 'NO', 'NO');" &
            " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
            " Values ('E7DS', 1, 1, 9500, 'E7D', 1, 'E7REF', '2024-03-05', '2024-03-05', '2024-03-06');" &
            " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEstadoCalidad, IDEstadoAsignacion, UnidadXCaja, CajaXConjunto, IDEmbarque, IDDetalleEmbarque, SecuenciaCarga, CantidadRequerida, CantidadAsignada)" &
            " Values ('E7DS', 1, 0, 1, 'E7P', 'A', 2, 5, 2, 'E7EMB', 1, 1, 10, 10);" &
            " Insert Into DetalleAsignaExistencia (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDDetalleAsignaExistencia, IDBodega, IDCompania, IDProducto, IDEstadoCalidad, UnidadXCaja, CajaXConjunto, CantidadAsignada)" &
            " Values ('E7DS', 1, 0, 1, 1, 1, 'E7P', 'A', 5, 2, 10);" &
            " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque) Values ('E7EMB', 1, 1, 1);" &
            " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDTipoAgrupacion, IDBodega, IDAnden, AplicaSurtidoConsolidado) Values ('E7EMB', 1, 2, 1, 1, 9500, 'NO');" &
            " Insert Into Anden (IDBodega, IDAnden, IDEstadoAnden, Nombre) Values (1, 9500, 1, 'Anden E7');" &
            " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, NombreUbicacion)" &
            " Values (1, 9500, 1, 1, 1, 'AN', 1, 1, 1, 1, 1, 'ANDEN-E7'), (1, 9501, 1, 1, 1, 'E7', 1, 1, 1, 1, 1, 'RACK-E7-01');" &
            " Insert Into UbicacionAnden (IDBodega, IDUbicacion, IDAnden) Values (1, 9500, 9500);" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, UnidadXCaja, CajaXConjunto) Values ('E7C1', 1, 'E7P', 1, 9501, 'A', 10, 5, 2)")
    End Sub

    ' The message the SMTP stand-in wrote whose text holds Texto, "" when none; its base64 parts
    ' follow it decoded.
    Private Shared Function MensajeCon(ByVal Texto As String) As String
        For Each Archivo As String In Directory.GetFiles(Correo, "*.eml")
            Dim Contenido As String = File.ReadAllText(Archivo)
            For Each Parte As Match In Regex.Matches(Contenido, "Content-Transfer-Encoding: base64\r\n(?:[^\r\n]+\r\n)*\r\n([A-Za-z0-9+/=\r\n]+)")
                Contenido &= vbCrLf & Encoding.UTF8.GetString(Convert.FromBase64String(Parte.Groups(1).Value))
            Next
            If Contenido.Contains(Texto) Then Return Contenido
        Next
        Return ""
    End Function

    ' Releases the shipment on sld_LiberacionSurtido as the user does, checking the page's answer.
    Private Shared Function Libera() As Navegador
        Dim N As Navegador = Navegador.Firmado()
        N.Abre(Liberacion)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("E7P", N.Texto)
        N.Clic(N.Nombre("cmdGenerarSurtido"))
        Assert.Equal("", N.ErrorServidor)
        Assert.True(N.Html.Contains("Liberacion de surtido completado con exito"), System.Text.RegularExpressions.Regex.Match(N.Html, "<script[^>]*>[\s\S]{0,3000}?</script>", System.Text.RegularExpressions.RegexOptions.RightToLeft).Value) 'DEBUG
        Return N
    End Function

    ' SAL-03 sld_LiberacionSurtido (H9): releasing the shipment makes its picking task and, with
    ' alerts on for the output type, mails the destination the document's lines to be picked.
    <Fact>
    Public Sub LiberacionAvisaAlClientePorCorreo()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Try
            CreaEmbarque(DB)
            Libera()
            Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'E7EMB' And IDDetalleEmbarque = 1"))
            Assert.Equal("10", DB.ObtienePrimerDato("Select Sum(CantidadRequerida) From DetalleTareaSurtido Where IDEmbarque = 'E7EMB'"))
            Dim Recibido As String = MensajeCon("Documento E7DS Por Surtir")
            Assert.Contains("X-Envelope-To: cliente@localhost", Recibido)
            Assert.Contains("E7REF", Recibido)
            Assert.Contains("<td>E7P</td><td>Aceite</td>", Recibido)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
End Class
