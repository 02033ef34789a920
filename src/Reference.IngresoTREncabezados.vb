' Generated SOAP client types for the IngresoTR operation: an event-args class that hands the
' result of an asynchronous call to its completion handler, and a set of SoapHeader subclasses for
' the WS-Addressing headers Action, RelatesTo, To, MessageID, ReplyTo and ReferenceParameters.
' XmlSerializer names each header element from the class's XmlRoot attribute and places it in the
' addressing namespace. The proxy builds the event args once the call finishes, and callers read
' Result from them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class IngresoTRCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw result array passed in when the asynchronous call completes; only index 0 is ever read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only code in this assembly can build it; the error, cancellation flag and user
    ''' state go to the base class, which governs whether Result can be read.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As IngresoTRResponseType
        Get
            ' Throws before any cast if the call failed or was cancelled, so a handler reading
            ' Result gets an exception rather than an empty value; check Error or Cancelled first.
            Me.RaiseExceptionIfNecessary
            ' The first array element is cast to the response type; an element of another type
            ' raises InvalidCastException, while Nothing passes through as Nothing.
            Return CType(Me.results(0),IngresoTRResponseType)
        End Get
    End Property
End Class


<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
 System.Xml.Serialization.XmlRootAttribute("Action", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
Public Class ActionType
    Inherits System.Web.Services.Protocols.SoapHeader
    
    ''' <summary>
    ''' Held as a string array, but because of XmlText the strings are written as the header
    ''' element's text content, not as repeated child elements.
    ''' </summary>
    Private textField() As String
    
    <System.Xml.Serialization.XmlTextAttribute()>  _
    Public Property Text() As String()
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
 System.Xml.Serialization.XmlRootAttribute("RelatesTo", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
Public Class RelatesToType
    Inherits System.Web.Services.Protocols.SoapHeader
    
    ''' <summary>
    ''' Same single-text-value shape as ActionType; only the XmlRoot name differs, and that name
    ''' alone decides which header element this becomes.
    ''' </summary>
    Private textField() As String
    
    <System.Xml.Serialization.XmlTextAttribute()>  _
    Public Property Text() As String()
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
 System.Xml.Serialization.XmlRootAttribute("To", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
Public Class ToType
    Inherits System.Web.Services.Protocols.SoapHeader
    
    ''' <summary>
    ''' Same text-content pattern as the other addressing headers; the element is named To by
    ''' XmlRoot.
    ''' </summary>
    Private textField() As String
    
    <System.Xml.Serialization.XmlTextAttribute()>  _
    Public Property Text() As String()
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
 System.Xml.Serialization.XmlRootAttribute("MessageID", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
Public Class MessageIDType
    Inherits System.Web.Services.Protocols.SoapHeader
    
    ''' <summary>
    ''' Same text-content pattern; the element is named MessageID by XmlRoot.
    ''' </summary>
    Private textField() As String
    
    <System.Xml.Serialization.XmlTextAttribute()>  _
    Public Property Text() As String()
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
 System.Xml.Serialization.XmlRootAttribute("ReplyTo", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
Public Class ReplyToType
    Inherits System.Web.Services.Protocols.SoapHeader
    
    ''' <summary>
    ''' Unlike the text-only headers, ReplyTo carries its value in an Address child element rather
    ''' than as the header's own text.
    ''' </summary>
    Private addressField As String
    
    Public Property Address() As String
        Get
            Return Me.addressField
        End Get
        Set
            Me.addressField = value
        End Set
    End Property
End Class

''' <summary>
''' WS-Addressing ReferenceParameters header. Its one child goes in the common-services urn
''' namespace while the header is in the addressing namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
 System.Xml.Serialization.XmlRootAttribute("ReferenceParameters", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
Public Class ReferenceParametersType
    Inherits System.Web.Services.Protocols.SoapHeader
    
    ''' <summary>
    ''' A Boolean with no matching Specified member, so XmlSerializer always writes this element
    ''' when the header is attached; leaving it unset sends an explicit false rather than omitting
    ''' it.
    ''' </summary>
    Private suppressResponseDetailField As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common")>  _
    Public Property suppressResponseDetail() As Boolean
        Get
            Return Me.suppressResponseDetailField
        End Get
        Set
            Me.suppressResponseDetailField = value
        End Set
    End Property
End Class
