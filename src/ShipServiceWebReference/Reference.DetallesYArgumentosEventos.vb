' Defines XML-serializable data classes for a shipping web service, and event-argument classes
' that deliver the results of its asynchronous calls. XmlSerializer maps each data class to the
' XML namespace named in its XmlType attribute. It reads and writes the public properties, which
' only store into private backing fields. Optional value-typed members come in pairs: the value
' and a Boolean XxxSpecified flag, which is kept out of the XML but tells the serializer whether
' to write the element and is set by it when the element is read. Each CompletedEventArgs class
' keeps a result array, and Result returns its first element cast to the reply type after
' rethrowing any failure or cancellation.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ShipServiceWebReference
    
    ''' <summary>
    ''' Groups a collection amount, an adjustment type, an electronic flag, barcodes and a label
    ''' document. AdjustmentType and Electronic are value types, so each carries a Specified flag.
    ''' CollectionAmount, Barcodes and Label are reference types and are left out of the XML when
    ''' Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class CodReturnPackageDetail
        
        Private collectionAmountField As Money
        
        Private adjustmentTypeField As CodAdjustmentType
        
        ''' <summary>
        ''' False on a new object, so AdjustmentType is not written even after it is assigned until
        ''' this is set to True. After deserialization it is True only when the element was present.
        ''' </summary>
        Private adjustmentTypeFieldSpecified As Boolean
        
        Private electronicField As Boolean
        
        ''' <summary>
        ''' Needed because False is also Electronic's default. Electronic = False with this flag
        ''' True writes an element holding false; with the flag False nothing is written and the
        ''' member reads as absent.
        ''' </summary>
        Private electronicFieldSpecified As Boolean
        
        Private barcodesField As PackageBarcodes
        
        ''' <summary>
        ''' A reference type with no Specified companion: the Label element is emitted exactly when
        ''' this is not Nothing.
        ''' </summary>
        Private labelField As ShippingDocument
        
        '''<remarks/>
        Public Property CollectionAmount() As Money
            Get
                Return Me.collectionAmountField
            End Get
            Set
                Me.collectionAmountField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AdjustmentType() As CodAdjustmentType
            Get
                Return Me.adjustmentTypeField
            End Get
            Set
                Me.adjustmentTypeField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property AdjustmentTypeSpecified() As Boolean
            Get
                Return Me.adjustmentTypeFieldSpecified
            End Get
            Set
                Me.adjustmentTypeFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Electronic() As Boolean
            Get
                Return Me.electronicField
            End Get
            Set
                Me.electronicField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ElectronicSpecified() As Boolean
            Get
                Return Me.electronicFieldSpecified
            End Get
            Set
                Me.electronicFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Barcodes() As PackageBarcodes
            Get
                Return Me.barcodesField
            End Get
            Set
                Me.barcodesField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Label() As ShippingDocument
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = Value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Validated dangerous-goods data for one package. The five value-typed members (Accessibility,
    ''' CargoAircraftOnly, Regulation, RadioactiveTransportIndex, LabelType) each have a Specified
    ''' companion. ReferenceId and Containers are reference types and need none.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class CompletedHazardousPackageDetail
        
        Private referenceIdField As String
        
        Private accessibilityField As DangerousGoodsAccessibilityType
        
        ''' <summary>
        ''' Enums default to their zero value, so only this flag, not the Accessibility value
        ''' itself, shows whether an accessibility was supplied.
        ''' </summary>
        Private accessibilityFieldSpecified As Boolean
        
        Private cargoAircraftOnlyField As Boolean
        
        ''' <summary>
        ''' The same pattern as Electronic above: CargoAircraftOnly = False is only sent when this
        ''' flag is True.
        ''' </summary>
        Private cargoAircraftOnlyFieldSpecified As Boolean
        
        Private regulationField As HazardousCommodityRegulationType
        
        Private regulationFieldSpecified As Boolean
        
        ''' <summary>
        ''' Decimal starts at 0, so 0 alone cannot mean "not given". RadioactiveTransportIndex = 0
        ''' with its Specified flag True sends an element holding 0; with the flag False no element
        ''' is sent.
        ''' </summary>
        Private radioactiveTransportIndexField As Decimal
        
        Private radioactiveTransportIndexFieldSpecified As Boolean
        
        Private labelTypeField As RadioactiveLabelType
        
        Private labelTypeFieldSpecified As Boolean
        
        ''' <summary>
        ''' The XmlElement attribute on Containers writes each item as its own sibling Containers
        ''' element, with no wrapper. Three such elements read in produce a three-item array, and a
        ''' Nothing array writes nothing.
        ''' </summary>
        Private containersField() As ValidatedHazardousContainer
        
        '''<remarks/>
        Public Property ReferenceId() As String
            Get
                Return Me.referenceIdField
            End Get
            Set
                Me.referenceIdField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Accessibility() As DangerousGoodsAccessibilityType
            Get
                Return Me.accessibilityField
            End Get
            Set
                Me.accessibilityField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property AccessibilitySpecified() As Boolean
            Get
                Return Me.accessibilityFieldSpecified
            End Get
            Set
                Me.accessibilityFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CargoAircraftOnly() As Boolean
            Get
                Return Me.cargoAircraftOnlyField
            End Get
            Set
                Me.cargoAircraftOnlyField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CargoAircraftOnlySpecified() As Boolean
            Get
                Return Me.cargoAircraftOnlyFieldSpecified
            End Get
            Set
                Me.cargoAircraftOnlyFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Regulation() As HazardousCommodityRegulationType
            Get
                Return Me.regulationField
            End Get
            Set
                Me.regulationField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property RegulationSpecified() As Boolean
            Get
                Return Me.regulationFieldSpecified
            End Get
            Set
                Me.regulationFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RadioactiveTransportIndex() As Decimal
            Get
                Return Me.radioactiveTransportIndexField
            End Get
            Set
                Me.radioactiveTransportIndexField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property RadioactiveTransportIndexSpecified() As Boolean
            Get
                Return Me.radioactiveTransportIndexFieldSpecified
            End Get
            Set
                Me.radioactiveTransportIndexFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LabelType() As RadioactiveLabelType
            Get
                Return Me.labelTypeField
            End Get
            Set
                Me.labelTypeField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property LabelTypeSpecified() As Boolean
            Get
                Return Me.labelTypeFieldSpecified
            End Get
            Set
                Me.labelTypeFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Containers")>  _
        Public Property Containers() As ValidatedHazardousContainer()
            Get
                Return Me.containersField
            End Get
            Set
                Me.containersField = Value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A single container within a validated hazardous package: an optional QValue gated by its
    ''' Specified flag, plus the commodity contents it holds.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ValidatedHazardousContainer
        
        Private qValueField As Decimal
        
        ''' <summary>
        ''' Must be set to True for QValue to reach the XML. Assigning QValue = 2.5 alone leaves the
        ''' element out.
        ''' </summary>
        Private qValueFieldSpecified As Boolean
        
        ''' <summary>
        ''' Flattened into repeated HazardousCommodities elements, the same way the package's
        ''' Containers list is.
        ''' </summary>
        Private hazardousCommoditiesField() As ValidatedHazardousCommodityContent
        
        '''<remarks/>
        Public Property QValue() As Decimal
            Get
                Return Me.qValueField
            End Get
            Set
                Me.qValueField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QValueSpecified() As Boolean
            Get
                Return Me.qValueFieldSpecified
            End Get
            Set
                Me.qValueFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("HazardousCommodities")>  _
        Public Property HazardousCommodities() As ValidatedHazardousCommodityContent()
            Get
                Return Me.hazardousCommoditiesField
            End Get
            Set
                Me.hazardousCommoditiesField = Value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One commodity inside a container. MassPoints is its only value-typed member and so the only
    ''' one with a Specified flag; the other four are reference types, omitted when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ValidatedHazardousCommodityContent
        
        Private descriptionField As ValidatedHazardousCommodityDescription
        
        Private quantityField As HazardousCommodityQuantityDetail
        
        Private massPointsField As Decimal
        
        ''' <summary>
        ''' Gates MassPoints like the other Specified flags. MassPoints = 1.5 with this False is
        ''' dropped on write, and a reply lacking the element leaves MassPoints at 0 with this
        ''' False.
        ''' </summary>
        Private massPointsFieldSpecified As Boolean
        
        Private optionsField As HazardousCommodityOptionDetail
        
        Private netExplosiveDetailField As NetExplosiveDetail
        
        '''<remarks/>
        Public Property Description() As ValidatedHazardousCommodityDescription
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Quantity() As HazardousCommodityQuantityDetail
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MassPoints() As Decimal
            Get
                Return Me.massPointsField
            End Get
            Set
                Me.massPointsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MassPointsSpecified() As Boolean
            Get
                Return Me.massPointsFieldSpecified
            End Get
            Set
                Me.massPointsFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Options() As HazardousCommodityOptionDetail
            Get
                Return Me.optionsField
            End Get
            Set
                Me.optionsField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NetExplosiveDetail() As NetExplosiveDetail
            Get
                Return Me.netExplosiveDetailField
            End Get
            Set
                Me.netExplosiveDetailField = Value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Descriptive data for a hazardous commodity. PackingGroup is an enum and therefore has a
    ''' Specified flag. Every other member is a string or an array, written only when not Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ValidatedHazardousCommodityDescription
        
        Private idField As String
        
        ''' <summary>
        ''' Kept as text rather than a number. The XmlElement attribute on SequenceNumber gives it
        ''' the XML schema type nonNegativeInteger, whose content is digits such as "3".
        ''' </summary>
        Private sequenceNumberField As String
        
        Private packingGroupField As HazardousCommodityPackingGroupType
        
        ''' <summary>
        ''' Only this flag, not a non-default PackingGroup value, decides whether the PackingGroup
        ''' element is written.
        ''' </summary>
        Private packingGroupFieldSpecified As Boolean
        
        Private packingInstructionsField As String
        
        Private properShippingNameField As String
        
        Private properShippingNameAndDescriptionField As String
        
        Private technicalNameField As String
        
        Private hazardClassField As String
        
        ''' <summary>
        ''' Each entry becomes its own SubsidiaryClasses element, so an array of two strings yields
        ''' two sibling elements with no enclosing list element.
        ''' </summary>
        Private subsidiaryClassesField() As String
        
        Private symbolsField As String
        
        Private tunnelRestrictionCodeField As String
        
        Private specialProvisionsField As String
        
        ''' <summary>
        ''' An enum array written as repeated Attributes elements, each holding the XML name of one
        ''' enum member.
        ''' </summary>
        Private attributesField() As HazardousCommodityAttributeType
        
        Private authorizationField As String
        
        Private labelTextField As String
        
        '''<remarks/>
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
        Public Property SequenceNumber() As String
            Get
                Return Me.sequenceNumberField
            End Get
            Set
                Me.sequenceNumberField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PackingGroup() As HazardousCommodityPackingGroupType
            Get
                Return Me.packingGroupField
            End Get
            Set
                Me.packingGroupField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PackingGroupSpecified() As Boolean
            Get
                Return Me.packingGroupFieldSpecified
            End Get
            Set
                Me.packingGroupFieldSpecified = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PackingInstructions() As String
            Get
                Return Me.packingInstructionsField
            End Get
            Set
                Me.packingInstructionsField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProperShippingName() As String
            Get
                Return Me.properShippingNameField
            End Get
            Set
                Me.properShippingNameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProperShippingNameAndDescription() As String
            Get
                Return Me.properShippingNameAndDescriptionField
            End Get
            Set
                Me.properShippingNameAndDescriptionField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TechnicalName() As String
            Get
                Return Me.technicalNameField
            End Get
            Set
                Me.technicalNameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HazardClass() As String
            Get
                Return Me.hazardClassField
            End Get
            Set
                Me.hazardClassField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("SubsidiaryClasses")>  _
        Public Property SubsidiaryClasses() As String()
            Get
                Return Me.subsidiaryClassesField
            End Get
            Set
                Me.subsidiaryClassesField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Symbols() As String
            Get
                Return Me.symbolsField
            End Get
            Set
                Me.symbolsField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TunnelRestrictionCode() As String
            Get
                Return Me.tunnelRestrictionCodeField
            End Get
            Set
                Me.tunnelRestrictionCodeField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SpecialProvisions() As String
            Get
                Return Me.specialProvisionsField
            End Get
            Set
                Me.specialProvisionsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Attributes")>  _
        Public Property Attributes() As HazardousCommodityAttributeType()
            Get
                Return Me.attributesField
            End Get
            Set
                Me.attributesField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Authorization() As String
            Get
                Return Me.authorizationField
            End Get
            Set
                Me.authorizationField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LabelText() As String
            Get
                Return Me.labelTextField
            End Get
            Set
                Me.labelTextField = Value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request body combining authentication, client, transaction and version details with the
    ''' shipment to process. All five members are reference types, so any left Nothing is simply
    ''' absent from the request XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ProcessShipmentRequest
        
        Private webAuthenticationDetailField As WebAuthenticationDetail
        
        Private clientDetailField As ClientDetail
        
        Private transactionDetailField As TransactionDetail
        
        Private versionField As VersionId
        
        ''' <summary>
        ''' The shipment being submitted. Leaving it Nothing sends a request with no
        ''' RequestedShipment element at all.
        ''' </summary>
        Private requestedShipmentField As RequestedShipment
        
        '''<remarks/>
        Public Property WebAuthenticationDetail() As WebAuthenticationDetail
            Get
                Return Me.webAuthenticationDetailField
            End Get
            Set
                Me.webAuthenticationDetailField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientDetail() As ClientDetail
            Get
                Return Me.clientDetailField
            End Get
            Set
                Me.clientDetailField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TransactionDetail() As TransactionDetail
            Get
                Return Me.transactionDetailField
            End Get
            Set
                Me.transactionDetailField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Version() As VersionId
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RequestedShipment() As RequestedShipment
            Get
                Return Me.requestedShipmentField
            End Get
            Set
                Me.requestedShipmentField = Value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reply to a tag operation. HighestSeverity is an enum with no Specified flag, so it is always
    ''' written, carrying its default value if never assigned. The other members are reference types
    ''' or an array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Class ProcessTagReply
        
        Private highestSeverityField As NotificationSeverityType
        
        ''' <summary>
        ''' Repeated Notifications elements with no wrapper, one per array item. Reading two such
        ''' elements yields a two-item array.
        ''' </summary>
        Private notificationsField() As Notification
        
        Private transactionDetailField As TransactionDetail
        
        Private versionField As VersionId
        
        ''' <summary>
        ''' Filled from the reply's CompletedShipmentDetail element, and stays Nothing when the
        ''' reply carries none.
        ''' </summary>
        Private completedShipmentDetailField As CompletedShipmentDetail
        
        '''<remarks/>
        Public Property HighestSeverity() As NotificationSeverityType
            Get
                Return Me.highestSeverityField
            End Get
            Set
                Me.highestSeverityField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Notifications")>  _
        Public Property Notifications() As Notification()
            Get
                Return Me.notificationsField
            End Get
            Set
                Me.notificationsField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TransactionDetail() As TransactionDetail
            Get
                Return Me.transactionDetailField
            End Get
            Set
                Me.transactionDetailField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Version() As VersionId
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CompletedShipmentDetail() As CompletedShipmentDetail
            Get
                Return Me.completedShipmentDetailField
            End Get
            Set
                Me.completedShipmentDetailField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class processTagCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Values handed over when the asynchronous call completes. Result reads only index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend keeps construction inside this assembly. The exception, cancelled flag and user
        ''' state go to AsyncCompletedEventArgs, which exposes them as Error, Cancelled and
        ''' UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Me. is required here because the parameter named results hides the field. Without it
            ' the assignment would target the parameter, and the field would stay Nothing.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProcessTagReply
            Get
                ' Runs before the cast so that a failed or cancelled call throws instead of
                ' returning a value. It raises a TargetInvocationException wrapping Error when
                ' Error is set, otherwise an InvalidOperationException when Cancelled is True.
                Me.RaiseExceptionIfNecessary
                ' Casts the first result to ProcessTagReply. Nothing passes through as Nothing,
                ' and an object of another type raises InvalidCastException.
                Return CType(Me.results(0),ProcessTagReply)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class processShipmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same role as in the tag variant: the completion's raw values, of which only the first is
        ''' used.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference as given, so Result reads whatever index 0 holds when it
            ' is accessed.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProcessShipmentReply
            Get
                ' A caller handling the Completed event should test Error and Cancelled first if
                ' it does not want this to throw.
                Me.RaiseExceptionIfNecessary
                ' Unlike the other wrappers, the reply type here is ProcessShipmentReply. A
                ' mismatched element fails the cast rather than returning Nothing.
                Return CType(Me.results(0),ProcessShipmentReply)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class deleteTagCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw completion values for the delete-tag call. Only element 0 is consulted.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the error, cancellation and user state. This class adds only
            ' the result array.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ShipmentReply
            Get
                ' Rethrows the stored failure or cancellation before the first element is touched.
                Me.RaiseExceptionIfNecessary
                ' This, the deleteShipment and the validateShipment wrappers all yield a
                ' ShipmentReply, so the same reply type comes back from three operations.
                Return CType(Me.results(0),ShipmentReply)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class deleteShipmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion values for the delete-shipment call, read through Result at index 0 only.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ShipmentReply
            Get
                ' Guarantees Result is never read from a call that ended in an error or a
                ' cancellation.
                Me.RaiseExceptionIfNecessary
                ' Casts the first result to ShipmentReply. A Nothing element gives Result =
                ' Nothing without an exception.
                Return CType(Me.results(0),ShipmentReply)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class validateShipmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion values for the validate-shipment call. Result reads only the first entry.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array, so the reply is taken from it only when Result is read.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ShipmentReply
            Get
                ' Throws the stored error, wrapped, or signals cancellation before any result is
                ' returned.
                Me.RaiseExceptionIfNecessary
                ' Returns the same ShipmentReply type as the delete wrappers, so code that
                ' inspects one can inspect the others.
                Return CType(Me.results(0),ShipmentReply)
            End Get
        End Property
    End Class
    
End Namespace
