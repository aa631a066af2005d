' Hands a finished asynchronous call's outcome to completion handlers: the raw results array, any
' exception, the cancellation flag and caller state, with the first result read as a Boolean.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web

Namespace QUAVOVEXOnlineUpdates
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RefreshXmlCacheCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored as given, so later changes to it by the caller show
            ' through Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws if the call failed or was cancelled, so Result never returns a value from
                ' an unsuccessful call.
                Me.RaiseExceptionIfNecessary
                ' Only element 0 is read; an empty array throws here.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace
