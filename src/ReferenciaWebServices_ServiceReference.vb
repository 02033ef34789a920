' Defines the request message for an inventory-transfer operation and the completion arguments for
' its event-based async call. A TransferInventoryType carries session context entries, placed in
' the common namespace, and a list of inventory transfer records. The completion arguments keep
' the raw result array and expose element 0 as the typed response.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web

<System.SerializableAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:schemas-qad-com:xml-services")> _
Partial Public Class TransferInventoryType

    Private dsSessionContextField() As TtContext

    Private dsInventoryTransferField() As InventoryTransferType

    <System.Xml.Serialization.XmlArrayAttribute(Namespace:="urn:schemas-qad-com:xml-services:common"), _
    System.Xml.Serialization.XmlArrayItemAttribute("ttContext", IsNullable:=False)> _
    Public Property dsSessionContext() As TtContext()
        Get
            Return Me.dsSessionContextField
        End Get
        Set(ByVal value As TtContext())
            Me.dsSessionContextField = value
        End Set
    End Property

    ''' <summary>
    ''' Without an XmlArray attribute, the dsInventoryTransfer wrapper uses the type's own
    ''' namespace. Each record becomes an inventoryTransfer element, and Nothing entries are
    ''' skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("inventoryTransfer", IsNullable:=False)> _
    Public Property dsInventoryTransfer() As InventoryTransferType()
        Get
            Return Me.dsInventoryTransferField
        End Get
        Set(ByVal value As InventoryTransferType())
            Me.dsInventoryTransferField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class transferInventoryCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>
    ''' The getter throws rather than returning Nothing when the call faulted or was cancelled.
    ''' </summary>
    Public ReadOnly Property Result() As TransferInventoryResponseType
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), TransferInventoryResponseType)
        End Get
    End Property
End Class
