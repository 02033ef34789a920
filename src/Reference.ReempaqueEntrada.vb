' Defines the XML-serializable request and response shapes of a SOAP service in the
' urn:schemas-qad-com:xml-services namespace, plus a client class that sends a work-order receipt
' request. A caller fills a request object graph and sets any SOAP header properties on
' ReempaqueEntrada_Class. It then calls receiveWorkOrder directly, through the Begin/End pair, or
' through receiveWorkOrderAsync plus the receiveWorkOrderCompleted event. XmlSerializer turns the
' object graph into the message body and reads the reply back into ReceiveWorkOrderResponseType,
' with its result text, exception rows and receipt records. Every optional value type travels with
' a companion Specified flag that decides whether its element is written at all.
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Partial Public Class PurchaseOrderReceiveTransCommentType

    Private operationField As String

    Private ordernumField As String

    Private cmtSeqField As String

    Private cdRefField As String

    Private cdTypeField As String

    Private cdLangField As String

    Private cdSeqField As String

    Private cmtCmmtField() As String

    ''' <summary>
    ''' Each prtOn value below is kept as a Nullable Boolean so it has three states: True, False, or
    ''' Nothing. Its companion Specified field decides whether the element appears in the XML at
    ''' all.
    ''' </summary>
    Private prtOnQuoteField As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Set by XmlSerializer when a prtOnQuote element is read, and checked by it before writing
    ''' one. It stays False on a freshly built object, so the flag is omitted until the caller sets
    ''' it.
    ''' </summary>
    Private prtOnQuoteFieldSpecified As Boolean

    Private prtOnSoField As System.Nullable(Of Boolean)

    Private prtOnSoFieldSpecified As Boolean

    Private prtOnInvoiceField As System.Nullable(Of Boolean)

    Private prtOnInvoiceFieldSpecified As Boolean

    Private prtOnPacklistField As System.Nullable(Of Boolean)

    Private prtOnPacklistFieldSpecified As Boolean

    Private prtOnPoField As System.Nullable(Of Boolean)

    Private prtOnPoFieldSpecified As Boolean

    Private prtOnRctField As System.Nullable(Of Boolean)

    Private prtOnRctFieldSpecified As Boolean

    Private prtOnRtvField As System.Nullable(Of Boolean)

    Private prtOnRtvFieldSpecified As Boolean

    Private prtOnShprField As System.Nullable(Of Boolean)

    Private prtOnShprFieldSpecified As Boolean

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

    Private prtOnDoField As System.Nullable(Of Boolean)

    Private prtOnDoFieldSpecified As Boolean

    Private prtOnInternField As System.Nullable(Of Boolean)

    Private prtOnInternFieldSpecified As Boolean

    ''' <summary>
    ''' IsNullable:=true makes a Nothing value serialize as an empty element carrying xsi:nil="true"
    ''' rather than being dropped. The receiver therefore always sees an operation element, even
    ''' when no value was set.
    ''' </summary>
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
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property

    ''' <summary>
    ''' Declared as xs:integer in the schema but held as text, so no .NET numeric range limits it.
    ''' Callers must put integer text here, for example "10", not a formatted or decimal number.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
    Public Property cmtSeq() As String
        Get
            Return Me.cmtSeqField
        End Get
        Set
            Me.cmtSeqField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property cdRef() As String
        Get
            Return Me.cdRefField
        End Get
        Set
            Me.cdRefField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property cdType() As String
        Get
            Return Me.cdTypeField
        End Get
        Set
            Me.cdTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property cdLang() As String
        Get
            Return Me.cdLangField
        End Get
        Set
            Me.cdLangField = value
        End Set
    End Property

    ''' <summary>
    ''' Same as cmtSeq: integer-typed in the schema, kept as a string here.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
    Public Property cdSeq() As String
        Get
            Return Me.cdSeqField
        End Get
        Set
            Me.cdSeqField = value
        End Set
    End Property

    ''' <summary>
    ''' With XmlElementAttribute on an array, each string becomes its own repeated cmtCmmt element,
    ''' with no wrapper. An array of three lines yields three sibling elements. A Nothing entry
    ''' inside the array is written as a nil element, and a Nothing array writes no elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("cmtCmmt", IsNullable:=true)>  _
    Public Property cmtCmmt() As String()
        Get
            Return Me.cmtCmmtField
        End Get
        Set
            Me.cmtCmmtField = value
        End Set
    End Property

    ''' <summary>
    ''' Writing this element needs both a value here and prtOnQuoteSpecified = True. With the flag
    ''' set and the value Nothing, IsNullable:=true produces a nil element instead of True/False.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnQuote() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnQuoteField
        End Get
        Set
            Me.prtOnQuoteField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer matches it to prtOnQuote by
    ''' the name suffix "Specified". For example, prtOnQuote = True with prtOnQuoteSpecified = False
    ''' writes no prtOnQuote element.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnQuoteSpecified() As Boolean
        Get
            Return Me.prtOnQuoteFieldSpecified
        End Get
        Set
            Me.prtOnQuoteFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Same value-plus-Specified pairing as prtOnQuote, and it holds for every prtOn property
    ''' through prtOnIntern.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnSo() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnSoField
        End Get
        Set
            Me.prtOnSoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnSoSpecified() As Boolean
        Get
            Return Me.prtOnSoFieldSpecified
        End Get
        Set
            Me.prtOnSoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnInvoice() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnInvoiceField
        End Get
        Set
            Me.prtOnInvoiceField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnInvoiceSpecified() As Boolean
        Get
            Return Me.prtOnInvoiceFieldSpecified
        End Get
        Set
            Me.prtOnInvoiceFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnPacklist() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnPacklistField
        End Get
        Set
            Me.prtOnPacklistField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnPacklistSpecified() As Boolean
        Get
            Return Me.prtOnPacklistFieldSpecified
        End Get
        Set
            Me.prtOnPacklistFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnPo() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnPoField
        End Get
        Set
            Me.prtOnPoField = value
        End Set
    End Property

    ''' <summary>
    ''' Setting only prtOnPo is not enough. This flag must also be True, or the element is skipped
    ''' on send.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnPoSpecified() As Boolean
        Get
            Return Me.prtOnPoFieldSpecified
        End Get
        Set
            Me.prtOnPoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnRct() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnRctField
        End Get
        Set
            Me.prtOnRctField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnRctSpecified() As Boolean
        Get
            Return Me.prtOnRctFieldSpecified
        End Get
        Set
            Me.prtOnRctFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnRtv() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnRtvField
        End Get
        Set
            Me.prtOnRtvField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnRtvSpecified() As Boolean
        Get
            Return Me.prtOnRtvFieldSpecified
        End Get
        Set
            Me.prtOnRtvFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnShpr() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnShprField
        End Get
        Set
            Me.prtOnShprField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnShprSpecified() As Boolean
        Get
            Return Me.prtOnShprFieldSpecified
        End Get
        Set
            Me.prtOnShprFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnBol() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnBolField
        End Get
        Set
            Me.prtOnBolField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnBolSpecified() As Boolean
        Get
            Return Me.prtOnBolFieldSpecified
        End Get
        Set
            Me.prtOnBolFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' After deserialization, prtOnCusSpecified shows whether the element was present. prtOnCus
    ''' then separates an explicit nil (Nothing) from a real True/False.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnCus() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnCusField
        End Get
        Set
            Me.prtOnCusField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnCusSpecified() As Boolean
        Get
            Return Me.prtOnCusFieldSpecified
        End Get
        Set
            Me.prtOnCusFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnProb() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnProbField
        End Get
        Set
            Me.prtOnProbField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnProbSpecified() As Boolean
        Get
            Return Me.prtOnProbFieldSpecified
        End Get
        Set
            Me.prtOnProbFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnSchedule() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnScheduleField
        End Get
        Set
            Me.prtOnScheduleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnScheduleSpecified() As Boolean
        Get
            Return Me.prtOnScheduleFieldSpecified
        End Get
        Set
            Me.prtOnScheduleFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnIsrqst() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnIsrqstField
        End Get
        Set
            Me.prtOnIsrqstField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnIsrqstSpecified() As Boolean
        Get
            Return Me.prtOnIsrqstFieldSpecified
        End Get
        Set
            Me.prtOnIsrqstFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnDo() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnDoField
        End Get
        Set
            Me.prtOnDoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnDoSpecified() As Boolean
        Get
            Return Me.prtOnDoFieldSpecified
        End Get
        Set
            Me.prtOnDoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property prtOnIntern() As System.Nullable(Of Boolean)
        Get
            Return Me.prtOnInternField
        End Get
        Set
            Me.prtOnInternField = value
        End Set
    End Property

    ''' <summary>
    ''' This is the last of the prtOn flags. Like the others it is not serialized itself and only
    ''' gates the element before it.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prtOnInternSpecified() As Boolean
        Get
            Return Me.prtOnInternFieldSpecified
        End Get
        Set
            Me.prtOnInternFieldSpecified = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Partial Public Class PurchaseOrderReceiveType

    ''' <summary>
    ''' This is the header record of one receipt request. Its scalar fields come first, then three
    ''' child arrays (comments, line details, tax details), in the order the properties are
    ''' declared.
    ''' </summary>
    Private operationField As String

    Private ordernumField As String

    Private psNbrField As String

    Private receivernbrField As String

    ''' <summary>
    ''' A date-only value is held as Nullable(Of Date), so "no date" is Nothing rather than a
    ''' sentinel date.
    ''' </summary>
    Private effDateField As System.Nullable(Of Date)

    Private effDateFieldSpecified As Boolean

    Private moveField As System.Nullable(Of Boolean)

    Private moveFieldSpecified As Boolean

    Private fillAllField As System.Nullable(Of Boolean)

    Private fillAllFieldSpecified As Boolean

    Private cmmtYnField As System.Nullable(Of Boolean)

    Private cmmtYnFieldSpecified As Boolean

    Private shipDateField As System.Nullable(Of Date)

    Private shipDateFieldSpecified As Boolean

    Private absidField As String

    Private invMovField As String

    ''' <summary>
    ''' The two rates are Nullable Decimal, so an unset rate stays distinct from zero. Each is
    ''' written only when its Specified flag is True.
    ''' </summary>
    Private vRateField As System.Nullable(Of Decimal)

    Private vRateFieldSpecified As Boolean

    Private vRate2Field As System.Nullable(Of Decimal)

    Private vRate2FieldSpecified As Boolean

    Private receiptDateField As System.Nullable(Of Date)

    Private receiptDateFieldSpecified As Boolean

    Private ynField As System.Nullable(Of Boolean)

    Private ynFieldSpecified As Boolean

    Private yn1Field As System.Nullable(Of Boolean)

    Private yn1FieldSpecified As Boolean

    Private taxEditedField As System.Nullable(Of Boolean)

    Private taxEditedFieldSpecified As Boolean

    Private lFlagField As System.Nullable(Of Boolean)

    Private lFlagFieldSpecified As Boolean

    Private recalcField As System.Nullable(Of Boolean)

    Private recalcFieldSpecified As Boolean

    ''' <summary>
    ''' Child collections are plain arrays, not lists. To add an entry, callers build or resize the
    ''' whole array and assign it through the property.
    ''' </summary>
    Private purchaseOrderReceiveTransCommentField() As PurchaseOrderReceiveTransCommentType

    Private lineDetailField() As LineDetailType

    Private taxDetailRecordField() As TaxDetailRecordType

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
    Public Property ordernum() As String
        Get
            Return Me.ordernumField
        End Get
        Set
            Me.ordernumField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property psNbr() As String
        Get
            Return Me.psNbrField
        End Get
        Set
            Me.psNbrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property receivernbr() As String
        Get
            Return Me.receivernbrField
        End Get
        Set
            Me.receivernbrField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType:="date" writes xs:date, so any time-of-day part of the value is dropped on send. A
    ''' value read back carries a midnight time.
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
    ''' Follows the Nullable-plus-Specified pattern. move is only sent when moveSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property move() As System.Nullable(Of Boolean)
        Get
            Return Me.moveField
        End Get
        Set
            Me.moveField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer sets this to True when a move element, including a nil one, is found while
    ''' reading.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property moveSpecified() As Boolean
        Get
            Return Me.moveFieldSpecified
        End Get
        Set
            Me.moveFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property fillAll() As System.Nullable(Of Boolean)
        Get
            Return Me.fillAllField
        End Get
        Set
            Me.fillAllField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property fillAllSpecified() As Boolean
        Get
            Return Me.fillAllFieldSpecified
        End Get
        Set
            Me.fillAllFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property cmmtYn() As System.Nullable(Of Boolean)
        Get
            Return Me.cmmtYnField
        End Get
        Set
            Me.cmmtYnField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property cmmtYnSpecified() As Boolean
        Get
            Return Me.cmmtYnFieldSpecified
        End Get
        Set
            Me.cmmtYnFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Also an xs:date element, like effDate, but this one is gated by shipDateSpecified.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property shipDate() As System.Nullable(Of Date)
        Get
            Return Me.shipDateField
        End Get
        Set
            Me.shipDateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property shipDateSpecified() As Boolean
        Get
            Return Me.shipDateFieldSpecified
        End Get
        Set
            Me.shipDateFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property absid() As String
        Get
            Return Me.absidField
        End Get
        Set
            Me.absidField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property invMov() As String
        Get
            Return Me.invMovField
        End Get
        Set
            Me.invMovField = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal values are written in invariant XML number format, for example 1.25. The value is
    ''' sent only when vRateSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property vRate() As System.Nullable(Of Decimal)
        Get
            Return Me.vRateField
        End Get
        Set
            Me.vRateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property vRateSpecified() As Boolean
        Get
            Return Me.vRateFieldSpecified
        End Get
        Set
            Me.vRateFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property vRate2() As System.Nullable(Of Decimal)
        Get
            Return Me.vRate2Field
        End Get
        Set
            Me.vRate2Field = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property vRate2Specified() As Boolean
        Get
            Return Me.vRate2FieldSpecified
        End Get
        Set
            Me.vRate2FieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Same date-only handling as effDate. It is sent only when receiptDateSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property receiptDate() As System.Nullable(Of Date)
        Get
            Return Me.receiptDateField
        End Get
        Set
            Me.receiptDateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property receiptDateSpecified() As Boolean
        Get
            Return Me.receiptDateFieldSpecified
        End Get
        Set
            Me.receiptDateFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' yn and yn1 are independent flags, each with its own Specified companion. Setting one has no
    ''' effect on the other.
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

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ynSpecified() As Boolean
        Get
            Return Me.ynFieldSpecified
        End Get
        Set
            Me.ynFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property yn1() As System.Nullable(Of Boolean)
        Get
            Return Me.yn1Field
        End Get
        Set
            Me.yn1Field = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property yn1Specified() As Boolean
        Get
            Return Me.yn1FieldSpecified
        End Get
        Set
            Me.yn1FieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property taxEdited() As System.Nullable(Of Boolean)
        Get
            Return Me.taxEditedField
        End Get
        Set
            Me.taxEditedField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property taxEditedSpecified() As Boolean
        Get
            Return Me.taxEditedFieldSpecified
        End Get
        Set
            Me.taxEditedFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property lFlag() As System.Nullable(Of Boolean)
        Get
            Return Me.lFlagField
        End Get
        Set
            Me.lFlagField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property lFlagSpecified() As Boolean
        Get
            Return Me.lFlagFieldSpecified
        End Get
        Set
            Me.lFlagFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property recalc() As System.Nullable(Of Boolean)
        Get
            Return Me.recalcField
        End Get
        Set
            Me.recalcField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property recalcSpecified() As Boolean
        Get
            Return Me.recalcFieldSpecified
        End Get
        Set
            Me.recalcFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' These are repeated purchaseOrderReceiveTransComment elements with no wrapper. Each element
    ''' holds one PurchaseOrderReceiveTransCommentType, with its own prtOn flags and comment lines.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("purchaseOrderReceiveTransComment")>  _
    Public Property purchaseOrderReceiveTransComment() As PurchaseOrderReceiveTransCommentType()
        Get
            Return Me.purchaseOrderReceiveTransCommentField
        End Get
        Set
            Me.purchaseOrderReceiveTransCommentField = value
        End Set
    End Property

    ''' <summary>
    ''' Each array entry becomes one lineDetail element placed directly inside this record. A
    ''' Nothing array produces none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("lineDetail")>  _
    Public Property lineDetail() As LineDetailType()
        Get
            Return Me.lineDetailField
        End Get
        Set
            Me.lineDetailField = value
        End Set
    End Property

    ''' <summary>
    ''' Tax records are repeated taxDetailRecord elements in the same unwrapped way as lineDetail.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("taxDetailRecord")>  _
    Public Property taxDetailRecord() As TaxDetailRecordType()
        Get
            Return Me.taxDetailRecordField
        End Get
        Set
            Me.taxDetailRecordField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Partial Public Class ReceivePurchaseOrderType

    ''' <summary>
    ''' This is the request envelope body: session context rows plus the receipt records to process.
    ''' </summary>
    Private dsSessionContextField() As TtContext

    Private dsPurchaseOrderReceiveField() As PurchaseOrderReceiveType

    ''' <summary>
    ''' Serialized as a dsSessionContext wrapper element in the common namespace, holding one
    ''' ttContext element per array entry. The items use the common namespace rather than the
    ''' service namespace.
    ''' </summary>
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

    ''' <summary>
    ''' XmlArrayItem without XmlArray gives a wrapper named dsPurchaseOrderReceive in the type's own
    ''' namespace, with one purchaseOrderReceive child per entry.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("purchaseOrderReceive", IsNullable:=false)>  _
    Public Property dsPurchaseOrderReceive() As PurchaseOrderReceiveType()
        Get
            Return Me.dsPurchaseOrderReceiveField
        End Get
        Set
            Me.dsPurchaseOrderReceiveField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class receivePurchaseOrderCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' This holds the deserialized return values from the completed call. Index 0 is the response
    ''' body.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' Friend limits construction to this assembly. Exception, cancelled and userState go to
    ''' AsyncCompletedEventArgs, which Result relies on.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As ReceivePurchaseOrderResponseType
        Get
            ' This throws if the call failed or was cancelled: the failure is wrapped in a
            ' TargetInvocationException, and cancellation raises an InvalidOperationException. A
            ' handler must read Error or Cancelled first, or be ready for that exception.
            Me.RaiseExceptionIfNecessary
            ' The single return value is cast to the response type.
            Return CType(Me.results(0),ReceivePurchaseOrderResponseType)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:schemas-qad-com:xml-services")>  _
