' Declares the handler delegate types for the completion events of the ReceberXml, ReceberXml2 and
' ReceberXml3 asynchronous calls; each one takes the sender and that call's own completion
' arguments.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace WsArmazenamento
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ReceberXml2CompletedEventHandler(ByVal sender As Object, ByVal e As ReceberXml2CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ReceberXml3CompletedEventHandler(ByVal sender As Object, ByVal e As ReceberXml3CompletedEventArgs)
    
    ''' <summary>
    ''' Each delegate accepts only its own arguments type, so the three handlers cannot be swapped
    ''' for one another.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ReceberXmlCompletedEventHandler(ByVal sender As Object, ByVal e As ReceberXmlCompletedEventArgs)
    
End Namespace
