' Calls a SOAP web service that exposes four operations without parameters. Three of them return a
' string and ValidaDevolucionClienteresults a Boolean. Each operation can be called as a blocking
' call or as an asynchronous call that reports back through a matching Completed event. Blocking
' calls go through Invoke and take the first element of the returned array, while asynchronous
' calls go through InvokeAsync with a cached callback that wraps the raw results in an event-args
' object. The endpoint comes from application settings, and the Url and UseDefaultCredentials
' properties share a flag so that credentials switched on automatically for a local endpoint are
' switched off again when the endpoint moves elsewhere.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace InterfazMFG
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="InterfazMFGSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class InterfazMFG
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for asynchronous DocumentoIngresoExport2 calls; it stays Nothing
        ''' until the first asynchronous call creates it, and later calls reuse the same delegate.
        ''' </summary>
        Private DocumentoIngresoExport2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private DocumentoSalidaExportOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidaDevolucionClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MovimientoInternoExport2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials, or when the constructor found a
        ''' non-local endpoint; while it is false, the Url setter may switch default credentials off
        ''' on its own.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigning through the shadowed Url property runs its setter below rather than the
            ' base setter.
            Me.Url = Global.LORSANIX.My.MySettings.Default.LORSANIX_InterfazMFG_InterfazMFG
            ' For a localhost endpoint on port 1024 or above, default credentials are switched on
            ' automatically.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The property setter just called marks the flag as explicit, so this reset must
                ' come after it to record that credentials were enabled automatically, not by the
                ' caller.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting endpoint counts as an explicit choice, so later Url changes
                ' never touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are turned off only when moving from a local endpoint to a non-local
                ' one while the flag is still false; any value the caller assigned is kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays false and the state is
                    ' still tracked as automatic.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment by the caller, true or false, pins the value so the Url setter
                ' leaves it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event DocumentoIngresoExport2Completed As DocumentoIngresoExport2CompletedEventHandler
        
        '''<remarks/>
        Public Event DocumentoSalidaExportCompleted As DocumentoSalidaExportCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidaDevolucionClienteCompleted As ValidaDevolucionClienteCompletedEventHandler
        
        '''<remarks/>
        Public Event MovimientoInternoExport2Completed As MovimientoInternoExport2CompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DocumentoIngresoExport2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DocumentoIngresoExport2() As String
            ' Invoke sends an empty argument list synchronously and returns the response parts;
            ' element 0 is the operation's return value.
            Dim results() As Object = Me.Invoke("DocumentoIngresoExport2", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DocumentoIngresoExport2Async()
            ' Delegates with no user state, so the Completed event reports UserState as Nothing.
            Me.DocumentoIngresoExport2Async(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DocumentoIngresoExport2Async(ByVal userState As Object)
            ' The delegate is built only on the first call and cached in its field.
            If (Me.DocumentoIngresoExport2OperationCompleted Is Nothing) Then
                Me.DocumentoIngresoExport2OperationCompleted = AddressOf Me.OnDocumentoIngresoExport2OperationCompleted
            End If
            ' InvokeAsync returns at once; when the request finishes, the cached callback receives
            ' an InvokeCompletedEventArgs carrying results, error, cancellation flag and
            ' userState.
            Me.InvokeAsync("DocumentoIngresoExport2", New Object(-1) {}, Me.DocumentoIngresoExport2OperationCompleted, userState)
        End Sub
        
        Private Sub OnDocumentoIngresoExport2OperationCompleted(ByVal arg As Object)
            ' DocumentoIngresoExport2CompletedEvent is the implicit backing field of the event;
            ' with no handler attached, the completion, including any error, is dropped.
            If (Not (Me.DocumentoIngresoExport2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results are passed on unread; the event args' Result property checks for failure
                ' before reading element 0.
                RaiseEvent DocumentoIngresoExport2Completed(Me, New DocumentoIngresoExport2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DocumentoSalidaExport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DocumentoSalidaExport() As String
            ' Same synchronous pattern: element 0 of the response is the string result.
            Dim results() As Object = Me.Invoke("DocumentoSalidaExport", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DocumentoSalidaExportAsync()
            Me.DocumentoSalidaExportAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DocumentoSalidaExportAsync(ByVal userState As Object)
            If (Me.DocumentoSalidaExportOperationCompleted Is Nothing) Then
                ' Lazily cached callback, as for the other operations.
                Me.DocumentoSalidaExportOperationCompleted = AddressOf Me.OnDocumentoSalidaExportOperationCompleted
            End If
            Me.InvokeAsync("DocumentoSalidaExport", New Object(-1) {}, Me.DocumentoSalidaExportOperationCompleted, userState)
        End Sub
        
        Private Sub OnDocumentoSalidaExportOperationCompleted(ByVal arg As Object)
            ' Without a handler for DocumentoSalidaExportCompleted, the outcome is discarded.
            If (Not (Me.DocumentoSalidaExportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DocumentoSalidaExportCompleted(Me, New DocumentoSalidaExportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidaDevolucionCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidaDevolucionCliente() As Boolean
            Dim results() As Object = Me.Invoke("ValidaDevolucionCliente", New Object(-1) {})
            ' The first response element is converted to the Boolean result.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidaDevolucionClienteAsync()
            Me.ValidaDevolucionClienteAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidaDevolucionClienteAsync(ByVal userState As Object)
            If (Me.ValidaDevolucionClienteOperationCompleted Is Nothing) Then
                ' Lazily cached callback, as for the other operations.
                Me.ValidaDevolucionClienteOperationCompleted = AddressOf Me.OnValidaDevolucionClienteOperationCompleted
            End If
            Me.InvokeAsync("ValidaDevolucionCliente", New Object(-1) {}, Me.ValidaDevolucionClienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidaDevolucionClienteOperationCompleted(ByVal arg As Object)
            ' Without a handler for ValidaDevolucionClienteCompleted, the outcome is discarded.
            If (Not (Me.ValidaDevolucionClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidaDevolucionClienteCompleted(Me, New ValidaDevolucionClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MovimientoInternoExport2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MovimientoInternoExport2() As String
            Dim results() As Object = Me.Invoke("MovimientoInternoExport2", New Object(-1) {})
            ' Same synchronous pattern: element 0 of the response is the string result.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MovimientoInternoExport2Async()
            Me.MovimientoInternoExport2Async(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MovimientoInternoExport2Async(ByVal userState As Object)
            If (Me.MovimientoInternoExport2OperationCompleted Is Nothing) Then
                ' Lazily cached callback, as for the other operations.
                Me.MovimientoInternoExport2OperationCompleted = AddressOf Me.OnMovimientoInternoExport2OperationCompleted
            End If
            Me.InvokeAsync("MovimientoInternoExport2", New Object(-1) {}, Me.MovimientoInternoExport2OperationCompleted, userState)
        End Sub
        
        Private Sub OnMovimientoInternoExport2OperationCompleted(ByVal arg As Object)
            ' Without a handler for MovimientoInternoExport2Completed, the outcome is discarded.
            If (Not (Me.MovimientoInternoExport2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MovimientoInternoExport2Completed(Me, New MovimientoInternoExport2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base cancellation, which matches a pending operation by the
            ' userState it was started with.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether url points at localhost on a port of 1024 or above; for example, a
        ''' localhost URL with port 8080 gives true, while an http localhost URL without a port uses
        ''' 80 and gives false, as does any other host.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Null input returns before reaching the Uri constructor.
                Return false
            End If
            ' A relative or malformed url makes the Uri constructor throw, so the exception
            ' surfaces from the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class DocumentoIngresoExport2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response parts taken from InvokeCompletedEventArgs; element 0 holds the string
        ''' result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws a TargetInvocationException wrapping the stored error if the call failed,
                ' or an InvalidOperationException if it was cancelled, before results are read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class DocumentoSalidaExportCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response parts; element 0 holds the string result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same check as above: a failed or cancelled call throws here instead of returning
                ' a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    
End Namespace
