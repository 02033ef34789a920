Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ShipServiceWebReference
    
    ''' <summary>
    ''' Each enum here relies on implicit Integer values that count up from 0 in declaration order.
    ''' That makes the first member, here NAFTA_LOW_VALUE, the value of any field left unassigned.
    ''' Inserting or reordering members changes those numbers but not the XML text, so only code
    ''' that stores or compares the numbers is affected. Renaming a member, or changing an
    ''' XmlEnumAttribute string, changes the text sent and expected. XmlSerializer throws
    ''' InvalidOperationException when it reads text that matches no member, so the member names
    ''' must stay in step with the service's values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum CustomsDeclarationStatementType
        
        '''<remarks/>
        NAFTA_LOW_VALUE
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum CustomsOptionType
        
        '''<remarks/>
        COURTESY_RETURN_LABEL
        
        '''<remarks/>
        EXHIBITION_TRADE_SHOW
        
        '''<remarks/>
        FAULTY_ITEM
        
        '''<remarks/>
        FOLLOWING_REPAIR
        
        '''<remarks/>
        FOR_REPAIR
        
        '''<remarks/>
        ITEM_FOR_LOAN
        
        '''<remarks/>
        OTHER
        
        '''<remarks/>
        REJECTED
        
        '''<remarks/>
        REPLACEMENT
        
        '''<remarks/>
        TRIAL
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum CustomsRoleType
        
        '''<remarks/>
        EXPORTER
        
        '''<remarks/>
        IMPORTER
        
        '''<remarks/>
        LEGAL_AGENT
        
        '''<remarks/>
        PRODUCER
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DangerousGoodsAccessibilityType
        
        '''<remarks/>
        ACCESSIBLE
        
        '''<remarks/>
        INACCESSIBLE
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DangerousGoodsPackingOptionType
        
        '''<remarks/>
        OVERPACK
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DayOfWeekType
        
        '''<remarks/>
        FRI
        
        '''<remarks/>
        MON
        
        '''<remarks/>
        SAT
        
        '''<remarks/>
        SUN
        
        '''<remarks/>
        THU
        
        '''<remarks/>
        TUE
        
        '''<remarks/>
        WED
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DeletionControlType
        
        '''<remarks/>
        DELETE_ALL_PACKAGES
        
        '''<remarks/>
        DELETE_ENTIRE_CONSOLIDATION
        
        '''<remarks/>
        DELETE_ONE_PACKAGE
        
        '''<remarks/>
        LEGACY
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DestinationControlStatementType
        
        '''<remarks/>
        DEPARTMENT_OF_COMMERCE
        
        '''<remarks/>
        DEPARTMENT_OF_STATE
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DocTabContentType
        
        '''<remarks/>
        BARCODED
        
        '''<remarks/>
        CUSTOM
        
        '''<remarks/>
        MINIMUM
        
        '''<remarks/>
        STANDARD
        
        '''<remarks/>
        ZONE001
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DocTabZoneJustificationType
        
        '''<remarks/>
        LEFT
        
        '''<remarks/>
        RIGHT
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DocumentFormatOptionType
        
        '''<remarks/>
        SUPPRESS_ADDITIONAL_LANGUAGES
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum DropoffType
        
        '''<remarks/>
        BUSINESS_SERVICE_CENTER
        
        '''<remarks/>
        DROP_BOX
        
        '''<remarks/>
        REGULAR_PICKUP
        
        '''<remarks/>
        REQUEST_COURIER
        
        '''<remarks/>
        [STATION]
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum EMailNotificationAggregationType
        
        '''<remarks/>
        PER_PACKAGE
        
        '''<remarks/>
        PER_SHIPMENT
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum EMailNotificationEventType
        
        '''<remarks/>
        ON_DELIVERY
        
        '''<remarks/>
        ON_EXCEPTION
        
        '''<remarks/>
        ON_SHIPMENT
        
        '''<remarks/>
        ON_TENDER
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum EMailNotificationFormatType
        
        '''<remarks/>
        HTML
        
        '''<remarks/>
        [TEXT]
        
        '''<remarks/>
        WIRELESS
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum EMailNotificationRecipientType
        
        '''<remarks/>
        BROKER
        
        '''<remarks/>
        OTHER
        
        '''<remarks/>
        RECIPIENT
        
        '''<remarks/>
        SHIPPER
        
        '''<remarks/>
        THIRD_PARTY
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum EdtRequestType
        
        '''<remarks/>
        ALL
        
        '''<remarks/>
        NONE
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum EdtTaxType
        
        '''<remarks/>
        ADDITIONAL_TAXES
        
        '''<remarks/>
        CONSULAR_INVOICE_FEE
        
        '''<remarks/>
        CUSTOMS_SURCHARGES
        
        '''<remarks/>
        DUTY
        
        '''<remarks/>
        EXCISE_TAX
        
        '''<remarks/>
        FOREIGN_EXCHANGE_TAX
        
        '''<remarks/>
        GENERAL_SALES_TAX
        
        '''<remarks/>
        IMPORT_LICENSE_FEE
        
        '''<remarks/>
        INTERNAL_ADDITIONAL_TAXES
        
        '''<remarks/>
        INTERNAL_SENSITIVE_PRODUCTS_TAX
        
        '''<remarks/>
        OTHER
        
        '''<remarks/>
        SENSITIVE_PRODUCTS_TAX
        
        '''<remarks/>
        STAMP_TAX
        
        '''<remarks/>
        STATISTICAL_TAX
        
        '''<remarks/>
        TRANSPORT_FACILITIES_TAX
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum EmailOptionType
        
        '''<remarks/>
        SUPPRESS_ACCESS_EMAILS
        
        '''<remarks/>
        SUPPRESS_ADDITIONAL_LANGUAGES
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FedExLocationType
        
        '''<remarks/>
        FEDEX_EXPRESS_STATION
        
        '''<remarks/>
        FEDEX_FACILITY
        
        '''<remarks/>
        FEDEX_FREIGHT_SERVICE_CENTER
        
        '''<remarks/>
        FEDEX_GROUND_TERMINAL
        
        '''<remarks/>
        FEDEX_HOME_DELIVERY_STATION
        
        '''<remarks/>
        FEDEX_OFFICE
        
        '''<remarks/>
        FEDEX_SHIPSITE
        
        '''<remarks/>
        FEDEX_SMART_POST_HUB
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FreightBaseChargeCalculationType
        
        '''<remarks/>
        BEYOND
        
        '''<remarks/>
        LINE_ITEMS
        
        '''<remarks/>
        UNIT_PRICING
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FreightChargeBasisType
        
        '''<remarks/>
        CWT
        
        '''<remarks/>
        FLAT
        
        '''<remarks/>
        MINIMUM
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FreightClassType
        
        '''<remarks/>
        CLASS_050
        
        '''<remarks/>
        CLASS_055
        
        '''<remarks/>
        CLASS_060
        
        '''<remarks/>
        CLASS_065
        
        '''<remarks/>
        CLASS_070
        
        '''<remarks/>
        CLASS_077_5
        
        '''<remarks/>
        CLASS_085
        
        '''<remarks/>
        CLASS_092_5
        
        '''<remarks/>
        CLASS_100
        
        '''<remarks/>
        CLASS_110
        
        '''<remarks/>
        CLASS_125
        
        '''<remarks/>
        CLASS_150
        
        '''<remarks/>
        CLASS_175
        
        '''<remarks/>
        CLASS_200
        
        '''<remarks/>
        CLASS_250
        
        '''<remarks/>
        CLASS_300
        
        '''<remarks/>
        CLASS_400
        
        '''<remarks/>
        CLASS_500
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FreightCollectTermsType
        
        '''<remarks/>
        NON_RECOURSE_SHIPPER_SIGNED
        
        '''<remarks/>
        [STANDARD]
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FreightGuaranteeType
        
        '''<remarks/>
        GUARANTEED_DATE
        
        '''<remarks/>
        GUARANTEED_MORNING
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FreightOnValueType
        
        '''<remarks/>
        CARRIER_RISK
        
        '''<remarks/>
        OWN_RISK
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FreightRateQuoteType
        
        '''<remarks/>
        AUTOMATED
        
        '''<remarks/>
        MANUAL
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum FreightShipmentRoleType
        
        '''<remarks/>
        CONSIGNEE
        
        '''<remarks/>
        SHIPPER
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum GroundDeliveryEligibilityType
        
        '''<remarks/>
        ALTERNATE_DAY_SERVICE
        
        '''<remarks/>
        CARTAGE_AGENT_DELIVERY
        
        '''<remarks/>
        SATURDAY_DELIVERY
        
        '''<remarks/>
        USPS_DELIVERY
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HazardousCommodityAttributeType
        
        '''<remarks/>
        NOT_SUBJECT_TO_REGULATIONS
        
        '''<remarks/>
        PLACARDED_VEHICLE_REQUIRED
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HazardousCommodityDescriptionProcessingOptionType
        
        '''<remarks/>
        INCLUDE_SPECIAL_PROVISIONS
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HazardousCommodityLabelTextOptionType
        
        '''<remarks/>
        APPEND
        
        '''<remarks/>
        OVERRIDE
        
        '''<remarks/>
        [STANDARD]
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HazardousCommodityOptionType
        
        '''<remarks/>
        BATTERY
        
        '''<remarks/>
        HAZARDOUS_MATERIALS
        
        '''<remarks/>
        LIMITED_QUANTITIES_COMMODITIES
        
        '''<remarks/>
        ORM_D
        
        '''<remarks/>
        REPORTABLE_QUANTITIES
        
        '''<remarks/>
        SMALL_QUANTITY_EXCEPTION
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HazardousCommodityPackingGroupType
        
        '''<remarks/>
        [DEFAULT]
        
        '''<remarks/>
        I
        
        '''<remarks/>
        II
        
        '''<remarks/>
        III
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HazardousCommodityQuantityType
        
        '''<remarks/>
        GROSS
        
        '''<remarks/>
        NET
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HazardousCommodityRegulationType
        
        '''<remarks/>
        ADR
        
        '''<remarks/>
        DOT
        
        '''<remarks/>
        IATA
        
        '''<remarks/>
        ORMD
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HazardousContainerPackingType
        
        '''<remarks/>
        ALL_PACKED_IN_ONE
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum HomeDeliveryPremiumType
        
        '''<remarks/>
        APPOINTMENT
        
        '''<remarks/>
        DATE_CERTAIN
        
        '''<remarks/>
        EVENING
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum ImageId
        
        '''<remarks/>
        IMAGE_1
        
        '''<remarks/>
        IMAGE_2
        
        '''<remarks/>
        IMAGE_3
        
        '''<remarks/>
        IMAGE_4
        
        '''<remarks/>
        IMAGE_5
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum InternationalControlledExportType
        
        '''<remarks/>
        DEA_036
        
        '''<remarks/>
        DEA_236
        
        '''<remarks/>
        DEA_486
        
        '''<remarks/>
        DSP_05
        
        '''<remarks/>
        DSP_61
        
        '''<remarks/>
        DSP_73
        
        '''<remarks/>
        DSP_85
        
        '''<remarks/>
        DSP_94
        
        '''<remarks/>
        DSP_LICENSE_AGREEMENT
        
        '''<remarks/>
        FROM_FOREIGN_TRADE_ZONE
        
        '''<remarks/>
        WAREHOUSE_WITHDRAWAL
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum InternationalDocumentContentType
        
        '''<remarks/>
        DERIVED
        
        '''<remarks/>
        DOCUMENTS_ONLY
        
        '''<remarks/>
        NON_DOCUMENTS
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum LabelFormatType
        
        '''<remarks/>
        COMMON2D
        
        '''<remarks/>
        FEDEX_FREIGHT_STRAIGHT_BILL_OF_LADING
        
        '''<remarks/>
        LABEL_DATA_ONLY
        
        '''<remarks/>
        VICS_BILL_OF_LADING
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum LabelMaskableDataType
        
        '''<remarks/>
        CUSTOMS_VALUE
        
        '''<remarks/>
        DUTIES_AND_TAXES_PAYOR_ACCOUNT_NUMBER
        
        '''<remarks/>
        SECONDARY_BARCODE
        
        '''<remarks/>
        SHIPPER_ACCOUNT_NUMBER
        
        '''<remarks/>
        TERMS_AND_CONDITIONS
        
        '''<remarks/>
        TRANSPORTATION_CHARGES_PAYOR_ACCOUNT_NUMBER
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum LabelOrderType
        
        '''<remarks/>
        SHIPPING_LABEL_FIRST
        
        '''<remarks/>
        SHIPPING_LABEL_LAST
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum LabelPrintingOrientationType
        
        '''<remarks/>
        BOTTOM_EDGE_OF_TEXT_FIRST
        
        '''<remarks/>
        TOP_EDGE_OF_TEXT_FIRST
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum LabelRotationType
        
        '''<remarks/>
        LEFT
        
        '''<remarks/>
        NONE
        
        '''<remarks/>
        RIGHT
        
        '''<remarks/>
        UPSIDE_DOWN
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum LabelStockType
        
        '''<remarks/>
        PAPER_4X6
        
        '''<remarks/>
        PAPER_4X8
        
        '''<remarks/>
        PAPER_4X9
        
        '''<remarks/>
        PAPER_6X4
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("PAPER_7X4.75")>  _
        PAPER_7X475
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("PAPER_8.5X11_BOTTOM_HALF_LABEL")>  _
        PAPER_85X11_BOTTOM_HALF_LABEL
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("PAPER_8.5X11_TOP_HALF_LABEL")>  _
        PAPER_85X11_TOP_HALF_LABEL
        
        '''<remarks/>
        PAPER_LETTER
        
        '''<remarks/>
        STOCK_4X6
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("STOCK_4X6.75_LEADING_DOC_TAB")>  _
        STOCK_4X675_LEADING_DOC_TAB
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("STOCK_4X6.75_TRAILING_DOC_TAB")>  _
        STOCK_4X675_TRAILING_DOC_TAB
        
        '''<remarks/>
        STOCK_4X8
        
        '''<remarks/>
        STOCK_4X9_LEADING_DOC_TAB
        
        '''<remarks/>
        STOCK_4X9_TRAILING_DOC_TAB
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum LiabilityCoverageType
        
        '''<remarks/>
        [NEW]
        
        '''<remarks/>
        USED_OR_RECONDITIONED
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum LinearUnits
        
        '''<remarks/>
        CM
        
        '''<remarks/>
        [IN]
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum MinimumChargeType
        
        '''<remarks/>
        CUSTOMER
        
        '''<remarks/>
        CUSTOMER_FREIGHT_WEIGHT
        
        '''<remarks/>
        EARNED_DISCOUNT
        
        '''<remarks/>
        MIXED
        
        '''<remarks/>
        RATE_SCALE
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum NaftaImporterSpecificationType
        
        '''<remarks/>
        IMPORTER_OF_RECORD
        
        '''<remarks/>
        RECIPIENT
        
        '''<remarks/>
        UNKNOWN
        
        '''<remarks/>
        VARIOUS
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum NaftaNetCostMethodCode
        
        '''<remarks/>
        NC
        
        '''<remarks/>
        NO
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum NaftaPreferenceCriterionCode
        
        '''<remarks/>
        A
        
        '''<remarks/>
        B
        
        '''<remarks/>
        C
        
        '''<remarks/>
        D
        
        '''<remarks/>
        E
        
        '''<remarks/>
        F
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum NaftaProducerDeterminationCode
        
        '''<remarks/>
        NO_1
        
        '''<remarks/>
        NO_2
        
        '''<remarks/>
        NO_3
        
        '''<remarks/>
        YES
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum NaftaProducerSpecificationType
        
        '''<remarks/>
        AVAILABLE_UPON_REQUEST
        
        '''<remarks/>
        MULTIPLE_SPECIFIED
        
        '''<remarks/>
        SAME
        
        '''<remarks/>
        SINGLE_SPECIFIED
        
        '''<remarks/>
        UNKNOWN
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum NetExplosiveClassificationType
        
        '''<remarks/>
        NET_EXPLOSIVE_CONTENT
        
        '''<remarks/>
        NET_EXPLOSIVE_MASS
        
        '''<remarks/>
        NET_EXPLOSIVE_QUANTITY
        
        '''<remarks/>
        NET_EXPLOSIVE_WEIGHT
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum NotificationSeverityType
        
        '''<remarks/>
        [ERROR]
        
        '''<remarks/>
        FAILURE
        
        '''<remarks/>
        NOTE
        
        '''<remarks/>
        SUCCESS
        
        '''<remarks/>
        WARNING
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum OversizeClassType
        
        '''<remarks/>
        OVERSIZE_1
        
        '''<remarks/>
        OVERSIZE_2
        
        '''<remarks/>
        OVERSIZE_3
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PackageSpecialServiceType
        
        '''<remarks/>
        ALCOHOL
        
        '''<remarks/>
        APPOINTMENT_DELIVERY
        
        '''<remarks/>
        COD
        
        '''<remarks/>
        DANGEROUS_GOODS
        
        '''<remarks/>
        DRY_ICE
        
        '''<remarks/>
        NON_STANDARD_CONTAINER
        
        '''<remarks/>
        PRIORITY_ALERT
        
        '''<remarks/>
        SIGNATURE_OPTION
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PackagingType
        
        '''<remarks/>
        FEDEX_10KG_BOX
        
        '''<remarks/>
        FEDEX_25KG_BOX
        
        '''<remarks/>
        FEDEX_BOX
        
        '''<remarks/>
        FEDEX_ENVELOPE
        
        '''<remarks/>
        FEDEX_EXTRA_LARGE_BOX
        
        '''<remarks/>
        FEDEX_LARGE_BOX
        
        '''<remarks/>
        FEDEX_MEDIUM_BOX
        
        '''<remarks/>
        FEDEX_PAK
        
        '''<remarks/>
        FEDEX_SMALL_BOX
        
        '''<remarks/>
        FEDEX_TUBE
        
        '''<remarks/>
        YOUR_PACKAGING
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PageQuadrantType
        
        '''<remarks/>
        BOTTOM_LEFT
        
        '''<remarks/>
        BOTTOM_RIGHT
        
        '''<remarks/>
        TOP_LEFT
        
        '''<remarks/>
        TOP_RIGHT
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PaymentType
        
        '''<remarks/>
        [ACCOUNT]
        
        '''<remarks/>
        COLLECT
        
        '''<remarks/>
        RECIPIENT
        
        '''<remarks/>
        SENDER
        
        '''<remarks/>
        THIRD_PARTY
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PendingShipmentProcessingOptionType
        
        '''<remarks/>
        ALLOW_MODIFICATIONS
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PendingShipmentType
        
        '''<remarks/>
        EMAIL
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PhysicalFormType
        
        '''<remarks/>
        GAS
        
        '''<remarks/>
        LIQUID
        
        '''<remarks/>
        SOLID
        
        '''<remarks/>
        SPECIAL
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PhysicalPackagingType
        
        '''<remarks/>
        BAG
        
        '''<remarks/>
        BARREL
        
        '''<remarks/>
        BASKET
        
        '''<remarks/>
        BOX
        
        '''<remarks/>
        BUCKET
        
        '''<remarks/>
        BUNDLE
        
        '''<remarks/>
        CARTON
        
        '''<remarks/>
        [CASE]
        
        '''<remarks/>
        CONTAINER
        
        '''<remarks/>
        CRATE
        
        '''<remarks/>
        CYLINDER
        
        '''<remarks/>
        DRUM
        
        '''<remarks/>
        ENVELOPE
        
        '''<remarks/>
        HAMPER
        
        '''<remarks/>
        OTHER
        
        '''<remarks/>
        PAIL
        
        '''<remarks/>
        PALLET
        
        '''<remarks/>
        PIECE
        
        '''<remarks/>
        REEL
        
        '''<remarks/>
        ROLL
        
        '''<remarks/>
        SKID
        
        '''<remarks/>
        TANK
        
        '''<remarks/>
        TUBE
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PickupRequestSourceType
        
        '''<remarks/>
        AUTOMATION
        
        '''<remarks/>
        CUSTOMER_SERVICE
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PickupRequestType
        
        '''<remarks/>
        FUTURE_DAY
        
        '''<remarks/>
        SAME_DAY
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fedex.com/ws/ship/v17")>  _
    Public Enum PricingCodeType
        
        '''<remarks/>
        ACTUAL
        
        '''<remarks/>
        ALTERNATE
        
        '''<remarks/>
        BASE
        
        '''<remarks/>
        HUNDREDWEIGHT
        
        '''<remarks/>
        HUNDREDWEIGHT_ALTERNATE
        
        '''<remarks/>
        INTERNATIONAL_DISTRIBUTION
        
        '''<remarks/>
        INTERNATIONAL_ECONOMY_SERVICE
        
        '''<remarks/>
        LTL_FREIGHT
        
        '''<remarks/>
        PACKAGE
        
        '''<remarks/>
        SHIPMENT
        
        '''<remarks/>
        SHIPMENT_FIVE_POUND_OPTIONAL
        
        '''<remarks/>
        SHIPMENT_OPTIONAL
        
        '''<remarks/>
        SPECIAL
    End Enum
    
End Namespace
