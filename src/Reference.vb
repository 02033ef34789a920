' Client side of the receiveInventory SOAP operation, its request and response types, and typed
' completion arguments for two asynchronous operations. A caller fills a ReceiveInventoryType with
' context rows and InventoryReceiptType entries, each of which can carry receipt detail. The
' request is sent through EntradasNoPlaneadas_Class with the blocking call, the Begin/End pair, or
' receiveInventoryAsync with the receiveInventoryCompleted event. Serializer attributes decide
' which InventoryReceiptType members reach the wire: XmlIgnore members never do, and multiEntry,
' yn and yn1 are sent only when their Specified flags are True. Header properties persist on the
' proxy between calls and are partly rewritten from each reply, which arrives as a
' ReceiveInventoryResponseType.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' Typed outcome of an asynchronous call whose reply is an MFGDevolucionResponseType. The
''' constructor is Friend, so only code in this assembly builds it, from the base class's completion
''' data.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class MFGDevolucionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Result array from the invocation; element 0 is the reply body.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As MFGDevolucionResponseType
        Get
            ' Throws when the call failed (the error wrapped in a TargetInvocationException) or
            ' was cancelled (InvalidOperationException). Handlers should check Error and Cancelled
            ' first if reading Result must not throw.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),MFGDevolucionResponseType)
        End Get
    End Property
End Class



''' <summary>
''' Proxy for one operation. Every entry point passes the literal name "receiveInventory", which
''' must match the attributed function's name so the base class can locate its SOAP metadata.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class EntradasNoPlaneadas_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Backing fields for the SOAP headers, bound by name through the SoapHeader attributes on
    ''' receiveInventory.
    ''' </summary>
    Private actionField As ActionType
    
    Private toField As ToType
    
    Private messageIDField As MessageIDType
    
    Private referenceParametersField As ReferenceParametersType
    
    Private replyToField As ReplyToType
    
    Private relatesToField As RelatesToType
    
    ''' <summary>
    ''' Completion delegate, created lazily by receiveInventoryAsync and then reused.
    ''' </summary>
    Private receiveInventoryOperationCompleted As System.Threading.SendOrPostCallback
    
    Public Sub New()
        MyBase.New
