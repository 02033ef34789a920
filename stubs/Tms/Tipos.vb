' Stand-in for the TMS web service ActualizaBitacora (HOSTS.md H5): the message types it receives,
' with the element names and namespace (http://tempuri.org/) of the proxy types in src/TMS/Reference.Tipos.vb.
Imports System.Xml.Serialization

Namespace StubTms

    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class ClienteDestino_Class
        Public IDClienteDestino, IDCompania, NombreComercial, RazonSocial, RFC, Colonia, Direccion, CP As String
        Public IDLocalidad As Integer
        Public IDEstado, Pais, Telefono, Contacto, Email As String
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class Destinatario_Class
        Public IDClienteDestino, Nombre, RazonSocial, RFC, Calle, NumeroExterior, NumeroInterior, Colonia, Delegacion, CP As String
        Public IDLocalidad As Integer
        Public Observaciones As String
        Public Latitud As Double
        Public Longitud As String
        Public Activo As Integer
        Public IDEstado As String
        Public DiasParaEntregar As Integer
        Public Pais, Telefono As String
        Public DiasRetornoEvidencias As Integer
        Public ListaClienteDestino As ClienteDestino_Class()
        Public CampoOrdena, TipoOrdena, CampoBusca, ValorBusca, IDDestinatario As String
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class DetalleDocumento_Class
        Public ImagenEvidencia, TieneEvidencia, EstatusDocumento, UnidadVenta As String
        Public CantidadRechazada, ImporteRechazado As Double
        Public IDEstatusDocumentoDetalle As Integer
        Public Descripcion, Documento, IDBodega As String
        Public IDDocumento, IDDetalleDocumento, IDSubDetalleDocumento, IDUnidadVenta As Integer
        Public Cantidad, CantidadReal, PesoKg, Pallets, VolumenM3, Facturacion, InOut As Double
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class Documento_Class
        Public FechaCancelacion, HoraCita As String
        Public FechaDocumento As Date
        Public IDTipoUnidadTransporte As String
        Public GuardaDetalle As Boolean
        Public DetalleDocumento As DetalleDocumento_Class()
        Public Direccion, NoCliente, Categoria, Delivery, Shipment, ModificarMontoFacturar, modificarInOut As String
        Public totalFacturar, inout As Double
        Public IDEstatusDocumento, cuentaRenglones As Integer
        Public fechaCita, fechaEntrega, fechaHoraEntrada As Date
        Public subTotalDocumento, volumenM3, pallets, pesoKg, cantidadReal, cantidad As Double
        Public Observaciones, IDUsuario, ClienteCita, Documento, IDDestinatario, IDClienteDestino, IDClienteRemitente, IDBodega As String
        Public IDDocumento, IDLocalidad, IDTipoDocumento, IDUnidadVenta, activo, EsquemaFacturacion As Integer
    End Class

End Namespace
