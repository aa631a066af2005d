Imports QUAVOVEXLogging.LogFile
Imports System.Data.SQLite
Imports NS = DorvaBex
Imports QUAVOVEXSpecificationUtil.BackgroundWorkerEx
Imports System.Windows.Forms
Imports QUAVOVEX = DorvaBex.QUAVOVEXModel

Partial Public Class Specification
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable


#Region "Delegates and Events"

    ''' <summary>
    ''' Handle the change title event for this specification. This is
    ''' raised whenever the undo redo buffer has a change which
    ''' has modified the title of the specification.
    ''' </summary>
    ''' <param name="title">The title of the specification</param>
    ''' <remarks>Provides an event hook task pane so it can mirror
    ''' the text in the title property of the specification.</remarks>
    Public Delegate Sub ChangeTitleEventHandler(ByVal title As String)

    ''' Primes the UI Cache on opening the specification
    Public Delegate Sub PrimeCacheWithItemsEventHandler(ByVal sender As Object, ByVal e As PrimeCacheEventArgs)

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' None is first, so it is the zero value that an unset field holds.
    ''' </summary>
    Public Enum enumProjectType
        None
        New_Build
        Extension
        Conversion
        Conservatory
        Multi_Storey_Extension
    End Enum
    ''' <summary>
    ''' None is first, so it is the zero value that an unset field holds.
    ''' </summary>
    Public Enum enumBuildingType
        None
        Agricultural_Buildings
        Commercial_Buildings
        Residential_Buildings
        Educational_Buildings
        Government_Buildings
        Industrial_Buildings
        Military_Buildings
        Parking_And_Storage
        Religious_Buildings
        Transit_Stations
    End Enum
    ''' <summary>
    ''' Values start at 1, so the default zero value of this enumeration matches no named stage.
    ''' </summary>
    Public Enum enumStages
        Performance = 1
        Full = 2
        Compliance = 3
        FM = 4
        Generation = Performance
        Rationalization = Full
        Developing = Performance
    End Enum

#End Region

End Class

''' <summary>
''' An entity which specifies the completion of a system which is built up
''' of other linked entities.
''' </summary>
''' <remarks></remarks>
Public Class SystemCompletionEntity

    Inherits Entity

    Public Sub New(objParent As QUAVOVEXSpecObject)
        MyBase.new(objParent)
    End Sub

    Public Sub New()
        MyBase.new()
    End Sub

    Public Shared Function CreateNewEntity(objParent As QUAVOVEXSpecObject) As SystemCompletionEntity

        ' Only this factory assigns a new ID and creation time; the constructors shown leave
        ' both to the base class.
        Dim objEnt As New SystemCompletionEntity(objParent)
        objEnt.EntityID = Guid.NewGuid()
        ' DateTime.Now is local time, not UTC.
        objEnt.CreatedDate = DateTime.Now
        Return objEnt

    End Function

    ''' <summary>
    ''' Always SystemCompletion, whatever the parent object.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As Entity.enumEntityType
        Get
            Return enumEntityType.SystemCompletion
        End Get
    End Property

End Class
