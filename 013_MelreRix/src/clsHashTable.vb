' Subclasses the framework Hashtable without adding any members, so an instance behaves exactly
' like a plain Hashtable.
Imports System.Collections

Public Class clsHashTable
    Inherits Hashtable
#Region "Declarations"
#End Region

#Region "Constructors"
#End Region

#Region "Public Interface - Functions"
#End Region

#Region "Public Interface - Subs/Properties"
#End Region

#Region "Private - Functions"
#End Region

#Region "Private - Subs"
#End Region
End Class
