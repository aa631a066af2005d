Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web


Namespace QUAVOVEXOnlineUpdates
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetAllVersionsCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllVersionsCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetSpecificVersionCompletedEventHandler(ByVal sender As Object, ByVal e As GetSpecificVersionCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetVersions2CompletedEventHandler(ByVal sender As Object, ByVal e As GetVersions2CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetVersionsCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionsCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub RefreshXmlCacheCompletedEventHandler(ByVal sender As Object, ByVal e As RefreshXmlCacheCompletedEventArgs)
    
End Namespace
