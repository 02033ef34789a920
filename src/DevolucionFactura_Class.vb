' Provides a SOAP client for one service operation, MFGDevolucion, together with the
' XML-serializable request and response classes it sends and receives. A caller fills an
' MFGDevolucionType with session context rows and one or more DevolucionType records, each
' carrying its own DetallesType lines. The caller then invokes the operation in one of three ways:
' synchronously, through the Begin/End pair, or through MFGDevolucionAsync with the
' MFGDevolucionCompleted event. The addressing header properties live on the proxy instance and
' every call made through it shares them, so they must be set before invoking. The endpoint URL is
' read from configuration once, when the proxy is constructed.
Imports System.Web.Services.Protocols
Imports System.Web.Services
Imports System.Xml.Serialization

''' <summary>
''' The binding attribute ties this proxy to the service's XML namespace. Every request and response
''' type below declares the same namespace, and the serializer depends on that match to find
''' elements by name.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class DevolucionFactura_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' These are backing fields for the SOAP headers declared on MFGDevolucion. The SoapHeader
    ''' attributes name the public properties as strings, so renaming a property without updating
    ''' its attribute breaks the header mapping.
    ''' </summary>
    Private actionField As ActionType

    Private replyToField As ReplyToType

    Private toField As ToType

    Private messageIDField As MessageIDType

    Private relatesToField As RelatesToType

    Private referenceParametersField As ReferenceParametersType

    Private _DevolucionFactura As DevolucionFactura_Class

    ''' <summary>
    ''' The callback delegate is created on the first MFGDevolucionAsync call and reused by every
    ''' later async call on this instance.
    ''' </summary>
    Private MFGDevolucionOperationCompleted As System.Threading.SendOrPostCallback

    Public Sub New()
        MyBase.New()
        ' The URL is read through General_ModuleWS._LeerConfiguracion with the key "Url" only
        ' here. A configuration change after construction does not reach an existing instance
        ' unless Url is assigned again.
        Me.Url = General_ModuleWS._LeerConfiguracion("Url")
    End Sub

    ''' <summary>
    ''' Action is declared as an InOut header, so it is sent with the request and overwritten by the
    ''' value the service returns.
    ''' </summary>
    Public Property Action() As ActionType
        Get
            Return Me.actionField
        End Get
        Set(ByVal value As ActionType)
            Me.actionField = value
        End Set
    End Property

    ''' <summary>
    ''' MessageID is also an InOut header, so after a call it holds whatever the response carried.
    ''' </summary>
    Public Property MessageID() As MessageIDType
        Get
            Return Me.messageIDField
        End Get
        Set(ByVal value As MessageIDType)
            Me.messageIDField = value
        End Set
    End Property

    ''' <summary>
    ''' ReferenceParameters uses the default direction, so it is only sent and never filled from the
    ''' response.
    ''' </summary>
    Public Property ReferenceParameters() As ReferenceParametersType
        Get
            Return Me.referenceParametersField
        End Get
        Set(ByVal value As ReferenceParametersType)
            Me.referenceParametersField = value
        End Set
    End Property

    ''' <summary>
    ''' To is an InOut header, so it is both sent and refreshed from the reply.
    ''' </summary>
    Public Property [To]() As ToType
        Get
            Return Me.toField
        End Get
        Set(ByVal value As ToType)
            Me.toField = value
        End Set
    End Property

    ''' <summary>
    ''' ReplyTo is only sent with the request.
    ''' </summary>
    Public Property ReplyTo() As ReplyToType
        Get
            Return Me.replyToField
        End Get
        Set(ByVal value As ReplyToType)
            Me.replyToField = value
        End Set
    End Property

    ''' <summary>
    ''' RelatesTo is declared Out only. It is never sent, and it is filled from the response header
    ''' after a call.
    ''' </summary>
    Public Property RelatesTo() As RelatesToType
        Get
            Return Me.relatesToField
        End Get
        Set(ByVal value As RelatesToType)
            Me.relatesToField = value
        End Set
    End Property

    ''' <summary>
    ''' The event is raised only for calls started through MFGDevolucionAsync, whether they succeed,
    ''' fail or are cancelled. The synchronous path and the Begin/End path never raise it.
    ''' </summary>
    Public Event MFGDevolucionCompleted As MFGDevolucionCompletedEventHandler

    ''' <summary>
    ''' With literal use and bare parameter style, the MFGDevolucionType is written directly as the
    ''' MFGDevolucion body element with no wrapper. The MFGDevolucionResponse body element is read
    ''' straight into the return type. The empty first argument sends an empty SOAPAction.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"), _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out), _
     System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"), _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
    Public Function MFGDevolucion(<System.Xml.Serialization.XmlElementAttribute("MFGDevolucion", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal MFGDevolucion1 As MFGDevolucionType) As <System.Xml.Serialization.XmlElementAttribute("MFGDevolucionResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> MFGDevolucionResponseType
        ' Invoke returns the deserialized return values in order, so index 0 is the response body.
        ' A SOAP fault surfaces as an exception from Invoke rather than as a result.
        Dim results() As Object = Me.Invoke("MFGDevolucion", New Object() {MFGDevolucion1})
        Return CType(results(0), MFGDevolucionResponseType)
    End Function

    Public Function BeginMFGDevolucion(ByVal MFGDevolucion1 As MFGDevolucionType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The call starts without blocking. The returned IAsyncResult must be passed to
        ' EndMFGDevolucion to obtain the response, and that is also where any error surfaces.
        Return Me.BeginInvoke("MFGDevolucion", New Object() {MFGDevolucion1}, callback, asyncState)
    End Function

    Public Function EndMFGDevolucion(ByVal asyncResult As System.IAsyncResult) As MFGDevolucionResponseType
        ' EndInvoke waits if the request has not yet finished, and rethrows any failure from it.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), MFGDevolucionResponseType)
    End Function

    Public Overloads Sub MFGDevolucionAsync(ByVal MFGDevolucion1 As MFGDevolucionType)
        ' This overload passes Nothing as user state, so completion handlers receive Nothing in
        ' UserState.
        Me.MFGDevolucionAsync(MFGDevolucion1, Nothing)
    End Sub

    Public Overloads Sub MFGDevolucionAsync(ByVal MFGDevolucion1 As MFGDevolucionType, ByVal userState As Object)
        ' The delegate is created lazily so that repeated async calls share one instance.
        If (Me.MFGDevolucionOperationCompleted Is Nothing) Then
            Me.MFGDevolucionOperationCompleted = AddressOf Me.OnMFGDevolucionOperationCompleted
        End If
        ' InvokeAsync captures the current synchronization context and posts the completion
        ' callback to it. In a UI or ASP.NET context, handlers therefore run on that context.
        Me.InvokeAsync("MFGDevolucion", New Object() {MFGDevolucion1}, Me.MFGDevolucionOperationCompleted, userState)
    End Sub

    Private Sub OnMFGDevolucionOperationCompleted(ByVal arg As Object)
        ' MFGDevolucionCompletedEvent is the backing delegate VB creates for the event. Testing it
        ' skips building the event arguments when nothing is subscribed.
        If (Not (Me.MFGDevolucionCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The base class's completion data (results, error, cancellation flag and user state)
            ' is passed to the event arguments unchanged.
            RaiseEvent MFGDevolucionCompleted(Me, New MFGDevolucionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Shadows republishes the protected base CancelAsync as a public method. It cancels the
    ''' pending call whose user state matches the argument.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class

''' <summary>
''' This type has no members, so the content of each returned Detalles element is discarded on
''' deserialization, and only the element count is kept.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class DetallesResponseType

End Class

''' <summary>
''' This is the deserialized body of MFGDevolucionResponse: a result string, the session context
''' rows, exception rows, and the returned records with their nested detail elements.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class MFGDevolucionResponseType

    Private resultField As String

    Private dsSessionContextField() As TtContext

    ''' <summary>
    ''' IsNullable False on the item attribute means a Nothing entry in the array is omitted from
    ''' the XML instead of being written as a nil element.
    ''' </summary>
    Private dsExceptionsField() As Temp_err_msg

    Private dsDevolucionResponseField()() As DetallesResponseType


    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set(ByVal value As String)
            Me.resultField = value
        End Set
    End Property

    ''' <summary>
    ''' The session context array is wrapped in an element in the common sub-namespace, with one
    ''' ttContext child per entry.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"), _
     System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=False)> _
    Public Property dsSessionContext() As TtContext()
        Get
            Return Me.dsSessionContextField
        End Get
        Set(ByVal value As TtContext())
            Me.dsSessionContextField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"), _
     System.Xml.Serialization.XmlArrayItemAttribute("temp_err_msg", IsNullable:=False)> _
    Public Property dsExceptions() As Temp_err_msg()
        Get
            Return Me.dsExceptionsField
        End Get
        Set(ByVal value As Temp_err_msg())
            Me.dsExceptionsField = value
        End Set
    End Property

    ''' <summary>
    ''' The two item attributes map the jagged array. Each outer entry is one Devolucion element,
    ''' and NestingLevel 1 makes each inner entry a Detalles element inside it. For example, two
    ''' Devolucion elements holding three and one Detalles give an outer length of 2 and inner
    ''' lengths of 3 and 1.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Devolucion", IsNullable:=False), _
     System.Xml.Serialization.XmlArrayItemAttribute("Detalles", IsNullable:=False, NestingLevel:=1)> _
    Public Property dsDevolucionResponse() As DetallesResponseType()()
        Get
            Return Me.dsDevolucionResponseField
        End Get
        Set(ByVal value As DetallesResponseType()())
            Me.dsDevolucionResponseField = value
        End Set
    End Property
End Class

''' <summary>
''' Represents one Detalles element inside a DevolucionType request record.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class DetallesType

    Private operationField As String

    Private wsPartField As String

    Private xxcnpQtyField As System.Nullable(Of Decimal)

    Private xxcnpQtyFieldSpecified As Boolean

    Private xxcnpSiteField As String

    Private xxcnpUbicField As String

    Private xxcnpLoteField As String

    ''' <summary>
    ''' Every string element in this type is IsNullable True, so a Nothing value is sent as an
    ''' explicit nil element rather than being left out.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property operation() As String
        Get
            Return Me.operationField
        End Get
        Set(ByVal value As String)
            Me.operationField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property wsPart() As String
        Get
            Return Me.wsPartField
        End Get
        Set(ByVal value As String)
            Me.wsPartField = value
        End Set
    End Property

    ''' <summary>
    ''' Because the quantity is a Nullable Decimal with IsNullable True, Nothing is written as a nil
    ''' element, while a value is written as a decimal number.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property xxcnpQty() As System.Nullable(Of Decimal)
        Get
            Return Me.xxcnpQtyField
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            Me.xxcnpQtyField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property xxcnpSite() As String
        Get
            Return Me.xxcnpSiteField
        End Get
        Set(ByVal value As String)
            Me.xxcnpSiteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property xxcnpUbic() As String
        Get
            Return Me.xxcnpUbicField
        End Get
        Set(ByVal value As String)
            Me.xxcnpUbicField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property xxcnpLote() As String
        Get
            Return Me.xxcnpLoteField
        End Get
        Set(ByVal value As String)
            Me.xxcnpLoteField = value
        End Set
    End Property
End Class

''' <summary>
''' Represents one Devolucion record of the request, with header values and a repeated list of
''' Detalles lines.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class DevolucionType
    Private operationField As String

    Private wsConceptoField As String

    Private idvalidainterfaseField As System.Nullable(Of Boolean)

    Private idvalidainterfaseFieldSpecified As Boolean

    Private xxcncEffDateField As System.Nullable(Of Date)

    Private xxcncEffDateFieldSpecified As Boolean

    Private docrefField As String

    Private xxcncCustField As String

    Private xxcncSiteField As String

    Private xxcncMonedaField As String

    Private xxcncObservacion1Field As String

    Private wsFacturaField As String

    Private detallesField() As DetallesType

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property operation() As String
        Get
            Return Me.operationField
        End Get
        Set(ByVal value As String)
            Me.operationField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property wsConcepto() As String
        Get
            Return Me.wsConceptoField
        End Get
        Set(ByVal value As String)
            Me.wsConceptoField = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing value is written as a nil element because of IsNullable True.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property idvalidainterfase() As System.Nullable(Of Boolean)
        Get
            Return Me.idvalidainterfaseField
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            Me.idvalidainterfaseField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType "date" makes the serializer write only the date part, so any time of day held in
    ''' the Date is dropped.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=True)> _
    Public Property xxcncEffDate() As System.Nullable(Of Date)
        Get
            Return Me.xxcncEffDateField
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Me.xxcncEffDateField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer pairs this flag with xxcncEffDate by naming convention. While it is False the
    ''' date element is left out of the output, so it must be set to True for the date to be sent.
    ''' On reading, it is set when the element was present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property xxcncEffDateSpecified() As Boolean
        Get
            Return Me.xxcncEffDateFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.xxcncEffDateFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property docref() As String
        Get
            Return Me.docrefField
        End Get
        Set(ByVal value As String)
            Me.docrefField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property xxcncCust() As String
        Get
            Return Me.xxcncCustField
        End Get
        Set(ByVal value As String)
            Me.xxcncCustField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property xxcncSite() As String
        Get
            Return Me.xxcncSiteField
        End Get
        Set(ByVal value As String)
            Me.xxcncSiteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property xxcncMoneda() As String
        Get
            Return Me.xxcncMonedaField
        End Get
        Set(ByVal value As String)
            Me.xxcncMonedaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property xxcncObservacion1() As String
        Get
            Return Me.xxcncObservacion1Field
        End Get
        Set(ByVal value As String)
            Me.xxcncObservacion1Field = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property wsFactura() As String
        Get
            Return Me.wsFacturaField
        End Get
        Set(ByVal value As String)
            Me.wsFacturaField = value
        End Set
    End Property

    ''' <summary>
    ''' Using XmlElement instead of an array wrapper makes each entry a repeated Detalles element
    ''' directly inside Devolucion, with no enclosing list element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Detalles")> _
    Public Property Detalles() As DetallesType()
        Get
            Return Me.detallesField
        End Get
        Set(ByVal value As DetallesType())
            Me.detallesField = value
        End Set
    End Property
End Class

''' <summary>
''' This is the request body, serialized as the MFGDevolucion element.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class MFGDevolucionType

    Private dsSessionContextField() As TtContext

    Private dsDevolucionField() As DevolucionType

    ''' <summary>
    ''' The session context is wrapped in the common sub-namespace with one ttContext child per
    ''' entry, mirroring the response's dsSessionContext.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"), _
     System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=False)> _
    Public Property dsSessionContext() As TtContext()
        Get
            Return Me.dsSessionContextField
        End Get
        Set(ByVal value As TtContext())
            Me.dsSessionContextField = value
        End Set
    End Property

    ''' <summary>
    ''' The wrapper element stays in the service namespace and holds one Devolucion child per array
    ''' entry.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Devolucion", IsNullable:=False)> _
    Public Property dsDevolucion() As DevolucionType()
        Get
            Return Me.dsDevolucionField
        End Get
        Set(ByVal value As DevolucionType())
            Me.dsDevolucionField = value
        End Set
    End Property
End Class
