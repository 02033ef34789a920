' Client side of the IngresoTR SOAP operation, together with the XML request and response classes
' it sends and receives. A caller builds an IngresoTRType with session context rows and
' CabeceraTRType headers, each carrying DetalleTRType lines. The caller then sends it through
' IngresoTR_Class with one of three entry points: the blocking IngresoTR, the
' BeginIngresoTR/EndIngresoTR pair, or IngresoTRAsync with the IngresoTRCompleted event. The six
' header properties are state on the proxy instance: they go out as SOAP headers on every call,
' and those bound In/Out or Out are rewritten from each reply. The reply comes back as an
' IngresoTRResponseType holding a result string, context rows, exception rows and nested header
' and line entries.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' Proxy for one operation. Every entry point passes the literal name "IngresoTR", and the base
''' class uses that name to find the attributed IngresoTR function and its SOAP metadata, so the
''' string and the function name have to change together.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class IngresosEntreBodegas_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Backing fields for the SOAP headers. Each SoapHeader attribute on IngresoTR names one of the
    ''' properties below, so renaming a property breaks that binding.
    ''' </summary>
    Private actionField As ActionType

    Private toField As ToType

    Private messageIDField As MessageIDType

    Private referenceParametersField As ReferenceParametersType

    Private replyToField As ReplyToType

    Private relatesToField As RelatesToType

    Public Sub New()
        MyBase.New()
