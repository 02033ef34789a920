' Wraps the SalidaTraslado SOAP operation in a client proxy and declares the XML shapes of its
' request and response. SalidaTraslado_Class reads its endpoint when it is built. It sends a
' SalidaTrasladoType as the bare body element and turns the reply body into a
' SalidaTrasladoResponseType, through a blocking call, a Begin/End pair or an event-based call.
' The six header properties are instance state: each call writes them into the envelope, and the
' response can overwrite the InOut and Out ones, so header values carry from one call on a proxy
' into the next. A request nests SalidaBodegaType records holding DetalleSalidaType lines, and the
' response returns result text, session context, exceptions and a two-level array of DetalleSalida
' entries.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' The SoapHttpClientProtocol base does the HTTP exchange and the XML serialization. Every method
''' here only forwards to Invoke, BeginInvoke or InvokeAsync with the name "SalidaTraslado", which
''' the base class matches to the attributed SalidaTraslado method to find its header and body
''' rules.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class SalidaTraslado_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Backing fields for the SOAP headers. The header attributes on SalidaTraslado bind to the
    ''' public properties by name, so renaming a property breaks that header's binding.
    ''' </summary>
    Private actionField As ActionType

    Private toField As ToType

    Private messageIDField As MessageIDType

    Private referenceParametersField As ReferenceParametersType

    Private replyToField As ReplyToType

    Private relatesToField As RelatesToType

    ''' <summary>
    ''' Completion delegate handed to InvokeAsync. It is created on the first event-based call and
    ''' reused afterwards, so every async completion on this proxy passes through
    ''' OnSalidaTrasladoOperationCompleted.
    ''' </summary>
    Private SalidaTrasladoOperationCompleted As System.Threading.SendOrPostCallback

    Public Sub New()
        MyBase.New
        ' The endpoint is read once, from General_ModuleWS._LeerConfiguracion with key "Url". A
        ' later change to that setting does not reach a proxy already built, but Url can still be
        ' reassigned before any call.
        Me.Url = General_ModuleWS._LeerConfiguracion("Url")
    End Sub

    ''' <summary>
    ''' InOut header: the value is sent with each request, and the response can replace it, so
    ''' reread it after a call if the reply's value matters.
    ''' </summary>
    Public Property Action() As ActionType
        Get
            Return Me.actionField
        End Get
        Set
            Me.actionField = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because To is a VB keyword; the header attribute still names it "To". Like Action,
    ''' it is InOut.
    ''' </summary>
    Public Property [To]() As ToType
        Get
            Return Me.toField
        End Get
        Set
            Me.toField = value
        End Set
    End Property

    ''' <summary>
    ''' InOut, so the value left here after a call may be the one the response carried. Set a fresh
    ''' value before each call if every request needs its own id.
    ''' </summary>
    Public Property MessageID() As MessageIDType
        Get
            Return Me.messageIDField
        End Get
        Set
            Me.messageIDField = value
        End Set
    End Property

    ''' <summary>
    ''' The header attribute gives no direction, so this header goes out with the request and is
    ''' never read back.
    ''' </summary>
    Public Property ReferenceParameters() As ReferenceParametersType
        Get
            Return Me.referenceParametersField
        End Get
        Set
            Me.referenceParametersField = value
        End Set
    End Property

    ''' <summary>
    ''' Request-only header, like ReferenceParameters.
    ''' </summary>
    Public Property ReplyTo() As ReplyToType
        Get
            Return Me.replyToField
        End Get
        Set
            Me.replyToField = value
        End Set
    End Property

    ''' <summary>
    ''' Out-only header: it is never sent, only filled from the response, so it is meaningful only
    ''' after a call has returned.
    ''' </summary>
    Public Property RelatesTo() As RelatesToType
        Get
            Return Me.relatesToField
        End Get
        Set
            Me.relatesToField = value
        End Set
    End Property

    ''' <summary>
    ''' Raised once per SalidaTrasladoAsync call, from OnSalidaTrasladoOperationCompleted. With no
    ''' handler attached, that call's outcome is dropped.
    ''' </summary>
    Public Event SalidaTrasladoCompleted As SalidaTrasladoCompletedEventHandler

    ''' <summary>
    ''' Literal and Bare: the argument itself becomes the body element SalidaTraslado, and the
    ''' body's SalidaTrasladoResponse element is read back as the return value, with no wrapper
    ''' element named after the operation.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function SalidaTraslado(<System.Xml.Serialization.XmlElementAttribute("SalidaTraslado", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal SalidaTraslado1 As SalidaTrasladoType) As <System.Xml.Serialization.XmlElementAttribute("SalidaTrasladoResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> SalidaTrasladoResponseType
        ' Invoke blocks until the reply arrives and throws on a SOAP fault or transport error. Its
        ' result array holds the return value at index 0.
        Dim results() As Object = Me.Invoke("SalidaTraslado", New Object() {SalidaTraslado1})
        Return CType(results(0),SalidaTrasladoResponseType)
    End Function

    ''' <summary>
    ''' Starts the same exchange without blocking. Writing the request can happen after this
    ''' returns, so leave the argument unchanged until EndSalidaTraslado has run.
    ''' </summary>
    Public Function BeginSalidaTraslado(ByVal SalidaTraslado1 As SalidaTrasladoType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SalidaTraslado", New Object() {SalidaTraslado1}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Needs the IAsyncResult from BeginSalidaTraslado. It waits if the call is still running and
    ''' rethrows any error the call hit.
    ''' </summary>
    Public Function EndSalidaTraslado(ByVal asyncResult As System.IAsyncResult) As SalidaTrasladoResponseType
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),SalidaTrasladoResponseType)
    End Function

    Public Overloads Sub SalidaTrasladoAsync(ByVal SalidaTraslado1 As SalidaTrasladoType)
        ' Same as the two-argument overload with Nothing as the state, which then comes back as
        ' UserState in the completed event.
        Me.SalidaTrasladoAsync(SalidaTraslado1, Nothing)
    End Sub

    Public Overloads Sub SalidaTrasladoAsync(ByVal SalidaTraslado1 As SalidaTrasladoType, ByVal userState As Object)
        ' The delegate is created lazily here, so a proxy never used asynchronously never
        ' allocates it.
        If (Me.SalidaTrasladoOperationCompleted Is Nothing) Then
            Me.SalidaTrasladoOperationCompleted = AddressOf Me.OnSalidaTrasladoOperationCompleted
        End If
        ' Returns at once. When the exchange ends, the base class calls the delegate with
        ' InvokeCompletedEventArgs on the synchronization context captured at this call, for
        ' example the UI thread in a forms application.
        Me.InvokeAsync("SalidaTraslado", New Object() {SalidaTraslado1}, Me.SalidaTrasladoOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Repackages the base class's completion data as SalidaTrasladoCompletedEventArgs. Errors and
    ''' cancellation travel inside the args and are not thrown here.
    ''' </summary>
    Private Sub OnSalidaTrasladoOperationCompleted(ByVal arg As Object)
        ' SalidaTrasladoCompletedEvent is the delegate field VB creates behind the event. Testing
        ' it skips building the args when no handler is attached.
        If (Not (Me.SalidaTrasladoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SalidaTrasladoCompleted(Me, New SalidaTrasladoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Shadows makes the base class's protected CancelAsync public. Pass the same userState given
    ''' to SalidaTrasladoAsync to cancel that call; its completed event then reports Cancelled.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class