Partial Public Class ReempaqueEntrada_Class
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' The six header fields below back the properties named in the SoapHeaderAttribute list on
    ''' receiveWorkOrder. The framework reads and writes them by those property names, so renaming a
    ''' property breaks the header binding.
    ''' </summary>
    Private actionField As ActionType

    Private toField As ToType

    Private messageIDField As MessageIDType

    Private referenceParametersField As ReferenceParametersType

    Private replyToField As ReplyToType

    Private relatesToField As RelatesToType

    ''' <summary>
    ''' This delegate is created once on the first async call and reused for later ones.
    ''' </summary>
    Private receiveWorkOrderOperationCompleted As System.Threading.SendOrPostCallback

    Public Sub New()
        MyBase.New()
        ' The endpoint comes from the value General_ModuleWS._LeerConfiguracion returns for "Url",
        ' read once per instance. Changing that setting affects only instances created afterwards;
        ' an existing instance keeps its Url until reassigned.
        Me.Url = General_ModuleWS._LeerConfiguracion("Url")
    End Sub

    ''' <summary>
    ''' This is an InOut header. The value set here is sent with the request and then replaced by
    ''' the Action header from the reply, if one arrives.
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
    ''' It is bracketed because To is a Visual Basic keyword. It is an InOut header, so the reply
    ''' can overwrite it.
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
    ''' This is also InOut. After a call it may hold the MessageID returned by the server rather
    ''' than the one sent.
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
    ''' The header has no Direction, so it defaults to In: it is sent with the request and never
    ''' updated from the reply.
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
    ''' This header is sent only, like ReferenceParameters.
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
    ''' This is an Out header. It is not sent, and it is filled from the response, so it is only
    ''' meaningful after a call completes.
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
    ''' Raised on the synchronization context captured when receiveWorkOrderAsync was called, for
    ''' example the UI thread, once that call finishes or fails.
    ''' </summary>
    Public Event receiveWorkOrderCompleted As receiveWorkOrderCompletedEventHandler

    ''' <summary>
    ''' Literal use with Bare style sends the parameter itself as the body element
    ''' "receiveWorkOrder", with no wrapping operation element. The empty first argument makes the
    ''' SOAPAction header empty.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("Action", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("RelatesTo", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReferenceParameters"),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("To", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("MessageID", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("ReplyTo"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function receiveWorkOrder(<System.Xml.Serialization.XmlElementAttribute("receiveWorkOrder", [Namespace]:="urn:schemas-qad-com:xml-services")> ByVal receiveWorkOrder1 As ReceiveWorkOrderType) As <System.Xml.Serialization.XmlElementAttribute("receiveWorkOrderResponse", [Namespace]:="urn:schemas-qad-com:xml-services")> ReceiveWorkOrderResponseType
        ' Invoke looks up this method's attributes by the name "receiveWorkOrder", serializes the
        ' request and headers, and blocks until the reply is parsed. It throws a SoapException on
        ' a SOAP fault.
        Dim results() As Object = Me.Invoke("receiveWorkOrder", New Object() {receiveWorkOrder1})
        ' The response element is the only return value, so it sits at index 0.
        Return CType(results(0),ReceiveWorkOrderResponseType)
    End Function

    ''' <summary>
    ''' This starts the same call without blocking. The returned IAsyncResult must later be passed
    ''' to EndreceiveWorkOrder.
    ''' </summary>
    Public Function BeginreceiveWorkOrder(ByVal receiveWorkOrder1 As ReceiveWorkOrderType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("receiveWorkOrder", New Object() {receiveWorkOrder1}, callback, asyncState)
    End Function

    ''' <summary>
    ''' This blocks until the call started by BeginreceiveWorkOrder finishes. Any fault or transport
    ''' error is thrown here rather than in Begin.
    ''' </summary>
    Public Function EndreceiveWorkOrder(ByVal asyncResult As System.IAsyncResult) As ReceiveWorkOrderResponseType
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ReceiveWorkOrderResponseType)
    End Function

    ''' <summary>
    ''' This overload passes Nothing as userState. Only one such call should be outstanding if it is
    ''' to be told apart in the handler or cancelled.
    ''' </summary>
    Public Overloads Sub receiveWorkOrderAsync(ByVal receiveWorkOrder1 As ReceiveWorkOrderType)
        Me.receiveWorkOrderAsync(receiveWorkOrder1, Nothing)
    End Sub

    Public Overloads Sub receiveWorkOrderAsync(ByVal receiveWorkOrder1 As ReceiveWorkOrderType, ByVal userState As Object)
        ' The callback is created once and reused for every call.
        If (Me.receiveWorkOrderOperationCompleted Is Nothing) Then
            Me.receiveWorkOrderOperationCompleted = AddressOf Me.OnreceiveWorkOrderOperationCompleted
        End If
        ' InvokeAsync returns at once. When the call ends, it posts the callback with an
        ' InvokeCompletedEventArgs carrying results, error, cancelled flag and userState.
        Me.InvokeAsync("receiveWorkOrder", New Object() {receiveWorkOrder1}, Me.receiveWorkOrderOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' This runs on the captured context after InvokeAsync completes. It turns the framework's
    ''' completion data into the event's typed arguments.
    ''' </summary>
    Private Sub OnreceiveWorkOrderOperationCompleted(ByVal arg As Object)
        ' receiveWorkOrderCompletedEvent is the hidden backing field of the event. The check skips
        ' building arguments when no handler is attached.
        If (Not (Me.receiveWorkOrderCompletedEvent) Is Nothing) Then
            ' The cast holds because InvokeAsync always hands its callback an
            ' InvokeCompletedEventArgs.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Errors are not thrown here. They travel in the arguments and only surface when a
            ' handler reads Result.
            RaiseEvent receiveWorkOrderCompleted(Me, New receiveWorkOrderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This passes userState straight to the base class. It must be the same object given to
    ''' receiveWorkOrderAsync, or no pending call is cancelled.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Partial Public Class WorkOrderReceiptResponseType

    ''' <summary>
    ''' This is one receipt result per work order, identified by woNbr, followed by its lot/serial
    ''' and receipt detail rows.
    ''' </summary>
    Private woNbrField As String

    ''' <summary>
    ''' lotSerialDetail and receiptDetail arrive as repeated elements with no wrapper. Either array
    ''' is Nothing when the reply has no such elements.
    ''' </summary>
    Private lotSerialDetailField() As LotSerialDetailResponseType

    Private receiptDetailField() As ReceiptDetailResponseType

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property woNbr() As String
        Get
            Return Me.woNbrField
        End Get
        Set
            Me.woNbrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("lotSerialDetail")>  _
    Public Property lotSerialDetail() As LotSerialDetailResponseType()
        Get
            Return Me.lotSerialDetailField
        End Get
        Set
            Me.lotSerialDetailField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("receiptDetail")>  _
    Public Property receiptDetail() As ReceiptDetailResponseType()
        Get
            Return Me.receiptDetailField
        End Get
        Set
            Me.receiptDetailField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:schemas-qad-com:xml-services")>  _
