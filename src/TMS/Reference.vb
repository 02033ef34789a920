' Wraps a remote SOAP service as a client proxy with one synchronous and two asynchronous entry
' points for each remote operation, all sent to the same endpoint URL. The constructor reads that
' URL from application settings and decides whether default Windows credentials are switched on.
' The shadowed Url and UseDefaultCredentials properties share the
' useDefaultCredentialsSetExplicitly flag, so the automatic credential choice is undone only while
' the caller has not set it. Synchronous methods call Invoke and copy the ordered results back
' into return values and ByRef arguments. Asynchronous methods call InvokeAsync with a cached
' callback, and that callback turns the outcome into a typed Completed event.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TMS
    
    ''' <summary>
    ''' The binding attribute ties every SoapDocumentMethod below to the named SOAP binding and
    ''' namespace. XmlInclude tells the XML serializer that ErrorGenerica_Class may appear in
    ''' messages where a base or Object type is declared, so instances of it can be written and read
    ''' without being named in a method signature.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ActualizaBitacoraSoap", [Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ErrorGenerica_Class))>  _
    Public Class ActualizaBitacora
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these nine delegate fields caches the completion callback for one operation. An
        ''' Async overload creates it on its first use and reuses it afterwards, so repeated calls
        ''' do not allocate a new delegate each time.
        ''' </summary>
        Private CallActualizaBitacoraOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AgregaDocumentosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegresaEsquemaFacturacionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private calculaMontoFacturarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActualizaDetalleDocumentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private regresaInOutOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AgregaDestinoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegresaLocalidadOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GenerarBitacoraOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the credential setting came from a caller rather than from the
        ''' constructor's local-endpoint rule. The Url setter reads it to decide whether it may
        ''' switch credentials off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter below, not only the base property.
            ' While the base URL is still unset that setter's local check returns False, so it
            ' only stores the value.
            Me.Url = My.MySettings.Default.LORSANIX_TMS_ActualizaBitacora
            ' For an endpoint on localhost with port 1024 or higher, the proxy sends the current
            ' user's credentials automatically. The flag is reset afterwards because the
            ' UseDefaultCredentials setter has just set it to True, and this choice must stay
            ' undoable by a later Url change.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint, the flag is marked explicit so the Url setter will never
                ' clear credentials the caller later enables.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Hides the base Url so that moving away from a local endpoint can reverse the automatic
        ''' credential choice made in the constructor.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Hides the base property so that any assignment, including the constructor's, marks the
        ''' setting as explicit. The constructor resets the flag right after its own assignment.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event CallActualizaBitacoraCompleted As CallActualizaBitacoraCompletedEventHandler
        
        '''<remarks/>
        Public Event AgregaDocumentosCompleted As AgregaDocumentosCompletedEventHandler
        
        '''<remarks/>
        Public Event RegresaEsquemaFacturacionCompleted As RegresaEsquemaFacturacionCompletedEventHandler
        
        '''<remarks/>
        Public Event calculaMontoFacturarCompleted As calculaMontoFacturarCompletedEventHandler
        
        '''<remarks/>
        Public Event ActualizaDetalleDocumentoCompleted As ActualizaDetalleDocumentoCompletedEventHandler
        
        '''<remarks/>
        Public Event regresaInOutCompleted As regresaInOutCompletedEventHandler
        
        '''<remarks/>
        Public Event AgregaDestinoCompleted As AgregaDestinoCompletedEventHandler
        
        '''<remarks/>
        Public Event RegresaLocalidadCompleted As RegresaLocalidadCompletedEventHandler
        
        '''<remarks/>
        Public Event GenerarBitacoraCompleted As GenerarBitacoraCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActualizaBitacora", RequestElementName:="ActualizaBitacora", RequestNamespace:="http://tempuri.org/", ResponseElementName:="ActualizaBitacoraResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CallActualizaBitacora(ByRef param As ParametrosBitacora_Class)
            ' Invoke sends the SOAP request named by the method and blocks until the reply
            ' arrives. This operation has no return value, so results(0) holds the server's
            ' returned copy of the ByRef parameter.
            Dim results() As Object = Me.Invoke("CallActualizaBitacora", New Object() {param})
            ' Replaces the caller's variable with the object deserialized from the response, so
            ' later changes to the old instance do not reach the caller.
            param = CType(results(0),ParametrosBitacora_Class)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CallActualizaBitacoraAsync(ByVal param As ParametrosBitacora_Class)
            ' Passes Nothing as userState. CancelAsync can only target a call by its userState, so
            ' a call started this way cannot be told apart from other calls with a Nothing state.
            Me.CallActualizaBitacoraAsync(param, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CallActualizaBitacoraAsync(ByVal param As ParametrosBitacora_Class, ByVal userState As Object)
            ' The callback is created on first use and kept in its field. Each later call on this
            ' proxy passes the same delegate.
            If (Me.CallActualizaBitacoraOperationCompleted Is Nothing) Then
                Me.CallActualizaBitacoraOperationCompleted = AddressOf Me.OnCallActualizaBitacoraOperationCompleted
            End If
            ' Returns at once. The base class runs the request in the background and later calls
            ' the cached callback on the context captured when the call started, passing userState
            ' through unchanged.
            Me.InvokeAsync("CallActualizaBitacora", New Object() {param}, Me.CallActualizaBitacoraOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the InvokeCompletedEventArgs that the base class builds when a request
        ''' finishes, fails or is cancelled, and repackages them into the typed event arguments for
        ''' this operation.
        ''' </summary>
        Private Sub OnCallActualizaBitacoraOperationCompleted(ByVal arg As Object)
            ' CallActualizaBitacoraCompletedEvent is the backing delegate field the language
            ' creates for the event. When no handler is attached, the result, including any error,
            ' is dropped without notice.
            If (Not (Me.CallActualizaBitacoraCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CallActualizaBitacoraCompleted(Me, New CallActualizaBitacoraCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AgregaDocumentos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AgregaDocumentos(ByRef _ListaDocumentos() As Documento_Class, ByRef _IDDocumento As String) As String
            ' The response array puts the return value first and then the ByRef arguments in
            ' declaration order. For this call, results(0) is the returned string, results(1) the
            ' document array and results(2) the ID string.
            Dim results() As Object = Me.Invoke("AgregaDocumentos", New Object() {_ListaDocumentos, _IDDocumento})
            ' Both ByRef arguments are overwritten with the server's values, so the caller's array
            ' reference and ID change after the call even when the server returns them unchanged.
            _ListaDocumentos = CType(results(1),Documento_Class())
            _IDDocumento = CType(results(2),String)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AgregaDocumentosAsync(ByVal _ListaDocumentos() As Documento_Class, ByVal _IDDocumento As String)
            Me.AgregaDocumentosAsync(_ListaDocumentos, _IDDocumento, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AgregaDocumentosAsync(ByVal _ListaDocumentos() As Documento_Class, ByVal _IDDocumento As String, ByVal userState As Object)
            If (Me.AgregaDocumentosOperationCompleted Is Nothing) Then
                Me.AgregaDocumentosOperationCompleted = AddressOf Me.OnAgregaDocumentosOperationCompleted
            End If
            ' Arguments are packed in the same order as the synchronous call. Any values the
            ' server sends back for them reach the caller only through the Completed event's
            ' arguments, because these parameters are ByVal.
            Me.InvokeAsync("AgregaDocumentos", New Object() {_ListaDocumentos, _IDDocumento}, Me.AgregaDocumentosOperationCompleted, userState)
        End Sub
        
        Private Sub OnAgregaDocumentosOperationCompleted(ByVal arg As Object)
            If (Not (Me.AgregaDocumentosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AgregaDocumentosCompleted(Me, New AgregaDocumentosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegresaEsquemaFacturacion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegresaEsquemaFacturacion(ByVal _IDClienteRemitente As String) As System.Data.DataSet
            ' The DataSet is deserialized from the response, schema included, and cast without any
            ' check. A Nothing in the response yields Nothing here.
            Dim results() As Object = Me.Invoke("RegresaEsquemaFacturacion", New Object() {_IDClienteRemitente})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RegresaEsquemaFacturacionAsync(ByVal _IDClienteRemitente As String)
            Me.RegresaEsquemaFacturacionAsync(_IDClienteRemitente, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RegresaEsquemaFacturacionAsync(ByVal _IDClienteRemitente As String, ByVal userState As Object)
            If (Me.RegresaEsquemaFacturacionOperationCompleted Is Nothing) Then
                Me.RegresaEsquemaFacturacionOperationCompleted = AddressOf Me.OnRegresaEsquemaFacturacionOperationCompleted
            End If
            Me.InvokeAsync("RegresaEsquemaFacturacion", New Object() {_IDClienteRemitente}, Me.RegresaEsquemaFacturacionOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegresaEsquemaFacturacionOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegresaEsquemaFacturacionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegresaEsquemaFacturacionCompleted(Me, New RegresaEsquemaFacturacionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/calculaMontoFacturar", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function calculaMontoFacturar(ByRef _listaDoc() As Documento_Class) As Double
            ' The Double result is at index 0 and the returned document array at index 1. The
            ' caller's array variable is then replaced with the returned array.
            Dim results() As Object = Me.Invoke("calculaMontoFacturar", New Object() {_listaDoc})
            _listaDoc = CType(results(1),Documento_Class())
            ' CType unboxes the Double. A missing result would throw here instead of giving zero.
            Return CType(results(0),Double)
        End Function
        
        '''<remarks/>
        Public Overloads Sub calculaMontoFacturarAsync(ByVal _listaDoc() As Documento_Class)
            Me.calculaMontoFacturarAsync(_listaDoc, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub calculaMontoFacturarAsync(ByVal _listaDoc() As Documento_Class, ByVal userState As Object)
            If (Me.calculaMontoFacturarOperationCompleted Is Nothing) Then
                Me.calculaMontoFacturarOperationCompleted = AddressOf Me.OncalculaMontoFacturarOperationCompleted
            End If
            Me.InvokeAsync("calculaMontoFacturar", New Object() {_listaDoc}, Me.calculaMontoFacturarOperationCompleted, userState)
        End Sub
        
        Private Sub OncalculaMontoFacturarOperationCompleted(ByVal arg As Object)
            If (Not (Me.calculaMontoFacturarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent calculaMontoFacturarCompleted(Me, New calculaMontoFacturarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActualizaDetalleDocumento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ActualizaDetalleDocumento(ByVal _listaDetalle() As DetalleDocumento_Class)
            ' The operation has no return value and no ByRef arguments, so the response array is
            ' not read. A SOAP fault still surfaces as an exception from Invoke.
            Me.Invoke("ActualizaDetalleDocumento", New Object() {_listaDetalle})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActualizaDetalleDocumentoAsync(ByVal _listaDetalle() As DetalleDocumento_Class)
            Me.ActualizaDetalleDocumentoAsync(_listaDetalle, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActualizaDetalleDocumentoAsync(ByVal _listaDetalle() As DetalleDocumento_Class, ByVal userState As Object)
            If (Me.ActualizaDetalleDocumentoOperationCompleted Is Nothing) Then
                Me.ActualizaDetalleDocumentoOperationCompleted = AddressOf Me.OnActualizaDetalleDocumentoOperationCompleted
            End If
            Me.InvokeAsync("ActualizaDetalleDocumento", New Object() {_listaDetalle}, Me.ActualizaDetalleDocumentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnActualizaDetalleDocumentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActualizaDetalleDocumentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no result to carry, the event uses the plain AsyncCompletedEventArgs, so
                ' handlers see only Error, Cancelled and UserState.
                RaiseEvent ActualizaDetalleDocumentoCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/regresaInOut", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function regresaInOut(ByVal IDClienteRemitente As String) As String
            ' Returns the single string from the response, which may be Nothing if the service
            ' returns no value.
            Dim results() As Object = Me.Invoke("regresaInOut", New Object() {IDClienteRemitente})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub regresaInOutAsync(ByVal IDClienteRemitente As String)
            Me.regresaInOutAsync(IDClienteRemitente, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub regresaInOutAsync(ByVal IDClienteRemitente As String, ByVal userState As Object)
            If (Me.regresaInOutOperationCompleted Is Nothing) Then
                Me.regresaInOutOperationCompleted = AddressOf Me.OnregresaInOutOperationCompleted
            End If
            Me.InvokeAsync("regresaInOut", New Object() {IDClienteRemitente}, Me.regresaInOutOperationCompleted, userState)
        End Sub
        
        Private Sub OnregresaInOutOperationCompleted(ByVal arg As Object)
            If (Not (Me.regresaInOutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent regresaInOutCompleted(Me, New regresaInOutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AgregaDestino", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AgregaDestino(ByVal _listaDestino() As Destinatario_Class) As Boolean
            ' The Boolean is unboxed from results(0). The list is passed ByVal, so any server-side
            ' changes to the array are not copied back.
            Dim results() As Object = Me.Invoke("AgregaDestino", New Object() {_listaDestino})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AgregaDestinoAsync(ByVal _listaDestino() As Destinatario_Class)
            Me.AgregaDestinoAsync(_listaDestino, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AgregaDestinoAsync(ByVal _listaDestino() As Destinatario_Class, ByVal userState As Object)
            If (Me.AgregaDestinoOperationCompleted Is Nothing) Then
                Me.AgregaDestinoOperationCompleted = AddressOf Me.OnAgregaDestinoOperationCompleted
            End If
            Me.InvokeAsync("AgregaDestino", New Object() {_listaDestino}, Me.AgregaDestinoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAgregaDestinoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AgregaDestinoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AgregaDestinoCompleted(Me, New AgregaDestinoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegresaLocalidad", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegresaLocalidad(ByVal _IDDestinatario As String) As String
            ' Sends one ID string and returns the single string the service gives back.
            Dim results() As Object = Me.Invoke("RegresaLocalidad", New Object() {_IDDestinatario})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RegresaLocalidadAsync(ByVal _IDDestinatario As String)
            Me.RegresaLocalidadAsync(_IDDestinatario, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RegresaLocalidadAsync(ByVal _IDDestinatario As String, ByVal userState As Object)
            If (Me.RegresaLocalidadOperationCompleted Is Nothing) Then
                Me.RegresaLocalidadOperationCompleted = AddressOf Me.OnRegresaLocalidadOperationCompleted
            End If
            Me.InvokeAsync("RegresaLocalidad", New Object() {_IDDestinatario}, Me.RegresaLocalidadOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegresaLocalidadOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegresaLocalidadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegresaLocalidadCompleted(Me, New RegresaLocalidadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GenerarBitacora", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerarBitacora(ByVal _ListaDocumento() As Documento_Class, ByVal _IDDocumento As String) As String
            ' Unlike AgregaDocumentos, both arguments here are ByVal and only results(0) is read,
            ' so the caller's array and ID always stay as they were passed in.
            Dim results() As Object = Me.Invoke("GenerarBitacora", New Object() {_ListaDocumento, _IDDocumento})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GenerarBitacoraAsync(ByVal _ListaDocumento() As Documento_Class, ByVal _IDDocumento As String)
            Me.GenerarBitacoraAsync(_ListaDocumento, _IDDocumento, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GenerarBitacoraAsync(ByVal _ListaDocumento() As Documento_Class, ByVal _IDDocumento As String, ByVal userState As Object)
            If (Me.GenerarBitacoraOperationCompleted Is Nothing) Then
                Me.GenerarBitacoraOperationCompleted = AddressOf Me.OnGenerarBitacoraOperationCompleted
            End If
            ' Uses the same argument order as the synchronous call. Only the string result reaches
            ' the GenerarBitacoraCompleted handlers.
            Me.InvokeAsync("GenerarBitacora", New Object() {_ListaDocumento, _IDDocumento}, Me.GenerarBitacoraOperationCompleted, userState)
        End Sub
        
        Private Sub OnGenerarBitacoraOperationCompleted(ByVal arg As Object)
            If (Not (Me.GenerarBitacoraCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GenerarBitacoraCompleted(Me, New GenerarBitacoraCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call that was started with this same userState
            ' object. Calls started with another state keep running, and a cancelled call still
            ' raises its Completed event with Cancelled set.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Tells whether a URL points to a service on this machine by host name. It returns True
        ''' only for the host localhost in any letter case on port 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False before parsing, so an unset URL never counts as local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A string that cannot be parsed as an absolute URI makes the Uri constructor throw
            ' UriFormatException, and the exception is not caught here.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