' The endpoint is whatever the configuration call returns for the key "Url", read once at
' construction.
Me.Url = LORSANIX.General_ModuleWS._LeerConfiguracion("Url")
    End Sub
    
    Public Property Action() As ActionType
        Get
            Return Me.actionField
        End Get
        Set
            Me.actionField = value
        End Set
    End Property
    
    Public Property [To]() As ToType
        Get
            Return Me.toField
        End Get
        Set
            Me.toField = value
        End Set
    End Property
    
    Public Property MessageID() As MessageIDType
        Get
            Return Me.messageIDField
        End Get
        Set
            Me.messageIDField = value
        End Set
    End Property
    
    Public Property ReferenceParameters() As ReferenceParametersType
        Get
            Return Me.referenceParametersField
        End Get
        Set
            Me.referenceParametersField = value
        End Set
    End Property
    
    Public Property ReplyTo() As ReplyToType
        Get
            Return Me.replyToField
        End Get
        Set
            Me.replyToField = value
        End Set
    End Property
    
    Public Property RelatesTo() As RelatesToType
        Get
            Return Me.relatesToField
        End Get
        Set
            Me.relatesToField = value
        End Set
    End Property
    
    ''' <summary>
    ''' VB backs this event with a hidden field named receiveInventoryCompletedEvent, which the
    ''' completion handler below reads. Renaming the event means renaming that reference too.
    ''' </summary>
    Public Event receiveInventoryCompleted As receiveInventoryCompletedEventHandler
    
    ''' <summary>
    ''' Action, To and MessageID are sent and then overwritten from the reply; ReferenceParameters
    ''' and ReplyTo are only sent; RelatesTo is only filled from the reply. With the empty
    ''' SOAPAction, literal use and Bare style, the argument itself is the body element
    ''' receiveInventory.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function receiveInventory(<System.Xml.Serialization.XmlElementAttribute("receiveInventory", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal receiveInventory1 As ReceiveInventoryType) As <System.Xml.Serialization.XmlElementAttribute("receiveInventoryResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> ReceiveInventoryResponseType
        ' Blocks until the reply arrives; a SOAP fault is thrown as a SoapException. Element 0
        ' holds the deserialized receiveInventoryResponse body.
        Dim results() As Object = Me.Invoke("receiveInventory", New Object() {receiveInventory1})
        Return CType(results(0),ReceiveInventoryResponseType)
    End Function
    
    Public Function BeginreceiveInventory(ByVal receiveInventory1 As ReceiveInventoryType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Non-blocking start of the same exchange; the IAsyncResult belongs to this instance and
        ' must be completed with EndreceiveInventory.
        Return Me.BeginInvoke("receiveInventory", New Object() {receiveInventory1}, callback, asyncState)
    End Function
    
    Public Function EndreceiveInventory(ByVal asyncResult As System.IAsyncResult) As ReceiveInventoryResponseType
        ' Waits if the call is still running and rethrows here any failure of the exchange.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ReceiveInventoryResponseType)
    End Function
    
    Public Overloads Sub receiveInventoryAsync(ByVal receiveInventory1 As ReceiveInventoryType)
        ' Passes Nothing as the state object, so overlapping calls started this way share one
        ' state value and cannot be told apart.
        Me.receiveInventoryAsync(receiveInventory1, Nothing)
    End Sub
    
    Public Overloads Sub receiveInventoryAsync(ByVal receiveInventory1 As ReceiveInventoryType, ByVal userState As Object)
        ' The delegate is built once and reused; InvokeAsync captures the current synchronization
        ' context and raises the completion event on it.
        If (Me.receiveInventoryOperationCompleted Is Nothing) Then
            Me.receiveInventoryOperationCompleted = AddressOf Me.OnreceiveInventoryOperationCompleted
        End If
        Me.InvokeAsync("receiveInventory", New Object() {receiveInventory1}, Me.receiveInventoryOperationCompleted, userState)
    End Sub
    
    Private Sub OnreceiveInventoryOperationCompleted(ByVal arg As Object)
        ' Without a handler on receiveInventoryCompleted, the outcome, including any error, is
        ' discarded.
        If (Not (Me.receiveInventoryCompletedEvent) Is Nothing) Then
            ' The base class always supplies an InvokeCompletedEventArgs; its four parts are
            ' handed on unchanged to receiveInventoryCompletedEventArgs.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent receiveInventoryCompleted(Me, New receiveInventoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels the pending receiveInventoryAsync call started with this userState; its event
        ' then reports Cancelled, and Result throws.
        MyBase.CancelAsync(userState)
    End Sub
End Class

''' <summary>
''' One entry of the reply: a part value with its receipt detail rows.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class InventoryReceiptResponseType
    
    Private ptPartField As String
    
    Private receiptDetailField() As ReceiptDetailResponseType
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ptPart() As String
        Get
            Return Me.ptPartField
        End Get
        Set
            Me.ptPartField = value
        End Set
    End Property
    
    ''' <summary>
    ''' No wrapper element: each receiptDetail element sits directly inside its inventoryReceipt
    ''' element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("receiptDetail")>  _
    Public Property receiptDetail() As ReceiptDetailResponseType()
        Get
            Return Me.receiptDetailField
        End Get
        Set
            Me.receiptDetailField = value
        End Set
    End Property
End Class

