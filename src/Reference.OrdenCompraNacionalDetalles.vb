' Plain data classes describe one order line's detail for XmlSerializer. LineDetailType holds the
' line's quantities, location, lot and attribute changes, and nests arrays of ReceiptDetailType
' and LineDetailTransCommentType, so one LineDetailType object becomes a whole element tree. No
' property has logic: each one reads or writes its own backing field, and the serializer maps the
' public properties to elements in the namespace set by each class's XmlTypeAttribute. Optional
' value-type elements use the serializer's Specified convention, where an XmlIgnore'd Boolean
' named after the property decides whether the element is written. No setter changes any other
' field, so callers must keep each value and its flag consistent.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Holds one comment record attached to a line: order and line keys, comment reference and sequence
''' strings, the comment text lines, and a set of print-on flags. Every flag is a Nullable(Of
''' Boolean) paired with a Specified switch. A flag is written only when its switch is True, and it
''' is written as xsi:nil when the value is Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class LineDetailTransCommentType
    
    ''' <summary>
    ''' Has no Specified partner and IsNullable is True. The operation element is therefore written
    ''' every time, as an empty xsi:nil element when this field is Nothing, rather than being left
    ''' out.
    ''' </summary>
    Private operationField As String
    
    Private ordernumField As String
    
    ''' <summary>
    ''' The class exposes no lineSpecified property, so XmlSerializer writes the line element on
    ''' every serialization. It carries xsi:nil="true" whenever the value is Nothing.
    ''' </summary>
    Private lineField As System.Nullable(Of Integer)
    
    Private lineFieldSpecified As Boolean
    
    ''' <summary>
    ''' The serialized schema type is xs:integer, but the value is kept as a String. This class does
    ''' no parsing or range checking, so whatever text is stored is what gets written.
    ''' </summary>
    Private cmtSeqField As String
    
    Private cdRefField As String
    
    Private cdTypeField As String
    
    Private cdLangField As String
    
    ''' <summary>
    ''' Same integer-as-string handling as cmtSeqField. Any numeric validation happens outside this
    ''' class, if at all.
    ''' </summary>
    Private cdSeqField As String
    
    ''' <summary>
    ''' Each array entry becomes its own sibling cmtCmmt element, with no wrapper element. Three
    ''' strings yield three cmtCmmt elements in array order, and a Nothing entry yields a nil
    ''' element.
    ''' </summary>
    Private cmtCmmtField() As String
    
    ''' <summary>
    ''' First of the print-on flags. Each one has the same shape: a nullable value field followed by
    ''' a Boolean Specified field that starts False. A newly constructed object therefore writes
    ''' none of these flags until a caller turns the switches on.
    ''' </summary>
    Private prtOnQuoteField As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' Defaults to False. When it stays False, prtOnQuote is left out of the XML entirely, whatever
    ''' value prtOnQuoteField holds.
    ''' </summary>
    Private prtOnQuoteFieldSpecified As Boolean
    
    Private prtOnSoField As System.Nullable(Of Boolean)
    
    Private prtOnSoFieldSpecified As Boolean
    
    Private prtOnInvoiceField As System.Nullable(Of Boolean)
    
    Private prtOnInvoiceFieldSpecified As Boolean
    
    Private prtOnPacklistField As System.Nullable(Of Boolean)
    
    Private prtOnPacklistFieldSpecified As Boolean
    
    ''' <summary>
    ''' Works like the other flags. Setting prtOnPo to True without also setting prtOnPoSpecified to
    ''' True produces no prtOnPo element.
    ''' </summary>
    Private prtOnPoField As System.Nullable(Of Boolean)
    
    Private prtOnPoFieldSpecified As Boolean
    
    Private prtOnRctField As System.Nullable(Of Boolean)
    
    Private prtOnRctFieldSpecified As Boolean
    
    Private prtOnRtvField As System.Nullable(Of Boolean)
    
    Private prtOnRtvFieldSpecified As Boolean
    
    Private prtOnShprField As System.Nullable(Of Boolean)
    
    Private prtOnShprFieldSpecified As Boolean
    
    ''' <summary>
    ''' A Nothing value with its Specified switch True is written as a nil element, not omitted.
    ''' Three states can be sent: true, false and nil.
    ''' </summary>
    Private prtOnBolField As System.Nullable(Of Boolean)
    
    Private prtOnBolFieldSpecified As Boolean
    
    Private prtOnCusField As System.Nullable(Of Boolean)
    
    Private prtOnCusFieldSpecified As Boolean
    
    Private prtOnProbField As System.Nullable(Of Boolean)
    
    Private prtOnProbFieldSpecified As Boolean
    
    Private prtOnScheduleField As System.Nullable(Of Boolean)
    
    Private prtOnScheduleFieldSpecified As Boolean
    
    Private prtOnIsrqstField As System.Nullable(Of Boolean)
    
    Private prtOnIsrqstFieldSpecified As Boolean
    
    ''' <summary>
    ''' The same value-plus-switch pattern continues through the remaining flags down to
    ''' prtOnIntern.
    ''' </summary>
    Private prtOnDoField As System.Nullable(Of Boolean)
    
    Private prtOnDoFieldSpecified As Boolean
    
    Private prtOnInternField As System.Nullable(Of Boolean)
    
    Private prtOnInternFieldSpecified As Boolean
    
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
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property line() As System.Nullable(Of Integer)
        Get
            ' Returns the stored nullable as it is. When line is absent or nil in the XML read
            ' back, this is Nothing, so readers must check HasValue before using Value.
            Return Me.lineField
        End Get
        Set
            Me.lineField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
    Public Property cmtSeq() As String
        Get
            ' Returns the raw string with no conversion. Callers who need a number must parse it
            ' themselves and handle text that is not numeric.
            Return Me.cmtSeqField
        End Get
        Set
            Me.cmtSeqField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property cdRef() As String
        Get
            Return Me.cdRefField
        End Get
        Set
            Me.cdRefField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property cdType() As String
        Get
            Return Me.cdTypeField
        End Get
        Set
            Me.cdTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property cdLang() As String
        Get
            Return Me.cdLangField
        End Get
        Set
            Me.cdLangField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
    Public Property cdSeq() As String
        Get
            Return Me.cdSeqField
        End Get
        Set
            Me.cdSeqField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("cmtCmmt", IsNullable:=true)>  _
    Public Property cmtCmmt() As String()
        Get
            ' Returns the stored array reference itself, not a copy. Changing an element through
            ' the returned array changes this object's comment lines.
            Return Me.cmtCmmtField
        End Get
        Set
            ' Stores the caller's array reference directly. Nothing and an empty array both
            ' produce no cmtCmmt elements when serialized.
            Me.cmtCmmtField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnQuote() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnQuoteField
        End Get
        Set
            ' Changes only the value. prtOnQuoteSpecified keeps its previous state, so a caller
            ' who wants the element sent must set it as well.
            Me.prtOnQuoteField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnQuoteSpecified() As Boolean
        Get
            Return Me.prtOnQuoteFieldSpecified
        End Get
        Set
            ' During deserialization XmlSerializer sets this to True when a prtOnQuote element is
            ' present in the input, including a nil one. It stays False when the element is
            ' missing, which lets readers tell absent from nil.
            Me.prtOnQuoteFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnSo() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnSoField
        End Get
        Set
            ' For example, prtOnSo = False with prtOnSoSpecified = True writes a prtOnSo element
            ' holding false. The same value with the switch False writes nothing.
            Me.prtOnSoField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnSoSpecified() As Boolean
        Get
            Return Me.prtOnSoFieldSpecified
        End Get
        Set
            ' Callers can send a nil prtOnSo by leaving prtOnSo as Nothing and setting this switch
            ' to True.
            Me.prtOnSoFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnInvoice() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnInvoiceField
        End Get
        Set
            Me.prtOnInvoiceField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnInvoiceSpecified() As Boolean
        Get
            Return Me.prtOnInvoiceFieldSpecified
        End Get
        Set
            Me.prtOnInvoiceFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnPacklist() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnPacklistField
        End Get
        Set
            Me.prtOnPacklistField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnPacklistSpecified() As Boolean
        Get
            Return Me.prtOnPacklistFieldSpecified
        End Get
        Set
            Me.prtOnPacklistFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnPo() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnPoField
        End Get
        Set
            Me.prtOnPoField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnPoSpecified() As Boolean
        Get
            Return Me.prtOnPoFieldSpecified
        End Get
        Set
            Me.prtOnPoFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnRct() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnRctField
        End Get
        Set
            ' Read HasValue together with prtOnRctSpecified. A Specified of True with a value of
            ' Nothing means the input carried an explicit nil.
            Me.prtOnRctField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnRctSpecified() As Boolean
        Get
            Return Me.prtOnRctFieldSpecified
        End Get
        Set
            Me.prtOnRctFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnRtv() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnRtvField
        End Get
        Set
            Me.prtOnRtvField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnRtvSpecified() As Boolean
        Get
            Return Me.prtOnRtvFieldSpecified
        End Get
        Set
            Me.prtOnRtvFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnShpr() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnShprField
        End Get
        Set
            Me.prtOnShprField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnShprSpecified() As Boolean
        Get
            Return Me.prtOnShprFieldSpecified
        End Get
        Set
            Me.prtOnShprFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnBol() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnBolField
        End Get
        Set
            ' Setting the value never flips prtOnBolSpecified, and setting the switch never
            ' changes the value. The two fields are independent storage.
            Me.prtOnBolField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnBolSpecified() As Boolean
        Get
            Return Me.prtOnBolFieldSpecified
        End Get
        Set
            Me.prtOnBolFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnCus() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnCusField
        End Get
        Set
            Me.prtOnCusField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnCusSpecified() As Boolean
        Get
            Return Me.prtOnCusFieldSpecified
        End Get
        Set
            Me.prtOnCusFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnProb() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnProbField
        End Get
        Set
            Me.prtOnProbField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnProbSpecified() As Boolean
        Get
            Return Me.prtOnProbFieldSpecified
        End Get
        Set
            Me.prtOnProbFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnSchedule() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnScheduleField
        End Get
        Set
            ' Stored without validation. The serializer writes it as the lowercase xs:boolean text
            ' true or false when present.
            Me.prtOnScheduleField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnScheduleSpecified() As Boolean
        Get
            Return Me.prtOnScheduleFieldSpecified
        End Get
        Set
            Me.prtOnScheduleFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnIsrqst() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnIsrqstField
        End Get
        Set
            Me.prtOnIsrqstField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnIsrqstSpecified() As Boolean
        Get
            Return Me.prtOnIsrqstFieldSpecified
        End Get
        Set
            Me.prtOnIsrqstFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnDo() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnDoField
        End Get
        Set
            Me.prtOnDoField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnDoSpecified() As Boolean
        Get
            Return Me.prtOnDoFieldSpecified
        End Get
        Set
            Me.prtOnDoFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnIntern() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnInternField
        End Get
        Set
            ' Last of the print-on flags. The same value-plus-switch rules apply here as for
            ' prtOnQuote.
            Me.prtOnInternField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnInternSpecified() As Boolean
        Get
            Return Me.prtOnInternFieldSpecified
        End Get
        Set
            ' Set to True by the serializer when prtOnIntern appears in the input. Otherwise it
            ' keeps whatever value the object was constructed or assigned with.
            Me.prtOnInternFieldSpecified = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Public Class ReceiptDetailType
    
    ''' <summary>
    ''' Holds one receipt allocation row under a line: order and line keys, then location, lot,
    ''' reference and quantity for that row. Instances are serialized as receiptDetail elements
    ''' inside LineDetailType.
    ''' </summary>
    Private operationField As String
    
    Private ordernumField As String
    
    ''' <summary>
    ''' No lineSpecified property exists on this class either, so the line element is always
    ''' written, as nil when Nothing.
    ''' </summary>
    Private lineField As System.Nullable(Of Integer)
    
    Private lineFieldSpecified As Boolean
    
    Private locationField As String
    
    Private lotserialField As String
    
    Private lotrefField As String
    
    Private vendlotField As String
    
    ''' <summary>
    ''' No lotserialQtySpecified property is exposed. The quantity element is therefore written on
    ''' every serialization, as nil when the value is Nothing.
    ''' </summary>
    Private lotserialQtyField As System.Nullable(Of Decimal)
    
    Private lotserialQtyFieldSpecified As Boolean
    
    ''' <summary>
    ''' Only this member of the class uses the Specified switch. It is left out of the XML unless
    ''' serialsYnSpecified is True.
    ''' </summary>
    Private serialsYnField As System.Nullable(Of Boolean)
    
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
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property line() As System.Nullable(Of Integer)
        Get
            Return Me.lineField
        End Get
        Set
            Me.lineField = value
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
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property vendlot() As String
        Get
            ' XmlIgnore keeps vendlot out of the XML in both directions. A value assigned here is
            ' never sent, and deserialization never fills it.
            Return Me.vendlotField
        End Get
        Set
            Me.vendlotField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserialQty() As System.Nullable(Of Decimal)
        Get
            ' Decimal values keep their full precision when serialized. For example, 2.50 is
            ' written as 2.50 rather than being rounded.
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
            Return Me.serialsYnField
        End Get
        Set
            ' Setting this value alone does not get it serialized; serialsYnSpecified must also be
            ' True.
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
            ' Set to True by the serializer when serialsYn appears in the input, even as nil.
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
Public Class LineDetailType
    
    ''' <summary>
    ''' Holds one order line's detail: keys, quantities, work-order reference, site, location, lot,
    ''' attribute-change values with their active flags, and the nested receipt and comment arrays.
    ''' Nullable value properties with a Specified partner are optional in the XML. Those without a
    ''' partner, and all strings, are written every time, and several string members are excluded by
    ''' XmlIgnore.
    ''' </summary>
    Private operationField As String
    
    Private ordernumField As String
    
    Private lineField As System.Nullable(Of Integer)
    
    Private lineFieldSpecified As Boolean
    
    ''' <summary>
    ''' Has no Specified partner, so it is written on every serialization, as nil when Nothing.
    ''' packingQty, in contrast, can be left out.
    ''' </summary>
    Private lotserialQtyField As System.Nullable(Of Decimal)
    
    Private lotserialQtyFieldSpecified As Boolean
    
    ''' <summary>
    ''' Emitted only when packingQtySpecified is True. A value of 12 with the switch False sends no
    ''' packingQty element.
    ''' </summary>
    Private packingQtyField As System.Nullable(Of Decimal)
    
    Private packingQtyFieldSpecified As Boolean
    
    Private cancelBoField As System.Nullable(Of Boolean)
    
    Private cancelBoFieldSpecified As Boolean
    
    ''' <summary>
    ''' XmlIgnore keeps receiptUm out of the XML in both directions, so assigning it has no effect
    ''' on what is sent. The same applies to wolot, podQad04, chgGrade and chgStatus.
    ''' </summary>
    Private receiptUmField As String
    
    Private wolotField As String
    
    ''' <summary>
    ''' Optional integer controlled by woopSpecified. When that switch is True and the value is
    ''' Nothing, a nil element is written.
    ''' </summary>
    Private woopField As System.Nullable(Of Integer)
    
    Private woopFieldSpecified As Boolean
    
    Private siteField As String
    
    Private locationField As String
    
    Private lotserialField As String
    
    Private lotrefField As String
    
    ''' <summary>
    ''' Kept only in memory because of XmlIgnore. It never appears in serialized output.
    ''' </summary>
    Private podQad04Field As String
    
    Private multiEntryField As System.Nullable(Of Boolean)
    
    Private multiEntryFieldSpecified As Boolean
    
    Private chgAttrField As System.Nullable(Of Boolean)
    
    Private chgAttrFieldSpecified As Boolean
    
    Private cmmtYnField As System.Nullable(Of Boolean)
    
    Private cmmtYnFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional decimal controlled by chgAssaySpecified. assayActv and its own switch are separate,
    ''' so sending both needs four assignments.
    ''' </summary>
    Private chgAssayField As System.Nullable(Of Decimal)
    
    Private chgAssayFieldSpecified As Boolean
    
    Private assayActvField As System.Nullable(Of Boolean)
    
    Private assayActvFieldSpecified As Boolean
    
    ''' <summary>
    ''' Marked XmlIgnore, unlike its paired gradeActv flag. The flag can be sent, but the grade text
    ''' itself never is.
    ''' </summary>
    Private chgGradeField As String
    
    Private gradeActvField As System.Nullable(Of Boolean)
    
    Private gradeActvFieldSpecified As Boolean
    
    ''' <summary>
    ''' Serialized with the xs:date data type, so only the year, month and day are written. Any
    ''' time-of-day part of the stored Date is dropped on output.
    ''' </summary>
    Private chgExpireField As System.Nullable(Of Date)
    
    Private chgExpireFieldSpecified As Boolean
    
    Private expireActvField As System.Nullable(Of Boolean)
    
    Private expireActvFieldSpecified As Boolean
    
    ''' <summary>
    ''' Also XmlIgnore. Only statusActv, and never this status text, reaches the XML.
    ''' </summary>
    Private chgStatusField As String
    
    Private statusActvField As System.Nullable(Of Boolean)
    
    Private statusActvFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional flag controlled by resetattrSpecified. This class does not tie it to the chg* and
    ''' *Actv members in any way.
    ''' </summary>
    Private resetattrField As System.Nullable(Of Boolean)
    
    Private resetattrFieldSpecified As Boolean
    
    Private updtBlnktField As System.Nullable(Of Boolean)
    
    Private updtBlnktFieldSpecified As Boolean
    
    ''' <summary>
    ''' Serialized as repeated receiptDetail elements placed directly inside this element, with no
    ''' wrapper. Two entries yield two sibling receiptDetail elements.
    ''' </summary>
    Private receiptDetailField() As ReceiptDetailType
    
    ''' <summary>
    ''' Serialized as repeated lineDetailTransComment elements after the receiptDetail elements,
    ''' following property declaration order. A Nothing array writes none.
    ''' </summary>
    Private lineDetailTransCommentField() As LineDetailTransCommentType
    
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
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property line() As System.Nullable(Of Integer)
        Get
            Return Me.lineField
        End Get
        Set
            Me.lineField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lotserialQty() As System.Nullable(Of Decimal)
        Get
            ' Returns the stored nullable. Readers of deserialized data should expect Nothing when
            ' the input had a nil lotserialQty.
            Return Me.lotserialQtyField
        End Get
        Set
            Me.lotserialQtyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property packingQty() As System.Nullable(Of Decimal)
        Get
            Return Me.packingQtyField
        End Get
        Set
            Me.packingQtyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property packingQtySpecified() As Boolean
        Get
            Return Me.packingQtyFieldSpecified
        End Get
        Set
            ' Set by the serializer to True when packingQty is present on input. Callers building
            ' a request must set it themselves.
            Me.packingQtyFieldSpecified = value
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
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property receiptUm() As String
        Get
            Return Me.receiptUmField
        End Get
        Set
            Me.receiptUmField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property wolot() As String
        Get
            Return Me.wolotField
        End Get
        Set
            Me.wolotField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property woop() As System.Nullable(Of Integer)
        Get
            Return Me.woopField
        End Get
        Set
            ' Storing a value here does not make woop serializable on its own; woopSpecified
            ' controls that.
            Me.woopField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property woopSpecified() As Boolean
        Get
            Return Me.woopFieldSpecified
        End Get
        Set
            Me.woopFieldSpecified = value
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
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property podQad04() As String
        Get
            Return Me.podQad04Field
        End Get
        Set
            Me.podQad04Field = value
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
    Public Property cmmtYn() As System.Nullable(Of Boolean)
        Get
            Return Me.cmmtYnField
        End Get
        Set
            Me.cmmtYnField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property cmmtYnSpecified() As Boolean
        Get
            Return Me.cmmtYnFieldSpecified
        End Get
        Set
            Me.cmmtYnFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property chgAssay() As System.Nullable(Of Decimal)
        Get
            Return Me.chgAssayField
        End Get
        Set
            ' Stores the value only. chgAssaySpecified must be True for it to be written.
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
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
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
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property chgExpire() As System.Nullable(Of Date)
        Get
            Return Me.chgExpireField
        End Get
        Set
            ' A Date with a nonzero time is accepted and stored unchanged here. The time portion
            ' is lost only when the value is serialized.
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
            ' When False, chgExpire is omitted even if a date is stored. The serializer sets this
            ' to True on reading a chgExpire element.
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
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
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
            ' statusActv can be sent while chgStatus, being XmlIgnore'd, never is. Receivers get
            ' the flag without a status value.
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
    Public Property updtBlnkt() As System.Nullable(Of Boolean)
        Get
            Return Me.updtBlnktField
        End Get
        Set
            ' Follows the same pattern as the other optional flags. It is written only when
            ' updtBlnktSpecified is True.
            Me.updtBlnktField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property updtBlnktSpecified() As Boolean
        Get
            Return Me.updtBlnktFieldSpecified
        End Get
        Set
            Me.updtBlnktFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("receiptDetail")>  _
    Public Property receiptDetail() As ReceiptDetailType()
        Get
            ' Returns the stored array reference, not a copy. Callers who modify its entries
            ' change what this line will serialize.
            Return Me.receiptDetailField
        End Get
        Set
            ' Stores the reference as given. Nothing and an empty array both produce no
            ' receiptDetail elements, and Nothing entries inside the array are skipped.
            Me.receiptDetailField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("lineDetailTransComment")>  _
    Public Property lineDetailTransComment() As LineDetailTransCommentType()
        Get
            Return Me.lineDetailTransCommentField
        End Get
        Set
            ' Stores the reference as given. The comment objects inside are shared with the
            ' caller, so later edits to them show up when this line is serialized.
            Me.lineDetailTransCommentField = value
        End Set
    End Property
End Class
