' Defines the XML message types and a SOAP client for a transfer-update (traslado) operation. A
' caller builds an UpdateTrasladoType that holds session context entries and header (Cabecera)
' records, each with its own Detalle lines, and passes it to UpdateTraslado_Class. The client
' sends the request as the bare body element and casts the reply into UpdateTrasladoResponseType.
' The client offers a blocking call, a Begin/End pair and an event-based call whose completion
' arrives as UpdateTrasladoCompletedEventArgs. The client's header properties travel with each
' call, and the replies overwrite some of them.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class DetalleResponseType

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class UpdateTrasladoResponseType

    Private resultField As String

    Private dsSessionContextField() As TtContext

    Private dsExceptionsField() As Temp_err_msg

    ''' <summary>
    ''' A jagged array in which each inner array is the Detalle list of one Cabecera in the reply.
    ''' An outer element with no inner entries still stands for one Cabecera.
    ''' </summary>
    Private dsCabeceraResponseField()() As DetalleResponseType

    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set(ByVal value As String)
            Me.resultField = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized inside a dsSessionContext wrapper in the common namespace rather than the type's
    ''' own namespace. Because IsNullable is False, a Nothing entry in the array produces no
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
    ''' Exception records in the reply are read into this array, one entry per temp_err_msg element
    ''' under a dsExceptions wrapper in the common namespace.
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
    ''' The two item attributes map the two array levels. Level 0 names each outer entry Cabecera,
    ''' and NestingLevel 1 names each inner entry Detalle. For example, {{a, b}, {c}} becomes a
    ''' dsCabeceraResponse element holding two Cabecera elements, the first with two Detalle
    ''' children and the second with one.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Cabecera", IsNullable:=False), _
     System.Xml.Serialization.XmlArrayItemAttribute("Detalle", IsNullable:=False, NestingLevel:=1)> _
    Public Property dsCabeceraResponse() As DetalleResponseType()()
        Get
            Return Me.dsCabeceraResponseField
        End Get
        Set(ByVal value As DetalleResponseType()())
            Me.dsCabeceraResponseField = value
        End Set
    End Property

End Class


<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
System.SerializableAttribute(), _
System.Diagnostics.DebuggerStepThrough(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class DetalleType

    ''' <summary>
    ''' This plain string element carries no IsNullable setting, so a Nothing value leaves the
    ''' operation element out of the message entirely.
    ''' </summary>
    Private operationField As String

    Private lineaField As System.Nullable(Of Integer)

    Private lineaFieldSpecified As Boolean

    Private rtrsItradInsCajasField As System.Nullable(Of Decimal)

    Private rtrsItradInsCajasFieldSpecified As Boolean

    Public Property operation() As String
        Get
            Return Me.operationField
        End Get
        Set(ByVal value As String)
            Me.operationField = value
        End Set
    End Property

    ''' <summary>
    ''' With IsNullable True, Nothing is still written as a linea element marked xsi:nil, while a
    ''' value such as 3 is written as &lt;linea&gt;3&lt;/linea&gt;.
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

    ''' <summary>
    ''' Follows the same nil rule as linea. A decimal such as 4.5 is written as its text, and
    ''' Nothing is written as an empty element marked xsi:nil.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property rtrsItradInsCajas() As System.Nullable(Of Decimal)
        Get
            Return Me.rtrsItradInsCajasField
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            Me.rtrsItradInsCajasField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
System.SerializableAttribute(), _
System.Diagnostics.DebuggerStepThrough(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class CabeceraType

    Private operationField As String

    Private wsFolioField As String

    Private detalleField() As DetalleType

    ''' <summary>
    ''' Unlike DetalleType.operation, a Nothing here is still written, as an element marked xsi:nil,
    ''' so the receiver always sees an operation element for each header.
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
    Public Property wsFolio() As String
        Get
            Return Me.wsFolioField
        End Get
        Set(ByVal value As String)
            Me.wsFolioField = value
        End Set
    End Property

    ''' <summary>
    ''' Naming the element on an array property writes each DetalleType as a repeated Detalle
    ''' element directly inside Cabecera, with no wrapper element around the list.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Detalle")> _
    Public Property Detalle() As DetalleType()
        Get
            Return Me.detalleField
        End Get
        Set(ByVal value As DetalleType())
            Me.detalleField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
System.SerializableAttribute(), _
System.Diagnostics.DebuggerStepThrough(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class UpdateTrasladoType

    Private dsSessionContextField() As TtContext

    Private dsCabeceraField() As CabeceraType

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
    ''' Only the item name is set, so the dsCabecera wrapper stays in the type's own namespace while
    ''' dsSessionContext goes to the common one. A Nothing entry writes no Cabecera element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Cabecera", IsNullable:=False)> _
    Public Property dsCabecera() As CabeceraType()
        Get
            Return Me.dsCabeceraField
        End Get
        Set(ByVal value As CabeceraType())
            Me.dsCabeceraField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class UpdateTrasladoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' The raw output array from the invocation. Element 0 holds the response object that Result
    ''' casts.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As UpdateTrasladoResponseType
        Get
            ' Reading Result throws if the call failed or was cancelled, so check Error and
            ' Cancelled first.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), UpdateTrasladoResponseType)
        End Get
    End Property