Partial Public Class ReceiveWorkOrderResponseType

    ''' <summary>
    ''' This is the top-level reply read back by receiveWorkOrder. The result text and the exception
    ''' rows together describe how the request was handled.
    ''' </summary>
    Private resultField As String

    Private dsSessionContextField() As TtContext

    Private dsExceptionsField() As Temp_err_msg

    Private dsWorkOrderReceiptResponseField() As WorkOrderReceiptResponseType

    ''' <summary>
    ''' There is no XML attribute here, so it maps to a plain "result" element. A Nothing value is
    ''' left out rather than written as nil.
    ''' </summary>
    Public Property result() As String
        Get
            Return Me.resultField
        End Get
        Set
            Me.resultField = value
        End Set
    End Property

    ''' <summary>
    ''' This mirrors the request's session context layout: a wrapper in the common namespace with
    ''' ttContext items.
    ''' </summary>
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

    ''' <summary>
    ''' Error rows come back as temp_err_msg items under a dsExceptions wrapper in the common
    ''' namespace. Callers should inspect this array, since such rows arrive in a normal reply
    ''' rather than as a thrown fault.
    ''' </summary>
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
    ''' This is a dsWorkOrderReceiptResponse wrapper in the service namespace, holding one
    ''' workOrderReceipt element per processed work order.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("workOrderReceipt", IsNullable:=false)>  _
    Public Property dsWorkOrderReceiptResponse() As WorkOrderReceiptResponseType()
        Get
            Return Me.dsWorkOrderReceiptResponseField
        End Get
        Set
            Me.dsWorkOrderReceiptResponseField = value
        End Set
    End Property
End Class