''' <summary>
''' Reply body read from the receiveInventoryResponse element. Service-side errors can arrive as
''' dsExceptions rows while the call returns normally.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ReceiveInventoryResponseType
    
    Private resultField As String
    
    Private dsSessionContextField() As TtContext
    
    Private dsExceptionsField() As Temp_err_msg
    
    Private dsInventoryReceiptResponseField() As InventoryReceiptResponseType
    
    ''' <summary>
    ''' Not marked IsNullable, so an absent result element simply leaves Nothing.
    ''' </summary>
    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set
            Me.resultField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Read from a dsSessionContext wrapper in the common namespace. An absent wrapper gives
    ''' Nothing; an empty one gives a zero-length array.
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
    ''' Exception rows are returned as data, so callers check this array after a call that did not
    ''' throw.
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
    ''' Read from a dsInventoryReceiptResponse wrapper in the service namespace holding
    ''' inventoryReceipt items, one array entry per item, in document order.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("inventoryReceipt", IsNullable:=false)>  _
    Public Property dsInventoryReceiptResponse() As InventoryReceiptResponseType()
        Get
            Return Me.dsInventoryReceiptResponseField
        End Get
        Set
            Me.dsInventoryReceiptResponseField = value
        End Set
    End Property
End Class

''' <summary>
''' One receipt entry of the request. Members marked XmlIgnore (um, conv, soJob, addr, crSub, crCc,
''' crProj, absid, shipdate and invMov) keep their values in memory but are never written to the
''' request.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class InventoryReceiptType
    
    Private operationField As String
    
    Private ptPartField As String
    
    Private lotserialQtyField As System.Nullable(Of Decimal)
    
    Private lotserialQtyFieldSpecified As Boolean
    
    Private umField As String
    
    Private convField As System.Nullable(Of Decimal)
    
    Private convFieldSpecified As Boolean
    
    Private siteField As String
    
    Private locationField As String
    
    Private lotserialField As String
    
    Private lotrefField As String
    
    Private multiEntryField As System.Nullable(Of Boolean)
    
    Private multiEntryFieldSpecified As Boolean
    
    Private ordernbrField As String
    
    Private orderlineField As System.Nullable(Of Integer)
    
    Private orderlineFieldSpecified As Boolean
    
    Private soJobField As String
    
    Private addrField As String
    
    Private rmksField As String
    
    Private effDateField As System.Nullable(Of Date)
    
    Private effDateFieldSpecified As Boolean
    
    Private crAcctField As String
    
    Private crSubField As String
    
    Private crCcField As String
    
    Private crProjField As String
    
    Private absidField As String
    
    Private shipdateField As System.Nullable(Of Date)
    
    Private shipdateFieldSpecified As Boolean
    
    Private invMovField As String
    
    Private ynField As System.Nullable(Of Boolean)
    
    Private ynFieldSpecified As Boolean
    
    Private yn1Field As System.Nullable(Of Boolean)
    
    Private yn1FieldSpecified As Boolean
    
    Private receiptDetailField() As ReceiptDetailType
    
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
    Public Property ptPart() As String
        Get
            Return Me.ptPartField
        End Get
        Set
            Me.ptPartField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Always written: a Nothing value goes out as a nil element. A Decimal keeps its scale, so
    ''' 2.50 is written as 2.50.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserialQty() As System.Nullable(Of Decimal)
        Get
            Return Me.lotserialQtyField
        End Get
        Set
            Me.lotserialQtyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Ignored by the serializer, so setting it has no effect on what is sent.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property um() As String
        Get
            Return Me.umField
        End Get
        Set
            Me.umField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property conv() As System.Nullable(Of Decimal)
        Get
            Return Me.convField
        End Get
        Set
            Me.convField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property site() As String
        Get
            Return Me.siteField
        End Get
        Set
            Me.siteField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property location() As String
        Get
            Return Me.locationField
        End Get
        Set
            Me.locationField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserial() As String
        Get
            Return Me.lotserialField
        End Get
        Set
            Me.lotserialField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotref() As String
        Get
            Return Me.lotrefField
        End Get
        Set
            Me.lotrefField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlSerializer uses the public multiEntrySpecified flag as a switch: while it is False, no
    ''' multiEntry element is written, whatever this property holds. For example, multiEntry = True
    ''' with the flag False sends nothing, and with the flag True it sends true.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property multiEntry() As System.Nullable(Of Boolean)
        Get
            Return Me.multiEntryField
        End Get
        Set
            Me.multiEntryField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself off the wire; it only controls whether multiEntry is
    ''' written.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property multiEntrySpecified() As Boolean
        Get
            Return Me.multiEntryFieldSpecified
        End Get
        Set
            Me.multiEntryFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ordernbr() As String
        Get
            Return Me.ordernbrField
        End Get
        Set
            Me.ordernbrField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Always written as an integer element, or as a nil element when Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property orderline() As System.Nullable(Of Integer)
        Get
            Return Me.orderlineField
        End Get
        Set
            Me.orderlineField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property soJob() As String
        Get
            Return Me.soJobField
        End Get
        Set
            Me.soJobField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property addr() As String
        Get
            Return Me.addrField
        End Get
        Set
            Me.addrField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rmks() As String
        Get
            Return Me.rmksField
        End Get
        Set
            Me.rmksField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Only the calendar date is written, so any time of day is dropped; Nothing is sent as nil.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property effDate() As System.Nullable(Of Date)
        Get
            Return Me.effDateField
        End Get
        Set
            Me.effDateField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property crAcct() As String
        Get
            Return Me.crAcctField
        End Get
        Set
            Me.crAcctField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property crSub() As String
        Get
            Return Me.crSubField
        End Get
        Set
            Me.crSubField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property crCc() As String
        Get
            Return Me.crCcField
        End Get
        Set
            Me.crCcField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property crProj() As String
        Get
            Return Me.crProjField
        End Get
        Set
            Me.crProjField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property absid() As String
        Get
            Return Me.absidField
        End Get
        Set
            Me.absidField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property shipdate() As System.Nullable(Of Date)
        Get
            Return Me.shipdateField
        End Get
        Set
            Me.shipdateField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property invMov() As String
        Get
            Return Me.invMovField
        End Get
        Set
            Me.invMovField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Sent only while ynSpecified is True; otherwise the element is omitted even if a value is
    ''' set.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn() As System.Nullable(Of Boolean)
        Get
            Return Me.ynField
        End Get
        Set
            Me.ynField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Switch for yn, following the same rule as multiEntrySpecified; it defaults to False.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ynSpecified() As Boolean
        Get
            Return Me.ynFieldSpecified
        End Get
        Set
            Me.ynFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Sent only while yn1Specified is True; otherwise the element is omitted.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn1() As System.Nullable(Of Boolean)
        Get
            Return Me.yn1Field
        End Get
        Set
            Me.yn1Field = value
        End Set
    End Property
    
    ''' <summary>
    ''' Switch for yn1; it defaults to False, so yn1 is omitted until this is set.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property yn1Specified() As Boolean
        Get
            Return Me.yn1FieldSpecified
        End Get
        Set
            Me.yn1FieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each detail becomes a receiptDetail element directly inside inventoryReceipt, in array
    ''' order, with no wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("receiptDetail")>  _
    Public Property receiptDetail() As ReceiptDetailType()
        Get
            Return Me.receiptDetailField
        End Get
        Set
            Me.receiptDetailField = value
        End Set
    End Property
End Class

''' <summary>
''' Request body, serialized as the receiveInventory element that forms the whole SOAP body.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ReceiveInventoryType
    
    Private dsSessionContextField() As TtContext
    
    Private dsInventoryReceiptField() As InventoryReceiptType
    
    ''' <summary>
    ''' Sent as a dsSessionContext wrapper in the common namespace; when the array is Nothing the
    ''' wrapper is left out.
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
    ''' Sent as a dsInventoryReceipt wrapper holding one inventoryReceipt element per entry; an
    ''' empty array sends the wrapper with no items.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("inventoryReceipt", IsNullable:=false)>  _
    Public Property dsInventoryReceipt() As InventoryReceiptType()
        Get
            Return Me.dsInventoryReceiptField
        End Get
        Set
            Me.dsInventoryReceiptField = value
        End Set
    End Property
End Class

''' <summary>
''' Typed outcome passed to receiveInventoryCompleted handlers; only code in this assembly can
''' construct it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class receiveInventoryCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Result array from InvokeAsync; element 0 is the reply body.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As ReceiveInventoryResponseType
        Get
            ' Throws if the call failed or was cancelled, so Error and Cancelled are checked
            ' before Result is read.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),ReceiveInventoryResponseType)
        End Get
    End Property
End Class
