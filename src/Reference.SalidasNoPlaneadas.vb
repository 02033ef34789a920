' Defines the SOAP client and the XML-serializable message classes used to send inventory issue
' requests to a remote web service and read its replies. A caller fills an IssueInventoryType with
' session context rows and InventoryIssueType entries, each of which can carry IssueDetailType
' rows. The caller then passes it to SalidasNoPlaneadas_Class through issueInventory, the
' BeginissueInventory/EndissueInventory pair, or issueInventoryAsync. XmlSerializer writes that
' object graph as the body element issueInventory and maps the issueInventoryResponse element back
' into IssueInventoryResponseType. Nullable members paired with a public Boolean ...Specified
' property are written only while that flag is True, so assigning the value alone does not send
' it. The client's SOAP header properties are instance state: some are sent with every call and
' some are overwritten from each reply.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Work order component record as it appears inside a dsWorkOrderComponent list: scalar values, a
''' repeated wiplot list, and nested itemDetail and lotSerialDetail rows. Every element is in the
''' namespace given by XmlType. IsNullable:=true on the scalars means a Nothing value is written as
''' an element marked xsi:nil rather than left out, unless a Specified flag suppresses it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class WorkOrderComponentType
    
    Private operationField As String
    
    Private woNbrField As String
    
    Private woLotField As String
    
    Private woOpField As System.Nullable(Of Integer)
    
    Private woOpFieldSpecified As Boolean
    
    Private effDateField As System.Nullable(Of Date)
    
    Private effDateFieldSpecified As Boolean
    
    Private fillAllField As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Backs fillAllSpecified. XmlSerializer writes fillAll only while this is True and sets it to
    ''' True when a reply contains the element. A new object therefore sends no fillAll until the
    ''' caller sets both the value and the flag.
    ''' </summary>
    Private fillAllFieldSpecified As Boolean
    
    Private fillPickField As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Same rule as fillAllFieldSpecified, applied to fillPick.
    ''' </summary>
    Private fillPickFieldSpecified As Boolean
    
    Private ynField As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Governs whether yn is written; False on a new instance.
    ''' </summary>
    Private ynFieldSpecified As Boolean
    
    Private yn1Field As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Governs whether yn1 is written; False on a new instance.
    ''' </summary>
    Private yn1FieldSpecified As Boolean
    
    Private currWkctrField As String
    
    Private currMchField As String
    
    ''' <summary>
    ''' Holds one entry per wiplot element; the array is serialized without a wrapper element (see
    ''' the wiplot property).
    ''' </summary>
    Private wiplotField() As String
    
    Private yn2Field As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Governs whether yn2 is written; False on a new instance.
    ''' </summary>
    Private yn2FieldSpecified As Boolean
    
    Private yn3Field As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Governs whether yn3 is written; False on a new instance.
    ''' </summary>
    Private yn3FieldSpecified As Boolean
    
    ''' <summary>
    ''' Nested item rows, written as repeated itemDetail children of this component.
    ''' </summary>
    Private itemDetailField() As ItemDetailType
    
    ''' <summary>
    ''' Nested lot/serial rows, written as repeated lotSerialDetail children of this component.
    ''' </summary>
    Private lotSerialDetailField() As LotSerialDetailType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property operation() As String
        Get
            Return Me.operationField
        End Get
        Set
            Me.operationField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property woNbr() As String
        Get
            Return Me.woNbrField
        End Get
        Set
            Me.woNbrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property woLot() As String
        Get
            Return Me.woLotField
        End Get
        Set
            Me.woLotField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property woOp() As System.Nullable(Of Integer)
        Get
            Return Me.woOpField
        End Get
        Set
            Me.woOpField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property effDate() As System.Nullable(Of Date)
        Get
            Return Me.effDateField
        End Get
        Set
            Me.effDateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property fillAll() As System.Nullable(Of Boolean)
        Get
            ' There are three outcomes: with fillAllSpecified False, no fillAll element is sent
            ' whatever this holds. With the flag True and this Nothing, IsNullable produces
            ' <fillAll xsi:nil="true"/>. With the flag True and this True, the element carries
            ' true.
            Return Me.fillAllField
        End Get
        Set
            Me.fillAllField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property fillAllSpecified() As Boolean
        Get
            ' XmlIgnore keeps the flag itself out of the XML; it only steers whether fillAll is
            ' emitted.
            Return Me.fillAllFieldSpecified
        End Get
        Set
            Me.fillAllFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property fillPick() As System.Nullable(Of Boolean)
        Get
            Return Me.fillPickField
        End Get
        Set
            Me.fillPickField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property fillPickSpecified() As Boolean
        Get
            Return Me.fillPickFieldSpecified
        End Get
        Set
            Me.fillPickFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn() As System.Nullable(Of Boolean)
        Get
            Return Me.ynField
        End Get
        Set
            Me.ynField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ynSpecified() As Boolean
        Get
            Return Me.ynFieldSpecified
        End Get
        Set
            Me.ynFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn1() As System.Nullable(Of Boolean)
        Get
            Return Me.yn1Field
        End Get
        Set
            Me.yn1Field = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property yn1Specified() As Boolean
        Get
            Return Me.yn1FieldSpecified
        End Get
        Set
            Me.yn1FieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property currWkctr() As String
        Get
            Return Me.currWkctrField
        End Get
        Set
            Me.currWkctrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property currMch() As String
        Get
            Return Me.currMchField
        End Get
        Set
            Me.currMchField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("wiplot", IsNullable:=true)>  _
    Public Property wiplot() As String()
        Get
            ' XmlElement on an array flattens it into sibling elements. For example, {"L1",
            ' Nothing} becomes two wiplot elements, the second marked xsi:nil because of
            ' IsNullable. Nothing for the whole array writes no wiplot element at all.
            Return Me.wiplotField
        End Get
        Set
            Me.wiplotField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn2() As System.Nullable(Of Boolean)
        Get
            Return Me.yn2Field
        End Get
        Set
            Me.yn2Field = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property yn2Specified() As Boolean
        Get
            Return Me.yn2FieldSpecified
        End Get
        Set
            Me.yn2FieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn3() As System.Nullable(Of Boolean)
        Get
            Return Me.yn3Field
        End Get
        Set
            Me.yn3Field = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property yn3Specified() As Boolean
        Get
            Return Me.yn3FieldSpecified
        End Get
        Set
            Me.yn3FieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("itemDetail")>  _
    Public Property itemDetail() As ItemDetailType()
        Get
            ' On reading, each itemDetail element in the reply becomes one array entry, in
            ' document order.
            Return Me.itemDetailField
        End Get
        Set
            Me.itemDetailField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("lotSerialDetail")>  _
    Public Property lotSerialDetail() As LotSerialDetailType()
        Get
            ' Flattened like itemDetail: one lotSerialDetail element per entry, with no enclosing
            ' list element.
            Return Me.lotSerialDetailField
        End Get
        Set
            Me.lotSerialDetailField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class IssueWorkOrderComponentType
    
    ''' <summary>
    ''' Request body for a work order component issue: session context rows plus component rows,
    ''' each written as a wrapped list.
    ''' </summary>
    Private dsSessionContextField() As TtContext
    
    Private dsWorkOrderComponentField() As WorkOrderComponentType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=false)>  _
    Public Property dsSessionContext() As TtContext()
        Get
            ' XmlArray places the dsSessionContext wrapper in the :common namespace and writes
            ' each entry as a ttContext child. Nothing for the array leaves the wrapper out
            ' entirely.
            Return Me.dsSessionContextField
        End Get
        Set
            Me.dsSessionContextField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("workOrderComponent", IsNullable:=false)>  _
    Public Property dsWorkOrderComponent() As WorkOrderComponentType()
        Get
            ' With no XmlArray namespace, the dsWorkOrderComponent wrapper stays in the class's
            ' own namespace, and each WorkOrderComponentType becomes one workOrderComponent child.
            Return Me.dsWorkOrderComponentField
        End Get
        Set
            Me.dsWorkOrderComponentField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class issueWorkOrderComponentCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw return values of the SOAP invocation; index 0 holds the deserialized response object.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Declared Friend, so only code in this assembly builds these arguments. The exception,
    ''' cancelled and userState values go to AsyncCompletedEventArgs, which Result consults before
    ''' touching results.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As IssueWorkOrderComponentResponseType
        Get
            ' RaiseExceptionIfNecessary throws when the call failed (the error wrapped in a
            ' TargetInvocationException) or was cancelled (InvalidOperationException). As a
            ' result, results(0) is only read after a successful call.
            Me.RaiseExceptionIfNecessary
            ' Only the first element is used, because the operation returns a single response
            ' body.
            Return CType(Me.results(0),IssueWorkOrderComponentResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class SalidasNoPlaneadas_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Backs Action, which issueInventory sends as a header and then replaces with the reply's
    ''' Action header, because its direction is InOut.
    ''' </summary>
    Private actionField As ActionType
    
    ''' <summary>
    ''' InOut header like Action: sent with the request and refreshed from the reply.
    ''' </summary>
    Private toField As ToType
    
    ''' <summary>
    ''' InOut header, so after a call it can hold the MessageID the reply carried. The next call on
    ''' this instance sends whatever value is here unless the caller resets it.
    ''' </summary>
    Private messageIDField As MessageIDType
    
    ''' <summary>
    ''' Uses the default In direction: sent with each request and never read back from the reply.
    ''' </summary>
    Private referenceParametersField As ReferenceParametersType
    
    ''' <summary>
    ''' In-direction header like ReferenceParameters; it is only ever sent.
    ''' </summary>
    Private replyToField As ReplyToType
    
    ''' <summary>
    ''' Out-only header: issueInventory never sends it and only fills it from the reply.
    ''' </summary>
    Private relatesToField As RelatesToType
    
    ''' <summary>
    ''' Completion delegate for issueInventoryAsync. It is created on first use and reused for every
    ''' later call on this instance.
    ''' </summary>
    Private issueInventoryOperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        ' Runs the SoapHttpClientProtocol set-up before Url is assigned.
        MyBase.New
        ' The endpoint is read through General_ModuleWS._LeerConfiguracion with the key "Url" each
        ' time an instance is built. A caller can still overwrite Url before invoking.
        Me.Url = General_ModuleWS._LeerConfiguracion("Url")
    End Sub
    
    '''<remarks/>
    Public Property Action() As ActionType
        Get
            Return Me.actionField
        End Get
        Set
            Me.actionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property [To]() As ToType
        Get
            ' The brackets are needed because To is a reserved word in Visual Basic; the
            ' SoapHeader attribute still refers to the member as "To".
            Return Me.toField
        End Get
        Set
            Me.toField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property MessageID() As MessageIDType
        Get
            Return Me.messageIDField
        End Get
        Set
            Me.messageIDField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ReferenceParameters() As ReferenceParametersType
        Get
            Return Me.referenceParametersField
        End Get
        Set
            Me.referenceParametersField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ReplyTo() As ReplyToType
        Get
            Return Me.replyToField
        End Get
        Set
            Me.replyToField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property RelatesTo() As RelatesToType
        Get
            Return Me.relatesToField
        End Get
        Set
            Me.relatesToField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Event issueInventoryCompleted As issueInventoryCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function issueInventory(<System.Xml.Serialization.XmlElementAttribute("issueInventory", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal issueInventory1 As IssueInventoryType) As <System.Xml.Serialization.XmlElementAttribute("issueInventoryResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> IssueInventoryResponseType
        ' Invoke finds this method by name to read its SoapDocumentMethod and SoapHeader
        ' attributes. It then serializes issueInventory1 as the bare body element issueInventory
        ' with an empty SOAPAction, posts it to Url, and blocks until a reply arrives. A SOAP
        ' fault surfaces as a SoapException thrown from here.
        Dim results() As Object = Me.Invoke("issueInventory", New Object() {issueInventory1})
        ' results(0) is the issueInventoryResponse element mapped to IssueInventoryResponseType.
        ' Header values from the reply have already been copied into the InOut and Out properties
        ' by this point.
        Return CType(results(0),IssueInventoryResponseType)
    End Function
    
    '''<remarks/>
    Public Function BeginissueInventory(ByVal issueInventory1 As IssueInventoryType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking. The callback runs when the request finishes,
        ' and asyncState travels in the returned IAsyncResult.
        Return Me.BeginInvoke("issueInventory", New Object() {issueInventory1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndissueInventory(ByVal asyncResult As System.IAsyncResult) As IssueInventoryResponseType
        ' Must receive the IAsyncResult returned by BeginissueInventory. It waits if the call is
        ' still running and rethrows any failure from it.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),IssueInventoryResponseType)
    End Function
    
    '''<remarks/>
    Public Overloads Sub issueInventoryAsync(ByVal issueInventory1 As IssueInventoryType)
        ' With Nothing as userState, completion handlers see UserState = Nothing and cannot tell
        ' concurrent calls apart by it.
        Me.issueInventoryAsync(issueInventory1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub issueInventoryAsync(ByVal issueInventory1 As IssueInventoryType, ByVal userState As Object)
        ' The delegate is created lazily on the first asynchronous call and cached, so all calls
        ' share one completion callback.
        If (Me.issueInventoryOperationCompleted Is Nothing) Then
            Me.issueInventoryOperationCompleted = AddressOf Me.OnissueInventoryOperationCompleted
        End If
        ' InvokeAsync runs the request in the background and posts the callback through the
        ' synchronization context captured at this call. Handlers subscribed from a UI thread
        ' therefore run on that thread.
        Me.InvokeAsync("issueInventory", New Object() {issueInventory1}, Me.issueInventoryOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Receives the InvokeCompletedEventArgs for one finished call and turns it into the typed
    ''' issueInventoryCompletedEventArgs.
    ''' </summary>
    Private Sub OnissueInventoryOperationCompleted(ByVal arg As Object)
        ' issueInventoryCompletedEvent is the hidden delegate field Visual Basic creates for the
        ' event. Testing it skips building arguments when nobody has subscribed, so with no
        ' handler the outcome of the call, including any error, is dropped.
        If (Not (Me.issueInventoryCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Errors and cancellation are passed along rather than thrown here; a subscriber only
            ' sees an exception when it reads Result.
            RaiseEvent issueInventoryCompleted(Me, New issueInventoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Forwards to the base implementation, which cancels the pending asynchronous call started
        ' with the same userState.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class IssueDetailResponseType
    
    ''' <summary>
    ''' Reply detail row carrying only ptPart and site; both are written as xsi:nil when Nothing.
    ''' </summary>
    Private ptPartField As String
    
    Private siteField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ptPart() As String
        Get
            Return Me.ptPartField
        End Get
        Set
            Me.ptPartField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property site() As String
        Get
            Return Me.siteField
        End Get
        Set
            Me.siteField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class InventoryIssueResponseType
    
    ''' <summary>
    ''' Reply row for one inventoryIssue element. Its issueDetail children are read as repeated
    ''' elements without a wrapper.
    ''' </summary>
    Private ptPartField As String
    
    Private issueDetailField() As IssueDetailResponseType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ptPart() As String
        Get
            Return Me.ptPartField
        End Get
        Set
            Me.ptPartField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("issueDetail")>  _
    Public Property issueDetail() As IssueDetailResponseType()
        Get
            ' Each issueDetail element under the reply row becomes one IssueDetailResponseType
            ' entry, in document order.
            Return Me.issueDetailField
        End Get
        Set
            Me.issueDetailField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class IssueInventoryResponseType
    
    ''' <summary>
    ''' Plain string result element from the reply; this class carries it without interpreting its
    ''' value.
    ''' </summary>
    Private resultField As String
    
    ''' <summary>
    ''' Session context returned with the result, read from the same :common namespace wrapper the
    ''' requests use.
    ''' </summary>
    Private dsSessionContextField() As TtContext
    
    ''' <summary>
    ''' Error rows read from a dsExceptions wrapper of temp_err_msg elements. They arrive inside an
    ''' ordinary reply, so Invoke does not throw for them and callers have to inspect this array
    ''' themselves.
    ''' </summary>
    Private dsExceptionsField() As Temp_err_msg
    
    ''' <summary>
    ''' One InventoryIssueResponseType for each inventoryIssue element under the
    ''' dsInventoryIssueResponse wrapper.
    ''' </summary>
    Private dsInventoryIssueResponseField() As InventoryIssueResponseType
    
    '''<remarks/>
    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set
            Me.resultField = value
        End Set
    End Property
    
    '''<remarks/>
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
    
    '''<remarks/>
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
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("inventoryIssue", IsNullable:=false)>  _
    Public Property dsInventoryIssueResponse() As InventoryIssueResponseType()
        Get
            Return Me.dsInventoryIssueResponseField
        End Get
        Set
            Me.dsInventoryIssueResponseField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class IssueDetailType
    
    ''' <summary>
    ''' Detail row nested under an InventoryIssueType and written as one issueDetail element. Its
    ''' values become child elements in the service namespace.
    ''' </summary>
    Private operationField As String
    
    Private ptPartField As String
    
    Private siteField As String
    
    Private locationField As String
    
    Private lotserialField As String
    
    Private lotrefField As String
    
    Private lotserialQtyField As System.Nullable(Of Decimal)
    
    Private lotserialQtyFieldSpecified As Boolean
    
    Private serialsYnField As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Backs serialsYnSpecified; serialsYn stays out of the XML until this is True.
    ''' </summary>
    Private serialsYnFieldSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property operation() As String
        Get
            Return Me.operationField
        End Get
        Set
            Me.operationField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ptPart() As String
        Get
            Return Me.ptPartField
        End Get
        Set
            Me.ptPartField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property site() As String
        Get
            Return Me.siteField
        End Get
        Set
            Me.siteField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property location() As String
        Get
            Return Me.locationField
        End Get
        Set
            Me.locationField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserial() As String
        Get
            Return Me.lotserialField
        End Get
        Set
            Me.lotserialField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotref() As String
        Get
            Return Me.lotrefField
        End Get
        Set
            Me.lotrefField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserialQty() As System.Nullable(Of Decimal)
        Get
            ' No public Specified property governs this value, so it is always written. For
            ' example, Nothing gives <lotserialQty xsi:nil="true"/> and 2.5D gives
            ' <lotserialQty>2.5</lotserialQty>.
            Return Me.lotserialQtyField
        End Get
        Set
            Me.lotserialQtyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property serialsYn() As System.Nullable(Of Boolean)
        Get
            ' Written only when serialsYnSpecified is True; in that case Nothing becomes an
            ' xsi:nil element.
            Return Me.serialsYnField
        End Get
        Set
            Me.serialsYnField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property serialsYnSpecified() As Boolean
        Get
            Return Me.serialsYnFieldSpecified
        End Get
        Set
            Me.serialsYnFieldSpecified = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class InventoryIssueType
    
    ''' <summary>
    ''' One inventoryIssue entry of the request. Scalar values become child elements, followed by
    ''' any issueDetail rows as repeated elements.
    ''' </summary>
    Private operationField As String
    
    Private ptPartField As String
    
    Private lotserialQtyField As System.Nullable(Of Decimal)
    
    Private lotserialQtyFieldSpecified As Boolean
    
    Private umField As String
    
    Private convField As System.Nullable(Of Decimal)
    
    ''' <summary>
    ''' Backs convSpecified; conv is sent only while this is True.
    ''' </summary>
    Private convFieldSpecified As Boolean
    
    Private siteField As String
    
    Private locationField As String
    
    Private lotserialField As String
    
    Private lotrefField As String
    
    Private multiEntryField As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Backs multiEntrySpecified and follows the same rule for multiEntry.
    ''' </summary>
    Private multiEntryFieldSpecified As Boolean
    
    Private ordernbrField As String
    
    Private orderlineField As System.Nullable(Of Integer)
    
    Private orderlineFieldSpecified As Boolean
    
    Private soJobField As String
    
    Private addrField As String
    
    Private rmksField As String
    
    Private effDateField As System.Nullable(Of Date)
    
    Private effDateFieldSpecified As Boolean
    
    Private drAcctField As String
    
    Private drSubField As String
    
    Private drCcField As String
    
    Private drProjField As String
    
    Private ynField As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Governs whether yn is emitted for this entry.
    ''' </summary>
    Private ynFieldSpecified As Boolean
    
    Private yn1Field As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Governs whether yn1 is emitted for this entry.
    ''' </summary>
    Private yn1FieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional detail rows; Nothing writes no issueDetail elements at all.
    ''' </summary>
    Private issueDetailField() As IssueDetailType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property operation() As String
        Get
            Return Me.operationField
        End Get
        Set
            Me.operationField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ptPart() As String
        Get
            Return Me.ptPartField
        End Get
        Set
            Me.ptPartField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserialQty() As System.Nullable(Of Decimal)
        Get
            ' Always written because no public Specified property is paired with it; Nothing
            ' becomes xsi:nil.
            Return Me.lotserialQtyField
        End Get
        Set
            Me.lotserialQtyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property um() As String
        Get
            Return Me.umField
        End Get
        Set
            Me.umField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property conv() As System.Nullable(Of Decimal)
        Get
            ' XmlSerializer formats Decimal values in culture-invariant form, so 1.5 is sent as
            ' 1.5 regardless of the machine's locale. The value is sent only when convSpecified is
            ' True.
            Return Me.convField
        End Get
        Set
            Me.convField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property convSpecified() As Boolean
        Get
            Return Me.convFieldSpecified
        End Get
        Set
            Me.convFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property site() As String
        Get
            Return Me.siteField
        End Get
        Set
            Me.siteField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property location() As String
        Get
            Return Me.locationField
        End Get
        Set
            Me.locationField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserial() As String
        Get
            Return Me.lotserialField
        End Get
        Set
            Me.lotserialField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotref() As String
        Get
            Return Me.lotrefField
        End Get
        Set
            Me.lotrefField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property multiEntry() As System.Nullable(Of Boolean)
        Get
            ' Sent only while multiEntrySpecified is True.
            Return Me.multiEntryField
        End Get
        Set
            Me.multiEntryField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property multiEntrySpecified() As Boolean
        Get
            Return Me.multiEntryFieldSpecified
        End Get
        Set
            Me.multiEntryFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ordernbr() As String
        Get
            Return Me.ordernbrField
        End Get
        Set
            Me.ordernbrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property orderline() As System.Nullable(Of Integer)
        Get
            ' Always written because it has no public Specified property; Nothing becomes an
            ' xsi:nil element instead of a number.
            Return Me.orderlineField
        End Get
        Set
            Me.orderlineField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property soJob() As String
        Get
            Return Me.soJobField
        End Get
        Set
            Me.soJobField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property addr() As String
        Get
            Return Me.addrField
        End Get
        Set
            Me.addrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rmks() As String
        Get
            Return Me.rmksField
        End Get
        Set
            Me.rmksField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property effDate() As System.Nullable(Of Date)
        Get
            ' DataType "date" sends only the yyyy-MM-dd part, dropping any time of day. The value
            ' is always written, as xsi:nil when Nothing.
            Return Me.effDateField
        End Get
        Set
            Me.effDateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property drAcct() As String
        Get
            Return Me.drAcctField
        End Get
        Set
            Me.drAcctField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property drSub() As String
        Get
            Return Me.drSubField
        End Get
        Set
            Me.drSubField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property drCc() As String
        Get
            Return Me.drCcField
        End Get
        Set
            Me.drCcField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property drProj() As String
        Get
            Return Me.drProjField
        End Get
        Set
            Me.drProjField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn() As System.Nullable(Of Boolean)
        Get
            Return Me.ynField
        End Get
        Set
            Me.ynField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ynSpecified() As Boolean
        Get
            Return Me.ynFieldSpecified
        End Get
        Set
            Me.ynFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn1() As System.Nullable(Of Boolean)
        Get
            Return Me.yn1Field
        End Get
        Set
            Me.yn1Field = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property yn1Specified() As Boolean
        Get
            Return Me.yn1FieldSpecified
        End Get
        Set
            Me.yn1FieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("issueDetail")>  _
    Public Property issueDetail() As IssueDetailType()
        Get
            ' Each entry becomes one issueDetail child of this inventoryIssue element.
            Return Me.issueDetailField
        End Get
        Set
            Me.issueDetailField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class IssueInventoryType
    
    ''' <summary>
    ''' Request body passed to issueInventory: session context plus the inventory issue lines.
    ''' </summary>
    Private dsSessionContextField() As TtContext
    
    Private dsInventoryIssueField() As InventoryIssueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common"),  _
     System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=false)>  _
    Public Property dsSessionContext() As TtContext()
        Get
            ' Written as a dsSessionContext wrapper in the :common namespace, with one ttContext
            ' child per entry.
            Return Me.dsSessionContextField
        End Get
        Set
            Me.dsSessionContextField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("inventoryIssue", IsNullable:=false)>  _
    Public Property dsInventoryIssue() As InventoryIssueType()
        Get
            ' Each entry becomes an inventoryIssue child of dsInventoryIssue. Nothing for the
            ' array omits the wrapper, leaving the request without issue lines.
            Return Me.dsInventoryIssueField
        End Get
        Set
            Me.dsInventoryIssueField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class issueInventoryCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Return values from the finished issueInventory call; index 0 holds the response.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Created only by OnissueInventoryOperationCompleted, which copies these values from
    ''' InvokeCompletedEventArgs.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As IssueInventoryResponseType
        Get
            ' Throws for a failed or cancelled call before the cast below is attempted, so a
            ' handler that never reads Result never sees the error.
            Me.RaiseExceptionIfNecessary
            ' Casts the single response body into IssueInventoryResponseType, the same object the
            ' synchronous issueInventory returns.
            Return CType(Me.results(0),IssueInventoryResponseType)
        End Get
    End Property
End Class