''' <summary>
''' Declares no members, so none of the content of a DetalleSalida element in the reply is kept. An
''' instance only records that the element was there.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class DetalleSalidaResponseType
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class SalidaTrasladoResponseType

    ''' <summary>
    ''' No Xml attribute, so this maps to a plain result element in the type's namespace.
    ''' </summary>
    Private resultField As String

    Private dsSessionContextField() As TtContext

    Private dsExceptionsField() As Temp_err_msg

    ''' <summary>
    ''' Jagged: outer entries are SalidaBodega elements and inner entries are their DetalleSalida
    ''' children. For example, a reply with two SalidaBodega, the first holding three DetalleSalida,
    ''' gives an outer length of 2 and a first inner length of 3.
    ''' </summary>
    Private dsSalidaBodegaResponseField()() As DetalleSalidaResponseType

    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set
            Me.resultField = value
        End Set
    End Property

    ''' <summary>
    ''' Session context and exceptions sit in the separate ":common" namespace, unlike the rest of
    ''' the body, so both the element name and that namespace must match for them to be read.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=false)>  _
    Public Property dsSessionContext() As TtContext()
        Get
            Return Me.dsSessionContextField
        End Get
        Set
            Me.dsSessionContextField = value
        End Set
    End Property

    ''' <summary>
    ''' Errors the service reports inside the body land here as temp_err_msg items. A call that
    ''' returns without throwing can still carry entries here, so check it along with result.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("temp_err_msg", IsNullable:=false)>  _
    Public Property dsExceptions() As Temp_err_msg()
        Get
            Return Me.dsExceptionsField
        End Get
        Set
            Me.dsExceptionsField = value
        End Set
    End Property

    ''' <summary>
    ''' The first item attribute names the outer SalidaBodega elements; the one with NestingLevel 1
    ''' names the DetalleSalida items inside each.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("SalidaBodega", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayItemAttribute("DetalleSalida", IsNullable:=false, NestingLevel:=1)>  _
    Public Property dsSalidaBodegaResponse() As DetalleSalidaResponseType()()
        Get
            Return Me.dsSalidaBodegaResponseField
        End Get
        Set
            Me.dsSalidaBodegaResponseField = value
        End Set
    End Property
End Class

''' <summary>
''' One request line inside a SalidaBodega. The string elements are sent as xsi:nil when Nothing,
''' not left out.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class DetalleSalidaType

    Private operationField As String

    Private rtrsItradInsLineaField As System.Nullable(Of Integer)

    ''' <summary>
    ''' Switch for rtrsItradInsLinea, exposed through rtrsItradInsLineaSpecified.
    ''' </summary>
    Private rtrsItradInsLineaFieldSpecified As Boolean

    Private rtrsItradInsPartField As String

    Private rtrsItradInsUbicaField As String

    Private rtrsItradInsLoteField As String

    Private rtrsItradInsRefField As String

    Private rtrsItradInsCajasField As System.Nullable(Of Decimal)

    Private rtrsItradInsCajasFieldSpecified As Boolean

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property operation() As String
        Get
            Return Me.operationField
        End Get
        Set
            Me.operationField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItradInsLinea() As System.Nullable(Of Integer)
        Get
            Return Me.rtrsItradInsLineaField
        End Get
        Set
            Me.rtrsItradInsLineaField = value
        End Set
    End Property

    ''' <summary>
    ''' Not an element itself: the serializer finds it by name and writes rtrsItradInsLinea only
    ''' while it is True, so setting the value alone sends nothing. On reading, it becomes True when
    ''' the element is present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property rtrsItradInsLineaSpecified() As Boolean
        Get
            Return Me.rtrsItradInsLineaFieldSpecified
        End Get
        Set
            Me.rtrsItradInsLineaFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItradInsPart() As String
        Get
            Return Me.rtrsItradInsPartField
        End Get
        Set
            Me.rtrsItradInsPartField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItradInsUbica() As String
        Get
            Return Me.rtrsItradInsUbicaField
        End Get
        Set
            Me.rtrsItradInsUbicaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItradInsLote() As String
        Get
            Return Me.rtrsItradInsLoteField
        End Get
        Set
            Me.rtrsItradInsLoteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItradInsRef() As String
        Get
            Return Me.rtrsItradInsRefField
        End Get
        Set
            Me.rtrsItradInsRefField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItradInsCajas() As System.Nullable(Of Decimal)
        Get
            Return Me.rtrsItradInsCajasField
        End Get
        Set
            Me.rtrsItradInsCajasField = value
        End Set
    End Property

    ''' <summary>
    ''' Must be True for rtrsItradInsCajas to be written at all; the value alone is not enough.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property rtrsItradInsCajasSpecified() As Boolean
        Get
            Return Me.rtrsItradInsCajasFieldSpecified
        End Get
        Set
            Me.rtrsItradInsCajasFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' One record of the request, carrying its DetalleSalida lines. Its scalar fields follow the same
''' nil and Specified rules as DetalleSalidaType.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class SalidaBodegaType

    Private operationField As String

    Private wsFolioField As String

    Private rtrsItramInsRutaField As String

    Private rtrsItramInsFleteField As System.Nullable(Of Boolean)

    Private rtrsItramInsFleteFieldSpecified As Boolean

    Private rtrsItramInsFecproField As System.Nullable(Of Date)

    Private rtrsItramInsFecproFieldSpecified As Boolean

    Private rtrsItramMotivoField As String

    Private detalleSalidaField() As DetalleSalidaType

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property operation() As String
        Get
            Return Me.operationField
        End Get
        Set
            Me.operationField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property wsFolio() As String
        Get
            Return Me.wsFolioField
        End Get
        Set
            Me.wsFolioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItramInsRuta() As String
        Get
            Return Me.rtrsItramInsRutaField
        End Get
        Set
            Me.rtrsItramInsRutaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItramInsFlete() As System.Nullable(Of Boolean)
        Get
            Return Me.rtrsItramInsFleteField
        End Get
        Set
            Me.rtrsItramInsFleteField = value
        End Set
    End Property

    ''' <summary>
    ''' The serializer writes rtrsItramInsFlete only while this is True.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property rtrsItramInsFleteSpecified() As Boolean
        Get
            Return Me.rtrsItramInsFleteFieldSpecified
        End Get
        Set
            Me.rtrsItramInsFleteFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' DataType "date" writes only the date part, so any time of day in the value is lost on the
    ''' wire.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property rtrsItramInsFecpro() As System.Nullable(Of Date)
        Get
            Return Me.rtrsItramInsFecproField
        End Get
        Set
            Me.rtrsItramInsFecproField = value
        End Set
    End Property

    ''' <summary>
    ''' rtrsItramInsFecpro is written only while this is True.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property rtrsItramInsFecproSpecified() As Boolean
        Get
            Return Me.rtrsItramInsFecproFieldSpecified
        End Get
        Set
            Me.rtrsItramInsFecproFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rtrsItramMotivo() As String
        Get
            Return Me.rtrsItramMotivoField
        End Get
        Set
            Me.rtrsItramMotivoField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlElement on an array writes each entry as a repeated DetalleSalida element directly inside
    ''' SalidaBodega, with no wrapping element. A Nothing array writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DetalleSalida")>  _
    Public Property DetalleSalida() As DetalleSalidaType()
        Get
            Return Me.detalleSalidaField
        End Get
        Set
            Me.detalleSalidaField = value
        End Set
    End Property
End Class

''' <summary>
''' The request body: session context plus the SalidaBodega records.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class SalidaTrasladoType

    Private dsSessionContextField() As TtContext

    Private dsSalidaBodegaField() As SalidaBodegaType

    ''' <summary>
    ''' Same namespace and item name as the response's dsSessionContext, so a TtContext array read
    ''' from one reply has the type needed here for the next request.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=false)>  _
    Public Property dsSessionContext() As TtContext()
        Get
            Return Me.dsSessionContextField
        End Get
        Set
            Me.dsSessionContextField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a dsSalidaBodega wrapper element with one SalidaBodega child per array entry.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("SalidaBodega", IsNullable:=false)>  _
    Public Property dsSalidaBodega() As SalidaBodegaType()
        Get
            Return Me.dsSalidaBodegaField
        End Get
        Set
            Me.dsSalidaBodegaField = value
        End Set
    End Property
End Class

''' <summary>
''' Outcome of one SalidaTrasladoAsync call. Error, Cancelled and UserState come from the
''' AsyncCompletedEventArgs base.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SalidaTrasladoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Untyped results from the invoke, with the return value at index 0; they are cast only when
    ''' Result is read.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As SalidaTrasladoResponseType
        Get
            ' Throws before the cast: a TargetInvocationException wrapping Error if the call
            ' failed, or an InvalidOperationException if it was cancelled. Check Error and
            ' Cancelled before reading Result.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),SalidaTrasladoResponseType)
        End Get
    End Property
End Class