' The endpoint is whatever the configuration call returns for the key "Url", read once at
' construction; assigning Url later redirects only this instance's later calls.
Me.Url = LORSANIX.General_ModuleWS._LeerConfiguracion("Url")
    End Sub

    Public Property Action() As ActionType
        Get
            Return Me.actionField
        End Get
        Set(ByVal value As ActionType)
            Me.actionField = value
        End Set
    End Property

    Public Property [To]() As ToType
        Get
            Return Me.toField
        End Get
        Set(ByVal value As ToType)
            Me.toField = value
        End Set
    End Property

    Public Property MessageID() As MessageIDType
        Get
            Return Me.messageIDField
        End Get
        Set(ByVal value As MessageIDType)
            Me.messageIDField = value
        End Set
    End Property

    Public Property ReferenceParameters() As ReferenceParametersType
        Get
            Return Me.referenceParametersField
        End Get
        Set(ByVal value As ReferenceParametersType)
            Me.referenceParametersField = value
        End Set
    End Property

    Public Property ReplyTo() As ReplyToType
        Get
            Return Me.replyToField
        End Get
        Set(ByVal value As ReplyToType)
            Me.replyToField = value
        End Set
    End Property

    Public Property RelatesTo() As RelatesToType
        Get
            Return Me.relatesToField
        End Get
        Set(ByVal value As RelatesToType)
            Me.relatesToField = value
        End Set
    End Property

    ''' <summary>
    ''' To, MessageID and Action are sent and then written back from the reply; ReplyTo and
    ''' ReferenceParameters are only sent; RelatesTo is only filled from the reply. Concurrent calls
    ''' on one instance therefore share and overwrite these properties. The empty SOAPAction,
    ''' literal use and Bare style make the IngresoTRType argument itself the body element
    ''' IngresoTR, with no operation wrapper around it.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"), _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out), _
     System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"), _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
    Public Function IngresoTR(<System.Xml.Serialization.XmlElementAttribute("IngresoTR", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal IngresoTR1 As IngresoTRType) As <System.Xml.Serialization.XmlElementAttribute("IngresoTRResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> IngresoTRResponseType
        ' Invoke serializes the argument, posts it and blocks until the reply arrives; a SOAP
        ' fault is thrown as a SoapException instead of being returned. Element 0 of the array is
        ' the deserialized IngresoTRResponse body.
        Dim results() As Object = Me.Invoke("IngresoTR", New Object() {IngresoTR1})
        Return CType(results(0), IngresoTRResponseType)
    End Function

    Public Function BeginIngresoTR(ByVal IngresoTR1 As IngresoTRType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same exchange without blocking. The returned IAsyncResult has to be passed to
        ' EndIngresoTR on this same instance to obtain the reply.
        Return Me.BeginInvoke("IngresoTR", New Object() {IngresoTR1}, callback, asyncState)
    End Function

    Public Function EndIngresoTR(ByVal asyncResult As System.IAsyncResult) As IngresoTRResponseType
        ' EndInvoke waits if the call is still running and rethrows here any failure of the
        ' exchange started by BeginIngresoTR.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), IngresoTRResponseType)
    End Function

    Public Overloads Sub IngresoTRAsync(ByVal IngresoTR1 As IngresoTRType)
        ' Uses Nothing as the state object, so overlapping calls made this way cannot be told
        ' apart, either in the completion event or by CancelAsync.
        Me.IngresoTRAsync(IngresoTR1, Nothing)
    End Sub

    Public Overloads Sub IngresoTRAsync(ByVal IngresoTR1 As IngresoTRType, ByVal userState As Object)
        ' The completion delegate is created on first use and then reused by every later call.
        ' InvokeAsync captures the current synchronization context, so the event is raised on it,
        ' for example on a UI thread.
        If (Me.IngresoTROperationCompleted Is Nothing) Then
            Me.IngresoTROperationCompleted = AddressOf Me.OnIngresoTROperationCompleted
        End If
        Me.InvokeAsync("IngresoTR", New Object() {IngresoTR1}, Me.IngresoTROperationCompleted, userState)
    End Sub

    Private Sub OnIngresoTROperationCompleted(ByVal arg As Object)
        ' IngresoTRCompletedEvent is the hidden field VB creates behind the IngresoTRCompleted
        ' event. When no handler is attached, the outcome, including any error, is discarded.
        If (Not (Me.IngresoTRCompletedEvent) Is Nothing) Then
            ' The base class always passes an InvokeCompletedEventArgs here; its results, error,
            ' cancel flag and user state are handed on unchanged to the typed event arguments.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent IngresoTRCompleted(Me, New IngresoTRCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels the pending IngresoTRAsync call started with this userState. That call then
        ' completes as cancelled instead of delivering a reply.
        MyBase.CancelAsync(userState)
    End Sub

    ''' <summary>
    ''' Filled lazily by IngresoTRAsync; it stays Nothing until the first asynchronous call.
    ''' </summary>
    Private IngresoTROperationCompleted As System.Threading.SendOrPostCallback

    Public Event IngresoTRCompleted As IngresoTRCompletedEventHandler
End Class

''' <summary>
''' Reply body read from the IngresoTRResponse element. Service-side errors can arrive as rows in
''' dsExceptions while the call itself returns normally.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class IngresoTRResponseType

    Private resultField As String

    Private dsSessionContextField() As TtContext

    Private dsExceptionsField() As Temp_err_msg

    Private dsCabeceraTRResponseField()() As DetalleTRResponseType

    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set(ByVal value As String)
            Me.resultField = value
        End Set
    End Property

    ''' <summary>
    ''' Read from a dsSessionContext wrapper in the common namespace holding ttContext items. A
    ''' missing wrapper leaves Nothing, and a present but empty wrapper gives a zero-length array.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"), _
     System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=false)> _
    Public Property dsSessionContext() As TtContext()
        Get
            Return Me.dsSessionContextField
        End Get
        Set(ByVal value As TtContext())
            Me.dsSessionContextField = value
        End Set
    End Property

    ''' <summary>
    ''' Exception rows arrive here as data, not as a thrown error, so after a call that did not
    ''' fault this array still has to be checked alongside result.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"), _
     System.Xml.Serialization.XmlArrayItemAttribute("temp_err_msg", IsNullable:=false)> _
    Public Property dsExceptions() As Temp_err_msg()
        Get
            Return Me.dsExceptionsField
        End Get
        Set(ByVal value As Temp_err_msg())
            Me.dsExceptionsField = value
        End Set
    End Property

    ''' <summary>
    ''' Two-level array. Each outer entry is one CabeceraTR item inside the dsCabeceraTRResponse
    ''' wrapper, and NestingLevel 1 makes the inner array the DetalleTR items of that header. For
    ''' example, two CabeceraTR elements holding three and one DetalleTR give an outer length of 2
    ''' and inner lengths of 3 and 1.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("CabeceraTR", IsNullable:=false), _
     System.Xml.Serialization.XmlArrayItemAttribute("DetalleTR", IsNullable:=false, NestingLevel:=1)> _
    Public Property dsCabeceraTRResponse() As DetalleTRResponseType()()
        Get
            Return Me.dsCabeceraTRResponseField
        End Get
        Set(ByVal value As DetalleTRResponseType()())
            Me.dsCabeceraTRResponseField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class DetalleTRResponseType

End Class

''' <summary>
''' Request body, serialized as the IngresoTR element that forms the whole SOAP body.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class IngresoTRType

    Private dsSessionContextField() As TtContext

    Private dsCabeceraTRField() As CabeceraTRType

    ''' <summary>
    ''' Sent as a dsSessionContext wrapper in the common namespace; when the array is Nothing the
    ''' wrapper is left out, and an empty array sends an empty wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"), _
     System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=false)> _
    Public Property dsSessionContext() As TtContext()
        Get
            Return Me.dsSessionContextField
        End Get
        Set(ByVal value As TtContext())
            Me.dsSessionContextField = value
        End Set
    End Property

    ''' <summary>
    ''' Sent as a dsCabeceraTR wrapper with one CabeceraTR element per entry, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("CabeceraTR", IsNullable:=false)> _
    Public Property dsCabeceraTR() As CabeceraTRType()
        Get
            Return Me.dsCabeceraTRField
        End Get
        Set(ByVal value As CabeceraTRType())
            Me.dsCabeceraTRField = value
        End Set
    End Property
End Class

''' <summary>
''' One header of the request, carrying its own lines.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class CabeceraTRType

    Private vtrasladoField As String

    Private vsiteField As String

    Private vfechaField As System.Nullable(Of Date)

    Private detalleTRField() As DetalleTRType

    ''' <summary>
    ''' IsNullable makes a Nothing value go out as an element marked xsi:nil instead of being
    ''' omitted. The same applies to every nullable member below.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vtraslado() As String
        Get
            Return Me.vtrasladoField
        End Get
        Set(ByVal value As String)
            Me.vtrasladoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vsite() As String
        Get
            Return Me.vsiteField
        End Get
        Set(ByVal value As String)
            Me.vsiteField = value
        End Set
    End Property

    ''' <summary>
    ''' With DataType date only the calendar date is written, so any time of day in the value is
    ''' dropped.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)> _
    Public Property vfecha() As System.Nullable(Of Date)
        Get
            Return Me.vfechaField
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Me.vfechaField = value
        End Set
    End Property

    ''' <summary>
    ''' No wrapper element: each line becomes a DetalleTR element directly inside CabeceraTR, and a
    ''' Nothing array writes no lines.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DetalleTR")> _
    Public Property DetalleTR() As DetalleTRType()
        Get
            Return Me.detalleTRField
        End Get
        Set(ByVal value As DetalleTRType())
            Me.detalleTRField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")> _
Public Class DetalleTRType

    Private vproductoField As String

    Private vcantidadField As System.Nullable(Of Double)

    Private vubicacionField As String

    Private vloteField As String

    Private vrefField As String

    Private vcalidadField As String

    Private ventrField As System.Nullable(Of Boolean)

    Private vrmksField As String

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vproducto() As String
        Get
            Return Me.vproductoField
        End Get
        Set(ByVal value As String)
            Me.vproductoField = value
        End Set
    End Property

    ''' <summary>
    ''' Written with invariant XML number formatting, so 12.5 goes out as 12.5 whatever the
    ''' machine's culture is.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vcantidad() As System.Nullable(Of Double)
        Get
            Return Me.vcantidadField
        End Get
        Set(ByVal value As System.Nullable(Of Double))
            Me.vcantidadField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vubicacion() As String
        Get
            Return Me.vubicacionField
        End Get
        Set(ByVal value As String)
            Me.vubicacionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vlote() As String
        Get
            Return Me.vloteField
        End Get
        Set(ByVal value As String)
            Me.vloteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vref() As String
        Get
            Return Me.vrefField
        End Get
        Set(ByVal value As String)
            Me.vrefField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vcalidad() As String
        Get
            Return Me.vcalidadField
        End Get
        Set(ByVal value As String)
            Me.vcalidadField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as true or false, or as a nil element when Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property ventr() As System.Nullable(Of Boolean)
        Get
            Return Me.ventrField
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            Me.ventrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
    Public Property vrmks() As String
        Get
            Return Me.vrmksField
        End Get
        Set(ByVal value As String)
            Me.vrmksField = value
        End Set
    End Property
End Class
