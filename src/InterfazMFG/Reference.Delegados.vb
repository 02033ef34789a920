' Declares the handler signatures for the Completed events of four asynchronous service calls in
' the InterfazMFG namespace. Each delegate receives the sender and the CompletedEventArgs type
' that carries the result of the call sharing its prefix.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace InterfazMFG
    
    ''' <summary>
    ''' The GeneratedCode attribute marks these declarations as tool output, and any subscriber must
    ''' match this exact two-argument signature.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")>  _
    Public Delegate Sub DocumentoIngresoExport2CompletedEventHandler(ByVal sender As Object, ByVal e As DocumentoIngresoExport2CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")>  _
    Public Delegate Sub DocumentoSalidaExportCompletedEventHandler(ByVal sender As Object, ByVal e As DocumentoSalidaExportCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")>  _
    Public Delegate Sub MovimientoInternoExport2CompletedEventHandler(ByVal sender As Object, ByVal e As MovimientoInternoExport2CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")>  _
    Public Delegate Sub ValidaDevolucionClienteCompletedEventHandler(ByVal sender As Object, ByVal e As ValidaDevolucionClienteCompletedEventArgs)
    
End Namespace
