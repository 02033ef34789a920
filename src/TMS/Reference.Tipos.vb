' Declares the data shapes that an XML web service exchanges with this program, and the event
' arguments that deliver the outcome of that service's asynchronous calls. The entity classes are
' plain property bags: XmlSerializer writes each public read/write property as an element named
' exactly like the property, inside the XML namespace set on each class, and reads it back the
' same way. Documento_Class carries its lines as an array of DetalleDocumento_Class, and
' Destinatario_Class carries an array of ClienteDestino_Class. Those element types, with
' Destinatario_Class, derive from ErrorGenerica_Class, which lists them with XmlInclude so a value
' typed as the base can still be written and read as the subclass. Each CompletedEventArgs class
' keeps the raw object array of one call's results and hands out typed views of fixed slots, first
' rethrowing any error or cancellation recorded for that call.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TMS
    
    ''' <summary>
    ''' Property bag that CallActualizaBitacoraCompletedEventArgs.param hands back from slot 0 of
    ''' its results. Serializable lets runtime formatters copy the private fields directly.
    ''' DebuggerStepThrough makes the debugger step over these accessors. XmlTypeAttribute places
    ''' the type in the service's XML namespace. If that namespace differs from what the other side
    ''' sends, XmlSerializer treats the elements as unknown, skips them, and leaves every property
    ''' at its default instead of failing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ParametrosBitacora_Class
        
        ''' <summary>
        ''' String backing fields start as Nothing. XmlSerializer leaves a Nothing string out of the
        ''' XML altogether, so the receiver sees the element as absent, which is not the same as an
        ''' empty element holding "".
        ''' </summary>
        Private folioEntregaField As String
        
        ''' <summary>
        ''' Integer backing fields start at 0 and, being value types, are always written. A receiver
        ''' therefore cannot tell an unset value from a real zero.
        ''' </summary>
        Private esquemaFacturacionField As Integer
        
        ''' <summary>
        ''' Double values are written and parsed in XmlConvert's culture-invariant form, with a
        ''' period as the decimal mark, so the machine's regional settings do not change what goes
        ''' on the wire. A non-numeric value in incoming XML makes deserialization fail.
        ''' </summary>
        Private costoField As Double
        
        ''' <summary>
        ''' Kept as an Integer, not a Boolean, so any whole number passes through. Nothing in this
        ''' class limits it to particular values.
        ''' </summary>
        Private esExternoField As Integer
        
        Private importeFacturarField As Double
        
        Private facturaField As String
        
        Private importePorInOutField As Double
        
        Private iDEsquemaFacturacionField As Integer
        
        Private iDUnidadVentaField As Integer
        
        Private iDBodegaField As String
        
        Private cantidadRechazadaField As Double
        
        Private importeRechazoField As Double
        
        ''' <summary>
        ''' This date travels as free text. No parsing or format check happens here, so whatever
        ''' string is set is exactly what the service receives.
        ''' </summary>
        Private fechaEntregaDestinatarioRealField As String
        
        Private iDDocumentoField As Integer
        
        Private observacionesField As String
        
        Private esFacturableField As Integer
        
        ''' <summary>
        ''' A single String, not an array; any structure inside it is up to the code that fills and
        ''' reads it.
        ''' </summary>
        Private evidenciasField As String
        
        Private iDConceptoRechazoField As Integer
        
        Private folioRechazoReingresoField As String
        
        Private iDEstatusBitacoraField As Integer
        
        Private iDEstatusDocumentoField As Integer
        
        Private iDBitacoraField As Integer
        
        ''' <summary>
        ''' Every property in these classes passes the value straight through its backing field,
        ''' with no validation, trimming or conversion. The property name is also the XML element
        ''' name.
        ''' </summary>
        Public Property FolioEntrega() As String
            Get
                Return Me.folioEntregaField
            End Get
            Set
                Me.folioEntregaField = value
            End Set
        End Property
        
        Public Property EsquemaFacturacion() As Integer
            Get
                Return Me.esquemaFacturacionField
            End Get
            Set
                Me.esquemaFacturacionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The lowercase first letter is part of the element name. XML names are case-sensitive, so
        ''' renaming this to Costo would produce a different element, and the other side would stop
        ''' matching it. The same holds for the other lowercase properties here.
        ''' </summary>
        Public Property costo() As Double
            Get
                Return Me.costoField
            End Get
            Set
                Me.costoField = value
            End Set
        End Property
        
        Public Property EsExterno() As Integer
            Get
                Return Me.esExternoField
            End Get
            Set
                Me.esExternoField = value
            End Set
        End Property
        
        Public Property importeFacturar() As Double
            Get
                Return Me.importeFacturarField
            End Get
            Set
                Me.importeFacturarField = value
            End Set
        End Property
        
        Public Property factura() As String
            Get
                Return Me.facturaField
            End Get
            Set
                Me.facturaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Double like the other amounts in this class. It is stored and sent as set; this class
        ''' computes nothing from the other amounts.
        ''' </summary>
        Public Property importePorInOut() As Double
            Get
                Return Me.importePorInOutField
            End Get
            Set
                Me.importePorInOutField = value
            End Set
        End Property
        
        Public Property IDEsquemaFacturacion() As Integer
            Get
                Return Me.iDEsquemaFacturacionField
            End Get
            Set
                Me.iDEsquemaFacturacionField = value
            End Set
        End Property
        
        Public Property IDUnidadVenta() As Integer
            Get
                Return Me.iDUnidadVentaField
            End Get
            Set
                Me.iDUnidadVentaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A String while the other IDs in this class are Integers. Text such as "B01" is accepted
        ''' here, but a non-numeric value arriving for an Integer ID makes the whole object fail to
        ''' deserialize.
        ''' </summary>
        Public Property IDBodega() As String
            Get
                Return Me.iDBodegaField
            End Get
            Set
                Me.iDBodegaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Lowercase like costo, so its element name starts with a lowercase letter; a receiver
        ''' expecting an initial capital would not bind it.
        ''' </summary>
        Public Property cantidadRechazada() As Double
            Get
                Return Me.cantidadRechazadaField
            End Get
            Set
                Me.cantidadRechazadaField = value
            End Set
        End Property
        
        Public Property ImporteRechazo() As Double
            Get
                Return Me.importeRechazoField
            End Get
            Set
                Me.importeRechazoField = value
            End Set
        End Property
        
        Public Property FechaEntregaDestinatarioReal() As String
            Get
                Return Me.fechaEntregaDestinatarioRealField
            End Get
            Set
                Me.fechaEntregaDestinatarioRealField = value
            End Set
        End Property
        
        Public Property IDDocumento() As Integer
            Get
                Return Me.iDDocumentoField
            End Get
            Set
                Me.iDDocumentoField = value
            End Set
        End Property
        
        Public Property observaciones() As String
            Get
                Return Me.observacionesField
            End Get
            Set
                Me.observacionesField = value
            End Set
        End Property
        
        Public Property EsFacturable() As Integer
            Get
                Return Me.esFacturableField
            End Get
            Set
                Me.esFacturableField = value
            End Set
        End Property
        
        Public Property Evidencias() As String
            Get
                Return Me.evidenciasField
            End Get
            Set
                Me.evidenciasField = value
            End Set
        End Property
        
        Public Property IDConceptoRechazo() As Integer
            Get
                Return Me.iDConceptoRechazoField
            End Get
            Set
                Me.iDConceptoRechazoField = value
            End Set
        End Property
        
        Public Property FolioRechazoReingreso() As String
            Get
                Return Me.folioRechazoReingresoField
            End Get
            Set
                Me.folioRechazoReingresoField = value
            End Set
        End Property
        
        Public Property IDEstatusBitacora() As Integer
            Get
                Return Me.iDEstatusBitacoraField
            End Get
            Set
                Me.iDEstatusBitacoraField = value
            End Set
        End Property
        
        Public Property IDEstatusDocumento() As Integer
            Get
                Return Me.iDEstatusDocumentoField
            End Get
            Set
                Me.iDEstatusDocumentoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The last property in the class. With no XmlElement ordering attributes, XmlSerializer
        ''' writes elements in the order the members are declared, so reordering properties changes
        ''' the order of elements in the XML.
        ''' </summary>
        Public Property IDBitacora() As Integer
            Get
                Return Me.iDBitacoraField
            End Get
            Set
                Me.iDBitacoraField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Declares no members of its own; it serves as the common base for ClienteDestino_Class,
    ''' Destinatario_Class and DetalleDocumento_Class. The XmlInclude entries register those
    ''' subclasses with XmlSerializer, which otherwise throws when it meets a derived instance in a
    ''' slot typed as this base. Any new subclass that may travel as this base needs its own
    ''' XmlInclude here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ClienteDestino_Class)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Destinatario_Class)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DetalleDocumento_Class))>  _
    Public Class ErrorGenerica_Class
        
        ''' <summary>
        ''' Public parameterless constructor that XmlSerializer uses to create instances while
        ''' reading. The subclasses rely on their implicit parameterless constructors, which chain
        ''' to this one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Element type of Destinatario_Class.ListaClienteDestino. Serialized inside that list, each
    ''' item becomes an element named after this type, because the list property sets no item name
    ''' of its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ClienteDestino_Class
        Inherits ErrorGenerica_Class
        
        ''' <summary>
        ''' All identifying and contact data in this class is text, except IDLocalidad. Nothing here
        ''' checks formats such as the RFC or Email values.
        ''' </summary>
        Private iDClienteDestinoField As String
        
        Private iDCompaniaField As String
        
        Private nombreComercialField As String
        
        Private razonSocialField As String
        
        Private rFCField As String
        
        Private coloniaField As String
        
        Private direccionField As String
        
        Private cpField As String
        
        ''' <summary>
        ''' The only Integer in this class; a non-numeric value for it in incoming XML makes
        ''' deserialization of the whole object fail.
        ''' </summary>
        Private iDLocalidadField As Integer
        
        Private iDEstadoField As String
        
        Private paisField As String
        
        Private telefonoField As String
        
        Private contactoField As String
        
        Private emailField As String
        
        ''' <summary>
        ''' Because the class inherits ErrorGenerica_Class, when it is sent where the base type is
        ''' declared, XmlSerializer adds an xsi:type attribute naming this class so the receiver
        ''' rebuilds the subclass.
        ''' </summary>
        Public Property IDClienteDestino() As String
            Get
                Return Me.iDClienteDestinoField
            End Get
            Set
                Me.iDClienteDestinoField = value
            End Set
        End Property
        
        Public Property IDCompania() As String
            Get
                Return Me.iDCompaniaField
            End Get
            Set
                Me.iDCompaniaField = value
            End Set
        End Property
        
        Public Property NombreComercial() As String
            Get
                Return Me.nombreComercialField
            End Get
            Set
                Me.nombreComercialField = value
            End Set
        End Property
        
        Public Property RazonSocial() As String
            Get
                Return Me.razonSocialField
            End Get
            Set
                Me.razonSocialField = value
            End Set
        End Property
        
        Public Property RFC() As String
            Get
                Return Me.rFCField
            End Get
            Set
                Me.rFCField = value
            End Set
        End Property
        
        Public Property Colonia() As String
            Get
                Return Me.coloniaField
            End Get
            Set
                Me.coloniaField = value
            End Set
        End Property
        
        Public Property Direccion() As String
            Get
                Return Me.direccionField
            End Get
            Set
                Me.direccionField = value
            End Set
        End Property
        
        Public Property CP() As String
            Get
                Return Me.cpField
            End Get
            Set
                Me.cpField = value
            End Set
        End Property
        
        Public Property IDLocalidad() As Integer
            Get
                Return Me.iDLocalidadField
            End Get
            Set
                Me.iDLocalidadField = value
            End Set
        End Property
        
        Public Property IDEstado() As String
            Get
                Return Me.iDEstadoField
            End Get
            Set
                Me.iDEstadoField = value
            End Set
        End Property
        
        Public Property Pais() As String
            Get
                Return Me.paisField
            End Get
            Set
                Me.paisField = value
            End Set
        End Property
        
        Public Property Telefono() As String
            Get
                Return Me.telefonoField
            End Get
            Set
                Me.telefonoField = value
            End Set
        End Property
        
        Public Property Contacto() As String
            Get
                Return Me.contactoField
            End Get
            Set
                Me.contactoField = value
            End Set
        End Property
        
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A destination record that also carries a list of ClienteDestino_Class and four extra
    ''' strings. Everything travels in one XML element, and this class attaches no behaviour to any
    ''' of the values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Destinatario_Class
        Inherits ErrorGenerica_Class
        
        ''' <summary>
        ''' Shares the IDClienteDestino name with ClienteDestino_Class. Each class keeps its own
        ''' copy, and nothing here keeps the value in step with the items of ListaClienteDestino.
        ''' </summary>
        Private iDClienteDestinoField As String
        
        Private nombreField As String
        
        Private razonSocialField As String
        
        Private rFCField As String
        
        Private calleField As String
        
        Private numeroExteriorField As String
        
        Private numeroInteriorField As String
        
        Private coloniaField As String
        
        Private delegacionField As String
        
        Private cpField As String
        
        Private iDLocalidadField As Integer
        
        Private observacionesField As String
        
        ''' <summary>
        ''' Latitud is a Double, written in invariant numeric form. Longitud is a String passed
        ''' through as given. Code that fills both must format them separately: a latitude of 19.43
        ''' goes out as "19.43" regardless of culture, while the longitude goes out exactly as the
        ''' caller typed it.
        ''' </summary>
        Private latitudField As Double
        
        Private longitudField As String
        
        ''' <summary>
        ''' Integer flag. Any whole number is accepted, and unset goes out as 0.
        ''' </summary>
        Private activoField As Integer
        
        Private iDEstadoField As String
        
        ''' <summary>
        ''' Day counts are Integers with no range check here, so negative values pass through
        ''' unchanged.
        ''' </summary>
        Private diasParaEntregarField As Integer
        
        Private paisField As String
        
        Private telefonoField As String
        
        Private diasRetornoEvidenciasField As Integer
        
        ''' <summary>
        ''' A Nothing array is omitted from the XML. An empty array produces an empty
        ''' ListaClienteDestino element, and on reading, an empty element yields an empty array
        ''' rather than Nothing. Callers that test for Nothing should also handle a zero length.
        ''' </summary>
        Private listaClienteDestinoField() As ClienteDestino_Class
        
        ''' <summary>
        ''' These four strings travel with the record in the same XML element. This class gives them
        ''' no meaning or validation of its own.
        ''' </summary>
        Private campoOrdenaField As String
        
        Private tipoOrdenaField As String
        
        Private campoBuscaField As String
        
        Private valorBuscaField As String
        
        ''' <summary>
        ''' Declared last, so with default ordering it is written after the list and the four extra
        ''' strings.
        ''' </summary>
        Private iDDestinatarioField As String
        
        Public Property IDClienteDestino() As String
            Get
                Return Me.iDClienteDestinoField
            End Get
            Set
                Me.iDClienteDestinoField = value
            End Set
        End Property
        
        Public Property Nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set
                Me.nombreField = value
            End Set
        End Property
        
        Public Property RazonSocial() As String
            Get
                Return Me.razonSocialField
            End Get
            Set
                Me.razonSocialField = value
            End Set
        End Property
        
        Public Property RFC() As String
            Get
                Return Me.rFCField
            End Get
            Set
                Me.rFCField = value
            End Set
        End Property
        
        Public Property Calle() As String
            Get
                Return Me.calleField
            End Get
            Set
                Me.calleField = value
            End Set
        End Property
        
        Public Property NumeroExterior() As String
            Get
                Return Me.numeroExteriorField
            End Get
            Set
                Me.numeroExteriorField = value
            End Set
        End Property
        
        Public Property NumeroInterior() As String
            Get
                Return Me.numeroInteriorField
            End Get
            Set
                Me.numeroInteriorField = value
            End Set
        End Property
        
        Public Property Colonia() As String
            Get
                Return Me.coloniaField
            End Get
            Set
                Me.coloniaField = value
            End Set
        End Property
        
        Public Property Delegacion() As String
            Get
                Return Me.delegacionField
            End Get
            Set
                Me.delegacionField = value
            End Set
        End Property
        
        Public Property CP() As String
            Get
                Return Me.cpField
            End Get
            Set
                Me.cpField = value
            End Set
        End Property
        
        Public Property IDLocalidad() As Integer
            Get
                Return Me.iDLocalidadField
            End Get
            Set
                Me.iDLocalidadField = value
            End Set
        End Property
        
        Public Property Observaciones() As String
            Get
                Return Me.observacionesField
            End Get
            Set
                Me.observacionesField = value
            End Set
        End Property
        
        Public Property Latitud() As Double
            Get
                Return Me.latitudField
            End Get
            Set
                Me.latitudField = value
            End Set
        End Property
        
        Public Property Longitud() As String
            Get
                Return Me.longitudField
            End Get
            Set
                Me.longitudField = value
            End Set
        End Property
        
        Public Property Activo() As Integer
            Get
                Return Me.activoField
            End Get
            Set
                Me.activoField = value
            End Set
        End Property
        
        Public Property IDEstado() As String
            Get
                Return Me.iDEstadoField
            End Get
            Set
                Me.iDEstadoField = value
            End Set
        End Property
        
        Public Property DiasParaEntregar() As Integer
            Get
                Return Me.diasParaEntregarField
            End Get
            Set
                Me.diasParaEntregarField = value
            End Set
        End Property
        
        Public Property Pais() As String
            Get
                Return Me.paisField
            End Get
            Set
                Me.paisField = value
            End Set
        End Property
        
        Public Property Telefono() As String
            Get
                Return Me.telefonoField
            End Get
            Set
                Me.telefonoField = value
            End Set
        End Property
        
        Public Property DiasRetornoEvidencias() As Integer
            Get
                Return Me.diasRetornoEvidenciasField
            End Get
            Set
                Me.diasRetornoEvidenciasField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns and stores the array reference itself, with no copy. Changing an element through
        ''' one reference changes it for every holder of this object.
        ''' </summary>
        Public Property ListaClienteDestino() As ClienteDestino_Class()
            Get
                Return Me.listaClienteDestinoField
            End Get
            Set
                Me.listaClienteDestinoField = value
            End Set
        End Property
        
        Public Property CampoOrdena() As String
            Get
                Return Me.campoOrdenaField
            End Get
            Set
                Me.campoOrdenaField = value
            End Set
        End Property
        
        Public Property TipoOrdena() As String
            Get
                Return Me.tipoOrdenaField
            End Get
            Set
                Me.tipoOrdenaField = value
            End Set
        End Property
        
        Public Property CampoBusca() As String
            Get
                Return Me.campoBuscaField
            End Get
            Set
                Me.campoBuscaField = value
            End Set
        End Property
        
        Public Property ValorBusca() As String
            Get
                Return Me.valorBuscaField
            End Get
            Set
                Me.valorBuscaField = value
            End Set
        End Property
        
        Public Property IDDestinatario() As String
            Get
                Return Me.iDDestinatarioField
            End Get
            Set
                Me.iDDestinatarioField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One line of a document, carried in Documento_Class.DetalleDocumento. Its inherited base lets
    ''' XmlSerializer read it where the base type is declared, via xsi:type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class DetalleDocumento_Class
        Inherits ErrorGenerica_Class
        
        ''' <summary>
        ''' Held as a String, with no length limit or encoding applied here; whatever text is set
        ''' goes into the XML element as is, escaped by XmlSerializer where needed.
        ''' </summary>
        Private imagenEvidenciaField As String
        
        ''' <summary>
        ''' A String rather than a Boolean, so the flag's spelling depends on the code that sets it;
        ''' this class does not normalize it.
        ''' </summary>
        Private tieneEvidenciaField As String
        
        Private estatusDocumentoField As String
        
        Private unidadVentaField As String
        
        ''' <summary>
        ''' Quantities and amounts are Doubles. The relationship between Cantidad, CantidadReal and
        ''' CantidadRechazada is not enforced here: a rejected quantity larger than the quantity is
        ''' stored as given.
        ''' </summary>
        Private cantidadRechazadaField As Double
        
        Private importeRechazadoField As Double
        
        Private iDEstatusDocumentoDetalleField As Integer
        
        Private descripcionField As String
        
        Private documentoField As String
        
        Private iDBodegaField As String
        
        ''' <summary>
        ''' Three Integer keys are declared in a row: document, detail and sub-detail. All default
        ''' to 0 and are always written, so a new line not yet keyed goes out with zeros.
        ''' </summary>
        Private iDDocumentoField As Integer
        
        Private iDDetalleDocumentoField As Integer
        
        Private iDSubDetalleDocumentoField As Integer
        
        Private iDUnidadVentaField As Integer
        
        Private cantidadField As Double
        
        Private cantidadRealField As Double
        
        Private pesoKgField As Double
        
        Private palletsField As Double
        
        Private volumenM3Field As Double
        
        Private facturacionField As Double
        
        ''' <summary>
        ''' Same name, apart from case, as Documento_Class.inout. Each class writes its own
        ''' spelling, so the two map to different element names, "InOut" here.
        ''' </summary>
        Private inOutField As Double
        
        Public Property ImagenEvidencia() As String
            Get
                Return Me.imagenEvidenciaField
            End Get
            Set
                Me.imagenEvidenciaField = value
            End Set
        End Property
        
        Public Property TieneEvidencia() As String
            Get
                Return Me.tieneEvidenciaField
            End Get
            Set
                Me.tieneEvidenciaField = value
            End Set
        End Property
        
        Public Property EstatusDocumento() As String
            Get
                Return Me.estatusDocumentoField
            End Get
            Set
                Me.estatusDocumentoField = value
            End Set
        End Property
        
        Public Property UnidadVenta() As String
            Get
                Return Me.unidadVentaField
            End Get
            Set
                Me.unidadVentaField = value
            End Set
        End Property
        
        Public Property CantidadRechazada() As Double
            Get
                Return Me.cantidadRechazadaField
            End Get
            Set
                Me.cantidadRechazadaField = value
            End Set
        End Property
        
        Public Property ImporteRechazado() As Double
            Get
                Return Me.importeRechazadoField
            End Get
            Set
                Me.importeRechazadoField = value
            End Set
        End Property
        
        Public Property IDEstatusDocumentoDetalle() As Integer
            Get
                Return Me.iDEstatusDocumentoDetalleField
            End Get
            Set
                Me.iDEstatusDocumentoDetalleField = value
            End Set
        End Property
        
        Public Property Descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                Me.descripcionField = value
            End Set
        End Property
        
        Public Property Documento() As String
            Get
                Return Me.documentoField
            End Get
            Set
                Me.documentoField = value
            End Set
        End Property
        
        Public Property IDBodega() As String
            Get
                Return Me.iDBodegaField
            End Get
            Set
                Me.iDBodegaField = value
            End Set
        End Property
        
        Public Property IDDocumento() As Integer
            Get
                Return Me.iDDocumentoField
            End Get
            Set
                Me.iDDocumentoField = value
            End Set
        End Property
        
        Public Property IDDetalleDocumento() As Integer
            Get
                Return Me.iDDetalleDocumentoField
            End Get
            Set
                Me.iDDetalleDocumentoField = value
            End Set
        End Property
        
        Public Property IDSubDetalleDocumento() As Integer
            Get
                Return Me.iDSubDetalleDocumentoField
            End Get
            Set
                Me.iDSubDetalleDocumentoField = value
            End Set
        End Property
        
        Public Property IDUnidadVenta() As Integer
            Get
                Return Me.iDUnidadVentaField
            End Get
            Set
                Me.iDUnidadVentaField = value
            End Set
        End Property
        
        Public Property Cantidad() As Double
            Get
                Return Me.cantidadField
            End Get
            Set
                Me.cantidadField = value
            End Set
        End Property
        
        Public Property CantidadReal() As Double
            Get
                Return Me.cantidadRealField
            End Get
            Set
                Me.cantidadRealField = value
            End Set
        End Property
        
        Public Property PesoKg() As Double
            Get
                Return Me.pesoKgField
            End Get
            Set
                Me.pesoKgField = value
            End Set
        End Property
        
        Public Property Pallets() As Double
            Get
                Return Me.palletsField
            End Get
            Set
                Me.palletsField = value
            End Set
        End Property
        
        Public Property VolumenM3() As Double
            Get
                Return Me.volumenM3Field
            End Get
            Set
                Me.volumenM3Field = value
            End Set
        End Property
        
        Public Property Facturacion() As Double
            Get
                Return Me.facturacionField
            End Get
            Set
                Me.facturacionField = value
            End Set
        End Property
        
        Public Property InOut() As Double
            Get
                Return Me.inOutField
            End Get
            Set
                Me.inOutField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Header of a document. Its lines travel in DetalleDocumento, and lists of it come back in
    ''' slot 1 of AgregaDocumentosCompletedEventArgs and calculaMontoFacturarCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Documento_Class
        
        ''' <summary>
        ''' Cancellation date and appointment time are Strings and pass through unparsed. The other
        ''' dates in this class are Date values and are written as xs:dateTime.
        ''' </summary>
        Private fechaCancelacionField As String
        
        Private horaCitaField As String
        
        ''' <summary>
        ''' Date is a value type, so this is always written. When it is left unset it carries
        ''' DateTime.MinValue, the first moment of year 1, and the service receives that value
        ''' instead of an absent element.
        ''' </summary>
        Private fechaDocumentoField As Date
        
        Private iDTipoUnidadTransporteField As String
        
        ''' <summary>
        ''' Written as true or false. It is always present and defaults to False.
        ''' </summary>
        Private guardaDetalleField As Boolean
        
        ''' <summary>
        ''' Nothing here ties this array to cuentaRenglones or to the totals further down. The
        ''' header sums and line count are stored as set, not computed from the lines.
        ''' </summary>
        Private detalleDocumentoField() As DetalleDocumento_Class
        
        Private direccionField As String
        
        Private noClienteField As String
        
        Private categoriaField As String
        
        Private deliveryField As String
        
        Private shipmentField As String
        
        ''' <summary>
        ''' These two modification flags are Strings, not Booleans, so their accepted values are
        ''' whatever the sender and the service agree on; this class does not check them.
        ''' </summary>
        Private modificarMontoFacturarField As String
        
        Private modificarInOutField As String
        
        Private totalFacturarField As Double
        
        ''' <summary>
        ''' Lowercase "inout". VB forbids another member in this class spelled InOut, since VB names
        ''' ignore case, but XML does not ignore case, so the element name is exactly "inout".
        ''' </summary>
        Private inoutField As Double
        
        Private iDEstatusDocumentoField As Integer
        
        ''' <summary>
        ''' An Integer count set by the caller. With a three-line DetalleDocumento it still goes out
        ''' as 0 unless someone assigns 3.
        ''' </summary>
        Private cuentaRenglonesField As Integer
        
        ''' <summary>
        ''' Like fechaDocumentoField, these three Date fields are always written and default to
        ''' DateTime.MinValue.
        ''' </summary>
        Private fechaCitaField As Date
        
        Private fechaEntregaField As Date
        
        Private fechaHoraEntradaField As Date
        
        Private subTotalDocumentoField As Double
        
        Private volumenM3Field As Double
        
        Private palletsField As Double
        
        Private pesoKgField As Double
        
        Private cantidadRealField As Double
        
        Private cantidadField As Double
        
        Private observacionesField As String
        
        Private iDUsuarioField As String
        
        Private clienteCitaField As String
        
        Private documentoField As String
        
        Private iDDestinatarioField As String
        
        Private iDClienteDestinoField As String
        
        Private iDClienteRemitenteField As String
        
        Private iDBodegaField As String
        
        ''' <summary>
        ''' Integer here but returned as a String by
        ''' AgregaDocumentosCompletedEventArgs._IDDocumento, so code that compares the two must
        ''' convert one side.
        ''' </summary>
        Private iDDocumentoField As Integer
        
        Private iDLocalidadField As Integer
        
        Private iDTipoDocumentoField As Integer
        
        Private iDUnidadVentaField As Integer
        
        Private activoField As Integer
        
        Private esquemaFacturacionField As Integer
        
        Public Property FechaCancelacion() As String
            Get
                Return Me.fechaCancelacionField
            End Get
            Set
                Me.fechaCancelacionField = value
            End Set
        End Property
        
        Public Property HoraCita() As String
            Get
                Return Me.horaCitaField
            End Get
            Set
                Me.horaCitaField = value
            End Set
        End Property
        
        Public Property FechaDocumento() As Date
            Get
                Return Me.fechaDocumentoField
            End Get
            Set
                Me.fechaDocumentoField = value
            End Set
        End Property
        
        Public Property IDTipoUnidadTransporte() As String
            Get
                Return Me.iDTipoUnidadTransporteField
            End Get
            Set
                Me.iDTipoUnidadTransporteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A header-level Boolean stored beside the DetalleDocumento array. This class does not act
        ''' on it when the array is written.
        ''' </summary>
        Public Property GuardaDetalle() As Boolean
            Get
                Return Me.guardaDetalleField
            End Get
            Set
                Me.guardaDetalleField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns the stored array reference without copying. Replacing it swaps the lines, and
        ''' editing its elements changes them in place.
        ''' </summary>
        Public Property DetalleDocumento() As DetalleDocumento_Class()
            Get
                Return Me.detalleDocumentoField
            End Get
            Set
                Me.detalleDocumentoField = value
            End Set
        End Property
        
        Public Property Direccion() As String
            Get
                Return Me.direccionField
            End Get
            Set
                Me.direccionField = value
            End Set
        End Property
        
        Public Property NoCliente() As String
            Get
                Return Me.noClienteField
            End Get
            Set
                Me.noClienteField = value
            End Set
        End Property
        
        Public Property Categoria() As String
            Get
                Return Me.categoriaField
            End Get
            Set
                Me.categoriaField = value
            End Set
        End Property
        
        Public Property Delivery() As String
            Get
                Return Me.deliveryField
            End Get
            Set
                Me.deliveryField = value
            End Set
        End Property
        
        Public Property Shipment() As String
            Get
                Return Me.shipmentField
            End Get
            Set
                Me.shipmentField = value
            End Set
        End Property
        
        Public Property ModificarMontoFacturar() As String
            Get
                Return Me.modificarMontoFacturarField
            End Get
            Set
                Me.modificarMontoFacturarField = value
            End Set
        End Property
        
        Public Property modificarInOut() As String
            Get
                Return Me.modificarInOutField
            End Get
            Set
                Me.modificarInOutField = value
            End Set
        End Property
        
        Public Property totalFacturar() As Double
            Get
                Return Me.totalFacturarField
            End Get
            Set
                Me.totalFacturarField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Spelled with a lowercase first letter, which sets the element name. Renaming it to InOut
        ''' would make it match DetalleDocumento_Class's element name but not what this type has
        ''' been sending.
        ''' </summary>
        Public Property inout() As Double
            Get
                Return Me.inoutField
            End Get
            Set
                Me.inoutField = value
            End Set
        End Property
        
        Public Property IDEstatusDocumento() As Integer
            Get
                Return Me.iDEstatusDocumentoField
            End Get
            Set
                Me.iDEstatusDocumentoField = value
            End Set
        End Property
        
        Public Property cuentaRenglones() As Integer
            Get
                Return Me.cuentaRenglonesField
            End Get
            Set
                Me.cuentaRenglonesField = value
            End Set
        End Property
        
        Public Property fechaCita() As Date
            Get
                Return Me.fechaCitaField
            End Get
            Set
                Me.fechaCitaField = value
            End Set
        End Property
        
        Public Property fechaEntrega() As Date
            Get
                Return Me.fechaEntregaField
            End Get
            Set
                Me.fechaEntregaField = value
            End Set
        End Property
        
        Public Property fechaHoraEntrada() As Date
            Get
                Return Me.fechaHoraEntradaField
            End Get
            Set
                Me.fechaHoraEntradaField = value
            End Set
        End Property
        
        Public Property subTotalDocumento() As Double
            Get
                Return Me.subTotalDocumentoField
            End Get
            Set
                Me.subTotalDocumentoField = value
            End Set
        End Property
        
        Public Property volumenM3() As Double
            Get
                Return Me.volumenM3Field
            End Get
            Set
                Me.volumenM3Field = value
            End Set
        End Property
        
        Public Property pallets() As Double
            Get
                Return Me.palletsField
            End Get
            Set
                Me.palletsField = value
            End Set
        End Property
        
        Public Property pesoKg() As Double
            Get
                Return Me.pesoKgField
            End Get
            Set
                Me.pesoKgField = value
            End Set
        End Property
        
        Public Property cantidadReal() As Double
            Get
                Return Me.cantidadRealField
            End Get
            Set
                Me.cantidadRealField = value
            End Set
        End Property
        
        Public Property cantidad() As Double
            Get
                Return Me.cantidadField
            End Get
            Set
                Me.cantidadField = value
            End Set
        End Property
        
        Public Property Observaciones() As String
            Get
                Return Me.observacionesField
            End Get
            Set
                Me.observacionesField = value
            End Set
        End Property
        
        Public Property IDUsuario() As String
            Get
                Return Me.iDUsuarioField
            End Get
            Set
                Me.iDUsuarioField = value
            End Set
        End Property
        
        Public Property ClienteCita() As String
            Get
                Return Me.clienteCitaField
            End Get
            Set
                Me.clienteCitaField = value
            End Set
        End Property
        
        Public Property Documento() As String
            Get
                Return Me.documentoField
            End Get
            Set
                Me.documentoField = value
            End Set
        End Property
        
        Public Property IDDestinatario() As String
            Get
                Return Me.iDDestinatarioField
            End Get
            Set
                Me.iDDestinatarioField = value
            End Set
        End Property
        
        Public Property IDClienteDestino() As String
            Get
                Return Me.iDClienteDestinoField
            End Get
            Set
                Me.iDClienteDestinoField = value
            End Set
        End Property
        
        Public Property IDClienteRemitente() As String
            Get
                Return Me.iDClienteRemitenteField
            End Get
            Set
                Me.iDClienteRemitenteField = value
            End Set
        End Property
        
        Public Property IDBodega() As String
            Get
                Return Me.iDBodegaField
            End Get
            Set
                Me.iDBodegaField = value
            End Set
        End Property
        
        Public Property IDDocumento() As Integer
            Get
                Return Me.iDDocumentoField
            End Get
            Set
                Me.iDDocumentoField = value
            End Set
        End Property
        
        Public Property IDLocalidad() As Integer
            Get
                Return Me.iDLocalidadField
            End Get
            Set
                Me.iDLocalidadField = value
            End Set
        End Property
        
        Public Property IDTipoDocumento() As Integer
            Get
                Return Me.iDTipoDocumentoField
            End Get
            Set
                Me.iDTipoDocumentoField = value
            End Set
        End Property
        
        Public Property IDUnidadVenta() As Integer
            Get
                Return Me.iDUnidadVentaField
            End Get
            Set
                Me.iDUnidadVentaField = value
            End Set
        End Property
        
        Public Property activo() As Integer
            Get
                Return Me.activoField
            End Get
            Set
                Me.activoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The last declared member, so with default ordering it is the last element written for a
        ''' document.
        ''' </summary>
        Public Property EsquemaFacturacion() As Integer
            Get
                Return Me.esquemaFacturacionField
            End Get
            Set
                Me.esquemaFacturacionField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result holder for the CallActualizaBitacora operation. Its only accessor is named param, not
    ''' Result, and reads slot 0 of the raw results as a ParametrosBitacora_Class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CallActualizaBitacoraCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array passed to the constructor by reference, not a copy. Each property reads
        ''' one fixed index of it.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend restricts construction to code in the same assembly. The base constructor records
        ''' the exception, the cancelled flag and the caller's state object that Error, Cancelled
        ''' and UserState later return.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property param() As ParametrosBitacora_Class
            Get
                ' RaiseExceptionIfNecessary throws before any slot is read: a
                ' TargetInvocationException wrapping Error if the call failed, or an
                ' InvalidOperationException if it was cancelled. After a failure, even reading
                ' this property throws.
                Me.RaiseExceptionIfNecessary
                ' The cast yields Nothing if the slot is Nothing, and throws InvalidCastException
                ' if the slot holds another type. A results array with no element 0 throws
                ' IndexOutOfRangeException.
                Return CType(Me.results(0),ParametrosBitacora_Class)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Exposes three slots of one AgregaDocumentos result. For results {"ok", docs, "15"}, Result
    ''' gives "ok", _ListaDocumentos gives docs and _IDDocumento gives "15".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AgregaDocumentosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Each property checks for an error or cancellation again on every read. Reading
                ' all three properties of a failed call throws three times, once per property.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        Public ReadOnly Property _ListaDocumentos() As Documento_Class()
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 must hold an array of Documento_Class, or the cast throws. The array
                ' reference is returned as is, so editing its items edits the stored result.
                Return CType(Me.results(1),Documento_Class())
            End Get
        End Property
        
        Public ReadOnly Property _IDDocumento() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The document ID arrives here as a String, while Documento_Class.IDDocumento is
                ' an Integer.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegresaEsquemaFacturacionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns the DataSet from slot 0 without copying, so every reader shares and can modify
        ''' the same instance.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The lowercase first letter in the class name is kept, since code that subscribes to the
    ''' matching completion event refers to the type by this exact name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class calculaMontoFacturarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Double
            Get
                Me.RaiseExceptionIfNecessary
                ' CType from Object to Double turns a Nothing slot into 0, so a missing result
                ' reads as 0 and cannot be told apart from an amount of zero.
                Return CType(Me.results(0),Double)
            End Get
        End Property
        
        Public ReadOnly Property _listaDoc() As Documento_Class()
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 carries the document array that comes back with the amount. It is
                ' returned without copying, like the other array results in this file.
                Return CType(Me.results(1),Documento_Class())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class regresaInOutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A String result. A Nothing slot comes back as Nothing, not "", so callers should
                ' check for both before parsing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AgregaDestinoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType from Object to Boolean turns a Nothing slot into False, so an empty result
                ' looks the same as an explicit False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegresaLocalidadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Same pattern as the other single-result classes: check for error or cancellation
                ' first, then cast slot 0 to String.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GenerarBitacoraCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 0 cast to String; a non-string value that cannot convert makes the cast
                ' throw, and the exception reaches the caller reading Result.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