End Class



''' <summary>
''' A SOAP client for the UpdateTraslado operation. The header-typed properties below are bound to
''' the operation through SoapHeader attributes, so they must be set before a call and are read back
''' after it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", Namespace:="urn:schemas-qad-com:xml-services")> _
Public Class UpdateTraslado_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    Private actionField As ActionType

    Private toField As ToType

    Private messageIDField As MessageIDType

    Private referenceParametersField As ReferenceParametersType

    Private replyToField As ReplyToType

    Private relatesToField As RelatesToType

    ''' <summary>
    ''' Created on the first UpdateTrasladoAsync call and reused by every later one.
    ''' </summary>
    Private UpdateTrasladoOperationCompleted As System.Threading.SendOrPostCallback

    Public Sub New()
        MyBase.New()
        ' The endpoint comes from the "Url" configuration entry and is read only once, at
        ' construction. A later change to that entry does not affect an instance that already
        ' exists, although the Url property can still be reassigned.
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
    ''' Raised only for calls started through UpdateTrasladoAsync. The blocking and Begin/End paths
    ''' never raise it.
    ''' </summary>
    Public Event UpdateTrasladoCompleted As UpdateTrasladoCompletedEventHandler

    ''' <summary>
    ''' Each header name refers to a property on this class. InOut headers are sent and then
    ''' overwritten from the reply. RelatesTo is Out, so it is only filled from the reply.
    ''' ReferenceParameters and ReplyTo use the default direction, so they are sent only. Bare style
    ''' with literal use makes the argument itself the body element, with an empty SOAPAction.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out), _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"), _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut), _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"), _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
    Public Function UpdateTraslado(<System.Xml.Serialization.XmlElementAttribute("UpdateTraslado", Namespace:="urn:schemas-qad-com:xml-services")> ByVal UpdateTraslado1 As UpdateTrasladoType) As <System.Xml.Serialization.XmlElementAttribute("UpdateTrasladoResponse", Namespace:="urn:schemas-qad-com:xml-services")> UpdateTrasladoResponseType
        ' Invoke returns the outputs as an object array, and element 0 is the deserialized
        ' UpdateTrasladoResponse body.
        Return CType(Me.Invoke("UpdateTraslado", New Object() {UpdateTraslado1})(0), UpdateTrasladoResponseType)
    End Function

    ''' <summary>
    ''' Starts the call without blocking. The returned IAsyncResult must be passed to
    ''' EndUpdateTraslado to get the response or the exception.
    ''' </summary>
    Public Function BeginUpdateTraslado(ByVal UpdateTraslado1 As UpdateTrasladoType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UpdateTraslado", New Object() {UpdateTraslado1}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Blocks until the call that BeginUpdateTraslado started finishes, then returns output element
    ''' 0. Any fault is raised here.
    ''' </summary>
    Public Function EndUpdateTraslado(ByVal asyncResult As System.IAsyncResult) As UpdateTrasladoResponseType
        Return CType(Me.EndInvoke(asyncResult)(0), UpdateTrasladoResponseType)
    End Function

    ''' <summary>
    ''' Passes Nothing as the state, so this call cannot be singled out later through CancelAsync by
    ''' a state object.
    ''' </summary>
    Public Overloads Sub UpdateTrasladoAsync(ByVal UpdateTraslado1 As UpdateTrasladoType)
        Me.UpdateTrasladoAsync(UpdateTraslado1, Nothing)
    End Sub

    Public Overloads Sub UpdateTrasladoAsync(ByVal UpdateTraslado1 As UpdateTrasladoType, ByVal userState As Object)
        ' Creating the delegate once avoids allocating a new callback for each async call.
        If (Me.UpdateTrasladoOperationCompleted Is Nothing) Then
            Me.UpdateTrasladoOperationCompleted = AddressOf Me.OnUpdateTrasladoOperationCompleted
        End If
        Me.InvokeAsync("UpdateTraslado", New Object() {UpdateTraslado1}, Me.UpdateTrasladoOperationCompleted, userState)
    End Sub

    Private Sub OnUpdateTrasladoOperationCompleted(ByVal arg As Object)
        ' UpdateTrasladoCompletedEvent is the delegate that Visual Basic keeps behind the event.
        ' When it is Nothing, no handler is attached, and the completion is dropped without
        ' building event arguments.
        If (Not (Me.UpdateTrasladoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The results, error, cancel flag and caller state are handed over unchanged. The
            ' exception surfaces only when a handler reads Result.
            RaiseEvent UpdateTrasladoCompleted(Me, New UpdateTrasladoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Cancels a pending UpdateTrasladoAsync call that was started with the same userState. Its
    ''' completion then reports Cancelled, and reading Result throws.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class
