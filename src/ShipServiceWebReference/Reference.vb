' Provides a SOAP client for a shipping web service, along with the XML-serializable request and
' reply types it exchanges. ShipService exposes five operations. Each has a blocking form that
' calls Invoke and casts the first result to the reply type, and an asynchronous form that calls
' InvokeAsync with a cached completion callback, which then raises that operation's Completed
' event. Url and UseDefaultCredentials shadow the base class so that default credentials switched
' on automatically for a localhost endpoint are dropped when the client moves to a remote one,
' unless the caller chose them. The request classes are plain property holders that callers fill
' with authentication, client, transaction, version and shipment parts before passing them to the
' matching operation.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ShipServiceWebReference
    
    ''' <summary>
    ''' The binding attribute ties this client to the ShipServiceSoapBinding binding in the service
    ''' namespace. One instance holds the endpoint URL, the credential settings and the cached
    ''' completion callbacks, and the operation methods below share all of them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ShipServiceSoapBinding", [Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ShipService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks for the five asynchronous operations. Each stays Nothing until the
        ''' first Async call of its operation creates it, and that same delegate is then reused for
        ''' every later call.
        ''' </summary>
        Private processTagOperationCompleted As System.Threading.SendOrPostCallback
        
        Private processShipmentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private deleteTagOperationCompleted As System.Threading.SendOrPostCallback
        
        Private deleteShipmentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private validateShipmentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Becomes True once the caller assigns UseDefaultCredentials, or when the constructor's
        ''' endpoint is not local. While it is False, the Url setter may switch default credentials
        ''' off when moving from a local endpoint to a remote one.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter below. The default endpoint uses
            ' https on port 443, so IsLocalFileSystemWebService returns False for it and the Else
            ' branch runs.
            Me.Url = "https://ws.fedex.com:443/web-services/ship"
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' A localhost endpoint on port 1024 or higher gets the process's default
                ' credentials without the caller asking.
                Me.UseDefaultCredentials = true
                ' This must come after the previous line, because the shadowed
                ' UseDefaultCredentials setter has just set the flag to True. Resetting it marks
                ' the choice as automatic, so a later move to a remote URL can undo it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any non-local endpoint counts as an explicit choice, so later Url changes never
                ' alter UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property rather than overriding it, so code that reaches this
        ''' client through a SoapHttpClientProtocol-typed reference sets the base Url directly and
        ''' skips the credential check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the old URL is on host localhost, port 8080, with defaults switched on
                ' automatically, and the new URL is the remote https endpoint on port 443. All
                ' three tests pass, so default credentials are turned off before the URL changes.
                ' If the caller had assigned UseDefaultCredentials itself, the middle test fails
                ' and the setting is kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced in every case; only the credential change is
                ' conditional.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like Url, this hides the base property, so an assignment made through a base-typed
        ''' reference does not set the explicit flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the current value, is recorded, and nothing except the
                ' constructor clears the flag again. After it, the Url setter never changes the
                ' setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event processTagCompleted As processTagCompletedEventHandler
        
        '''<remarks/>
        Public Event processShipmentCompleted As processShipmentCompletedEventHandler
        
        '''<remarks/>
        Public Event deleteTagCompleted As deleteTagCompletedEventHandler
        
        '''<remarks/>
        Public Event deleteShipmentCompleted As deleteShipmentCompletedEventHandler
        
        '''<remarks/>
        Public Event validateShipmentCompleted As validateShipmentCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fedex.com/ws/ship/v17/processTag", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function processTag(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://fedex.com/ws/ship/v17")> ByVal ProcessTagRequest As ProcessTagRequest) As <System.Xml.Serialization.XmlElementAttribute("ProcessTagReply", [Namespace]:="http://fedex.com/ws/ship/v17")> ProcessTagReply
            ' Invoke finds this method by name, serializes the request as the bare, literal SOAP
            ' body element in the service namespace, posts it to Url and blocks until the reply
            ' arrives. A SOAP fault from the service is thrown as a SoapException instead of being
            ' returned.
            Dim results() As Object = Me.Invoke("processTag", New Object() {ProcessTagRequest})
            ' The single return value sits at index 0 of the results array, deserialized as the
            ' ProcessTagReply element named in the return attribute.
            Return CType(results(0),ProcessTagReply)
        End Function
        
        '''<remarks/>
        Public Overloads Sub processTagAsync(ByVal ProcessTagRequest As ProcessTagRequest)
            ' Without a user state, a Completed handler cannot tell this call apart from other
            ' calls of the same operation.
            Me.processTagAsync(ProcessTagRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub processTagAsync(ByVal ProcessTagRequest As ProcessTagRequest, ByVal userState As Object)
            ' The callback is created once per client and cached, so repeated calls do not
            ' allocate a new delegate.
            If (Me.processTagOperationCompleted Is Nothing) Then
                Me.processTagOperationCompleted = AddressOf Me.OnprocessTagOperationCompleted
            End If
            ' InvokeAsync returns at once. When the call ends, the callback receives an
            ' InvokeCompletedEventArgs on the synchronization context captured when the call
            ' began, which is the UI thread in a Windows Forms or WPF application.
            Me.InvokeAsync("processTag", New Object() {ProcessTagRequest}, Me.processTagOperationCompleted, userState)
        End Sub
        
        Private Sub OnprocessTagOperationCompleted(ByVal arg As Object)
            ' processTagCompletedEvent is the hidden delegate behind the event. If no handler is
            ' attached, no event args are built and the outcome of the call is simply dropped.
            If (Not (Me.processTagCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged, with this
                ' client as the sender, so a handler can match the call by UserState.
                RaiseEvent processTagCompleted(Me, New processTagCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fedex.com/ws/ship/v17/processShipment", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function processShipment(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://fedex.com/ws/ship/v17")> ByVal ProcessShipmentRequest As ProcessShipmentRequest) As <System.Xml.Serialization.XmlElementAttribute("ProcessShipmentReply", [Namespace]:="http://fedex.com/ws/ship/v17")> ProcessShipmentReply
            ' This follows the same path as processTag. The reply type ProcessShipmentReply has no
            ' members, so a received reply yields only an empty object.
            Dim results() As Object = Me.Invoke("processShipment", New Object() {ProcessShipmentRequest})
            Return CType(results(0),ProcessShipmentReply)
        End Function
        
        '''<remarks/>
        Public Overloads Sub processShipmentAsync(ByVal ProcessShipmentRequest As ProcessShipmentRequest)
            ' This delegates to the two-argument overload with no user state, as every
            ' single-argument Async method here does.
            Me.processShipmentAsync(ProcessShipmentRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub processShipmentAsync(ByVal ProcessShipmentRequest As ProcessShipmentRequest, ByVal userState As Object)
            ' This is a separate cache from the processTag callback, so each operation raises only
            ' its own Completed event.
            If (Me.processShipmentOperationCompleted Is Nothing) Then
                Me.processShipmentOperationCompleted = AddressOf Me.OnprocessShipmentOperationCompleted
            End If
            Me.InvokeAsync("processShipment", New Object() {ProcessShipmentRequest}, Me.processShipmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnprocessShipmentOperationCompleted(ByVal arg As Object)
            ' Handlers attached to processShipmentCompleted are the only ones notified; processTag
            ' listeners never see these results.
            If (Not (Me.processShipmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent processShipmentCompleted(Me, New processShipmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fedex.com/ws/ship/v17/deleteTag", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function deleteTag(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://fedex.com/ws/ship/v17")> ByVal DeleteTagRequest As DeleteTagRequest) As <System.Xml.Serialization.XmlElementAttribute("ShipmentReply", [Namespace]:="http://fedex.com/ws/ship/v17")> ShipmentReply
            ' deleteTag, deleteShipment and validateShipment all answer with a ShipmentReply
            ' element, so their results share one reply type.
            Dim results() As Object = Me.Invoke("deleteTag", New Object() {DeleteTagRequest})
            Return CType(results(0),ShipmentReply)
        End Function
        
        '''<remarks/>
        Public Overloads Sub deleteTagAsync(ByVal DeleteTagRequest As DeleteTagRequest)
            Me.deleteTagAsync(DeleteTagRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub deleteTagAsync(ByVal DeleteTagRequest As DeleteTagRequest, ByVal userState As Object)
            If (Me.deleteTagOperationCompleted Is Nothing) Then
                Me.deleteTagOperationCompleted = AddressOf Me.OndeleteTagOperationCompleted
            End If
            ' The request array always holds exactly one element, matching the bare parameter
            ' style, in which the request object itself is the whole SOAP body.
            Me.InvokeAsync("deleteTag", New Object() {DeleteTagRequest}, Me.deleteTagOperationCompleted, userState)
        End Sub
        
        Private Sub OndeleteTagOperationCompleted(ByVal arg As Object)
            If (Not (Me.deleteTagCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args wrap the same four InvokeCompletedEventArgs values as the other
                ' operations.
                RaiseEvent deleteTagCompleted(Me, New deleteTagCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fedex.com/ws/ship/v17/deleteShipment", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function deleteShipment(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://fedex.com/ws/ship/v17")> ByVal DeleteShipmentRequest As DeleteShipmentRequest) As <System.Xml.Serialization.XmlElementAttribute("ShipmentReply", [Namespace]:="http://fedex.com/ws/ship/v17")> ShipmentReply
            ' The operation name passed to Invoke must match this method's name, because Invoke
            ' uses it to find the method's SOAP attributes.
            Dim results() As Object = Me.Invoke("deleteShipment", New Object() {DeleteShipmentRequest})
            Return CType(results(0),ShipmentReply)
        End Function
        
        '''<remarks/>
        Public Overloads Sub deleteShipmentAsync(ByVal DeleteShipmentRequest As DeleteShipmentRequest)
            Me.deleteShipmentAsync(DeleteShipmentRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub deleteShipmentAsync(ByVal DeleteShipmentRequest As DeleteShipmentRequest, ByVal userState As Object)
            If (Me.deleteShipmentOperationCompleted Is Nothing) Then
                Me.deleteShipmentOperationCompleted = AddressOf Me.OndeleteShipmentOperationCompleted
            End If
            ' If this same userState is later passed to CancelAsync, this call is the one
            ' targeted.
            Me.InvokeAsync("deleteShipment", New Object() {DeleteShipmentRequest}, Me.deleteShipmentOperationCompleted, userState)
        End Sub
        
        Private Sub OndeleteShipmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.deleteShipmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the deserialized ShipmentReply at index 0 when the call
                ' succeeded.
                RaiseEvent deleteShipmentCompleted(Me, New deleteShipmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fedex.com/ws/ship/v17/validateShipment", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function validateShipment(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://fedex.com/ws/ship/v17")> ByVal ValidateShipmentRequest As ValidateShipmentRequest) As <System.Xml.Serialization.XmlElementAttribute("ShipmentReply", [Namespace]:="http://fedex.com/ws/ship/v17")> ShipmentReply
            ' validateShipment takes a ValidateShipmentRequest, which has the same five parts as
            ' ProcessTagRequest, so the parts a caller builds for one request can be reused for
            ' the other.
            Dim results() As Object = Me.Invoke("validateShipment", New Object() {ValidateShipmentRequest})
            Return CType(results(0),ShipmentReply)
        End Function
        
        '''<remarks/>
        Public Overloads Sub validateShipmentAsync(ByVal ValidateShipmentRequest As ValidateShipmentRequest)
            Me.validateShipmentAsync(ValidateShipmentRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub validateShipmentAsync(ByVal ValidateShipmentRequest As ValidateShipmentRequest, ByVal userState As Object)
            If (Me.validateShipmentOperationCompleted Is Nothing) Then
                Me.validateShipmentOperationCompleted = AddressOf Me.OnvalidateShipmentOperationCompleted
            End If
            ' Like the other Async methods, this returns before any network activity finishes;
            ' errors appear only in the Completed event's Error.
            Me.InvokeAsync("validateShipment", New Object() {ValidateShipmentRequest}, Me.validateShipmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnvalidateShipmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.validateShipmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The cast relies on the base class always passing an InvokeCompletedEventArgs to
                ' the callback given to InvokeAsync.
                RaiseEvent validateShipmentCompleted(Me, New validateShipmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This forwards to the base method, which cancels the pending asynchronous call
            ' started with this same userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as a local server: the host must be the name
        ''' localhost, compared without regard to case, and the port must be 1024 or above.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A URL of Nothing is never treated as local, and no parsing is attempted.
                Return false
            End If
            ' System.Uri accepts only an absolute URI. A relative or malformed string throws
            ' UriFormatException, which propagates to the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: host LOCALHOST on port 8080 gives True. The same host on the default http
            ' port 80 gives False, and so does a numeric loopback address on port 8080, because
            ' only the host name is compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ProcessTagRequest
        
        ''' <summary>
        ''' This is the authentication part of the request. Every property of ProcessTagRequest just
        ''' reads or writes its backing field, with no validation or copying.
        ''' </summary>
        Private webAuthenticationDetailField As WebAuthenticationDetail
        
        Private clientDetailField As ClientDetail
        
        Private transactionDetailField As TransactionDetail
        
        ''' <summary>
        ''' A new VersionId starts with filled-in defaults, but nothing creates one here, so Version
        ''' stays Nothing until it is assigned. The XmlSerializer leaves a Nothing part out of the
        ''' request.
        ''' </summary>
        Private versionField As VersionId
        
        ''' <summary>
        ''' The shipment details use the RequestedShipment type, which is also sent by
        ''' ValidateShipmentRequest.
        ''' </summary>
        Private requestedShipmentField As RequestedShipment
        
        '''<remarks/>
        Public Property WebAuthenticationDetail() As WebAuthenticationDetail
            Get
                Return Me.webAuthenticationDetailField
            End Get
            Set
                Me.webAuthenticationDetailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientDetail() As ClientDetail
            Get
                Return Me.clientDetailField
            End Get
            Set
                Me.clientDetailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TransactionDetail() As TransactionDetail
            Get
                Return Me.transactionDetailField
            End Get
            Set
                Me.transactionDetailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Version() As VersionId
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RequestedShipment() As RequestedShipment
            Get
                Return Me.requestedShipmentField
            End Get
            Set
                Me.requestedShipmentField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class WebAuthenticationDetail
        
        ''' <summary>
        ''' Holds two credentials, a parent one and a user one, both of the same key-and-password
        ''' type. Each can be set or left Nothing independently.
        ''' </summary>
        Private parentCredentialField As WebAuthenticationCredential
        
        Private userCredentialField As WebAuthenticationCredential
        
        '''<remarks/>
        Public Property ParentCredential() As WebAuthenticationCredential
            Get
                Return Me.parentCredentialField
            End Get
            Set
                Me.parentCredentialField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserCredential() As WebAuthenticationCredential
            Get
                Return Me.userCredentialField
            End Get
            Set
                Me.userCredentialField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class WebAuthenticationCredential
        
        ''' <summary>
        ''' Key and Password are plain strings that are written as element text inside the request
        ''' body.
        ''' </summary>
        Private keyField As String
        
        Private passwordField As String
        
        '''<remarks/>
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ValidateShipmentRequest
        
        ''' <summary>
        ''' This has the same layout and property order as ProcessTagRequest, and each property
        ''' again just passes through to its field.
        ''' </summary>
        Private webAuthenticationDetailField As WebAuthenticationDetail
        
        Private clientDetailField As ClientDetail
        
        Private transactionDetailField As TransactionDetail
        
        Private versionField As VersionId
        
        Private requestedShipmentField As RequestedShipment
        
        '''<remarks/>
        Public Property WebAuthenticationDetail() As WebAuthenticationDetail
            Get
                Return Me.webAuthenticationDetailField
            End Get
            Set
                Me.webAuthenticationDetailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientDetail() As ClientDetail
            Get
                Return Me.clientDetailField
            End Get
            Set
                Me.clientDetailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TransactionDetail() As TransactionDetail
            Get
                Return Me.transactionDetailField
            End Get
            Set
                Me.transactionDetailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Version() As VersionId
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RequestedShipment() As RequestedShipment
            Get
                Return Me.requestedShipmentField
            End Get
            Set
                Me.requestedShipmentField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ClientDetail
        
        ''' <summary>
        ''' Identifies the calling account and meter. Every value is held as a string, so numbers
        ''' with leading zeros keep them when serialized.
        ''' </summary>
        Private accountNumberField As String
        
        Private meterNumberField As String
        
        Private integratorIdField As String
        
        ''' <summary>
        ''' The same Localization type appears again in TransactionDetail, so the client detail and
        ''' the transaction detail can each carry their own language and locale.
        ''' </summary>
        Private localizationField As Localization
        
        '''<remarks/>
        Public Property AccountNumber() As String
            Get
                Return Me.accountNumberField
            End Get
            Set
                Me.accountNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MeterNumber() As String
            Get
                Return Me.meterNumberField
            End Get
            Set
                Me.meterNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IntegratorId() As String
            Get
                Return Me.integratorIdField
            End Get
            Set
                Me.integratorIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Localization() As Localization
            Get
                Return Me.localizationField
            End Get
            Set
                Me.localizationField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class Localization
        
        ''' <summary>
        ''' Language and locale codes are stored exactly as given; neither setter checks their
        ''' format.
        ''' </summary>
        Private languageCodeField As String
        
        Private localeCodeField As String
        
        '''<remarks/>
        Public Property LanguageCode() As String
            Get
                Return Me.languageCodeField
            End Get
            Set
                Me.languageCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LocaleCode() As String
            Get
                Return Me.localeCodeField
            End Get
            Set
                Me.localeCodeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class TransactionDetail
        
        ''' <summary>
        ''' The transaction identifier is a caller-supplied string; nothing here generates or checks
        ''' it.
        ''' </summary>
        Private customerTransactionIdField As String
        
        Private localizationField As Localization
        
        '''<remarks/>
        Public Property CustomerTransactionId() As String
            Get
                Return Me.customerTransactionIdField
            End Get
            Set
                Me.customerTransactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Localization() As Localization
            Get
                Return Me.localizationField
            End Get
            Set
                Me.localizationField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class VersionId
        
        ''' <summary>
        ''' The constructor below gives these fields their defaults: service id ship, major 17,
        ''' intermediate 0 and minor 0. This matches the v17 namespace on every type here.
        ''' </summary>
        Private serviceIdField As String
        
        Private majorField As Integer
        
        Private intermediateField As Integer
        
        Private minorField As Integer
        
        ''' <summary>
        ''' The fields are preset so that a new VersionId needs no further setup. The XmlSerializer
        ''' also runs this constructor when reading a VersionId, then overwrites whichever fields
        ''' appear in the XML.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.serviceIdField = "ship"
            Me.majorField = 17
            Me.intermediateField = 0
            Me.minorField = 0
        End Sub
        
        '''<remarks/>
        Public Property ServiceId() As String
            Get
                Return Me.serviceIdField
            End Get
            Set
                Me.serviceIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Major() As Integer
            Get
                ' Integer parts are value types, so they are always serialized; a value of 0 is
                ' sent rather than omitted.
                Return Me.majorField
            End Get
            Set
                ' The setter accepts any Integer, including negative values, without checking.
                Me.majorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Intermediate() As Integer
            Get
                Return Me.intermediateField
            End Get
            Set
                Me.intermediateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Minor() As Integer
            Get
                Return Me.minorField
            End Get
            Set
                Me.minorField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ProcessShipmentReply
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ShipmentReply
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class RequestedShipment
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class DeleteTagRequest
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class DeleteShipmentRequest
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class CompletedShipmentDetail
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class Money
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class Notification
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class PackageBarcodes
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ShippingDocument
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class RadioactiveLabelType
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class HazardousCommodityQuantityDetail
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class HazardousCommodityOptionDetail
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class NetExplosiveDetail
    End Class
End Namespace
