' Wraps the transferInventory SOAP operation in a client proxy and declares XML shapes used by its
' request and response. transferInventory_Class reads its endpoint when it is built. It sends a
' TransferInventoryType as the bare body element and returns the reply as a
' TransferInventoryResponseType, through a blocking call, a Begin/End pair or an event-based call
' that reports through transferInventoryCompleted. Its six header properties live on the instance,
' and the InOut and Out ones can be refreshed from each response, so values carry between calls on
' one proxy. InventoryTransferType and InventoryDetailType describe outgoing entries and lines;
' InventoryTransferResponseType and InventoryDetailResponseType carry part and quantity data back.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' Every call forwards to the SoapHttpClientProtocol base with the name "transferInventory". The
''' base class uses that name to find the attributed method below and read its header and body
''' rules.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class transferInventory_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Header values bound by property name from the attributes on transferInventory; renaming a
    ''' property breaks that header's binding.
    ''' </summary>
    Private actionField As ActionType

    Private toField As ToType

    Private messageIDField As MessageIDType

    Private referenceParametersField As ReferenceParametersType

    Private replyToField As ReplyToType

    Private relatesToField As RelatesToType

    ''' <summary>
    ''' Created on the first transferInventoryAsync call and reused afterwards, so all async
    ''' completions on this proxy pass through OntransferInventoryOperationCompleted.
    ''' </summary>
    Private transferInventoryOperationCompleted As System.Threading.SendOrPostCallback

    Public Sub New()
        MyBase.New
        ' The endpoint is taken once, from General_ModuleWS._LeerConfiguracion with key "Url".
        ' Reassign Url to point an existing proxy elsewhere.
        Me.Url = General_ModuleWS._LeerConfiguracion("Url")
    End Sub

    ''' <summary>
    ''' InOut header: sent with each request and open to replacement by the response.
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
    ''' Bracketed because To is a VB keyword; the header attribute refers to it as "To". It is InOut
    ''' like Action.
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
    ''' InOut, so after a call this may hold the reply's value. Assign a new one before each request
    ''' if ids must not repeat.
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
    ''' The attribute gives no direction, so this header is only sent, never read back.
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
    ''' Request-only, like ReferenceParameters.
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
    ''' Out-only: never sent, only filled from the response, so read it after a call.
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
    ''' Raised once per transferInventoryAsync call. When no handler is attached, the result is
    ''' discarded.
    ''' </summary>
    Public Event transferInventoryCompleted As transferInventoryCompletedEventHandler

    ''' <summary>
    ''' Literal and Bare: the argument is written as the body element transferInventory, and the
    ''' transferInventoryResponse element is read as the return value, with no extra operation
    ''' wrapper.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function transferInventory(<System.Xml.Serialization.XmlElementAttribute("transferInventory", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal transferInventory1 As TransferInventoryType) As <System.Xml.Serialization.XmlElementAttribute("transferInventoryResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> TransferInventoryResponseType
        ' Blocks until the reply is in and throws on a SOAP fault or transport failure. Index 0 of
        ' the result array is the return value.
        Dim results() As Object = Me.Invoke("transferInventory", New Object() {transferInventory1})
        Return CType(results(0),TransferInventoryResponseType)
    End Function

    ''' <summary>
    ''' Non-blocking start. Writing the request can happen after this returns, so keep the argument
    ''' unchanged until EndtransferInventory.
    ''' </summary>
    Public Function BegintransferInventory(ByVal transferInventory1 As TransferInventoryType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("transferInventory", New Object() {transferInventory1}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Must receive the IAsyncResult from BegintransferInventory. It waits for the call to finish
    ''' and rethrows any error from it.
    ''' </summary>
    Public Function EndtransferInventory(ByVal asyncResult As System.IAsyncResult) As TransferInventoryResponseType
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),TransferInventoryResponseType)
    End Function

    Public Overloads Sub transferInventoryAsync(ByVal transferInventory1 As TransferInventoryType)
        ' Nothing as user state, so the completed event's UserState is Nothing.
        Me.transferInventoryAsync(transferInventory1, Nothing)
    End Sub

    Public Overloads Sub transferInventoryAsync(ByVal transferInventory1 As TransferInventoryType, ByVal userState As Object)
        ' The delegate is made only when first needed and then kept for the proxy's lifetime.
        If (Me.transferInventoryOperationCompleted Is Nothing) Then
            Me.transferInventoryOperationCompleted = AddressOf Me.OntransferInventoryOperationCompleted
        End If
        ' Returns immediately. On completion, the base class invokes the delegate on the
        ' synchronization context captured here, passing InvokeCompletedEventArgs.
        Me.InvokeAsync("transferInventory", New Object() {transferInventory1}, Me.transferInventoryOperationCompleted, userState)
    End Sub

    Private Sub OntransferInventoryOperationCompleted(ByVal arg As Object)
        ' transferInventoryCompletedEvent is the hidden delegate field behind the event. If it is
        ' Nothing, no args are built and nothing is raised.
        If (Not (Me.transferInventoryCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error and cancellation are handed on inside the args rather than thrown, so handlers
            ' must inspect them.
            RaiseEvent transferInventoryCompleted(Me, New transferInventoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Makes the protected base CancelAsync public. The userState must be the one passed to
    ''' transferInventoryAsync for that call to be cancelled.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class

''' <summary>
''' Part and quantity pair read from the reply.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class InventoryDetailResponseType

    Private partField As String

    Private lotserialQtyField As System.Nullable(Of Decimal)

    Private lotserialQtyFieldSpecified As Boolean

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property part() As String
        Get
            Return Me.partField
        End Get
        Set
            Me.partField = value
        End Set
    End Property

    ''' <summary>
    ''' No matching Specified property is declared here, so this element is written even when
    ''' Nothing, as xsi:nil. A reply without it leaves the value Nothing.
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
End Class

''' <summary>
''' One reply entry: a part and its inventoryDetail lines.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class InventoryTransferResponseType

    Private partField As String

    Private inventoryDetailField() As InventoryDetailResponseType

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property part() As String
        Get
            Return Me.partField
        End Get
        Set
            Me.partField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlElement on the array reads repeated inventoryDetail elements placed directly inside the
    ''' entry, with no wrapping element. A reply with none leaves the array Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("inventoryDetail")>  _
    Public Property inventoryDetail() As InventoryDetailResponseType()
        Get
            Return Me.inventoryDetailField
        End Get
        Set
            Me.inventoryDetailField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class TransferInventoryResponseType

    ''' <summary>
    ''' Mapped to a plain result element in the type's namespace.
    ''' </summary>
    Private resultField As String

    ''' <summary>
    ''' Uses the ":common" namespace; the element name and that namespace must both match for the
    ''' context to be read.
    ''' </summary>
    Private dsSessionContextField() As TtContext

    ''' <summary>
    ''' Errors reported in the body arrive here as temp_err_msg items, so a call that did not throw
    ''' can still carry entries to check.
    ''' </summary>
    Private dsExceptionsField() As Temp_err_msg

    Private dsInventoryTransferResponseField() As InventoryTransferResponseType

    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set
            Me.resultField = value
        End Set
    End Property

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
    ''' Read from a dsInventoryTransferResponse wrapper whose children are inventoryTransfer
    ''' elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("inventoryTransfer", IsNullable:=false)>  _
    Public Property dsInventoryTransferResponse() As InventoryTransferResponseType()
        Get
            Return Me.dsInventoryTransferResponseField
        End Get
        Set
            Me.dsInventoryTransferResponseField = value
        End Set
    End Property
End Class

''' <summary>
''' One outgoing detail line with paired From and To fields for site, loc, lotser and lotref.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class InventoryDetailType

    Private operationField As String

    Private partField As String

    Private lotserialQtyField As System.Nullable(Of Decimal)

    Private lotserialQtyFieldSpecified As Boolean

    Private effDateField As System.Nullable(Of Date)

    Private effDateFieldSpecified As Boolean

    Private nbrField As String

    Private soJobField As String

    Private rmksField As String

    Private siteFromField As String

    Private locFromField As String

    Private lotserFromField As String

    Private lotrefFromField As String

    Private siteToField As String

    Private locToField As String

    Private lotserToField As String

    Private lotrefToField As String

    Private ynField As System.Nullable(Of Boolean)

    Private ynFieldSpecified As Boolean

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
    Public Property part() As String
        Get
            Return Me.partField
        End Get
        Set
            Me.partField = value
        End Set
    End Property

    ''' <summary>
    ''' No Specified switch is declared for this value, so it is written even when Nothing, as
    ''' xsi:nil.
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
    ''' Sent as an xs:date, so any time of day in the value is dropped. Like lotserialQty, it has no
    ''' Specified switch and goes out as xsi:nil when Nothing.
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
    Public Property nbr() As String
        Get
            Return Me.nbrField
        End Get
        Set
            Me.nbrField = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike its siblings, IsNullable is false: a Nothing soJob leaves the element out entirely
    ''' instead of sending xsi:nil.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=false)>  _
    Public Property soJob() As String
        Get
            Return Me.soJobField
        End Get
        Set
            Me.soJobField = value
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

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property siteFrom() As String
        Get
            Return Me.siteFromField
        End Get
        Set
            Me.siteFromField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property locFrom() As String
        Get
            Return Me.locFromField
        End Get
        Set
            Me.locFromField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserFrom() As String
        Get
            Return Me.lotserFromField
        End Get
        Set
            Me.lotserFromField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotrefFrom() As String
        Get
            Return Me.lotrefFromField
        End Get
        Set
            Me.lotrefFromField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property siteTo() As String
        Get
            Return Me.siteToField
        End Get
        Set
            Me.siteToField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property locTo() As String
        Get
            Return Me.locToField
        End Get
        Set
            Me.locToField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserTo() As String
        Get
            Return Me.lotserToField
        End Get
        Set
            Me.lotserToField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotrefTo() As String
        Get
            Return Me.lotrefToField
        End Get
        Set
            Me.lotrefToField = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable Boolean written as true or false, or as xsi:nil when Nothing.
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
End Class

''' <summary>
''' One outgoing entry: part, quantity and effective date, plus its detail lines.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class InventoryTransferType

    Private operationField As String

    Private partField As String

    Private lotserialQtyField As System.Nullable(Of Decimal)

    Private lotserialQtyFieldSpecified As Boolean

    Private effDateField As System.Nullable(Of Date)

    Private effDateFieldSpecified As Boolean

    Private inventoryDetailField() As InventoryDetailType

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
    Public Property part() As String
        Get
            Return Me.partField
        End Get
        Set
            Me.partField = value
        End Set
    End Property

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
    ''' Only the date part is written, and a Nothing value goes out as xsi:nil.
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

    ''' <summary>
    ''' Each detail line is written as a repeated inventoryDetail element directly inside the entry,
    ''' without a wrapper. A Nothing array writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("inventoryDetail")>  _
    Public Property inventoryDetail() As InventoryDetailType()
        Get
            Return Me.inventoryDetailField
        End Get
        Set
            Me.inventoryDetailField = value
        End Set
    End Property
End Class
