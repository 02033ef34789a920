' Calls one remote SOAP operation that receives a purchase order, and maps its XML request and
' response to .NET objects. OrdenCompraNacional_Class derives from SoapHttpClientProtocol and
' takes its endpoint from configuration when it is constructed. It exposes receivePurchaseOrder in
' three forms: blocking, Begin/End, and event-based. All three send the same body element and the
' same headers. The six header properties are per-instance state: they are written before each
' call, and some are overwritten from the response, so later calls on the same object see those
' values. The response is read into ReceivePurchaseOrderResponseType, which nests session context,
' error records and per-order receive results down to line, receipt and comment records.
' TaxDetailRecordType carries optional amounts whose output depends on paired Specified flags.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' WebServiceBinding names the binding and the namespace that the operation's SOAP elements belong
''' to. DebuggerStepThrough makes the debugger step over these members instead of into them.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class OrdenCompraNacional_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Each header field is reached through the public property whose name appears in a
    ''' SoapHeaderAttribute on receivePurchaseOrder. The base class binds headers by that member
    ''' name, so renaming one of these properties breaks the header binding.
    ''' </summary>
    Private actionField As ActionType
    
    Private toField As ToType
    
    Private messageIDField As MessageIDType
    
    Private referenceParametersField As ReferenceParametersType
    
    Private replyToField As ReplyToType
    
    Private relatesToField As RelatesToType
    
    ''' <summary>
    ''' This completion delegate is created on the first event-based call and reused by every later
    ''' one on this instance.
    ''' </summary>
    Private receivePurchaseOrderOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Setting Url here points each new instance at the configured "Url" value read through
    ''' General_ModuleWS. A caller may still overwrite Url before invoking.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = General_ModuleWS._LeerConfiguracion("Url")
    End Sub
    
    ''' <summary>
    ''' Action is an InOut header: its current value is sent with the request, and the value read
    ''' from the response's Action header is stored back here when the call completes.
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
    ''' The brackets are needed because To is a Visual Basic keyword. It is InOut, like Action, so
    ''' it is both sent and refreshed from the response.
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
    ''' MessageID is InOut. If the instance is reused, whatever the last response stored here goes
    ''' out with the next request unless the caller resets it first.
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
    ''' No Direction is given, so this header uses the default In direction: it is only written into
    ''' requests and is never read back from a response.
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
    ''' ReplyTo also uses the default In direction, so it is sent but never refreshed from the
    ''' response.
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
    ''' RelatesTo is an Out-only header. Setting it has no effect on the request; it is only filled
    ''' from the response after a call.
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
    ''' This event is raised through OnreceivePurchaseOrderOperationCompleted only for calls started
    ''' with receivePurchaseOrderAsync. It is delivered through the synchronization context captured
    ''' when that call started, so in a UI application handlers run on the thread that started the
    ''' call.
    ''' </summary>
    Public Event receivePurchaseOrderCompleted As receivePurchaseOrderCompletedEventHandler
    
    ''' <summary>
    ''' SoapAction is empty, Use is Literal, and ParameterStyle is Bare. With Bare, the argument
    ''' itself becomes the single body element receivePurchaseOrder and there is no wrapper named
    ''' after the method. The reply body element receivePurchaseOrderResponse is deserialized
    ''' straight into the return type.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function receivePurchaseOrder(<System.Xml.Serialization.XmlElementAttribute("receivePurchaseOrder", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal receivePurchaseOrder1 As ReceivePurchaseOrderType) As <System.Xml.Serialization.XmlElementAttribute("receivePurchaseOrderResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> ReceivePurchaseOrderResponseType
        ' Invoke writes the headers and the argument, posts them to Url, and blocks until the
        ' reply arrives. A SOAP fault surfaces as an exception. Otherwise results(0) holds the
        ' deserialized body, because the operation has one return value and no out parameters.
        Dim results() As Object = Me.Invoke("receivePurchaseOrder", New Object() {receivePurchaseOrder1})
        Return CType(results(0),ReceivePurchaseOrderResponseType)
    End Function
    
    ''' <summary>
    ''' This starts the same request without blocking and returns at once. callback runs when the
    ''' reply arrives, and EndreceivePurchaseOrder must then be given the returned IAsyncResult to
    ''' obtain the response.
    ''' </summary>
    Public Function BeginreceivePurchaseOrder(ByVal receivePurchaseOrder1 As ReceivePurchaseOrderType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("receivePurchaseOrder", New Object() {receivePurchaseOrder1}, callback, asyncState)
    End Function
    
    Public Function EndreceivePurchaseOrder(ByVal asyncResult As System.IAsyncResult) As ReceivePurchaseOrderResponseType
        ' EndInvoke waits if the call has not finished yet and rethrows any failure from the call,
        ' so exceptions appear here rather than in BeginreceivePurchaseOrder.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ReceivePurchaseOrderResponseType)
    End Function
    
    ''' <summary>
    ''' This overload passes Nothing as userState, so a call started through it cannot be singled
    ''' out later with CancelAsync.
    ''' </summary>
    Public Overloads Sub receivePurchaseOrderAsync(ByVal receivePurchaseOrder1 As ReceivePurchaseOrderType)
        Me.receivePurchaseOrderAsync(receivePurchaseOrder1, Nothing)
    End Sub
    
    ''' <summary>
    ''' The completion delegate is built lazily once and then reused. InvokeAsync returns
    ''' immediately, and the outcome arrives only through the receivePurchaseOrderCompleted event.
    ''' userState travels unchanged into the event arguments and is the key CancelAsync uses to pick
    ''' out this call.
    ''' </summary>
    Public Overloads Sub receivePurchaseOrderAsync(ByVal receivePurchaseOrder1 As ReceivePurchaseOrderType, ByVal userState As Object)
        If (Me.receivePurchaseOrderOperationCompleted Is Nothing) Then
            Me.receivePurchaseOrderOperationCompleted = AddressOf Me.OnreceivePurchaseOrderOperationCompleted
        End If
        Me.InvokeAsync("receivePurchaseOrder", New Object() {receivePurchaseOrder1}, Me.receivePurchaseOrderOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' arg is the InvokeCompletedEventArgs supplied by the base class.
    ''' receivePurchaseOrderCompletedEvent is the hidden backing field Visual Basic creates for the
    ''' event and is Nothing while no handler is attached. In that case the results, error and
    ''' cancellation flag are simply dropped.
    ''' </summary>
    Private Sub OnreceivePurchaseOrderOperationCompleted(ByVal arg As Object)
        If (Not (Me.receivePurchaseOrderCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent receivePurchaseOrderCompleted(Me, New receivePurchaseOrderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The base CancelAsync is protected, and Shadows re-exposes it publicly. userState must be the
    ''' same object that was passed to receivePurchaseOrderAsync. A cancelled call still raises the
    ''' completion event, with Cancelled set.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class

''' <summary>
''' Tax records in the response are identified only by order number. IsNullable means a Nothing
''' ordernum is written as an xsi:nil element and a nil element reads back as Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class TaxDetailRecordResponseType
    
    Private ordernumField As String
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
End Class

''' <summary>
''' A comment record attached to one order line, keyed by order number and line number.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class LineDetailTransCommentResponseType
    
    Private ordernumField As String
    
    Private lineField As System.Nullable(Of Integer)
    
    ''' <summary>
    ''' This flag follows the XmlSerializer convention for a member named line plus Specified. It is
    ''' exposed through lineSpecified below.
    ''' </summary>
    Private lineFieldSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property line() As System.Nullable(Of Integer)
        Get
            Return Me.lineField
        End Get
        Set
            Me.lineField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. The serializer writes line only when this
    ''' flag is True, and sets it to True when line is present while reading. For example, line = 5
    ''' with lineSpecified = False writes no line element, while line = Nothing with lineSpecified =
    ''' True writes line as xsi:nil.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property lineSpecified() As Boolean
        Get
            Return Me.lineFieldSpecified
        End Get
        Set
            Me.lineFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' A receipt record for one order line. Unlike LineDetailTransCommentResponseType, line here has no
''' public Specified companion, so the serializer always writes it, as nil when it is Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ReceiptDetailResponseType
    
    Private ordernumField As String
    
    Private lineField As System.Nullable(Of Integer)
    
    Private lineFieldSpecified As Boolean
    
    Private locationField As String
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property line() As System.Nullable(Of Integer)
        Get
            Return Me.lineField
        End Get
        Set
            Me.lineField = value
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
End Class

''' <summary>
''' One order line in the response, grouping that line's receipt records and comment records. As in
''' ReceiptDetailResponseType, line has no public Specified companion and is always written.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class LineDetailResponseType
    
    Private ordernumField As String
    
    Private lineField As System.Nullable(Of Integer)
    
    Private lineFieldSpecified As Boolean
    
    Private receiptDetailField() As ReceiptDetailResponseType
    
    Private lineDetailTransCommentField() As LineDetailTransCommentResponseType
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property line() As System.Nullable(Of Integer)
        Get
            Return Me.lineField
        End Get
        Set
            Me.lineField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlElement on an array flattens it. Each entry becomes its own receiptDetail sibling element
    ''' with no wrapper element, and both Nothing and an empty array produce no elements at all.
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
    
    ''' <summary>
    ''' This array is flattened the same way, into repeated lineDetailTransComment elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("lineDetailTransComment")>  _
    Public Property lineDetailTransComment() As LineDetailTransCommentResponseType()
        Get
            Return Me.lineDetailTransCommentField
        End Get
        Set
            Me.lineDetailTransCommentField = value
        End Set
    End Property
End Class

''' <summary>
''' An order-level comment record in the response, carrying only the order number.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class PurchaseOrderReceiveTransCommentResponseType
    
    Private ordernumField As String
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
End Class

''' <summary>
''' The per-order receive result, which is the top of the nesting: order comments, line details
''' (each holding receipts and line comments) and tax records.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class PurchaseOrderReceiveResponseType
    
    Private ordernumField As String
    
    ''' <summary>
    ''' Each of the three arrays below is flattened into repeated elements named by its XmlElement
    ''' attribute, with no wrapper element.
    ''' </summary>
    Private purchaseOrderReceiveTransCommentField() As PurchaseOrderReceiveTransCommentResponseType
    
    Private lineDetailField() As LineDetailResponseType
    
    Private taxDetailRecordField() As TaxDetailRecordResponseType
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("purchaseOrderReceiveTransComment")>  _
    Public Property purchaseOrderReceiveTransComment() As PurchaseOrderReceiveTransCommentResponseType()
        Get
            Return Me.purchaseOrderReceiveTransCommentField
        End Get
        Set
            Me.purchaseOrderReceiveTransCommentField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("lineDetail")>  _
    Public Property lineDetail() As LineDetailResponseType()
        Get
            Return Me.lineDetailField
        End Get
        Set
            Me.lineDetailField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("taxDetailRecord")>  _
    Public Property taxDetailRecord() As TaxDetailRecordResponseType()
        Get
            Return Me.taxDetailRecordField
        End Get
        Set
            Me.taxDetailRecordField = value
        End Set
    End Property
End Class

''' <summary>
''' An error or message record from the common namespace. Every scalar member is nillable, so any of
''' them may come back as Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common")>  _
Public Class Temp_err_msg
    
    ''' <summary>
    ''' The Nullable types let a nil element read back as Nothing instead of failing to convert.
    ''' These members have no Specified companions, so each one is always written.
    ''' </summary>
    Private tt_levelField As System.Nullable(Of Integer)
    
    Private tt_msg_contextField As String
    
    Private tt_msg_dataField As String
    
    Private tt_msg_datetimeField As String
    
    Private tt_msg_descField As String
    
    Private tt_msg_fieldField As String
    
    Private tt_msg_indexField As System.Nullable(Of Integer)
    
    Private tt_msg_keysField() As String
    
    Private tt_msg_nbrField As String
    
    Private tt_msg_processedField As System.Nullable(Of Boolean)
    
    Private tt_msg_sevField As String
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_level() As System.Nullable(Of Integer)
        Get
            Return Me.tt_levelField
        End Get
        Set
            Me.tt_levelField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_context() As String
        Get
            Return Me.tt_msg_contextField
        End Get
        Set
            Me.tt_msg_contextField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_data() As String
        Get
            Return Me.tt_msg_dataField
        End Get
        Set
            Me.tt_msg_dataField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_datetime() As String
        Get
            Return Me.tt_msg_datetimeField
        End Get
        Set
            Me.tt_msg_datetimeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_desc() As String
        Get
            Return Me.tt_msg_descField
        End Get
        Set
            Me.tt_msg_descField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_field() As String
        Get
            Return Me.tt_msg_fieldField
        End Get
        Set
            Me.tt_msg_fieldField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_index() As System.Nullable(Of Integer)
        Get
            Return Me.tt_msg_indexField
        End Get
        Set
            Me.tt_msg_indexField = value
        End Set
    End Property
    
    ''' <summary>
    ''' tt_msg_keys is flattened into repeated tt_msg_keys elements. Because IsNullable is True, a
    ''' Nothing entry inside the array is written as a nil element rather than skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("tt_msg_keys", IsNullable:=true)>  _
    Public Property tt_msg_keys() As String()
        Get
            Return Me.tt_msg_keysField
        End Get
        Set
            Me.tt_msg_keysField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_nbr() As String
        Get
            Return Me.tt_msg_nbrField
        End Get
        Set
            Me.tt_msg_nbrField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_processed() As System.Nullable(Of Boolean)
        Get
            Return Me.tt_msg_processedField
        End Get
        Set
            Me.tt_msg_processedField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tt_msg_sev() As String
        Get
            Return Me.tt_msg_sevField
        End Get
        Set
            Me.tt_msg_sevField = value
        End Set
    End Property
End Class

''' <summary>
''' The response body. The SOAP result string sits beside three record sets: session context,
''' exceptions, and per-order receive results.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ReceivePurchaseOrderResponseType
    
    Private resultField As String
    
    Private dsSessionContextField() As TtContext
    
    Private dsExceptionsField() As Temp_err_msg
    
    Private dsPurchaseOrderReceiveResponseField() As PurchaseOrderReceiveResponseType
    
    ''' <summary>
    ''' With no XML attribute, this is written as a plain, non-nillable result element, and a
    ''' Nothing value is omitted instead of written as nil.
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
    ''' XmlArray adds a wrapper element named dsSessionContext in the common namespace, holding one
    ''' ttContext element per entry. IsNullable False on the items means no entry is ever written as
    ''' a nil item.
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
    ''' dsExceptions is wrapped the same way, with one temp_err_msg element per error record.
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
    ''' Only the item name is given here, so the wrapper keeps the default name
    ''' dsPurchaseOrderReceiveResponse in this type's own namespace, and each entry is a
    ''' purchaseOrderReceive element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("purchaseOrderReceive", IsNullable:=false)>  _
    Public Property dsPurchaseOrderReceiveResponse() As PurchaseOrderReceiveResponseType()
        Get
            Return Me.dsPurchaseOrderReceiveResponseField
        End Get
        Set
            Me.dsPurchaseOrderReceiveResponseField = value
        End Set
    End Property
End Class

''' <summary>
''' A session context entry of qualifier, name and value, all strings, read from the common
''' namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common")>  _
Public Class TtContext
    
    Private propertyQualifierField As String
    
    Private propertyNameField As String
    
    Private propertyValueField As String
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property propertyQualifier() As String
        Get
            Return Me.propertyQualifierField
        End Get
        Set
            Me.propertyQualifierField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property propertyName() As String
        Get
            Return Me.propertyNameField
        End Get
        Set
            Me.propertyNameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property propertyValue() As String
        Get
            Return Me.propertyValueField
        End Get
        Set
            Me.propertyValueField = value
        End Set
    End Property
End Class

''' <summary>
''' A tax record in request form. operation, ordernum and taxTrl have no Specified companions and
''' are always written, nil when Nothing. taxLine and the four amounts are written only when their
''' flags are set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class TaxDetailRecordType
    
    Private operationField As String
    
    Private ordernumField As String
    
    Private taxLineField As System.Nullable(Of Integer)
    
    ''' <summary>
    ''' Every Specified field starts as False, so none of the paired values is sent until its flag
    ''' is set.
    ''' </summary>
    Private taxLineFieldSpecified As Boolean
    
    Private tx2dTotamtField As System.Nullable(Of Decimal)
    
    Private tx2dTotamtFieldSpecified As Boolean
    
    Private tx2dTottaxField As System.Nullable(Of Decimal)
    
    Private tx2dTottaxFieldSpecified As Boolean
    
    Private tx2dCurTaxAmtField As System.Nullable(Of Decimal)
    
    Private tx2dCurTaxAmtFieldSpecified As Boolean
    
    Private tx2dCurRecovAmtField As System.Nullable(Of Decimal)
    
    Private tx2dCurRecovAmtFieldSpecified As Boolean
    
    Private taxTrlField As String
    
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
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property taxLine() As System.Nullable(Of Integer)
        Get
            Return Me.taxLineField
        End Get
        Set
            Me.taxLineField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property taxLineSpecified() As Boolean
        Get
            Return Me.taxLineFieldSpecified
        End Get
        Set
            Me.taxLineFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' For example, setting tx2dTotamt to 100.50 without also setting tx2dTotamtSpecified to True
    ''' sends no tx2dTotamt element. Setting the flag with a Nothing value sends tx2dTotamt as nil.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tx2dTotamt() As System.Nullable(Of Decimal)
        Get
            Return Me.tx2dTotamtField
        End Get
        Set
            Me.tx2dTotamtField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property tx2dTotamtSpecified() As Boolean
        Get
            Return Me.tx2dTotamtFieldSpecified
        End Get
        Set
            Me.tx2dTotamtFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tx2dTottax() As System.Nullable(Of Decimal)
        Get
            Return Me.tx2dTottaxField
        End Get
        Set
            Me.tx2dTottaxField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property tx2dTottaxSpecified() As Boolean
        Get
            Return Me.tx2dTottaxFieldSpecified
        End Get
        Set
            Me.tx2dTottaxFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tx2dCurTaxAmt() As System.Nullable(Of Decimal)
        Get
            Return Me.tx2dCurTaxAmtField
        End Get
        Set
            Me.tx2dCurTaxAmtField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property tx2dCurTaxAmtSpecified() As Boolean
        Get
            Return Me.tx2dCurTaxAmtFieldSpecified
        End Get
        Set
            Me.tx2dCurTaxAmtFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' tx2dCurRecovAmt follows the same rule through tx2dCurRecovAmtSpecified. The serializer sets
    ''' that flag on read whenever the element was present, even if it was nil.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property tx2dCurRecovAmt() As System.Nullable(Of Decimal)
        Get
            Return Me.tx2dCurRecovAmtField
        End Get
        Set
            Me.tx2dCurRecovAmtField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property tx2dCurRecovAmtSpecified() As Boolean
        Get
            Return Me.tx2dCurRecovAmtFieldSpecified
        End Get
        Set
            Me.tx2dCurRecovAmtFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property taxTrl() As String
        Get
            Return Me.taxTrlField
        End Get
        Set
            Me.taxTrlField = value
        End Set
    End Property
End Class
