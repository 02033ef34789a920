' Defines request and reply message types and a SOAP client for the xxipreccvt operation. The
' request nests three levels: XxipreccvtType holds session context and SurtidoPedido orders, and
' each order holds DetallePedido lines keyed by cotiza and linea. VentaCreditoContado_Class sends
' the request as the bare body element, reads back a reply with the same order and line shape, and
' also offers Begin/End and event-based async calls whose completion arrives as
' xxipreccvtCompletedEventArgs. The client's header properties are sent with each call and partly
' overwritten by the reply.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class DetallePedidoResponseType

    Private cotizaField As String

    Private lineaField As System.Nullable(Of Integer)

    ''' <summary>
    ''' Because IsNullable is True, a Nothing value is written as a cotiza element marked xsi:nil
    ''' rather than being left out.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property cotiza() As String
        Get
            Return Me.cotizaField
        End Get
        Set(ByVal value As String)
            Me.cotizaField = value
        End Set
    End Property

    ''' <summary>
    ''' When the reply's linea element is marked nil, it reads back as Nothing, while
    ''' &lt;linea&gt;2&lt;/linea&gt; reads back as 2.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property linea() As System.Nullable(Of Integer)
        Get
            Return Me.lineaField
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Me.lineaField = value
        End Set
    End Property

    Private lineaFieldSpecified As Boolean
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class SurtidoPedidoResponseType

    Private cotizaField As String

    Private detallePedidoField() As DetallePedidoResponseType

    ''' <summary>
    ''' The order-level cotiza in the reply. The DetallePedido lines below carry their own cotiza
    ''' values as well.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property cotiza() As String
        Get
            Return Me.cotizaField
        End Get
        Set(ByVal value As String)
            Me.cotizaField = value
        End Set
    End Property

    ''' <summary>
    ''' The lines appear as repeated DetallePedido elements directly inside SurtidoPedido, without a
    ''' wrapper element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DetallePedido")> _
    Public Property DetallePedido() As DetallePedidoResponseType()
        Get
            Return Me.detallePedidoField
        End Get
        Set(ByVal value As DetallePedidoResponseType())
            Me.detallePedidoField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class XxipreccvtResponseType

    Private resultField As String

    Private dsSessionContextField() As TtContext

    Private dsExceptionsField() As Temp_err_msg

    ''' <summary>
    ''' A flat array of orders, unlike the jagged Cabecera and Detalle reply of the traslado
    ''' operation. Nesting comes from DetallePedido inside each order instead.
    ''' </summary>
    Private dsSurtidoPedidoResponseField() As SurtidoPedidoResponseType

    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set(ByVal value As String)
            Me.resultField = value
        End Set
    End Property

    ''' <summary>
    ''' Placed in a dsSessionContext wrapper in the common namespace. Nothing entries write no
    ''' ttContext element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Namespace:="urn:schemas-qad-com:xml-services:common"), _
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
    ''' Exception records returned with the reply, one per temp_err_msg element under dsExceptions
    ''' in the common namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Namespace:="urn:schemas-qad-com:xml-services:common"), _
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
    ''' The wrapper keeps the type's own namespace, because only the item name SurtidoPedido is
    ''' given.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("SurtidoPedido", IsNullable:=False)> _
    Public Property dsSurtidoPedidoResponse() As SurtidoPedidoResponseType()
        Get
            Return Me.dsSurtidoPedidoResponseField
        End Get
        Set(ByVal value As SurtidoPedidoResponseType())
            Me.dsSurtidoPedidoResponseField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class DetallePedidoType

    Private operationField As String

    Private cotizaField As String

    Private lineaField As System.Nullable(Of Integer)

    ''' <summary>
    ''' Sent as a nil element when Nothing, so each line always carries an operation element.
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
    Public Property cotiza() As String
        Get
            Return Me.cotizaField
        End Get
        Set(ByVal value As String)
            Me.cotizaField = value
        End Set
    End Property

    ''' <summary>
    ''' The line number within the order. For example, 3 is written as &lt;linea&gt;3&lt;/linea&gt;,
    ''' and Nothing is written as a nil element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property linea() As System.Nullable(Of Integer)
        Get
            Return Me.lineaField
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Me.lineaField = value
        End Set
    End Property

    Private lineaFieldSpecified As Boolean

    Private rvtaCvtdQtyField As System.Nullable(Of Decimal)

    ''' <summary>
    ''' A decimal quantity written in invariant form. For example, 12.5 becomes
    ''' &lt;rvtaCvtdQty&gt;12.5&lt;/rvtaCvtdQty&gt;, and Nothing becomes an empty element marked
    ''' xsi:nil.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property rvtaCvtdQty() As System.Nullable(Of Decimal)
        Get
            Return Me.rvtaCvtdQtyField
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            Me.rvtaCvtdQtyField = value
        End Set
    End Property

    Private rvtaCvtdQtyFieldSpecified As Boolean
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class SurtidoPedidoType

    Private operationField As String

    Private cotizaField As String

    Private detallePedidoField() As DetallePedidoType

    ''' <summary>
    ''' The order-level operation, written as a nil element when Nothing, as on each
    ''' DetallePedidoType line.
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
    Public Property cotiza() As String
        Get
            Return Me.cotizaField
        End Get
        Set(ByVal value As String)
            Me.cotizaField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as repeated DetallePedido elements directly under SurtidoPedido. A Nothing array
    ''' writes no lines at all.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("DetallePedido")> _
    Public Property DetallePedido() As DetallePedidoType()
        Get
            Return Me.detallePedidoField
        End Get
        Set(ByVal value As DetallePedidoType())
            Me.detallePedidoField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class XxipreccvtType

    Private dsSessionContextField() As TtContext

    Private dsSurtidoPedidoField() As SurtidoPedidoType

    ''' <summary>
    ''' Session context entries go into a wrapper in the common namespace, matching the reply's
    ''' dsSessionContext.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Namespace:="urn:schemas-qad-com:xml-services:common"), _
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
    ''' Each order becomes a SurtidoPedido element inside a dsSurtidoPedido wrapper in the type's
    ''' own namespace, and Nothing entries are skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("SurtidoPedido", IsNullable:=False)> _
    Public Property dsSurtidoPedido() As SurtidoPedidoType()
        Get
            Return Me.dsSurtidoPedidoField
        End Get
        Set(ByVal value As SurtidoPedidoType())
            Me.dsSurtidoPedidoField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class xxipreccvtCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Holds the invocation outputs. Result reads element 0.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As XxipreccvtResponseType
        Get
            ' Throws when the call faulted or was cancelled, so a handler should check Error or
            ' Cancelled before reading Result.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), XxipreccvtResponseType)
        End Get
    End Property
End Class

''' <summary>
''' A SOAP client for the xxipreccvt operation. Its header-typed properties are bound to the call
''' through SoapHeader attributes, so they are set before a call and read after it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", Namespace:="urn:schemas-qad-com:xml-services")> _
Public Class VentaCreditoContado_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    Private actionField As ActionType

    Private toField As ToType

    Private messageIDField As MessageIDType

    Private referenceParametersField As ReferenceParametersType

    Private replyToField As ReplyToType

    Private relatesToField As RelatesToType

    ''' <summary>
    ''' Assigned on the first xxipreccvtAsync call and reused for each later one.
    ''' </summary>
    Private xxipreccvtOperationCompleted As System.Threading.SendOrPostCallback

    Public Sub New()
        MyBase.New()
        ' Reads the same "Url" configuration entry as UpdateTraslado_Class, so both clients target
        ' the same endpoint unless Url is reassigned after construction.
        Me.Url = General_ModuleWS._LeerConfiguracion("Url")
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
    ''' Raised only when a call started by xxipreccvtAsync completes and at least one handler is
    ''' attached.
    ''' </summary>
    Public Event xxipreccvtCompleted As xxipreccvtCompletedEventHandler

    ''' <summary>
    ''' The header directions match UpdateTraslado. Action, To and MessageID are sent and then
    ''' updated from the reply, RelatesTo is only received, and ReferenceParameters and ReplyTo are
    ''' only sent.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out), _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"), _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"), _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
    Public Function xxipreccvt(<System.Xml.Serialization.XmlElementAttribute("xxipreccvt", Namespace:="urn:schemas-qad-com:xml-services")> ByVal xxipreccvt1 As XxipreccvtType) As <System.Xml.Serialization.XmlElementAttribute("xxipreccvtResponse", Namespace:="urn:schemas-qad-com:xml-services")> XxipreccvtResponseType
        ' The response body element xxipreccvtResponse is deserialized into output slot 0 and cast
        ' to the reply type.
        Return CType(Me.Invoke("xxipreccvt", New Object() {xxipreccvt1})(0), XxipreccvtResponseType)
    End Function

    ''' <summary>
    ''' The IAsyncResult returned here must be handed to Endxxipreccvt, which returns the reply or
    ''' rethrows the fault.
    ''' </summary>
    Public Function Beginxxipreccvt(ByVal xxipreccvt1 As XxipreccvtType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("xxipreccvt", New Object() {xxipreccvt1}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Blocks until the call started by Beginxxipreccvt completes.
    ''' </summary>
    Public Function Endxxipreccvt(ByVal asyncResult As System.IAsyncResult) As XxipreccvtResponseType
        Return CType(Me.EndInvoke(asyncResult)(0), XxipreccvtResponseType)
    End Function

    ''' <summary>
    ''' Uses Nothing as the state object, so this call cannot be targeted individually by
    ''' CancelAsync.
    ''' </summary>
    Public Overloads Sub xxipreccvtAsync(ByVal xxipreccvt1 As XxipreccvtType)
        Me.xxipreccvtAsync(xxipreccvt1, Nothing)
    End Sub

    Public Overloads Sub xxipreccvtAsync(ByVal xxipreccvt1 As XxipreccvtType, ByVal userState As Object)
        ' The completion delegate is built once and shared by all async calls on this instance.
        If (Me.xxipreccvtOperationCompleted Is Nothing) Then
            Me.xxipreccvtOperationCompleted = AddressOf Me.OnxxipreccvtOperationCompleted
        End If
        Me.InvokeAsync("xxipreccvt", New Object() {xxipreccvt1}, Me.xxipreccvtOperationCompleted, userState)
    End Sub

    Private Sub OnxxipreccvtOperationCompleted(ByVal arg As Object)
        ' xxipreccvtCompletedEvent is the hidden delegate behind the event. When it is Nothing, no
        ' arguments are built and nothing is raised.
        If (Not (Me.xxipreccvtCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent xxipreccvtCompleted(Me, New xxipreccvtCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Cancels the pending xxipreccvtAsync call with the matching userState. Its completion reports
    ''' Cancelled.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class
