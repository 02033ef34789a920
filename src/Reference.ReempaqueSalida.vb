' Defines the XML shapes for a SOAP work-order service and a client class, ReempaqueSalida_Class,
' that sends an IssueWorkOrderComponentType and returns the decoded
' IssueWorkOrderComponentResponseType. XmlSerializer turns each public property into an element in
' declaration order, so moving a property changes the order of the XML on the wire. The
' XmlElement, XmlArray, XmlArrayItem and XmlIgnore attributes set element names, decide between
' nil output and omission, and choose between wrapped and flattened lists. A Nullable value paired
' with an XmlIgnore'd Specified Boolean is written only while that flag is True, and the flag is
' set again when a response is read. The client offers the call as a blocking method, a Begin/End
' pair and an event-based Async method, and carries SOAP headers through its six header
' properties.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' One receipt record, carried as an item of ReceiveWorkOrderType.dsWorkOrderReceipt. XmlType puts
''' its child elements in the service namespace, so property names must match that schema exactly.
''' Serializable lets the field values also go through binary serialization.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class WorkOrderReceiptType
    
    ''' <summary>
    ''' operation is marked IsNullable false, so a Nothing value drops the operation element from
    ''' the XML entirely instead of sending it as nil.
    ''' </summary>
    Private operationField As String
    
    ''' <summary>
    ''' woNbr is marked IsNullable true, so a Nothing value is still written, as an empty element
    ''' carrying xsi:nil="true", and the element is never absent.
    ''' </summary>
    Private woNbrField As String
    
    ''' <summary>
    ''' Same nil rule as woNbr: Nothing becomes an xsi:nil element.
    ''' </summary>
    Private woLotField As String
    
    ''' <summary>
    ''' IsNullable false: the element is left out when this is Nothing.
    ''' </summary>
    Private currWkctrField As String
    
    ''' <summary>
    ''' IsNullable false: the element is left out when this is Nothing.
    ''' </summary>
    Private currMchField As String
    
    ''' <summary>
    ''' yn has no public Specified property, so the serializer always writes it: true or false when
    ''' set, or a nil element when Nothing.
    ''' </summary>
    Private ynField As System.Nullable(Of Boolean)
    
    Private ynFieldSpecified As Boolean
    
    ''' <summary>
    ''' lotserialQty has no public Specified property, so it is always written, as a nil element
    ''' when Nothing.
    ''' </summary>
    Private lotserialQtyField As System.Nullable(Of Decimal)
    
    Private lotserialQtyFieldSpecified As Boolean
    
    ''' <summary>
    ''' um is IsNullable false and is omitted when Nothing.
    ''' </summary>
    Private umField As String
    
    ''' <summary>
    ''' conv is written only while convSpecified is True. For example, conv = 2.5 with convSpecified
    ''' False sends no conv element, and the same value with the flag True sends
    ''' &lt;conv&gt;2.5&lt;/conv&gt;. A flag of True with conv Nothing sends a nil element.
    ''' </summary>
    Private convField As System.Nullable(Of Decimal)
    
    ''' <summary>
    ''' Backs convSpecified. Reading a response that contains conv sets it to True.
    ''' </summary>
    Private convFieldSpecified As Boolean
    
    ''' <summary>
    ''' Follows the same pattern as conv: sent only when rejectQtySpecified is True, and nil if the
    ''' value is Nothing at that time.
    ''' </summary>
    Private rejectQtyField As System.Nullable(Of Decimal)
    
    Private rejectQtyFieldSpecified As Boolean
    
    ''' <summary>
    ''' IsNullable false: rejectUm is omitted when Nothing.
    ''' </summary>
    Private rejectUmField As String
    
    ''' <summary>
    ''' Sent only when rejectConvSpecified is True, like conv.
    ''' </summary>
    Private rejectConvField As System.Nullable(Of Decimal)
    
    Private rejectConvFieldSpecified As Boolean
    
    ''' <summary>
    ''' site, location, lotserial and lotref are IsNullable true, so each is written as nil when
    ''' Nothing rather than left out.
    ''' </summary>
    Private siteField As String
    
    Private locationField As String
    
    Private lotserialField As String
    
    Private lotrefField As String
    
    ''' <summary>
    ''' Sent only when multiEntrySpecified is True. Setting multiEntry alone does not put it in the
    ''' XML.
    ''' </summary>
    Private multiEntryField As System.Nullable(Of Boolean)
    
    Private multiEntryFieldSpecified As Boolean
    
    ''' <summary>
    ''' Sent only when chgAttrSpecified is True.
    ''' </summary>
    Private chgAttrField As System.Nullable(Of Boolean)
    
    Private chgAttrFieldSpecified As Boolean
    
    ''' <summary>
    ''' Decimal sent only when chgAssaySpecified is True. When it is sent while Nothing, the element
    ''' is nil.
    ''' </summary>
    Private chgAssayField As System.Nullable(Of Decimal)
    
    Private chgAssayFieldSpecified As Boolean
    
    ''' <summary>
    ''' Sent only when assayActvSpecified is True.
    ''' </summary>
    Private assayActvField As System.Nullable(Of Boolean)
    
    Private assayActvFieldSpecified As Boolean
    
    ''' <summary>
    ''' IsNullable false: chgGrade is omitted when Nothing.
    ''' </summary>
    Private chgGradeField As String
    
    ''' <summary>
    ''' Sent only when gradeActvSpecified is True.
    ''' </summary>
    Private gradeActvField As System.Nullable(Of Boolean)
    
    Private gradeActvFieldSpecified As Boolean
    
    ''' <summary>
    ''' The DataType "date" setting makes the serializer write only the calendar day, so any time
    ''' part is dropped. A value read back carries a midnight time. The element is sent only when
    ''' chgExpireSpecified is True.
    ''' </summary>
    Private chgExpireField As System.Nullable(Of Date)
    
    Private chgExpireFieldSpecified As Boolean
    
    ''' <summary>
    ''' Sent only when expireActvSpecified is True.
    ''' </summary>
    Private expireActvField As System.Nullable(Of Boolean)
    
    Private expireActvFieldSpecified As Boolean
    
    ''' <summary>
    ''' IsNullable false: chgStatus is omitted when Nothing.
    ''' </summary>
    Private chgStatusField As String
    
    ''' <summary>
    ''' Sent only when statusActvSpecified is True.
    ''' </summary>
    Private statusActvField As System.Nullable(Of Boolean)
    
    Private statusActvFieldSpecified As Boolean
    
    ''' <summary>
    ''' Sent only when resetattrSpecified is True.
    ''' </summary>
    Private resetattrField As System.Nullable(Of Boolean)
    
    Private resetattrFieldSpecified As Boolean
    
    ''' <summary>
    ''' IsNullable true: rmks is written as nil when Nothing.
    ''' </summary>
    Private rmksField As String
    
    ''' <summary>
    ''' effDate has no public Specified property, so it is always written: as a day-only date when
    ''' set, or as nil when Nothing.
    ''' </summary>
    Private effDateField As System.Nullable(Of Date)
    
    Private effDateFieldSpecified As Boolean
    
    ''' <summary>
    ''' closeWo, yn1 and yn2 have no public Specified property, so each is always written, as nil
    ''' when Nothing.
    ''' </summary>
    Private closeWoField As System.Nullable(Of Boolean)
    
    Private closeWoFieldSpecified As Boolean
    
    Private yn1Field As System.Nullable(Of Boolean)
    
    Private yn1FieldSpecified As Boolean
    
    Private yn2Field As System.Nullable(Of Boolean)
    
    Private yn2FieldSpecified As Boolean
    
    ''' <summary>
    ''' yn3, unlike yn1 and yn2, is sent only when yn3Specified is True.
    ''' </summary>
    Private yn3Field As System.Nullable(Of Boolean)
    
    Private yn3FieldSpecified As Boolean
    
    ''' <summary>
    ''' XmlElement on an array flattens it: each item becomes a repeated lotSerialDetail element
    ''' directly inside workOrderReceipt, with no wrapper. A Nothing or empty array writes no
    ''' elements.
    ''' </summary>
    Private lotSerialDetailField() As LotSerialDetailType
    
    ''' <summary>
    ''' Flattened the same way as lotSerialDetail: one receiptDetail element per item.
    ''' </summary>
    Private receiptDetailField() As ReceiptDetailType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=false)>  _
    Public Property operation() As String
        Get
            ' The accessors do no checks. Any value, including Nothing, goes straight to the
            ' serializer, and the attributes alone decide whether it appears.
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
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=false)>  _
    Public Property currWkctr() As String
        Get
            Return Me.currWkctrField
        End Get
        Set
            Me.currWkctrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=false)>  _
    Public Property currMch() As String
        Get
            Return Me.currMchField
        End Get
        Set
            Me.currMchField = value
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
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserialQty() As System.Nullable(Of Decimal)
        Get
            Return Me.lotserialQtyField
        End Get
        Set
            Me.lotserialQtyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=false)>  _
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
            ' Carries XmlIgnore, so it never appears in the XML. It only controls whether conv is
            ' written, and the serializer sets it when conv is read.
            Return Me.convFieldSpecified
        End Get
        Set
            Me.convFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rejectQty() As System.Nullable(Of Decimal)
        Get
            Return Me.rejectQtyField
        End Get
        Set
            Me.rejectQtyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property rejectQtySpecified() As Boolean
        Get
            Return Me.rejectQtyFieldSpecified
        End Get
        Set
            Me.rejectQtyFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=false)>  _
    Public Property rejectUm() As String
        Get
            Return Me.rejectUmField
        End Get
        Set
            Me.rejectUmField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property rejectConv() As System.Nullable(Of Decimal)
        Get
            Return Me.rejectConvField
        End Get
        Set
            Me.rejectConvField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property rejectConvSpecified() As Boolean
        Get
            Return Me.rejectConvFieldSpecified
        End Get
        Set
            Me.rejectConvFieldSpecified = value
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
    Public Property chgAttr() As System.Nullable(Of Boolean)
        Get
            Return Me.chgAttrField
        End Get
        Set
            Me.chgAttrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property chgAttrSpecified() As Boolean
        Get
            Return Me.chgAttrFieldSpecified
        End Get
        Set
            Me.chgAttrFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property chgAssay() As System.Nullable(Of Decimal)
        Get
            Return Me.chgAssayField
        End Get
        Set
            Me.chgAssayField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property chgAssaySpecified() As Boolean
        Get
            Return Me.chgAssayFieldSpecified
        End Get
        Set
            Me.chgAssayFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property assayActv() As System.Nullable(Of Boolean)
        Get
            Return Me.assayActvField
        End Get
        Set
            Me.assayActvField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property assayActvSpecified() As Boolean
        Get
            Return Me.assayActvFieldSpecified
        End Get
        Set
            Me.assayActvFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=false)>  _
    Public Property chgGrade() As String
        Get
            Return Me.chgGradeField
        End Get
        Set
            Me.chgGradeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property gradeActv() As System.Nullable(Of Boolean)
        Get
            Return Me.gradeActvField
        End Get
        Set
            Me.gradeActvField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property gradeActvSpecified() As Boolean
        Get
            Return Me.gradeActvFieldSpecified
        End Get
        Set
            Me.gradeActvFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, DataType:="date")>  _
    Public Property chgExpire() As System.Nullable(Of Date)
        Get
            Return Me.chgExpireField
        End Get
        Set
            Me.chgExpireField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property chgExpireSpecified() As Boolean
        Get
            Return Me.chgExpireFieldSpecified
        End Get
        Set
            Me.chgExpireFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property expireActv() As System.Nullable(Of Boolean)
        Get
            Return Me.expireActvField
        End Get
        Set
            Me.expireActvField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property expireActvSpecified() As Boolean
        Get
            Return Me.expireActvFieldSpecified
        End Get
        Set
            Me.expireActvFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=false)>  _
    Public Property chgStatus() As String
        Get
            Return Me.chgStatusField
        End Get
        Set
            Me.chgStatusField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property statusActv() As System.Nullable(Of Boolean)
        Get
            Return Me.statusActvField
        End Get
        Set
            Me.statusActvField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property statusActvSpecified() As Boolean
        Get
            Return Me.statusActvFieldSpecified
        End Get
        Set
            Me.statusActvFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property resetattr() As System.Nullable(Of Boolean)
        Get
            Return Me.resetattrField
        End Get
        Set
            Me.resetattrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property resetattrSpecified() As Boolean
        Get
            Return Me.resetattrFieldSpecified
        End Get
        Set
            Me.resetattrFieldSpecified = value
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
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, DataType:="date")>  _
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
    Public Property closeWo() As System.Nullable(Of Boolean)
        Get
            Return Me.closeWoField
        End Get
        Set
            Me.closeWoField = value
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
    <System.Xml.Serialization.XmlElementAttribute("lotSerialDetail")>  _
    Public Property lotSerialDetail() As LotSerialDetailType()
        Get
            ' Returns the stored array reference, so changes a caller makes to its items are
            ' picked up by the next serialization.
            Return Me.lotSerialDetailField
        End Get
        Set
            Me.lotSerialDetailField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("receiptDetail")>  _
    Public Property receiptDetail() As ReceiptDetailType()
        Get
            Return Me.receiptDetailField
        End Get
        Set
            Me.receiptDetailField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ReceiveWorkOrderType
    
    ''' <summary>
    ''' XmlArray creates one dsSessionContext wrapper in the common namespace with a ttContext child
    ''' per item. Nothing items are skipped, and a Nothing array leaves the wrapper out.
    ''' </summary>
    Private dsSessionContextField() As TtContext
    
    ''' <summary>
    ''' No XmlArray attribute, so the wrapper is named dsWorkOrderReceipt in the type's own
    ''' namespace, with one workOrderReceipt child per item.
    ''' </summary>
    Private dsWorkOrderReceiptField() As WorkOrderReceiptType
    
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
    <System.Xml.Serialization.XmlArrayItemAttribute("workOrderReceipt", IsNullable:=false)>  _
    Public Property dsWorkOrderReceipt() As WorkOrderReceiptType()
        Get
            Return Me.dsWorkOrderReceiptField
        End Get
        Set
            Me.dsWorkOrderReceiptField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class receiveWorkOrderCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Return values decoded from the completed call. Index 0 holds the operation's response
    ''' object.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Passes the error, the cancel flag and userState to AsyncCompletedEventArgs, which Result
    ''' later checks before it touches results.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As ReceiveWorkOrderResponseType
        Get
            ' Throws before any cast when the call failed or was cancelled. The base wraps the
            ' stored error in a TargetInvocationException, or raises InvalidOperationException on
            ' cancellation. Check Error and Cancelled first, or read Result inside a Try.
            Me.RaiseExceptionIfNecessary
            ' Casts the first decoded value. The cast fails if results holds an object of another
            ' type.
            Return CType(Me.results(0),ReceiveWorkOrderResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ReempaqueSalida_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Action header. It is sent with the request and overwritten from the response (InOut).
    ''' </summary>
    Private actionField As ActionType
    
    ''' <summary>
    ''' To header, InOut: sent with the request and replaced by the value in the response.
    ''' </summary>
    Private toField As ToType
    
    ''' <summary>
    ''' MessageID header, InOut like To.
    ''' </summary>
    Private messageIDField As MessageIDType
    
    ''' <summary>
    ''' ReferenceParameters header. No Direction is given, so the default In applies: it is sent but
    ''' never updated from the response.
    ''' </summary>
    Private referenceParametersField As ReferenceParametersType
    
    ''' <summary>
    ''' ReplyTo header, In only: sent with the request, not read back.
    ''' </summary>
    Private replyToField As ReplyToType
    
    ''' <summary>
    ''' RelatesTo header, Out only: never sent, and filled from the response of each call.
    ''' </summary>
    Private relatesToField As RelatesToType
    
    ''' <summary>
    ''' Completion callback for InvokeAsync. It is created once on first use and then reused for
    ''' every async call on this instance.
    ''' </summary>
    Private issueWorkOrderComponentOperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        ' Sets up the SoapHttpClientProtocol plumbing before Url is assigned.
        MyBase.New()
        ' Url comes from General_ModuleWS._LeerConfiguracion with the argument "Url" whenever an
        ' instance is created. Each call posts to whatever Url holds at that moment, so a caller
        ' may change it afterwards.
        Me.Url = General_ModuleWS._LeerConfiguracion("Url")
    End Sub
    
    '''<remarks/>
    Public Property Action() As ActionType
        Get
            ' The SoapHeader attributes on issueWorkOrderComponent find this property by its name
            ' "Action". Renaming any header property without updating its attribute breaks the
            ' header mapping.
            Return Me.actionField
        End Get
        Set
            Me.actionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property [To]() As ToType
        Get
            ' Bound by name to the "To" SoapHeader attribute. The brackets are needed because To
            ' is a Visual Basic keyword.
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
            ' Read this after a call returns to get the RelatesTo header the service sent back.
            Return Me.relatesToField
        End Get
        Set
            Me.relatesToField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Event issueWorkOrderComponentCompleted As issueWorkOrderComponentCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function issueWorkOrderComponent(<System.Xml.Serialization.XmlElementAttribute("issueWorkOrderComponent", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal issueWorkOrderComponent1 As IssueWorkOrderComponentType) As <System.Xml.Serialization.XmlElementAttribute("issueWorkOrderComponentResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> IssueWorkOrderComponentResponseType
        ' Invoke serializes the argument as the bare body element issueWorkOrderComponent, adds
        ' the header properties and posts to Url, blocking until the reply arrives. A SOAP fault
        ' surfaces as a SoapException and a transport failure as a WebException.
        Dim results() As Object = Me.Invoke("issueWorkOrderComponent", New Object() {issueWorkOrderComponent1})
        ' With the Bare parameter style, the single response body element becomes results(0),
        ' which is then cast to the response type.
        Return CType(results(0),IssueWorkOrderComponentResponseType)
    End Function
    
    '''<remarks/>
    Public Function BeginissueWorkOrderComponent(ByVal issueWorkOrderComponent1 As IssueWorkOrderComponentType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking. Pass the returned IAsyncResult to
        ' EndissueWorkOrderComponent to collect the response.
        Return Me.BeginInvoke("issueWorkOrderComponent", New Object() {issueWorkOrderComponent1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndissueWorkOrderComponent(ByVal asyncResult As System.IAsyncResult) As IssueWorkOrderComponentResponseType
        ' EndInvoke waits if the call has not finished and rethrows any fault or transport error
        ' raised during it.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),IssueWorkOrderComponentResponseType)
    End Function
    
    '''<remarks/>
    Public Overloads Sub issueWorkOrderComponentAsync(ByVal issueWorkOrderComponent1 As IssueWorkOrderComponentType)
        ' Convenience overload that passes Nothing as userState. CancelAsync can then target the
        ' call only by that same Nothing state.
        Me.issueWorkOrderComponentAsync(issueWorkOrderComponent1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub issueWorkOrderComponentAsync(ByVal issueWorkOrderComponent1 As IssueWorkOrderComponentType, ByVal userState As Object)
        ' Creates the delegate lazily, so repeated async calls share one callback instead of
        ' allocating a new one each time.
        If (Me.issueWorkOrderComponentOperationCompleted Is Nothing) Then
            Me.issueWorkOrderComponentOperationCompleted = AddressOf Me.OnissueWorkOrderComponentOperationCompleted
        End If
        ' Returns at once. The completion callback is posted through the SynchronizationContext
        ' captured at call time, so in a UI application the event runs on the thread that started
        ' the call.
        Me.InvokeAsync("issueWorkOrderComponent", New Object() {issueWorkOrderComponent1}, Me.issueWorkOrderComponentOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Receives the InvokeCompletedEventArgs that InvokeAsync produced and turns it into the public
    ''' issueWorkOrderComponentCompleted event.
    ''' </summary>
    Private Sub OnissueWorkOrderComponentOperationCompleted(ByVal arg As Object)
        ' issueWorkOrderComponentCompletedEvent is the hidden backing delegate of the event. If no
        ' handler is attached, the results and any error are dropped without notice.
        If (Not (Me.issueWorkOrderComponentCompletedEvent) Is Nothing) Then
            ' The callback argument is untyped, so it is cast back to InvokeCompletedEventArgs to
            ' read Results, Error, Cancelled and UserState.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Forwards all four values, so handlers see either a response in Results or the
            ' failure in Error, along with their own userState.
            RaiseEvent issueWorkOrderComponentCompleted(Me, New issueWorkOrderComponentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' The base CancelAsync is Protected, so Shadows republishes it as Public. It cancels the
        ' pending async call started with the same userState, and the completed event then reports
        ' Cancelled as True.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class LotSerialDetailResponseType
    
    ''' <summary>
    ''' Response-side lot/serial record carrying only identifying strings. All three are IsNullable
    ''' true, so a nil element in the reply is read as Nothing.
    ''' </summary>
    Private woNbrField As String
    
    ''' <summary>
    ''' Mirrors LotSerialDetailType.biwlLotser, but without the quantity.
    ''' </summary>
    Private biwlLotserField As String
    
    Private biwlRefField As String
    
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
    Public Property biwlLotser() As String
        Get
            Return Me.biwlLotserField
        End Get
        Set
            Me.biwlLotserField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property biwlRef() As String
        Get
            Return Me.biwlRefField
        End Get
        Set
            Me.biwlRefField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ItemDetailResponseType
    
    ''' <summary>
    ''' Response item for one part of a work order. Its issue lines arrive as flattened issueDetail
    ''' elements.
    ''' </summary>
    Private woNbrField As String
    
    Private partField As String
    
    ''' <summary>
    ''' Filled with one IssueDetailResponseType per repeated issueDetail element. It stays Nothing
    ''' when the reply has none.
    ''' </summary>
    Private issueDetailField() As IssueDetailResponseType
    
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
    Public Property part() As String
        Get
            Return Me.partField
        End Get
        Set
            Me.partField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("issueDetail")>  _
    Public Property issueDetail() As IssueDetailResponseType()
        Get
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
Public Class WorkOrderComponentResponseType
    
    ''' <summary>
    ''' One workOrderComponent entry of the response, grouping item details and lot/serial details
    ''' under a work-order number.
    ''' </summary>
    Private woNbrField As String
    
    ''' <summary>
    ''' Flattened list: one itemDetail element per item. It stays Nothing when the reply contains no
    ''' itemDetail elements.
    ''' </summary>
    Private itemDetailField() As ItemDetailResponseType
    
    ''' <summary>
    ''' Flattened list of lotSerialDetail elements, read into LotSerialDetailResponseType instances.
    ''' </summary>
    Private lotSerialDetailField() As LotSerialDetailResponseType
    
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
    <System.Xml.Serialization.XmlElementAttribute("itemDetail")>  _
    Public Property itemDetail() As ItemDetailResponseType()
        Get
            Return Me.itemDetailField
        End Get
        Set
            Me.itemDetailField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("lotSerialDetail")>  _
    Public Property lotSerialDetail() As LotSerialDetailResponseType()
        Get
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
Public Class IssueWorkOrderComponentResponseType
    
    ''' <summary>
    ''' result has no XmlElement attribute, so it maps to a result element with default settings. It
    ''' is omitted when Nothing on output and stays Nothing if the reply lacks it.
    ''' </summary>
    Private resultField As String
    
    ''' <summary>
    ''' Session context returned in a dsSessionContext wrapper in the common namespace, one
    ''' ttContext per item.
    ''' </summary>
    Private dsSessionContextField() As TtContext
    
    ''' <summary>
    ''' Items arrive as temp_err_msg children of a dsExceptions wrapper in the common namespace. The
    ''' array stays Nothing when the wrapper is absent, so check it for Nothing before looping.
    ''' </summary>
    Private dsExceptionsField() As Temp_err_msg
    
    ''' <summary>
    ''' The wrapper is dsWorkOrderComponentResponse in the service namespace, and each child is a
    ''' workOrderComponent element.
    ''' </summary>
    Private dsWorkOrderComponentResponseField() As WorkOrderComponentResponseType
    
    '''<remarks/>
    Public Property result() As String
        Get
            ' A plain pass-through. The value is whatever text the reply carried in its result
            ' element.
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
    <System.Xml.Serialization.XmlArrayItemAttribute("workOrderComponent", IsNullable:=false)>  _
    Public Property dsWorkOrderComponentResponse() As WorkOrderComponentResponseType()
        Get
            Return Me.dsWorkOrderComponentResponseField
        End Get
        Set
            Me.dsWorkOrderComponentResponseField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class LotSerialDetailType
    
    ''' <summary>
    ''' Request-side lot/serial line. Unlike the response type, it also carries an operation string
    ''' and a quantity.
    ''' </summary>
    Private operationField As String
    
    Private woNbrField As String
    
    Private biwlLotserField As String
    
    Private biwlRefField As String
    
    ''' <summary>
    ''' biwlQty is sent only when biwlQtySpecified is True. For example, biwlQty = 10 with the flag
    ''' False leaves the quantity out of the request.
    ''' </summary>
    Private biwlQtyField As System.Nullable(Of Decimal)
    
    Private biwlQtyFieldSpecified As Boolean
    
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
    Public Property biwlLotser() As String
        Get
            Return Me.biwlLotserField
        End Get
        Set
            Me.biwlLotserField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property biwlRef() As String
        Get
            Return Me.biwlRefField
        End Get
        Set
            Me.biwlRefField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property biwlQty() As System.Nullable(Of Decimal)
        Get
            Return Me.biwlQtyField
        End Get
        Set
            Me.biwlQtyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property biwlQtySpecified() As Boolean
        Get
            ' Carries XmlIgnore. It only decides whether biwlQty is written, and it is set to True
            ' when biwlQty is read.
            Return Me.biwlQtyFieldSpecified
        End Get
        Set
            Me.biwlQtyFieldSpecified = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ItemDetailType
    
    ''' <summary>
    ''' Request-side item line for a work order. It holds part, operation number, quantity, flags,
    ''' location data and nested issueDetail lines.
    ''' </summary>
    Private operationField As String
    
    Private woNbrField As String
    
    Private partField As String
    
    ''' <summary>
    ''' op has no public Specified property, so it is always written, as a nil element when Nothing.
    ''' </summary>
    Private opField As System.Nullable(Of Integer)
    
    Private opFieldSpecified As Boolean
    
    ''' <summary>
    ''' lotserialQty has no public Specified property here either, so it is always written, as nil
    ''' when Nothing.
    ''' </summary>
    Private lotserialQtyField As System.Nullable(Of Decimal)
    
    Private lotserialQtyFieldSpecified As Boolean
    
    ''' <summary>
    ''' Sent only when subCompSpecified is True.
    ''' </summary>
    Private subCompField As System.Nullable(Of Boolean)
    
    Private subCompFieldSpecified As Boolean
    
    ''' <summary>
    ''' Sent only when cancelBoSpecified is True.
    ''' </summary>
    Private cancelBoField As System.Nullable(Of Boolean)
    
    Private cancelBoFieldSpecified As Boolean
    
    ''' <summary>
    ''' site, location, lotserial and lotref are IsNullable true, so each is written as nil when
    ''' Nothing.
    ''' </summary>
    Private siteField As String
    
    Private locationField As String
    
    Private lotserialField As String
    
    Private lotrefField As String
    
    ''' <summary>
    ''' Sent only when multiEntrySpecified is True.
    ''' </summary>
    Private multiEntryField As System.Nullable(Of Boolean)
    
    Private multiEntryFieldSpecified As Boolean
    
    ''' <summary>
    ''' Flattened: one issueDetail element per IssueDetailType item inside this item element.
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
    Public Property part() As String
        Get
            Return Me.partField
        End Get
        Set
            Me.partField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property op() As System.Nullable(Of Integer)
        Get
            Return Me.opField
        End Get
        Set
            Me.opField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserialQty() As System.Nullable(Of Decimal)
        Get
            Return Me.lotserialQtyField
        End Get
        Set
            Me.lotserialQtyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property subComp() As System.Nullable(Of Boolean)
        Get
            Return Me.subCompField
        End Get
        Set
            Me.subCompField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property subCompSpecified() As Boolean
        Get
            Return Me.subCompFieldSpecified
        End Get
        Set
            Me.subCompFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property cancelBo() As System.Nullable(Of Boolean)
        Get
            Return Me.cancelBoField
        End Get
        Set
            Me.cancelBoField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property cancelBoSpecified() As Boolean
        Get
            Return Me.cancelBoFieldSpecified
        End Get
        Set
            Me.cancelBoFieldSpecified = value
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
    <System.Xml.Serialization.XmlElementAttribute("issueDetail")>  _
    Public Property issueDetail() As IssueDetailType()
        Get
            ' Returns the stored array reference, not a copy, so item changes made through it
            ' affect the next request.
            Return Me.issueDetailField
        End Get
        Set
            Me.issueDetailField = value
        End Set
    End Property
End Class
