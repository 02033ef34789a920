Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' This file shares the LORSANIX namespace with ImportTMS, so a type added to either must not
''' reuse a name declared in the other. Each delegate handles the Completed event of the
''' asynchronous proxy call with the same prefix and receives its matching CompletedEventArgs.
''' The code is generated from the service description, so changes belong in a regenerated
''' reference because hand edits are overwritten.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432")>  _
Public Delegate Sub IngresoTRCompletedEventHandler(ByVal sender As Object, ByVal e As IngresoTRCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.1432")>  _
Public Delegate Sub MFGDevolucionCompletedEventHandler(ByVal sender As Object, ByVal e As MFGDevolucionCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038")>  _
Public Delegate Sub SalidaTrasladoCompletedEventHandler(ByVal sender As Object, ByVal e As SalidaTrasladoCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038")>  _
Public Delegate Sub UpdateTrasladoCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateTrasladoCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub issueInventoryCompletedEventHandler(ByVal sender As Object, ByVal e As issueInventoryCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub issueWorkOrderComponentCompletedEventHandler(ByVal sender As Object, ByVal e As issueWorkOrderComponentCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub receiveInventoryCompletedEventHandler(ByVal sender As Object, ByVal e As receiveInventoryCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub receivePurchaseOrderCompletedEventHandler(ByVal sender As Object, ByVal e As receivePurchaseOrderCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub receiveWorkOrderCompletedEventHandler(ByVal sender As Object, ByVal e As receiveWorkOrderCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub transferInventoryCompletedEventHandler(ByVal sender As Object, ByVal e As transferInventoryCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub xxipreccvtCompletedEventHandler(ByVal sender As Object, ByVal e As xxipreccvtCompletedEventArgs)
