Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Result of an asynchronous IngresoTR call, passed to the completion event.
''' DebuggerStepThrough makes the debugger step over these members.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class IngresoTRCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only code in this assembly builds these arguments. The array is stored as
    ''' passed, not copied.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As IngresoTRResponseType
        Get
            ' Throws before any result is read: InvalidOperationException when the call was
            ' cancelled, or a TargetInvocationException wrapping Error when the call failed.
            ' Check Cancelled and Error first to avoid the exception.
            Me.RaiseExceptionIfNecessary
            ' Only the first element of results is read, so the array must hold at least one
            ' item. A Nothing item comes back as Nothing, and an item of any other type throws
            ' InvalidCastException.
            Return CType(Me.results(0),IngresoTRResponseType)
        End Get
    End Property
End Class

Public Class InterfazMFGGenerica_Class
    
    ''' <summary>
    ''' WS-Addressing Action header. Root name and namespace must stay exact for the service to
    ''' match the header.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
     System.Xml.Serialization.XmlRootAttribute("Action", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
    Public Class ActionType
        Inherits System.Web.Services.Protocols.SoapHeader
        
        Private textField() As String
        
        ''' <summary>
        ''' XmlText on a string array maps each text node of the header to one entry. On write
        ''' the entries follow each other with no separator, so a value such as "urn:x" should
        ''' go in a single entry, not be split.
        ''' </summary>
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
    
    ''' <summary>
    ''' WS-Addressing RelatesTo header. It shares the text-array layout of the other addressing
    ''' headers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
     System.Xml.Serialization.XmlRootAttribute("RelatesTo", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
    Public Class RelatesToType
        Inherits System.Web.Services.Protocols.SoapHeader
        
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
     System.Xml.Serialization.XmlRootAttribute("ReferenceParameters", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
    Public Class ReferenceParametersType
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Plain Boolean with no matching Specified member, so the element is always written.
        ''' Leaving it unset sends false, not an absent element.
        ''' </summary>
        Private suppressResponseDetailField As Boolean
        
        ''' <summary>
        ''' This child goes in the common-services urn namespace while its parent header is in
        ''' the addressing namespace. Changing either namespace changes the XML the service
        ''' receives.
        ''' </summary>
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
    
    ''' <summary>
    ''' One message row returned by the service. There is no XmlRoot, so it is only read or
    ''' written as a child element of another type, in the common urn namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services:common")>  _
    Public Class Temp_err_msg
        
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
        
        ''' <summary>
        ''' IsNullable true writes a Nothing value as an empty element with xsi:nil="true"
        ''' instead of leaving it out. Reading a nil element gives Nothing back.
        ''' </summary>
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
        
        ''' <summary>
        ''' Kept as a string, so no date parsing happens here; callers must parse the text
        ''' themselves and handle Nothing.
        ''' </summary>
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
        ''' Each key is written as its own repeated tt_msg_keys element with no wrapper. A
        ''' Nothing array writes no element, and a Nothing entry is written as a nil element.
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
    ''' One qualifier, name and value triple from the service's context data. All three may come
    ''' back as Nothing.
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
    ''' WS-Addressing To header. It shares the text-array layout of the other addressing
    ''' headers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
     System.Xml.Serialization.XmlRootAttribute("To", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
    Public Class ToType
        Inherits System.Web.Services.Protocols.SoapHeader
        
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
    
    ''' <summary>
    ''' WS-Addressing MessageID header. It shares the text-array layout of the other addressing
    ''' headers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
     System.Xml.Serialization.XmlRootAttribute("MessageID", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
    Public Class MessageIDType
        Inherits System.Web.Services.Protocols.SoapHeader
        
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
    
    ''' <summary>
    ''' WS-Addressing ReplyTo header. Unlike the other addressing headers it carries a child
    ''' element, not text content.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
     System.Xml.Serialization.XmlRootAttribute("ReplyTo", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
    Public Class ReplyToType
        Inherits System.Web.Services.Protocols.SoapHeader
        
        Private addressField As String
        
        ''' <summary>
        ''' No XmlElement attribute, so it is written as an Address element in the addressing
        ''' namespace of the enclosing ReplyTo header.
        ''' </summary>
        Public Property Address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property
    End Class
End Class

''' <summary>
''' Maps to the same ReferenceParameters header XML as the type nested in
''' InterfazMFGGenerica_Class. The two are distinct .NET types, so an instance of one cannot be
''' assigned where the other is declared.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing"),  _
 System.Xml.Serialization.XmlRootAttribute("ReferenceParameters", [Namespace]:="http://www.w3.org/2005/08/addressing", IsNullable:=false)>  _
Public Class ReferenceParametersType
    Inherits System.Web.Services.Protocols.SoapHeader
    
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
