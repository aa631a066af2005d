''' <summary>
''' Data Model
''' </summary>
''' <remarks></remarks>
Partial Public Class Keyword
    Inherits QUAVOVEXSpecObject
    Implements IHasUserGuidance

#Region "Constants/Special Keyword IDs"


    ''' <summary>
    ''' Each *_ID constant is matched against AuthEnvID, not QUAVOVEXKeywordID, by
    ''' IsSystemManufacturer, IsManufacturer, IsProductReference, IsSuppliedBy and
    ''' IsSystemReference. The values are compared as strings, so they must match AuthEnvID exactly,
    ''' with no padding.
    ''' </summary>
    Public Const SYSTEM_MANUFACTURER_KEYWORD_NAME As String = "System manufacturer"
    Public Const SYSTEM_MANUFACTURER_KEYWORD_ID As String = "1"

    Public Const MANUFACTURER_KEYWORD_NAME As String = "Manufacturer"
    Public Const MANUFACTURER_KEYWORD_ID As String = "30"

    Public Const PRODUCT_REFERENCE_KEYWORD_NAME As String = "Product reference"
    Public Const PRODUCT_REFERENCE_KEYWORD_ID As String = "1191"

    Public Const SUPPLIED_BY_KEYWORD_NAME As String = "Supplied by"
    Public Const SUPPLIED_BY_KEYWORD_ID As String = "20260"

    Public Const SYSTEM_REFERENCE_KEYWORD_NAME As String = "System reference"
    Public Const SYSTEM_REFERENCE_KEYWORD_ID As String = "16692"


#End Region

#Region "Internal DB only properties"


    ''' <summary>
    ''' There is one status slot per document stage. The KeywordStatus getter reads only Status01
    ''' (stage 1) and Status02 (stage 2). Excluding a keyword through the KeywordStatus setter
    ''' resets all five slots to 0.
    ''' </summary>
    Private m_intStatus01 As Integer ' used internally only
    Private m_intStatus02 As Integer ' used internally only
    Private m_intStatus03 As Integer ' used internally only
    Private m_intStatus04 As Integer ' used internally only
    Private m_intStatus05 As Integer ' used internally only
    ''' <summary>
    ''' Holds the Excluded flag as an Integer. The Excluded setter stores VB's conversion of True
    ''' (-1) or False (0), and the getter treats any non-zero value as True.
    ''' </summary>
    Private m_intExcluded As Integer
#End Region

#Region "Data Properties"

    ''' <summary>
    ''' These are backing fields for the public properties below. Most setters compare the new value
    ''' against the field and call OnPropertyChanged with the old value only when it differs.
    ''' </summary>
    Private m_objKeywordID As Guid
    Private m_objQUAVOVEXKeywordID As String
    Private m_strKeywordName As String
    Private m_strKeywordValue As String
    ''' <summary>
    ''' Nullable fields keep "not set" apart from a real 0 or False. Setters compare them with
    ''' Nullable.Equals, so assigning Nothing over Nothing is not reported as a change.
    ''' </summary>
    Private m_intSortOrder As Integer?
    Private m_intSelectionMode As Integer?
    Private m_bIsEditableByDefault As Boolean?

    Private m_objGuidanceID As String
    Private m_objSuggestedValueID As String
    ''' <summary>
    ''' Written out as the constraint element by both full XML builders. Nothing in this class
    ''' branches on its value.
    ''' </summary>
    Private m_intConstraint As Integer? 'DropDownType? why is this an int?
    Private m_bHasSuggestedValues As Boolean? 'HasDrop I dont like this property its doing, needs to be updated!
    Private m_bIsComponent As Boolean?
    ''' <summary>
    ''' Starts at 0, which is no KeywordTypes member, until a value is assigned. For such a keyword
    ''' IsSpecialKeyword is False and HasSVals reads True. CreateKeyword assigns QUAVOVEXAuthored.
    ''' </summary>
    Private m_objKeywordType As KeywordTypes
    Private m_strLastModifiedQUAVOVEXAuthorID As String
    Private m_strLastModifiedQUAVOVEXEditorID As String
    Private m_strLastModifiedUserID As String
    Private m_objLastModifiedDate As Date?
    Private m_decNumericValue As Decimal?
    Private m_objDateValue As Date?
    Private m_bIsIdentifier As Boolean?
    ''' <summary>
    ''' The four checkout fields are set and cleared in bulk by CheckoutUniversalKeywords and
    ''' CheckinAllUniversalKeywords. Their setters raise no change notification.
    ''' </summary>
    Private m_strCheckedOutUserId As String
    Private m_objCheckedOutTime As Date?
    Private m_strCheckedOutMachine As String
    Private m_intCheckedOutLockCount As Integer?
    ''' <summary>
    ''' SourceKeywordID and OfficeMasterID identify the keyword this one derives from.
    ''' GetLastValidateGuidanceDate prefers a non-empty OfficeMasterID, and
    ''' RejectAndSwitchToUserCreated clears both.
    ''' </summary>
    Private m_objSourceKeywordID As Guid?
    Private m_strAuthEnvID As String
    Private m_bIsTemporaryValidate As Boolean?
    Private m_objValidatePollingID As Guid?
    Private m_objOfficeMasterID As Guid?
    Private m_objCreatedDate As Date?
    Private m_strCompilerID As String
    Private m_objLastQUAVOVEXValidatedDate As Date?
    Private m_objLastOMValidatedDate As Date?
    ''' <summary>
    ''' The tree is held only through ParentKeywordID. Children are found by scanning every cached
    ''' keyword for a matching value (GetChildKeywords), so the parent keeps no list of its
    ''' children.
    ''' </summary>
    Private m_objParentKeywordID As Guid?
    Private m_objParentEntityID As Guid?
    Private m_objPrimarySourceDocumentID As Guid?

#End Region 'this entire region needs to disapear in the rewrite as we should only be holding data once not many times!!!! Refreshing data should just update the obejct not create a new one!
#Region "Enumerations"
    ''' <summary>
    ''' defines the types of keywords
    ''' </summary>
    ''' <remarks></remarks>
    Enum KeywordTypes
        ''' <summary>
        ''' These numbers are written into the tpe attribute through Convert.ToInt32 and read back
        ''' through InternalKeywordType, so existing values must not be renumbered.
        ''' </summary>
        Universal = 1
        QUAVOVEXAuthored = 2
        Relational = 3
        QUAVOVEXPlus = 4
        UserAuthored = 5
    End Enum

    ''' <summary>
    ''' Values 0 to 2 are stored per stage in Status01 or Status02. The KeywordStatus setter never
    ''' writes -1 into a slot; exclusion goes into the separate Excluded flag.
    ''' </summary>
    Enum KeywordStatuses
        Excluded = -1
        Visible = 0
        Parked = 1
        OverridenByQUAVOVEXPlus = 2
    End Enum
    ''' <summary>
    ''' Selects what the private GetXML emits. Full and Scope include child keywords while Schedule
    ''' skips them, and only Full (non-revision) fills the SEnts link list.
    ''' </summary>
    Private Enum XMLTypes
        ''' <summary>Full XML for Keyword object</summary>
        Full
        ''' <summary>XML used for syncing primary and secondary scope</summary>
        Scope
        Schedule
    End Enum
#End Region

#Region "Constructors"
    ''' <summary>
    ''' All fields keep their type defaults, so KeywordID is Guid.Empty and KeywordType is 0 until
    ''' they are assigned.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' adds a keywor object to a specified parent, needs to be added to the savelist to be created in the database. 
    ''' </summary>
    ''' <param name="objParent"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateKeyword(ByVal objParent As Specification) As Keyword
        ' Now is captured once and stored as CreatedDate. The keyword is only built in memory:
        ' ParentSpec is set so that later cache lookups such as GetChildKeywords and ParentKeyword
        ' work, but nothing is added to the cache or the save list here.
        Dim objNow As Date = Date.Now
        Dim objKeyword As New Keyword()
        With objKeyword
            ' A fresh Guid gives the keyword its own identity for Equals, GetHashCode and
            ' EntityKey. InsertKeywordCopyAfter overwrites it with the source keyword's ID.
            .KeywordID = Guid.NewGuid
            .ParentSpec = objParent
            .CreatedDate = objNow
            .KeywordType = KeywordTypes.QUAVOVEXAuthored
        End With
        Return objKeyword
    End Function
#End Region
#Region "Properties"

#Region "Data Properties"
    ''' <summary>
    ''' When True, GetXML keeps child keywords flagged IsTemporaryValidate. GetXML copies this flag
    ''' onto each child before serialising it, so the whole subtree is filtered the same way.
    ''' </summary>
    Private _IncludeValidateInfo As Boolean = False
    Public Property IncludeValidateInfo() As Boolean
        Get
            Return _IncludeValidateInfo
        End Get
        Set(ByVal value As Boolean)
            _IncludeValidateInfo = value
        End Set
    End Property


    ''' <summary>
    ''' Exposes KeywordID through IHasUserGuidance. Assignments go through the KeywordID setter, so
    ''' change notification still fires.
    ''' </summary>
    Public Property GenericId() As Guid Implements IHasUserGuidance.GenericId
        Get
            Return Me.KeywordID
        End Get
        Set(ByVal value As Guid)
            Me.KeywordID = value
        End Set
    End Property
    Public Property KeywordID() As Guid
        Get
            Return m_objKeywordID
        End Get
        Set(ByVal Value As Guid)
            ' Guid comparison is by value, so assigning the same ID again raises nothing. The old
            ' ID is passed with the property name so listeners can see both values.
            If Value <> m_objKeywordID Then
                Dim objOldValue As Guid = m_objKeywordID
                m_objKeywordID = Value
                OnPropertyChanged("KeywordID", objOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' holds the QUAVOVEX's unique Keyword ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property QUAVOVEXKeywordID() As String
        Get
            Return m_objQUAVOVEXKeywordID
        End Get
        Set(ByVal Value As String)
            ' VB's <> on strings treats Nothing and "" as equal, so switching between them raises
            ' no change notification and leaves the field as it was.
            If Value <> m_objQUAVOVEXKeywordID Then
                Dim objOldValue As String = m_objQUAVOVEXKeywordID
                m_objQUAVOVEXKeywordID = Value
                OnPropertyChanged("QUAVOVEXKeywordID", objOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' the title of the Keyword
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KeywordName() As String
        Get
            Return m_strKeywordName
        End Get
        Set(ByVal Value As String)
            If Value <> m_strKeywordName Then
                Dim strOldValue As String = m_strKeywordName
                m_strKeywordName = Value
                OnPropertyChanged("KeywordName", strOldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the value so that each RlEnt's Txt holds the LinkTitle of the matching non-excluded
    ''' KeywordLinkInfo, found by ChildEntityID. Null or empty input is returned unchanged.
    ''' Malformed XML makes XElement.Parse throw, and because the KeywordValue getter calls this
    ''' method, reading KeywordValue throws as well.
    ''' </summary>
    Private Overloads Function GetLinkTitles(ByVal keywordValue As String) As String
        If (Not String.IsNullOrEmpty(keywordValue)) Then
            Dim xKeywordValue As XElement = XElement.Parse(keywordValue, LoadOptions.PreserveWhitespace)

            For Each elRL As XElement In xKeywordValue.Descendants("RlEnt")
                Dim id As Guid = Guid.Empty
                ' An id that fails to parse leaves id as Guid.Empty. It then matches only a link
                ' whose ChildEntityID is Guid.Empty.
                Guid.TryParse(elRL.@id, id)
                ' GetChildEntityLinks queries the cache again for every RlEnt, so the cost grows
                ' with the number of links times the number of link elements.
                Dim lnk As KeywordLinkInfo = (From d In Me.GetChildEntityLinks()
                                               Where d.ChildEntityID = id).FirstOrDefault()

                ' When no link matches, the element keeps the Txt it was stored with.
                If (lnk IsNot Nothing) Then
                    elRL.Descendants("Txt").Remove()
                    Dim replacement As New XElement("Txt")
                    replacement.Add(lnk.LinkTitle)
                    elRL.Add(replacement)
                End If

            Next
            ' Returns the serialised tree rather than the original string, so the text can differ
            ' in layout from what was stored even when no title changed.
            Return xKeywordValue.ToString
        End If
        Return keywordValue
    End Function

    ''' <summary>
    ''' Strips every Txt beneath each RlEnt and keeps the element and its attributes. This is the
    ''' reverse of the title insertion done by GetLinkTitles. Null or empty input is returned as is.
    ''' </summary>
    Private Overloads Function RemoveLinkTitles(ByVal keywordValue As String) As String
        If (Not String.IsNullOrEmpty(keywordValue)) Then
            Dim xKeywordValue As XElement = XElement.Parse(keywordValue, LoadOptions.PreserveWhitespace)
            For Each elRL As XElement In xKeywordValue.Descendants("RlEnt")
                elRL.Descendants("Txt").Remove()
            Next
            Return xKeywordValue.ToString
        End If
        Return keywordValue
    End Function


    ''' <summary>
    ''' the keywords value (mixed xml document)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KeywordValue() As String
        Get
            ' Reads return the stored XML with link titles refreshed by GetLinkTitles, while
            ' writes store the given string unchanged. Reading the value and assigning it back
            ' therefore persists the refreshed titles.
            Return GetLinkTitles(m_strKeywordValue)
        End Get
        Set(ByVal Value As String)
            ' The comparison is against the raw stored string, not the title-refreshed form the
            ' getter returns, so writing back an unchanged read can still register as a change.
            If Value <> m_strKeywordValue Then
                Dim strOldValue As String = m_strKeywordValue
                m_strKeywordValue = Value
                OnPropertyChanged("KeywordValue", strOldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This returns the dirty value of KeywordValue. It is on purpose that this is left in the code this can be used for debug information.
    ''' A so-called dirty value is used when cleaning the value is not the circumstance, e.g when checking for a Break in the cache when unlinking a clause. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <wring>This should only be used in very specific circumstances.</wring>
    Public ReadOnly Property UncleanedKeywordValue() As String
        Get
            ' Returns the stored string without the RlEnt Txt refresh. GetXML parses it to recover
            ' a link's original Txt when the linked entity can no longer be found.
            Return m_strKeywordValue
        End Get
    End Property


    ''' <summary>
    ''' A read-only property that is used to return the inner text of the KeywordValue property. This ignores all XML mark-up and returns all text between elements.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property KeywordValueInnerText() As String
        Get
            ' Parses the title-refreshed value and returns XElement.Value, which joins all
            ' descendant text. For example, <Txt>Steel <RlEnt><Txt>Beam</Txt></RlEnt></Txt> yields
            ' "Steel Beam". The parse does not preserve whitespace, so whitespace-only text nodes
            ' are dropped. Null or empty values give String.Empty.
            Dim strValue As String = String.Empty
            If (Not String.IsNullOrEmpty(Me.KeywordValue)) Then
                Dim xKeywordValue As XElement = XElement.Parse(Me.KeywordValue)
                strValue = xKeywordValue.Value
            End If
            Return strValue
        End Get
    End Property

    ''' <summary>
    ''' the status of the keyword at the current stage of the parent specification
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KeywordStatus() As KeywordStatuses
        Get
            ' The Excluded flag takes precedence. Otherwise the slot for ParentSpec.Stage is
            ' mapped onto KeywordStatuses. ParentSpec must be set and at stage 1 or 2; any other
            ' stage throws ArgumentException. IsExcluded, IsVisible, IsParked and both XML
            ' builders read this property, so they share the same precondition.
            Dim objStatus As KeywordStatuses
            Dim intStatus As Integer?

            If Excluded Then
                objStatus = KeywordStatuses.Excluded
            Else
                Select Case CInt(ParentSpec.Stage)
                    Case 1
                        intStatus = Status01
                    Case 2
                        intStatus = Status02
                    Case Else
                        Throw New ArgumentException("Invalid document stage")
                End Select

                ' intStatus is assigned from a non-nullable Integer in both cases that do not
                ' throw, so a stored 0 reaches Enum.Parse and comes back as Visible.
                If Not intStatus.HasValue Then
                    objStatus = KeywordStatuses.Visible
                Else
                    ' Enum.Parse accepts any numeric string, even one with no named member. A
                    ' stored 7 yields KeywordStatuses value 7, which IsVisible, IsParked and
                    ' IsExcluded all treat as False.
                    objStatus = CType([Enum].Parse(GetType(KeywordStatuses), CStr(intStatus)), KeywordStatuses)
                End If
            End If

            Return objStatus
        End Get
        Set(ByVal Value As KeywordStatuses)
            Dim objOldValue As KeywordStatuses = KeywordStatus

            ' Excluding sets the flag and resets all five stage slots to 0, so un-excluding later
            ' starts from Visible in every stage. Any other status clears the flag and writes only
            ' the current stage's slot. For example, at stage 2, setting Parked makes Excluded
            ' False and Status02 1 while Status01 keeps its value.
            If Value = KeywordStatuses.Excluded Then
                Excluded = True
                Status01 = 0
                Status02 = 0
                Status03 = 0
                Status04 = 0
                Status05 = 0
            Else
                Excluded = False
                ' The stage check runs after Excluded has already been cleared, so an invalid
                ' stage throws with the Excluded flag left False.
                Select Case CInt(ParentSpec.Stage)
                    Case 1
                        Status01 = Convert.ToInt32(Value)
                    Case 2
                        Status02 = Convert.ToInt32(Value)
                    Case Else
                        Throw New ArgumentException("Invalid document stage")
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike most setters in this class, the checkout properties do not call OnPropertyChanged.
    ''' Their changes are not reported through the property-change path, and the properties are
    ''' Overridable.
    ''' </summary>
    Public Overridable Property CheckedOutUserId() As String
        Get
            Return m_strCheckedOutUserId
        End Get
        Set(ByVal Value As String)
            If Value <> m_strCheckedOutUserId Then
                Dim strOldValue As String = m_strCheckedOutUserId
                m_strCheckedOutUserId = Value
            End If
        End Set
    End Property
    Public Overridable Property CheckedOutTime() As Date?
        Get
            Return m_objCheckedOutTime
        End Get
        Set(ByVal Value As Date?)
            ' Nullable.Equals treats two Nothing values as equal, so clearing an already-cleared
            ' time changes nothing.
            If Not m_objCheckedOutTime.Equals(Value) Then
                Dim oldValue As Date? = m_objCheckedOutTime
                m_objCheckedOutTime = Value
            End If
        End Set
    End Property
    Public Overridable Property CheckedOutMachine() As String
        Get
            Return m_strCheckedOutMachine
        End Get
        Set(ByVal Value As String)
            If Value <> m_strCheckedOutMachine Then
                Dim strOldValue As String = m_strCheckedOutMachine
                m_strCheckedOutMachine = Value
            End If
        End Set
    End Property
    Public Overridable Property CheckedOutLockCount() As Integer?
        Get
            Return m_intCheckedOutLockCount
        End Get
        Set(ByVal Value As Integer?)
            If Not m_intCheckedOutLockCount.Equals(Value) Then
                Dim oldValue As Integer? = m_intCheckedOutLockCount
                m_intCheckedOutLockCount = Value
            End If
        End Set
    End Property

#End Region 'brings back the actual value and handles the linking and removing of links

#Region "readonly properties? These should be passed by value and only allow a setter to update. "

    ''' <summary>
    ''' Friend access keeps the per-stage slots writable only inside this assembly. Each change
    ''' raises OnPropertyChanged with the old Integer, which is how a KeywordStatus change is
    ''' reported.
    ''' </summary>
    Friend Property Status01() As Integer 'Retrieve in GetEntity routines ' used internally only
        Get
            Return m_intStatus01
        End Get
        Set(ByVal Value As Integer)
            If Value <> m_intStatus01 Then
                Dim objOldValue As Integer = m_intStatus01
                m_intStatus01 = Value
                OnPropertyChanged("Status01", objOldValue)
            End If
        End Set
    End Property
    Friend Property Status02() As Integer 'Retrieve in GetEntity routines ' used internally only
        Get
            Return m_intStatus02
        End Get
        Set(ByVal Value As Integer)
            If Value <> m_intStatus02 Then
                Dim objOldValue As Integer = m_intStatus02
                m_intStatus02 = Value
                OnPropertyChanged("Status02", objOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Slots 3 to 5 are never read by KeywordStatus. This class only writes them when excluding,
    ''' when they are reset to 0.
    ''' </summary>
    Friend Property Status03() As Integer 'Retrieve in GetEntity routines ' used internally only
        Get
            Return m_intStatus03
        End Get
        Set(ByVal Value As Integer)
            If Value <> m_intStatus03 Then
                Dim objOldValue As Integer = m_intStatus03
                m_intStatus03 = Value
                OnPropertyChanged("Status03", objOldValue)
            End If
        End Set
    End Property
    Friend Property Status04() As Integer 'Retrieve in GetEntity routines ' used internally only
        Get
            Return m_intStatus04
        End Get
        Set(ByVal Value As Integer)
            If Value <> m_intStatus04 Then
                Dim objOldValue As Integer = m_intStatus04
                m_intStatus04 = Value
                OnPropertyChanged("Status04", objOldValue)
            End If
        End Set
    End Property
    Friend Property Status05() As Integer 'Retrieve in GetEntity routines ' used internally only
        Get
            Return m_intStatus05
        End Get
        Set(ByVal Value As Integer)
            If Value <> m_intStatus05 Then
                Dim objOldValue As Integer = m_intStatus05
                m_intStatus05 = Value
                OnPropertyChanged("Status05", objOldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Converts the stored Integer to Boolean: 0 is False and any other value is True.
    ''' </summary>
    Friend Property Excluded() As Boolean
        Get
            Return (m_intExcluded)
        End Get
        Set(ByVal Value As Boolean)
            ' VB converts True to -1 and False to 0, so after any assignment the field holds -1 or
            ' 0. The change check compares these Integers, not Booleans.
            Dim intFlag As Integer = Value
            If (intFlag) <> m_intExcluded Then
                Dim objOldValue As Integer = m_intExcluded
                m_intExcluded = (intFlag)
                OnPropertyChanged("Excluded", objOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overrides the base property. Because it is derived from KeywordStatus, reading it needs a
    ''' valid ParentSpec.Stage unless Excluded is set. The setter writes only the raw flag and
    ''' leaves the stage slots alone, unlike the KeywordStatus setter.
    ''' </summary>
    Public Overrides Property IsExcluded() As Boolean
        Get
            Dim bIsExcluded As Boolean = False
            Select Case KeywordStatus
                ' A keyword overridden by QUAVOVEXPlus also counts as excluded, so IsExcluded
                ' can be True while the Excluded flag is False.
                Case KeywordStatuses.Excluded, KeywordStatuses.OverridenByQUAVOVEXPlus
                    bIsExcluded = True
            End Select
            Return bIsExcluded
        End Get
        Set(ByVal Value As Boolean)
            Excluded = Value
        End Set
    End Property
    ''' <summary>
    ''' True only when the current stage's status is 0 and Excluded is clear. Parked, overridden,
    ''' excluded and unnamed numeric statuses all give False.
    ''' </summary>
    Public ReadOnly Property IsVisible() As Boolean
        Get
            Dim blnIsVisible As Boolean = False

            If (Me.KeywordStatus = KeywordStatuses.Visible) Then
                blnIsVisible = True
            End If

            Return blnIsVisible
        End Get
    End Property
    ''' <summary>
    ''' True only for status 1 in the current stage with Excluded clear. Excluded wins, so an
    ''' excluded keyword is never reported as parked.
    ''' </summary>
    Public ReadOnly Property IsParked() As Boolean
        Get
            Dim blnIsParked As Boolean = False

            If (Me.KeywordStatus = KeywordStatuses.Parked) Then
                blnIsParked = True
            End If

            Return blnIsParked
        End Get
    End Property
    ''' <summary>
    ''' True only for the exact GuidanceID "U_Tpe". A Nothing GuidanceID compares as "" and gives
    ''' False.
    ''' </summary>
    Public ReadOnly Property IsTypeKeyword() As Boolean
        Get
            Dim blnIsType As Boolean = False

            If (Me.GuidanceID = "U_Tpe") Then
                blnIsType = True
            End If

            Return blnIsType
        End Get
    End Property
#End Region 'These should only be accessible to a specific area of code

#Region "Properties that handle values from specific areas of the application and the Parent Spec"
    ''' <summary>
    ''' Holds the value of the "priority code" of the keyword. This can be used to reorganise the location of the keyword in the output
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SortOrder() As Integer?
        Get
            ' Order By on this nullable value places Nothing before any number. Comparisons such
            ' as kw.SortOrder < Me.SortOrder yield Nothing when either side is unset, and a Where
            ' clause treats that as False, so keywords without a SortOrder are never picked as
            ' neighbours.
            Return m_intSortOrder
        End Get
        Set(ByVal Value As Integer?)
            If Not m_intSortOrder.Equals(Value) Then
                Dim oldValue As Integer? = m_intSortOrder
                m_intSortOrder = Value
                OnPropertyChanged("SortOrder", oldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' holds the white list that denotes the structure of the suggested values of the keyword.
    ''' 1 = Single Value 'drop
    ''' 2 = Multi Value 'drop
    ''' 3 = No Drop 'Whitelist negative, Current Value Positive
    ''' 4 = No Value 'Whitelist negative, Current Value Negative
    ''' KW is only linked to the USvals if HasDrop is True.
    ''' KW is linked to the Lsvals if the UsVals linked to the KW is All AND it has no child keywords OR Us Vals linked to the KW is NONE
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectionMode() As Integer?
        Get
            ' Stored and written out as the selectionMode element. This class only passes the
            ' value through and applies no rules to it.
            Return m_intSelectionMode
        End Get
        Set(ByVal Value As Integer?)
            If Not m_intSelectionMode.Equals(Value) Then
                Dim oldValue As Integer? = m_intSelectionMode
                m_intSelectionMode = Value
                OnPropertyChanged("SelectionMode", oldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only copied into XML here. InsertKeywordCopyAfter and InsertNewKeywordAfter always set it to
    ''' True for the keyword they create.
    ''' </summary>
    Public Property IsEditableByDefault() As Boolean?
        Get
            Return m_bIsEditableByDefault
        End Get
        Set(ByVal Value As Boolean?)
            If Not m_bIsEditableByDefault.Equals(Value) Then
                Dim oldValue As Boolean? = m_bIsEditableByDefault
                m_bIsEditableByDefault = Value
                OnPropertyChanged("IsEditableByDefault", oldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' GuidanceID and Keyword.QUAVOVEXKeywordID need better help text or converted to one!
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GuidanceID() As String
        Get
            Return m_objGuidanceID
        End Get
        Set(ByVal Value As String)
            If Value <> m_objGuidanceID Then
                Dim objOldValue As String = m_objGuidanceID
                m_objGuidanceID = Value
                OnPropertyChanged("GuidanceID", objOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' this holds the property that denotes what control the keyword should use, only used in the UI and not stored, KW will only be linked to the SVal if Constraint = DropDown (_leftKey) or FreeWithDrop (_LeftShiftKey)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Constraint() As Integer?
        Get
            Return m_intConstraint
        End Get
        Set(ByVal Value As Integer?)
            If Not m_intConstraint.Equals(Value) Then
                Dim oldValue As Integer? = m_intConstraint
                m_intConstraint = Value
                OnPropertyChanged("Constraint", oldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Determines if the a keyword should link to US vals instead of LS vals
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This property should reflect the Keywords link to the US Vals but it does not, this means that the behaviour we aquire is not as reliable as we want it to be.</remarks>
    Public Property HasSVals() As Boolean?
        Get
            ' Only Universal keywords expose the stored flag; every other type reads back True
            ' whatever was assigned. The setter still stores the value and notifies. GetXML writes
            ' GetValueOrDefault of this into isdrop, so an unset Universal keyword serialises as
            ' False.
            Dim bHasSVals As Boolean?

            If (Me.KeywordType = KeywordTypes.Universal) Then
                bHasSVals = m_bHasSuggestedValues
            Else
                'Default to true! this property should only be accessible to Univ Kws and should link to the USVals intead of the LSVals
                bHasSVals = True
            End If

            Return bHasSVals
        End Get
        Set(ByVal Value As Boolean?)
            If Not m_bHasSuggestedValues.Equals(Value) Then
                Dim oldValue As Boolean? = m_bHasSuggestedValues
                m_bHasSuggestedValues = Value
                OnPropertyChanged("HasSVals", oldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' this is used to denote that a keyword is 'special' or unique in some way, data allows for this to be read from the enetity type it could also be read from the GUID_ID?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSpecialKeyword() As Boolean
        Get
            ' Universal and Relational are the two types that count here. The value is written as
            ' the isnbs attribute, and CanMoveKeyword refuses every move for the same two types.
            If (m_objKeywordType = KeywordTypes.Universal OrElse m_objKeywordType = KeywordTypes.Relational) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    '''this denotes the keywordtype 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KeywordType() As KeywordTypes
        Get
            Return m_objKeywordType
        End Get
        Set(ByVal Value As KeywordTypes)
            ' Enum comparison is by number, so assigning the same type again is a no-op.
            ' InternalKeywordType writes the field directly and skips this notification.
            If Value <> m_objKeywordType Then
                Dim objOldValue As KeywordTypes = m_objKeywordType
                m_objKeywordType = Value
                OnPropertyChanged("KeywordType", objOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' returns the modifying user.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastModifiedQUAVOVEXAuthorID() As String
        Get
            Return m_strLastModifiedQUAVOVEXAuthorID
        End Get
        Set(ByVal Value As String)
            If Value <> m_strLastModifiedQUAVOVEXAuthorID Then
                Dim strOldValue As String = m_strLastModifiedQUAVOVEXAuthorID
                m_strLastModifiedQUAVOVEXAuthorID = Value
                OnPropertyChanged("LastModifiedQUAVOVEXAuthorID", strOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' returns the last user to save.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastModifiedQUAVOVEXEditorID() As String
        Get
            Return m_strLastModifiedQUAVOVEXEditorID
        End Get
        Set(ByVal Value As String)
            If Value <> m_strLastModifiedQUAVOVEXEditorID Then
                Dim strOldValue As String = m_strLastModifiedQUAVOVEXEditorID
                m_strLastModifiedQUAVOVEXEditorID = Value
                OnPropertyChanged("LastModifiedQUAVOVEXEditorID", strOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The user who last edited the keyword.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastModifiedUserID() As String
        Get
            Return m_strLastModifiedUserID
        End Get
        Set(ByVal Value As String)
            If Value <> m_strLastModifiedUserID Then
                Dim strOldValue As String = m_strLastModifiedUserID
                m_strLastModifiedUserID = Value
                OnPropertyChanged("LastModifiedUserID", strOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' the date and time of the last save 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastModifiedDate() As Date?
        Get
            Return m_objLastModifiedDate
        End Get
        Set(ByVal Value As Date?)
            If Not m_objLastModifiedDate.Equals(Value) Then
                Dim oldValue As Date? = m_objLastModifiedDate
                m_objLastModifiedDate = Value
                OnPropertyChanged("LastModifiedDate", oldValue)
            End If
        End Set
    End Property

    Friend Property InternalKeywordType() As Short?
        Get
            ' Always returns a value, 0 for an unset type, and never Nothing, even though the
            ' property type is nullable.
            Return Convert.ToInt16(m_objKeywordType)
        End Get
        Set(ByVal Value As Short?)
            ' Enum.TryParse accepts any numeric string, so an undefined number such as 9 is
            ' stored as it is. Only a null value falls back to QUAVOVEXAuthored. No change
            ' notification is raised.
            If Not (Value.HasValue AndAlso [Enum].TryParse(Of KeywordTypes)(CStr(CInt(Value)), m_objKeywordType)) Then
                m_objKeywordType = KeywordTypes.QUAVOVEXAuthored
            End If
        End Set
    End Property
    ''' <summary>
    ''' NumericValue and DateValue have no equality guard and no change notification. Assigning them
    ''' is not reported through OnPropertyChanged.
    ''' </summary>
    Public Property NumericValue() As Decimal?
        Get
            Return m_decNumericValue
        End Get
        Set(ByVal value As Decimal?)
            m_decNumericValue = value
        End Set
    End Property
    Public Property DateValue() As Date?
        Get
            Return m_objDateValue
        End Get
        Set(ByVal value As Date?)
            m_objDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Used as a positioning rule by CanMoveKeyword and swapped between neighbours by
    ''' InvertKeywordPostions, where Nothing is treated as False.
    ''' </summary>
    Public Property IsComponent() As Boolean?
        Get
            Return m_bIsComponent
        End Get
        Set(ByVal Value As Boolean?)
            If Not m_bIsComponent.Equals(Value) Then
                Dim oldValue As Boolean? = m_bIsComponent
                m_bIsComponent = Value
                OnPropertyChanged("IsComponent", oldValue)
            End If
        End Set
    End Property
    Public Property IsIdentifier() As Boolean?
        Get
            Return m_bIsIdentifier
        End Get
        Set(ByVal Value As Boolean?)
            If Not m_bIsIdentifier.Equals(Value) Then
                Dim oldValue As Boolean? = m_bIsIdentifier
                m_bIsIdentifier = Value
                OnPropertyChanged("IsIdentifier", oldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' IsProductReference, IsSystemReference, IsManufacturer, IsSystemManufacturer and IsSuppliedBy
    ''' all test this value against the ID constants at the top of the class.
    ''' </summary>
    Public Property AuthEnvID() As String
        Get
            Return m_strAuthEnvID
        End Get
        Set(ByVal Value As String)
            If Value <> m_strAuthEnvID Then
                Dim strOldValue As String = m_strAuthEnvID
                m_strAuthEnvID = Value
                OnPropertyChanged("AuthEnvID", strOldValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' GetXML, GetOfficeMasterXML and GetNonValidateFilteredKeywordList all use this flag to leave
    ''' keywords out unless IncludeValidateInfo says otherwise. Nothing counts as False.
    ''' </summary>
    Public Property IsTemporaryValidate() As Boolean?
        Get
            Return m_bIsTemporaryValidate
        End Get
        Set(ByVal Value As Boolean?)
            If Not m_bIsTemporaryValidate.Equals(Value) Then
                Dim oldValue As Boolean? = m_bIsTemporaryValidate
                m_bIsTemporaryValidate = Value
                OnPropertyChanged("IsTemporaryValidate", oldValue)
            End If
        End Set
    End Property

    Public Property ValidatePollingID() As Guid?
        Get
            Return m_objValidatePollingID
        End Get
        Set(ByVal Value As Guid?)
            If Not m_objValidatePollingID.Equals(Value) Then
                Dim oldValue As Guid? = m_objValidatePollingID
                m_objValidatePollingID = Value
                OnPropertyChanged("ValidatePollingID", oldValue)
            End If
        End Set
    End Property
    Public Property OfficeMasterID() As Guid?
        Get
            Return m_objOfficeMasterID
        End Get
        Set(ByVal Value As Guid?)
            If Not m_objOfficeMasterID.Equals(Value) Then
                Dim oldValue As Guid? = m_objOfficeMasterID
                m_objOfficeMasterID = Value
                OnPropertyChanged("OfficeMasterID", oldValue)
            End If
        End Set
    End Property
    Public Property CreatedDate() As Date?
        Get
            Return m_objCreatedDate
        End Get
        Set(ByVal Value As Date?)
            If Not m_objCreatedDate.Equals(Value) Then
                Dim oldValue As Date? = m_objCreatedDate
                m_objCreatedDate = Value
                OnPropertyChanged("CreatedDate", oldValue)
            End If
        End Set
    End Property
    Public Property CompilerID() As String
        Get
            Return m_strCompilerID
        End Get
        Set(ByVal Value As String)
            If Value <> m_strCompilerID Then
                Dim strOldValue As String = m_strCompilerID
                m_strCompilerID = Value
                OnPropertyChanged("CompilerID", strOldValue)
            End If
        End Set
    End Property
    Public Property LastQUAVOVEXValidatedDate() As Date?
        Get
            Return m_objLastQUAVOVEXValidatedDate
        End Get
        Set(ByVal Value As Date?)
            If Not m_objLastQUAVOVEXValidatedDate.Equals(Value) Then
                Dim oldValue As Date? = m_objLastQUAVOVEXValidatedDate
                m_objLastQUAVOVEXValidatedDate = Value
                OnPropertyChanged("LastQUAVOVEXValidatedDate", oldValue)
            End If
        End Set
    End Property
    Public Property LastOMValidatedDate() As Date?
        Get
            Return m_objLastOMValidatedDate
        End Get
        Set(ByVal Value As Date?)
            If Not m_objLastOMValidatedDate.Equals(Value) Then
                Dim oldValue As Date? = m_objLastOMValidatedDate
                m_objLastOMValidatedDate = Value
                OnPropertyChanged("LastOMValidatedDate", oldValue)
            End If
        End Set
    End Property
    Public Property ParentEntityID() As Guid?
        Get
            Return m_objParentEntityID
        End Get
        Set(ByVal Value As Guid?)
            If Not m_objParentEntityID.Equals(Value) Then
                Dim oldValue As Guid? = m_objParentEntityID
                m_objParentEntityID = Value
                OnPropertyChanged("ParentEntityID", oldValue)
            End If
        End Set
    End Property
    Public Property ParentKeywordID() As Guid?
        Get
            Return m_objParentKeywordID
        End Get
        Set(ByVal Value As Guid?)
            If Not m_objParentKeywordID.Equals(Value) Then
                Dim oldValue As Guid? = m_objParentKeywordID
                m_objParentKeywordID = Value
                OnPropertyChanged("ParentKeywordID", oldValue)
            End If
        End Set
    End Property
    Public Property PrimarySourceDocumentID() As Guid?
        Get
            Return m_objPrimarySourceDocumentID
        End Get
        Set(ByVal Value As Guid?)
            If Not m_objPrimarySourceDocumentID.Equals(Value) Then
                Dim oldValue As Guid? = m_objPrimarySourceDocumentID
                m_objPrimarySourceDocumentID = Value
                OnPropertyChanged("PrimarySourceDocumentID", oldValue)
            End If
        End Set
    End Property
    Public Overridable Property SourceKeywordID() As Guid?
        Get
            Return m_objSourceKeywordID
        End Get
        Set(ByVal Value As Guid?)
            If Not m_objSourceKeywordID.Equals(Value) Then
                Dim oldValue As Guid? = m_objSourceKeywordID
                m_objSourceKeywordID = Value
                OnPropertyChanged("SourceKeywordID", oldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string when LastModifiedDate is Nothing. Otherwise it returns the date as
    ''' dd/MM/yyyy, then Environment.NewLine and the user ID, with the user line present only when
    ''' the ID is non-empty. The "/" in a custom format string is replaced by the current culture's
    ''' date separator.
    ''' </summary>
    Public ReadOnly Property UpdateInfoText() As String Implements IHasUserGuidance.UpdateInfoText
        Get
            Dim strUpdateInfoText As String = String.Empty

            If Me.LastModifiedDate.HasValue Then
                If Not String.IsNullOrEmpty(Me.LastModifiedUserID) Then
                    strUpdateInfoText = CDate(Me.LastModifiedDate).ToString("dd/MM/yyyy") & Environment.NewLine & Me.LastModifiedUserID
                Else
                    strUpdateInfoText = CDate(Me.LastModifiedDate).ToString("dd/MM/yyyy")
                End If
            End If

            Return strUpdateInfoText
        End Get
    End Property


#End Region

#End Region

#Region "XML Properties"
    ''' <summary>
    ''' returns an initialised XML document of the Keyword, the Data should be read in one direction only, database>Document. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    <Obsolete("This property will be deprecated in v1.5.0 - Please use GetXML() method")>
    Public ReadOnly Property XML() As XElement
        Get
            ' The four obsolete properties each map to the same private GetXML call as their
            ' method counterpart. They are hidden from debugger windows, so inspecting a Keyword
            ' does not run GetXML, which can assign KeywordValue.
            Return GetXML(XMLTypes.Full, False, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' returns an initialised XML document pf the scope fields of the keyword
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("This property will be deprecated in v1.5.0 - Please use GetScopeXML() method")>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property ScopeXML() As XElement
        Get
            Return GetXML(XMLTypes.Scope, False, Nothing)
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    <Obsolete("This property will be deprecated in v1.5.0 - Please use GetXMLForRevision() method")>
    Public ReadOnly Property XMLForRevision() As XElement
        Get
            Return GetXML(XMLTypes.Full, True, Nothing)
        End Get
    End Property

    <Obsolete("This property will be deprecated in v1.5.0 - Please use GetScheduleXML() method")>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property ScheduleXML() As XElement
        Get
            Return GetXML(XMLTypes.Schedule, False, Nothing)
        End Get
    End Property

#End Region

#Region "ReadOnly Properties and Methods"
    Public ReadOnly Property KeywordLevel() As Integer
        Get
            Dim iLevel As Integer = 1

            ' Gives the depth below the entity: 1 for a top-level keyword, 2 with a parent and 3
            ' with a grandparent. Only two parents are checked, so deeper chains also report 3.
            ' Each ParentKeyword access is a separate cache read.
            If Me.ParentKeyword IsNot Nothing AndAlso Me.ParentKeyword.ParentKeyword IsNot Nothing Then
                iLevel = 3
            ElseIf Not Me.ParentKeyword Is Nothing Then
                iLevel = 2
            Else
                iLevel = 1
            End If

            Return iLevel
        End Get
    End Property

    ''' <summary>
    ''' Does this keyword represent a product reference?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsProductReference() As Boolean
        Get
            ' String.Compare returns 0 only for equal strings and orders Nothing below every
            ' string, so a Nothing AuthEnvID never matches.
            Return String.Compare(Me.AuthEnvID, PRODUCT_REFERENCE_KEYWORD_ID) = 0
        End Get
    End Property

    ''' <summary>
    ''' Does this keyword represent a system reference?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSystemReference() As Boolean
        Get
            Return String.Compare(Me.AuthEnvID, SYSTEM_REFERENCE_KEYWORD_ID) = 0
        End Get
    End Property

    ''' <summary>
    ''' Does this keyword represent a Manufacturer?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsManufacturer() As Boolean
        Get
            Return String.Compare(Me.AuthEnvID, MANUFACTURER_KEYWORD_ID) = 0
        End Get
    End Property

    ''' <summary>
    ''' Does this keyword represent the System Manufacturer?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSystemManufacturer() As Boolean
        Get
            Return String.Compare(Me.AuthEnvID, SYSTEM_MANUFACTURER_KEYWORD_ID) = 0
        End Get
    End Property

    ''' <summary>
    ''' Does this keyword represent an instance of "Supplied by"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSuppliedBy() As Boolean
        Get
            Return String.Compare(Me.AuthEnvID, SUPPLIED_BY_KEYWORD_ID) = 0
        End Get
    End Property

    ''' <summary>
    ''' Does this keyword represent a location?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsLocationKeyword() As Boolean
        Get
            ' Exact match on GuidanceID "U_Loc", with the same Nothing-as-"" rule as
            ' IsTypeKeyword.
            Return Me.GuidanceID = "U_Loc"
        End Get
    End Property

    Public ReadOnly Property HasLinkToEntity As Boolean
        Get
            ' A plain substring test, so any value text containing "<RlEnt" counts. It reads the
            ' KeywordValue getter twice, and each read parses the XML.
            Return Not Me.KeywordValue Is Nothing AndAlso Me.KeywordValue.Contains("<RlEnt")
        End Get
    End Property

    ''' <summary>
    ''' Gets xml for this Keyword object
    ''' </summary>
    ''' <param name="objKeywords"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetXML(Optional ByVal objKeywords() As Keyword = Nothing) As XElement
        ' objKeywords, when supplied, is a pre-fetched set from which children are picked by
        ' ParentKeywordID instead of querying the cache. It is passed down the recursion so the
        ' whole subtree uses the same set.
        Return GetXML(XMLTypes.Full, False, objKeywords)
    End Function

    ''' <summary>
    ''' Gets xml version of keyword scope fields
    ''' </summary>
    ''' <param name="objKeywords"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetScopeXML(Optional ByVal objKeywords() As Keyword = Nothing) As XElement
        Return GetXML(XMLTypes.Scope, False, objKeywords)
    End Function

    ''' <summary>
    ''' creates XML for diff purposes
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetXMLForRevision() As XElement
        ' Revision output omits SEnts and most bookkeeping fields, and child keywords are
        ' serialised in revision form too.
        Return GetXML(XMLTypes.Full, True, Nothing)
    End Function

    ''' <summary>
    ''' Gets xml for Schedule type keyword
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetScheduleXML() As XElement
        ' Schedule output has no child keywords. It also has no SEnts, because link entities are
        ' gathered only for the Full type.
        Return GetXML(XMLTypes.Schedule, False, Nothing)
    End Function

    ''' <summary>
    ''' Builds the same Pr shape as full GetXML output, with two differences. Child entity links are
    ''' listed whatever the office master state, and Man, Spa and Doc elements in the value are
    ''' flattened to their first Txt. Child keywords are serialised recursively through this same
    ''' method.
    ''' </summary>
    Public Function GetOfficeMasterXML() As XElement


        Dim xSEnts As XElement = Nothing
        ' For now xPr only collects child Pr elements. It is replaced by the finished keyword
        ' element further down.
        Dim xPr As New XElement("Pr")

        'get child keywords
        Dim objKeywords As Keyword() = GetChildKeywords(True)

        'add child keywords
        For Each objKeyword As Keyword In objKeywords
            ' Skips a child only when it is a temporary validate copy and is not excluded.
            ' Excluded temporary copies and every other child, including excluded ones
            ' (GetChildKeywords(True) returns them), are serialised.
            If (objKeyword.IsTemporaryValidate.HasValue AndAlso objKeyword.IsTemporaryValidate.Value) AndAlso Not objKeyword.IsExcluded Then

            Else
                xPr.Add(objKeyword.GetOfficeMasterXML())
            End If

        Next

        'create sentity element
        xSEnts = New XElement("SEnts")

        'get child link information
        ChildEntitiesForceGet()

        'add child link links
        For Each objKeywordLinkInfo As KeywordLinkInfo In GetChildEntityLinks()
            ' Links whose Excluded flag is set get no RlEnt entry.
            If objKeywordLinkInfo.Excluded Then

            Else
                ' ChildEntity must resolve for every listed link, because its EntityID, Title,
                ' notations and IDs are read directly. The childEntityID element appears twice in
                ' each entry.
                xSEnts.Add(
                    <RlEnt id=<%= objKeywordLinkInfo.ChildEntity.EntityID %>>
                            <Txt><%= objKeywordLinkInfo.ChildEntity.Title %></Txt>
                            <isExcluded><%= objKeywordLinkInfo.Excluded %></isExcluded>
                            <childEntityID><%= objKeywordLinkInfo.ChildEntityID %></childEntityID>
                            <linkTitle><%= objKeywordLinkInfo.LinkTitle %></linkTitle>
                            <!-- Do we need these? -->
                            <childEntityID><%= objKeywordLinkInfo.ChildEntityID %></childEntityID>
                            <childEntityCAWS><%= objKeywordLinkInfo.ChildEntity.CAWSNotation %></childEntityCAWS>
                            <childEntityNotation><%= objKeywordLinkInfo.ChildEntity.Notation %></childEntityNotation>
                            <childEntityTitle><%= objKeywordLinkInfo.ChildEntity.Title %></childEntityTitle>
                            <isPersisted><%= objKeywordLinkInfo.IsPersisted %></isPersisted>
                            <!--<isSelected><%= objKeywordLinkInfo.IsSelected %></isSelected>-->
                            <parentKeywordID><%= objKeywordLinkInfo.ParentKeywordID %></parentKeywordID>
                            <OfficeMasterID><%= objKeywordLinkInfo.ChildEntity.OfficeMasterID %></OfficeMasterID>
                            <SourceID><%= objKeywordLinkInfo.ChildEntity.SourceEntityID %></SourceID>
                        </RlEnt>
                )
            End If


        Next

        'create keywordvalue node
        Dim xPrV As XElement = Nothing
        If Not String.IsNullOrEmpty(Me.KeywordValue) Then
            ' Parsing with PreserveWhitespace keeps the spacing inside mixed text.
            xPrV = XElement.Parse(Me.KeywordValue, LoadOptions.PreserveWhitespace)
            If xPrV.Descendants("Man").Any Then
                ' ToList takes a snapshot before ReplaceWith changes the tree, so the loop does
                ' not walk a sequence that is being modified. Each Man becomes its first Txt
                ' descendant, or is removed if it has none, because ReplaceWith(Nothing) adds no
                ' content.
                For Each objManXEntity As XElement In xPrV.Descendants("Man").ToList()
                    objManXEntity.ReplaceWith(objManXEntity.Descendants("Txt").FirstOrDefault)
                Next
            End If
            If xPrV.Descendants("Spa").Any Then
                For Each objManXEntity As XElement In xPrV.Descendants("Spa").ToList()
                    objManXEntity.ReplaceWith(objManXEntity.Descendants("Txt").FirstOrDefault)
                Next
            End If
            'Be aware of duplication if referring only to link elements of Document keywords...
            If xPrV.Descendants("Doc").Any Then
                ' Same flattening for Doc elements. A Txt that already has a parent is copied by
                ' ReplaceWith, so the moved text is a clone.
                For Each docRef As XElement In xPrV.Descendants("Doc").ToList()
                    docRef.ReplaceWith(docRef.Descendants("Txt").FirstOrDefault)
                Next
            End If
        End If

        ' The embedded xPr.Elements expression is evaluated while the literal is built, before xPr
        ' is reassigned, so the children collected above land inside PrV. An embedded Nothing
        ' produces an empty element, and an attribute whose value is Nothing is left out.
        xPr = <Pr id=<%= Me.QUAVOVEXKeywordID %> tpe=<%= Convert.ToInt32(Me.KeywordType) %> isx=<%= Me.IsExcluded %> isd="false" isdrop=<%= Me.HasSVals.GetValueOrDefault %> iscomp=<%= Me.IsComponent %> isnbs=<%= Me.IsSpecialKeyword %>>
                      <!-- Flags -->
                      <Flg></Flg>
                      <PrN><Txt><%= If(Not String.IsNullOrEmpty(Me.KeywordName), Me.KeywordName, "") %></Txt></PrN>
                      <PrV>
                          <%= xPrV %>
                          <!-- Sub Entities -->
                          <%= If(xSEnts.Elements.Count > 0, xSEnts, Nothing) %>
                          <!-- Child keywords -->
                          <%= If(xPr.Elements.Count > 0, xPr.Elements, Nothing) %>
                      </PrV>
                      <GncID><%= Me.GuidanceID %></GncID>
                      <!-- What do we need from this list? -->
                      <id><%= Me.KeywordID %></id>
                      <quavovexKeywordID><%= Me.QUAVOVEXKeywordID %></quavovexKeywordID>
                      <sourceKeywordID><%= Me.SourceKeywordID.GetValueOrDefault %></sourceKeywordID>
                      <authEnvId><%= Me.AuthEnvID %></authEnvId>
                      <constraint><%= Me.Constraint %></constraint>
                      <isEditableByDefault><%= Me.IsEditableByDefault %></isEditableByDefault>
                      <isPersisted><%= Me.IsPersisted %></isPersisted>
                      <isExcluded><%= Me.IsExcluded %></isExcluded>
                      <isParked><%= Me.IsParked %></isParked>
                      <isVisible><%= Me.IsVisible %></isVisible>
                      <status><%= Convert.ToInt32(Me.KeywordStatus) %></status>
                      <selectionMode><%= Me.SelectionMode %></selectionMode>
                      <sortOrder><%= Me.SortOrder %></sortOrder>
                      <dateValue><%= If(Me.DateValue.HasValue, Me.DateValue, Nothing) %></dateValue>
                      <numericValue><%= If(Me.NumericValue.HasValue, Me.NumericValue, Nothing) %></numericValue>
                      <lastModifiedDate><%= If(Me.LastModifiedDate.HasValue, Me.LastModifiedDate, Nothing) %></lastModifiedDate>
                      <lastModifiedUserID><%= Me.LastModifiedUserID %></lastModifiedUserID>
                      <!--<hasComments><%= If(Me.UserGuidance.Count > 0, True, False) %></hasComments>-->
                      <isIdentifier><%= If(Me.IsIdentifier.HasValue, Me.IsIdentifier, Nothing) %></isIdentifier>
                      <checkedOutUserId><%= Me.CheckedOutUserId %></checkedOutUserId>
                      <checkedOutTime><%= If(Me.CheckedOutTime Is Nothing, "", Me.CheckedOutTime.Value.ToString("G")) %></checkedOutTime>
                      <checkedOutMachine><%= Me.CheckedOutMachine %></checkedOutMachine>
                      <checkedOutLockCount><%= Me.CheckedOutLockCount %></checkedOutLockCount>
                      <OfficeMasterID><%= If(Me.OfficeMasterID.HasValue, Me.OfficeMasterID, Nothing) %></OfficeMasterID>
                      <LastQUAVOVEXValidatedDate><%= If(Me.LastQUAVOVEXValidatedDate Is Nothing, "", Me.LastQUAVOVEXValidatedDate.Value) %></LastQUAVOVEXValidatedDate>
                      <LastOMValidatedDate><%= If(Me.LastOMValidatedDate Is Nothing, "", Me.LastOMValidatedDate.Value) %></LastOMValidatedDate>
                      <CreatedDate><%= If(Me.CreatedDate Is Nothing, "", Me.CreatedDate.Value) %></CreatedDate>
                  </Pr>
        ' PrV is dropped when it has no child elements. A non-empty KeywordValue always parses to
        ' an element, so PrV survives whenever the value is set.
        If xPr.Elements("PrV").Elements.Count = 0 Then xPr.Elements("PrV").Remove()

        Return xPr
    End Function

#End Region

#Region "Private Properties and Methods"
    ''' <summary>
    ''' This is the shared serializer behind every XML accessor except GetOfficeMasterXML. It
    ''' serialises child keywords (not for Schedule), gathers link entities into SEnts (Full,
    ''' non-revision), parses KeywordValue and marks RlEnt links that no longer resolve, then builds
    ''' one of two Pr shapes. It can assign KeywordValue, so serialising may raise change
    ''' notifications.
    ''' </summary>
    Private Function GetXML(ByVal objXmlType As XMLTypes, ByVal bIsRevision As Boolean, Optional ByVal objKeywords() As Keyword = Nothing) As XElement
        Dim xSEnts As XElement = Nothing
        Dim xPr As New XElement("Pr")
        Dim xPrKW As XElement
        Dim xPrV As XElement = Nothing
        Dim objGuids As List(Of Guid) = Nothing

        If objXmlType <> XMLTypes.Schedule Then
            Dim objChildKeywords As Keyword()
            If objKeywords Is Nothing Then
                objChildKeywords = GetChildKeywords(True)
            Else
                ' With a supplied set, children are matched only by ParentKeywordID. Excluded
                ' children in the set are therefore included, as GetChildKeywords(True) would
                ' include them. Top-level keywords in the set have Guid.Empty as their parent
                ' value.
                objChildKeywords = (From k As Keyword In objKeywords Where k.ParentKeywordID.GetValueOrDefault() = Me.KeywordID).ToArray
            End If
            ' Children are ordered by SortOrder, and Nothing sorts first.
            objChildKeywords = (From x As Keyword In objChildKeywords Order By x.SortOrder).ToArray()
            For Each objKeyword As Keyword In objChildKeywords
                ' The flag is pushed down before the child serialises so that its own children get
                ' the same filter. This permanently changes IncludeValidateInfo on each child
                ' object.
                objKeyword.IncludeValidateInfo = Me.IncludeValidateInfo
                ' With IncludeValidateInfo on, nothing is skipped; otherwise a child whose
                ' IsTemporaryValidate is True is skipped. For example, with IncludeValidateInfo
                ' False and the child flag Nothing, GetValueOrDefault gives False and the child is
                ' serialised.
                If (If(Me.IncludeValidateInfo, False, objKeyword.IsTemporaryValidate.GetValueOrDefault())) Then

                Else
                    ' Schedule never reaches this loop, so only Full and Scope need a case.
                    Select Case objXmlType
                        Case XMLTypes.Full
                            ' Revision children are serialised without objKeywords, so they always
                            ' query the cache for their own children.
                            If bIsRevision = True Then
                                xPr.Add(objKeyword.GetXMLForRevision)
                            Else
                                xPr.Add(objKeyword.GetXML(objKeywords))
                            End If
                        Case XMLTypes.Scope
                            xPr.Add(objKeyword.GetScopeXML(objKeywords))
                    End Select
                End If
            Next
        End If

        ' Only add child entity links and entities to the Keyword XML if full output and not for revision
        If bIsRevision = False Then
            xSEnts = New XElement("SEnts")
            ' Links are listed only when the spec is open in the office master editor or the
            ' parent entity has an OfficeMasterID. ParentEntity can go to the database when the
            ' entity is not cached.
            If ParentSpec.IsOfficeMasterEditor OrElse (Not ParentEntity Is Nothing AndAlso ParentEntity.OfficeMasterID.HasValue) Then
                If objXmlType = XMLTypes.Full Then
                    ' Scope output gets an empty SEnts here, which the builder below leaves out
                    ' because it has no elements.
                    For Each objKeywordLinkInfo As KeywordLinkInfo In GetChildEntityLinks()
                        xSEnts.Add(
                        <RlEnt id=<%= objKeywordLinkInfo.ChildEntity.EntityID %>>
                                <Txt><%= objKeywordLinkInfo.ChildEntity.Title %></Txt>
                                <isExcluded><%= objKeywordLinkInfo.Excluded %></isExcluded>
                                <childEntityID><%= objKeywordLinkInfo.ChildEntityID %></childEntityID>
                                <linkTitle><%= objKeywordLinkInfo.LinkTitle %></linkTitle>
                                <!-- Do we need these? -->
                                <childEntityID><%= objKeywordLinkInfo.ChildEntityID %></childEntityID>
                                <childEntityCAWS><%= objKeywordLinkInfo.ChildEntity.CAWSNotation %></childEntityCAWS>
                                <childEntityNotation><%= objKeywordLinkInfo.ChildEntity.Notation %></childEntityNotation>
                                <childEntityTitle><%= objKeywordLinkInfo.ChildEntity.Title %></childEntityTitle>
                                <isPersisted><%= objKeywordLinkInfo.IsPersisted %></isPersisted>
                                <!--<isSelected><%= objKeywordLinkInfo.IsSelected %></isSelected>-->
                                <parentKeywordID><%= objKeywordLinkInfo.ParentKeywordID %></parentKeywordID>
                                <OfficeMasterID><%= objKeywordLinkInfo.ChildEntity.OfficeMasterID %></OfficeMasterID>
                                <SourceID><%= objKeywordLinkInfo.ChildEntity.SourceEntityID %></SourceID>
                            </RlEnt>
                    )
                    Next
                End If
            End If
        End If

        ' Ensure any ampersands in the HTML are replaced with a safe xml entity
        If Not String.IsNullOrEmpty(Me.KeywordValue) Then
            ' The retry below runs only when the value has a bare ampersand and no "&amp;".
            ' Any other parse failure, or a failure of the retry itself, reaches the caller.
            Try
                xPrV = XElement.Parse(Me.KeywordValue, LoadOptions.PreserveWhitespace)
            Catch ex As Exception
                If Me.KeywordValue.Contains("&") AndAlso Not Me.KeywordValue.Contains("&amp;") Then
                    ' For example, "A & B" inside a Txt fails the first parse, becomes "A &amp;
                    ' B", and parses on the retry.
                    xPrV = XElement.Parse(Me.KeywordValue.Replace("&", "&amp;"), LoadOptions.PreserveWhitespace)
                Else
                    Throw
                End If
            End Try

            ' An RlEnt counts as missing in three cases: the keyword has no non-excluded link rows
            ' at all; its id is not among the linked child IDs; or the id is linked but the entity
            ' is gone or excluded. An id that is not a Guid is left untouched when some links
            ' exist.
            For Each elLink As XElement In xPrV.Descendants("RlEnt")
                Dim isMissing As Boolean = False

                ' Loaded lazily on the first RlEnt and reused for the rest of this call, so values
                ' without links never query the cache.
                If objGuids Is Nothing Then
                    objGuids = (From l In ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo)()
                                Where Not l.Excluded AndAlso l.ParentKeywordID = Me.KeywordID _
                                Select l.ChildEntityID).ToList
                End If

                Dim linkID As Guid
                If objGuids.Count = 0 Then
                    isMissing = True
                ElseIf Guid.TryParse(elLink.@id, linkID) Then
                    ' If the OM Link is missing add an attribute to the RlEnt element and
                    ' replace the link text with "Broken Link"
                    If Not objGuids.Contains(linkID) Then
                        isMissing = True
                    Else
                        Dim objLink As Entity
                        objLink = ParentSpec.GetEntityByID(linkID)

                        If objLink Is Nothing OrElse objLink.Excluded Then
                            isMissing = True
                        End If
                    End If


                End If

                ' The replacement text is chosen in order: the entity's ClauseTitleFull if the
                ' entity still exists; otherwise the Txt from the raw stored value; and "Broken
                ' Link" when the id is not a Guid. The missing attribute is set on the element in
                ' every case.
                If isMissing Then
                    elLink.@missing = True
                    Dim xTxtLink As New XElement("Txt", "Broken Link")
                    Dim replacement As XElement = xTxtLink
                    Dim objEntity As Entity = Nothing
                    Dim entID As Guid
                    If Guid.TryParse(elLink.@id, entID) Then
                        objEntity = ParentSpec.GetEntityByID(entID)
                        If Not objEntity Is Nothing Then

                            xTxtLink = New XElement("Txt", objEntity.ClauseTitleFull)
                            replacement = xTxtLink
                        Else

                            'why does this exist here? seems like a one off hack that causes one error and prevents it from being caught and that potentially causes more!
                            Dim xDoc As XElement = XElement.Parse(Me.UncleanedKeywordValue, LoadOptions.PreserveWhitespace)


                            ' Matching is on the id attribute string. SingleOrDefault throws if
                            ' the raw value holds two RlEnt elements with the same id.
                            Dim xLnk As XElement = xDoc.Descendants("RlEnt").SingleOrDefault(Function(rl) rl.@id = elLink.@id)


                            Dim xLkTitle As XElement = xLnk.Descendants("Txt").FirstOrDefault

                            xTxtLink = xLkTitle

                            replacement = xTxtLink
                        End If

                    End If
                    ' Every Txt under the link is replaced with the chosen one. Adding an element
                    ' that already has a parent, such as the Txt from the raw value, adds a copy.
                    elLink.Descendants("Txt").Remove()
                    ' After the replacement, the whole corrected value is written back through
                    ' KeywordValue. That raises a KeywordValue change when it differs from the
                    ' stored string, so serialising can change the keyword's data.
                    elLink.Add(replacement)
                    'afts2102: Reset KeywordValue to corrected version when Broken Link text is removed
                    Me.KeywordValue = xPrV.ToString
                End If

            Next

        End If

        ' The revision shape leaves out Flg, SEnts, constraint, status, the checkout fields and
        ' the validation and creation dates. It writes sortOrder as 0 when unset and places GncID
        ' last.
        If bIsRevision Then

            xPrKW = <Pr id=<%= Me.QUAVOVEXKeywordID %> tpe=<%= Convert.ToInt32(Me.KeywordType) %> isx=<%= Me.IsExcluded %> isd="false" isdrop=<%= Me.HasSVals.GetValueOrDefault %> iscomp=<%= Me.IsComponent %> isnbs=<%= Me.IsSpecialKeyword %>>
                            <PrN><Txt><%= If(Not String.IsNullOrEmpty(Me.KeywordName), Me.KeywordName, "") %></Txt></PrN>
                            <PrV>
                                <%= xPrV %>
                                <!-- Child keywords -->
                                <%= If(xPr.Elements.Count > 0, xPr.Elements, Nothing) %>
                            </PrV>
                            <id><%= Me.KeywordID %></id>
                            <quavovexKeywordID><%= Me.QUAVOVEXKeywordID %></quavovexKeywordID>
                            <sourceKeywordID><%= Me.SourceKeywordID.GetValueOrDefault %></sourceKeywordID>
                            <authEnvId><%= Me.AuthEnvID %></authEnvId>
                            <isExcluded><%= Me.IsExcluded %></isExcluded>
                            <isParked><%= Me.IsParked %></isParked>
                            <lastModifiedDate><%= If(Me.LastModifiedDate.HasValue, Me.LastModifiedDate, Nothing) %></lastModifiedDate>
                            <lastModifiedUserID><%= Me.LastModifiedUserID %></lastModifiedUserID>
                            <isIdentifier><%= If(Me.IsIdentifier.HasValue, Me.IsIdentifier, Nothing) %></isIdentifier>
                            <sortOrder><%= Me.SortOrder.GetValueOrDefault() %></sortOrder>
                            <GncID><%= Me.GuidanceID %></GncID>
                        </Pr>
        Else
            ' Full, Scope and Schedule output share this shape. Scope never has SEnts, and
            ' Schedule has neither SEnts nor child keyword elements.
            xPrKW = <Pr id=<%= Me.QUAVOVEXKeywordID %> tpe=<%= Convert.ToInt32(Me.KeywordType) %> isx=<%= Me.IsExcluded %> isd="false" isdrop=<%= Me.HasSVals.GetValueOrDefault %> iscomp=<%= Me.IsComponent %> isnbs=<%= Me.IsSpecialKeyword %>>
                            <!-- Flags -->
                            <Flg></Flg>
                            <PrN><Txt><%= If(Not String.IsNullOrEmpty(Me.KeywordName), Me.KeywordName, "") %></Txt></PrN>
                            <PrV>
                                <%= xPrV %>
                                <!-- Sub Entities -->
                                <%= If(xSEnts.Elements.Count > 0, xSEnts, Nothing) %>
                                <!-- Child keywords -->
                                <%= If(xPr.Elements.Count > 0, xPr.Elements, Nothing) %>
                            </PrV>
                            <GncID><%= Me.GuidanceID %></GncID>
                            <!-- What do we need from this list? -->
                            <id><%= Me.KeywordID %></id>
                            <quavovexKeywordID><%= Me.QUAVOVEXKeywordID %></quavovexKeywordID>
                            <sourceKeywordID><%= Me.SourceKeywordID.GetValueOrDefault %></sourceKeywordID>
                            <authEnvId><%= Me.AuthEnvID %></authEnvId>
                            <constraint><%= Me.Constraint %></constraint>
                            <isEditableByDefault><%= Me.IsEditableByDefault %></isEditableByDefault>
                            <isPersisted><%= Me.IsPersisted %></isPersisted>
                            <isExcluded><%= Me.IsExcluded %></isExcluded>
                            <isParked><%= Me.IsParked %></isParked>
                            <isVisible><%= Me.IsVisible %></isVisible>
                            <status><%= Convert.ToInt32(Me.KeywordStatus) %></status>
                            <selectionMode><%= Me.SelectionMode %></selectionMode>
                            <sortOrder><%= Me.SortOrder %></sortOrder>
                            <dateValue><%= If(Me.DateValue.HasValue, Me.DateValue, Nothing) %></dateValue>
                            <numericValue><%= If(Me.NumericValue.HasValue, Me.NumericValue, Nothing) %></numericValue>
                            <lastModifiedDate><%= If(Me.LastModifiedDate.HasValue, Me.LastModifiedDate, Nothing) %></lastModifiedDate>
                            <lastModifiedUserID><%= Me.LastModifiedUserID %></lastModifiedUserID>
                            <!--<hasComments><%= If(Me.UserGuidance.Count > 0, True, False) %></hasComments>-->
                            <isIdentifier><%= If(Me.IsIdentifier.HasValue, Me.IsIdentifier, Nothing) %></isIdentifier>
                            <checkedOutUserId><%= Me.CheckedOutUserId %></checkedOutUserId>
                            <checkedOutTime><%= If(Me.CheckedOutTime Is Nothing, "", Me.CheckedOutTime.Value.ToString("G")) %></checkedOutTime>
                            <checkedOutMachine><%= Me.CheckedOutMachine %></checkedOutMachine>
                            <checkedOutLockCount><%= Me.CheckedOutLockCount %></checkedOutLockCount>
                            <OfficeMasterID><%= If(Me.OfficeMasterID.HasValue, Me.OfficeMasterID, Nothing) %></OfficeMasterID>
                            <LastQUAVOVEXValidatedDate><%= If(Me.LastQUAVOVEXValidatedDate Is Nothing, "", Me.LastQUAVOVEXValidatedDate.Value) %></LastQUAVOVEXValidatedDate>
                            <LastOMValidatedDate><%= If(Me.LastOMValidatedDate Is Nothing, "", Me.LastOMValidatedDate.Value) %></LastOMValidatedDate>
                            <CreatedDate><%= If(Me.CreatedDate Is Nothing, "", Me.CreatedDate.Value) %></CreatedDate>
                        </Pr>
        End If
        ' PrV is removed when it holds no child elements, which happens only when the value is
        ' empty and there are no children or links.
        If xPrKW.Elements("PrV").Elements.Count = 0 Then xPrKW.Elements("PrV").Remove()

        Return xPrKW
    End Function
#End Region

#Region "Methods"

    ''' <summary>
    '''  Recursive subroutine for updating status fields of keeywords' children.
    ''' </summary>
    ''' <param name="objStatus"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub UpdateStatusOfChildren(ByVal objStatus As KeywordStatuses, Optional ByVal editorIDs As List(Of Guid) = Nothing, Optional ByVal saveType As SaveListItemType = SaveListItemType.Editor)
        ' Walks the non-excluded children depth-first: it sets each child's status, saves it and
        ' then recurses. A child already at the target status is skipped together with its whole
        ' subtree. Because excluded children are not returned, un-excluding does not reach
        ' children that are already excluded.
        Dim objChildKeywords() As Keyword = Me.GetChildKeywords(False)

        For Each objChildKeyword As Keyword In objChildKeywords
            If Not (objChildKeyword.KeywordStatus = objStatus) Then
                objChildKeyword.KeywordStatus = objStatus

                'Unlinking applied
                If objStatus = KeywordStatuses.Excluded Then
                    ' On exclusion, all of the child's entity links are unlinked before the child
                    ' is saved. The structural flag is derived from saveType.
                    Dim blnStructural As Boolean = (saveType = SaveListItemType.Structural)
                    Dim UnLinks() As String = objChildKeyword.GetChildEntityLinks().Select(Function(f) f.ChildEntityID.ToString()).ToArray()
                    objChildKeyword.UnlinkEntity(UnLinks, editorIDs, blnStructural)
                End If

                ' Each child is saved before its own children are visited.
                objChildKeyword.Update(editorIDs, saveType)
                objChildKeyword.UpdateStatusOfChildren(objStatus, editorIDs, saveType)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recursive subroutine for updating status fields of keeywords' ancestors.
    ''' </summary>
    ''' <param name="objStatus"></param>
    ''' <remarks></remarks>
    Public Sub UpdateStatusOfParent(ByVal objStatus As KeywordStatuses, ByVal editorIds As List(Of Guid), Optional ByVal saveType As SaveListItemType = SaveListItemType.Editor)
        ' Walks up through the ancestors and stops at the first one that already has the status.
        ' Each changed ancestor is saved before the walk moves higher.
        If Not Me.ParentKeyword Is Nothing Then
            If Not (Me.ParentKeyword.KeywordStatus = objStatus) Then

                Me.ParentKeyword.KeywordStatus = objStatus
                Me.ParentKeyword.Update(editorIds, saveType)
                Me.ParentKeyword.UpdateStatusOfParent(objStatus, editorIds, saveType)
            End If
        End If
    End Sub

    Public Sub ParkAndUpdateAtAllStages(ByVal editorIds As List(Of Guid), Optional ByVal isStructural As Boolean = False)
        ' The KeywordStatus setter writes only the slot for the current ParentSpec.Stage. The
        ' keyword is saved first, then the same status and save type are pushed down to its
        ' children.
        Me.KeywordStatus = KeywordStatuses.Parked

        Dim saveListItemType As SaveListItemType = If(isStructural, SaveListItemType.Structural, SaveListItemType.Editor)

        Me.Update(editorIds, saveListItemType)
        Me.UpdateStatusOfChildren(KeywordStatuses.Parked, editorIds, saveListItemType)
    End Sub

    Public Sub UnParkAndUpdateAtAllStages(ByVal editorIds As List(Of Guid))
        ' Always saved as an Editor change, with no structural option.
        Me.KeywordStatus = KeywordStatuses.Visible

        Me.Update(editorIds, SaveListItemType.Editor)
        Me.UpdateStatusOfChildren(KeywordStatuses.Visible, editorIds, SaveListItemType.Editor)
    End Sub

    ''' <summary>
    ''' Keeps ExternalDocument cache rows for this keyword in step with the EL elements in its
    ''' value. Rows with no matching EL (by ReferenceID, LinkID and SourceDB) are removed, and ELs
    ''' with no matching row are added. Any exception, such as malformed XML or an unparseable Src,
    ''' is logged and swallowed, which can leave the sync half done.
    ''' </summary>
    Public Sub UpdatedExternalDocuments(ByVal isStructural As Boolean, ByVal editorIDs As List(Of Guid))
        Try
            ' The keyword's Guid string is the ReferenceID that ties document rows to this
            ' keyword.
            Dim referenceID As String = Me.KeywordID.ToString
            Dim elements() As ExternalDocument = (From d In Me.ParentSpec.CacheAccessor.Read(Of ExternalDocument)() Where d.ReferenceID = referenceID).ToArray

            ' Extract links from keyword value
            Dim originalLinks As New List(Of ExternalDocument)
            Dim needRemoving As New List(Of ExternalDocument)
            If Not String.IsNullOrEmpty(Me.KeywordValue) Then
                Dim xKeywordValue As XElement = XElement.Parse(Me.KeywordValue)

                Dim extDocElements() As XElement = (From el As XElement In xKeywordValue.Descendants("EL") Select el).ToArray

                For Each extRef As XElement In extDocElements
                    ' QUAVOVEXKeywordID must split into at least three parts on "_". For
                    ' example, "A_B_C_USR" gives A, B and C. Fewer parts throw
                    ' IndexOutOfRangeException.
                    Dim idPieces() As String = Me.QUAVOVEXKeywordID.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)
                    ' A candidate document is built for every EL before any comparison. Src must
                    ' be a parseable Int16, or the whole sync drops into the catch.
                    Dim extDoc = ExternalDocument.CreateNewExternalDocument(ParentSpec, referenceID, extRef.@id, _
                        extRef.Elements("Txt").Value, Convert.ToInt16(extRef.Elements("Src").Value), _
                        idPieces(0), idPieces(1), idPieces(2))

                    extDoc.Tpe = extRef.Elements("Tpe").Value
                    extDoc.Tpe2 = extRef.Elements("Tpe2").Value
                    originalLinks.Add(extDoc)
                Next
            End If


            For Each objExternalRepDoc As ExternalDocument In elements
                Dim link = objExternalRepDoc
                ' A matched candidate is removed from originalLinks so it is not added again,
                ' which pairs duplicates one to one. For example, two identical ELs against one
                ' existing row leave one candidate to add.
                Dim objElem As ExternalDocument = (From e As ExternalDocument In originalLinks
                                                   Where e.ReferenceID = link.ReferenceID AndAlso _
                                                        e.LinkID = link.LinkID AndAlso _
                                                        e.SourceDB = link.SourceDB).FirstOrDefault
                If objElem Is Nothing Then
                    needRemoving.Add(objExternalRepDoc)
                Else
                    originalLinks.Remove(objElem)
                End If
            Next

            For Each externalDoc As ExternalDocument In needRemoving
                ' Removal passes ParentSystemIDs rather than the editorIDs given to this method.
                externalDoc.Remove(Me.ParentSystemIDs, False, False, False)
            Next

            For Each objExternalDocument As ExternalDocument In originalLinks
                ' Structural adds pass no editor IDs.
                If (isStructural) Then
                    objExternalDocument.Add(False, Nothing, SaveListItemType.Structural)
                Else
                    objExternalDocument.Add(False, editorIDs, SaveListItemType.Editor)
                End If
            Next
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, ex.Message)
        End Try
    End Sub

    Public ReadOnly Property ParentEntity() As Entity
        Get
            ' Looks in the cache first. On a miss, the entity is loaded through EntityRepository
            ' over a connection to ParentSpec.URL. This property does not store the result, so
            ' every miss goes to the database again.
            Dim objEntity As Entity = ParentSpec.CacheAccessor.Read(Of Entity)(GetEntityKey(Of Entity)(Me.ParentEntityID))

            If objEntity Is Nothing Then
                Using objConnection As IDbConnection = Factories.ConnectionFactory.GetIDBConnection(ParentSpec.URL), _
                        oRepos = New EntityRepository(ParentSpec, objConnection)

                    ' Using disposes both the connection and the repository even when Get throws.
                    objConnection.Open()
                    objEntity = oRepos.Get(CType(Me.ParentEntityID, Guid))
                    objConnection.Close()
                End Using
            End If

            Return objEntity
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property ParentKeyword() As Keyword
        Get
            ' Cache only, with no database fallback. Returns Nothing when there is no parent ID or
            ' the parent is not cached.
            If m_objParentKeywordID.HasValue Then
                'Changes to jump only back to immediate parent and find the parent keyword node in set data or the datamodel properties
                Return ParentSpec.CacheAccessor.Read(Of Keyword)(GetEntityKey(Of Keyword)(Me.ParentKeywordID))
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Function GetChildKeywords(Optional ByVal includeExcluded As Boolean = False) As Keyword()
        ' Scans every cached Keyword on each call. A keyword without a ParentKeywordID is read as
        ' Guid.Empty. IsExcluded is evaluated only when includeExcluded is False, and then it
        ' needs a valid ParentSpec.Stage for each candidate.
        Dim objChildKeywords As Keyword() = (From childKeyword As Keyword In ParentSpec.CacheAccessor.Read(Of Keyword)()
                                             Where childKeyword.ParentKeywordID.GetValueOrDefault() = Me.KeywordID AndAlso (includeExcluded OrElse Not childKeyword.IsExcluded)
                                             Select childKeyword).ToArray

        Return objChildKeywords
    End Function

    Public Function ChildKeywordsForceGet() As Keyword()
        ' Same result as GetChildKeywords(False).
        Return Me.GetChildKeywords(False)
    End Function

    Public Function GetKeywordLink(ByVal childEntityId As Guid) As KeywordLinkInfo
        ' Unlike GetChildEntityLinks, this lookup includes excluded links. SingleOrDefault throws
        ' if two rows exist for the same keyword and entity pair.
        Return (From kl As KeywordLinkInfo In ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo)()
                Where kl.ParentKeywordID = Me.KeywordID AndAlso kl.ChildEntityID = childEntityId).SingleOrDefault()
    End Function
    Public Function GetChildEntityLinks() As KeywordLinkInfo()
        ' Returns only links whose IsExcluded is False, in cache order.
        Dim objKeywordLinkInfos As KeywordLinkInfo() = (From kl As KeywordLinkInfo In Me.ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo)()
                                                        Where kl.ParentKeywordID = Me.KeywordID AndAlso Not kl.IsExcluded).ToArray

        Return objKeywordLinkInfos
    End Function
    Public Function ChildEntitiesForceGet()
        ' Runs the same query as GetChildEntityLinks. With no As clause the return type is Object,
        ' so callers get the array late-bound.
        Dim objKeywordLinkInfos As KeywordLinkInfo() = (From kl As KeywordLinkInfo In Me.ParentSpec.CacheAccessor.Read(Of KeywordLinkInfo)()
                                                        Where kl.ParentKeywordID = Me.KeywordID AndAlso Not kl.IsExcluded).ToArray

        Return objKeywordLinkInfos
    End Function

    Public Function GetExternalDocuments() As List(Of ExternalDocument)
        Dim externalDocs As New List(Of ExternalDocument)

        ' Counts the non-excluded cached entities that share the parent entity's Notation. Zero
        ' returns an empty list before the value is parsed, and ParentEntity must resolve.
        Dim numEntitiesUsingOMKeyword As Integer = Me.ParentSpec.CacheAccessor.Read(Of Entity)().Where(Function(ent) ent.Notation = Me.ParentEntity.Notation AndAlso Not ent.IsExcluded).Count
        If (numEntitiesUsingOMKeyword = 0) Then Return externalDocs

        If Not String.IsNullOrEmpty(Me.KeywordValue) Then
            Dim xKeywordValue As XElement = XElement.Parse(Me.KeywordValue)

            If xKeywordValue.Descendants("EL").Any Then
                For Each extLinkElem As XElement In xKeywordValue.Descendants("EL")
                    Dim extDocID As String = extLinkElem.@id
                    Dim extDocEls As List(Of ExternalDocument) = (From ed As ExternalDocument In ParentSpec.CacheAccessor.Read(Of ExternalDocument)() Where ed.LinkID = extDocID).ToList()
                    Dim extDocElsCount As Integer = extDocEls.Count
                    ' Each EL takes its share of the matching rows. With 6 rows and 3 entities,
                    ' CInt(6 / 3) = 2 rows are taken. CInt rounds half to even, so 5 / 2 = 2.5
                    ' takes 2 and 7 / 2 = 3.5 takes 4.
                    Dim neededExtDocEls As Double = extDocElsCount / numEntitiesUsingOMKeyword
                    externalDocs.AddRange(extDocEls.Take(CInt(neededExtDocEls)))
                Next
            End If

        End If
        Return externalDocs
    End Function


    Public Overridable Function GetManufacturers() As ManufacturerLinkInfo()
        ' Lists the non-excluded manufacturer link rows for this keyword from the cache.
        Dim objKeywordManufacturers As ManufacturerLinkInfo() = (From kl As ManufacturerLinkInfo In ParentSpec.CacheAccessor.Read(Of ManufacturerLinkInfo)()
                                                                 Where kl.KeywordID = Me.KeywordID AndAlso Not kl.IsExcluded).ToArray
        Return objKeywordManufacturers
    End Function

    Public Overridable Sub AddManufacturer(ByVal manufacturer As Manufacturer, ByVal editorIds As List(Of Guid))

        ' Builds a link row in memory and adds it with notifications on, always as an Editor save.
        ' No check is made for an existing link to the same manufacturer.
        Dim objManufacturerLinkInfo As New ManufacturerLinkInfo
        With objManufacturerLinkInfo
            .KeywordID = Me.KeywordID
            .ManufacturerID = manufacturer.ManufacturerID
            .ParentSpec = Me.ParentSpec

            .Add(False, editorIds, SaveListItemType.Editor)
        End With
    End Sub

    Public Overridable Sub RemoveAllManufacturers(ByVal editorIds As List(Of Guid))
        Dim objManufacturerLinkInfos As ManufacturerLinkInfo() = GetManufacturers()

        For Each objLink As ManufacturerLinkInfo In objManufacturerLinkInfos
            ' Each link is removed on its own, so a failure partway leaves the earlier links
            ' already removed.
            objLink.Remove(editorIds, False, True, True)
        Next
    End Sub

    Public Overridable Function GetUserGuidance() As UserGuidance()
        ' Lists the non-excluded guidance rows attached to this keyword.
        Dim objUserGuidance As UserGuidance() = (From kug As UserGuidance In ParentSpec.CacheAccessor.Read(Of UserGuidance)()
                                                           Where kug.KeywordID = Me.KeywordID AndAlso ((Not kug.IsExcluded) AndAlso kug.KeywordID = Me.KeywordID)).ToArray

        Return objUserGuidance
    End Function
    Public Sub AddUserGuidance(ByVal objGuidance As UserGuidance)
        ' Only puts the guidance into the spec's cache. No save or notification is triggered here.
        Me.ParentSpec.CacheAccessor.AddUserGuidanceToCache(objGuidance)
    End Sub

    Public Overridable Function GetDrawingsAndDocumentsLinks() As DrawingAndDocumentLinkInfo()
        Dim objDrawingAndDocumentInfos As DrawingAndDocumentLinkInfo() = (From kl As DrawingAndDocumentLinkInfo In ParentSpec.CacheAccessor.Read(Of DrawingAndDocumentLinkInfo)()
                                                                          Where kl.KeywordID = Me.KeywordID AndAlso Not kl.IsExcluded).ToArray
        Return objDrawingAndDocumentInfos
    End Function

    Public Function GetLocalSuggestedValues(ByVal objType As LocalSuggestedValue.LocalSuggestedValueTypes) As LocalSuggestedValue
        ' Returns the first non-excluded suggested value of the given type for this keyword, or
        ' Nothing.
        Dim objLocalSuggestedValue As LocalSuggestedValue = (From d As LocalSuggestedValue In ParentSpec.CacheAccessor.Read(Of LocalSuggestedValue)()
                                                             Where d.KeywordID = Me.KeywordID AndAlso d.Type = Convert.ToInt32(objType) AndAlso Not d.IsExcluded).FirstOrDefault()

        Return objLocalSuggestedValue

    End Function

    ''' <summary>
    ''' Unlinks the specified entity
    ''' </summary>
    ''' <param name="linksToRemove"></param>
    ''' <param name="parentSystemIds"></param>
    ''' <param name="isStructuralSave"></param>
    ''' <remarks></remarks>
    Public Sub UnlinkEntity(ByVal linksToRemove As String(), ByVal parentSystemIds As List(Of Guid), Optional ByVal isStructuralSave As Boolean = False)
        ' For each ID: find the entity, collect its descendants except SystemOutline ones, remove
        ' this keyword's link row if one exists, then sync the descendants to the parent systems,
        ' commit the cache and announce the removal. A string that is not a Guid fails in
        ' ConvertAll before any entity is touched. Any failure is logged and stops the loop,
        ' leaving earlier IDs already done.
        Try
            ' Get a list of all entities to be unlinked (link to be removed + descendants of link to be removed)
            Dim arrGuids As List(Of Guid) = Array.ConvertAll(Of String, Guid)(linksToRemove, AddressOf Guid.Parse).ToList

            Dim ent As Entity = Nothing
            Dim entityID As Guid
            For Each entityID In arrGuids
                ent = Entity.GetEntityByID(Me.ParentSpec, entityID)
                If (ent IsNot Nothing) Then
                    Dim objlist As List(Of Entity) = Entity.GetAllDescendants(ent).Where(Function(t) t.Type <> Entity.enumEntityType.SystemOutline).ToList()
                    Dim keyLink As KeywordLinkInfo = Me.GetKeywordLink(ent.EntityID)
                    If (keyLink IsNot Nothing) Then
                        Dim isPersisted As Boolean = Not keyLink.IsPersisted
                        keyLink.Remove(parentSystemIds, isStructuralSave, False, isPersisted)
                        ' Now sync each entity to the parent system
                        If objlist.Count > 0 Then
                            Entity.SyncLinkEntityToParentSystem(Me.ParentSpec, objlist, parentSystemIds, isStructuralSave, Nothing)

                            ' Commit runs before RaiseDeleteNotification and the multiplayer
                            ' removal, so their handlers see the committed cache.
                            Me.ParentSpec.CacheAccessor.Commit()
                            keyLink.RaiseDeleteNotification((From ent2 As Entity In objlist Select linkedEntityID = ent2.EntityID).ToArray)
                            ' With parentSystemIds Nothing, or an unpersisted entity, no
                            ' multiplayer removal is sent.
                            If (ent.IsPersisted AndAlso parentSystemIds IsNot Nothing) Then
                                ' Store the address of the parent system for use when removing a clause
                                Dim parentSystemAddress As Guid = parentSystemIds.FirstOrDefault()
                                If (parentSystemIds.Count > 1) Then
                                    Dim prelimSchedule As Schedule = (From obj As Schedule In ParentSpec.CacheAccessor.Read(Of Schedule)() Where parentSystemIds.Contains(obj.ScheduleID)).FirstOrDefault
                                    If (prelimSchedule IsNot Nothing) Then
                                        'sets the main roof / walls / floor schedule as the parent system address when a link
                                        'is made between prelim and one of these objects.
                                        parentSystemAddress = prelimSchedule.ScheduleID
                                    End If
                                End If

                                Me.ParentSpec.MultiplayerManager.RemoveClause(ent.EntityID, parentSystemAddress, ent.Notation)
                            End If

                        End If
                    Else
                        ' Without a link row, the descendants are still synced, and a generic
                        ' removal notification carries the spec, the parent systems and the single
                        ' entity ID.
                        If objlist.Count > 0 Then
                            Entity.SyncLinkEntityToParentSystem(Me.ParentSpec, objlist, parentSystemIds, isStructuralSave, Nothing)

                            Me.ParentSpec.CacheAccessor.Commit()
                            Dim parameters As New Hashtable()
                            parameters.Add("Specification", Me.ParentSpec)
                            parameters.Add("ParentSystems", parentSystemIds.ToArray())
                            parameters.Add("Entities", {entityID})

                            NotificationCentre.DefaultCentre.PostNotification("KeywordLinkInfoDataMapper.Remove", Nothing, parameters)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("Error unlinking clause : {0}", ex.ToString))
        End Try
    End Sub

    ''' <summary>
    ''' Used to insert a keyword into the data set
    ''' </summary>
    ''' <param name="bSuppressNotification"></param>
    ''' <param name="saveListItemType"></param>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub Add(Optional ByVal bSuppressNotification As Boolean = False, Optional ByVal objEditorIDs As List(Of Guid) = Nothing, Optional ByVal saveListItemType As SaveListItemType = SaveListItemType.Editor)
        ' The base Add runs first. For UserAuthored keywords, the parent entity's last-modified
        ' stamp is then set to now with this keyword's user and saved. Finally the external
        ' document rows are synced, and any save type other than Editor counts as structural for
        ' that sync.
        MyBase.Add(bSuppressNotification, objEditorIDs, saveListItemType)

        If Me.KeywordType = KeywordTypes.UserAuthored AndAlso Not Me.ParentEntity Is Nothing Then
            Dim objNow As Date = Date.Now
            Me.ParentEntity.LastModifiedDate = objNow
            Me.ParentEntity.LastModifiedUserID = Me.LastModifiedUserID
            Me.ParentEntity.Update(bSuppressNotification, objEditorIDs, saveListItemType)

        End If

        Me.UpdatedExternalDocuments(saveListItemType <> SaveListItemType.Editor, objEditorIDs)

    End Sub
    Public Overloads Overrides Sub Update(Optional ByVal objEditorIDs As List(Of Guid) = Nothing, Optional ByVal saveListItemType As SaveListItemType = SaveListItemType.Editor)
        ' Every Update overload funnels into the five-argument base Update (suppress notification,
        ' a second flag, update metadata, editor IDs, save type). These overloads always pass
        ' False as the second flag.
        Me.Update(False, False, True, objEditorIDs, saveListItemType)
    End Sub

    Public Overloads Sub Update(ByVal objEditorIDs As List(Of Guid), ByVal updateMetaData As Boolean, Optional ByVal saveListItemType As SaveListItemType = SaveListItemType.Editor)
        Me.Update(False, False, updateMetaData, objEditorIDs, saveListItemType)
    End Sub

    Public Overloads Sub Update(ByVal bSuppressNotification As Boolean)
        Me.Update(bSuppressNotification, False, True, Nothing, SaveListItemType.Editor)
    End Sub

    Public Overloads Sub Update(ByVal bSuppressNotification As Boolean, ByVal bUpdateMetaData As Boolean)
        Me.Update(bSuppressNotification, False, bUpdateMetaData, Nothing, SaveListItemType.Editor)
    End Sub

    Public Overloads Sub Remove(ByVal objEditorIDs As List(Of Guid), ByVal isStructural As Boolean)
        ' Dependent rows go first (external documents, drawing and document links, manufacturer
        ' links), then the keyword itself, then the parent entity is marked dirty. Child keywords
        ' are not touched, and ParentEntity must resolve.
        Dim externalDocuments As List(Of ExternalDocument) = Me.GetExternalDocuments()

        For Each objExternalDoc As ExternalDocument In externalDocuments
            objExternalDoc.Remove(objEditorIDs, isStructural, True, True)
        Next

        Dim drawingsAndDocs() As DrawingAndDocumentLinkInfo = Me.GetDrawingsAndDocumentsLinks()
        For Each objKeywordDrawingInfo As DrawingAndDocumentLinkInfo In drawingsAndDocs
            objKeywordDrawingInfo.Remove(objEditorIDs, isStructural, True, True)
        Next

        Dim manufacturers() As ManufacturerLinkInfo = Me.GetManufacturers()
        For Each objKeywordManufacturerInfo As ManufacturerLinkInfo In manufacturers
            objKeywordManufacturerInfo.Remove(objEditorIDs, isStructural, True, True)
        Next

        Me.Remove(objEditorIDs, isStructural, False, False)

        Me.ParentEntity.IsDirty = True
    End Sub

    ''' <summary>
    ''' this remove assumes costly hard removal of children method that br's frequently 
    ''' used in sync to remove all user created data when detaching from the office master stack.
    ''' </summary>
    ''' <param name="objEditorIDs"></param>
    ''' <param name="isStructural"></param>
    ''' <remarks></remarks>
    Public Overloads Sub RemoveWithChildren(ByVal objEditorIDs As List(Of Guid), ByVal isStructural As Boolean, Optional ByVal hardRemove As Boolean = False, Optional ByVal removeFromCache As Boolean = False)
        ' Depth-first over non-excluded children, so descendants are removed before their parent
        ' and each one posts its own KeywordDataMapper.Remove. This path calls the four-argument
        ' Remove directly, so the external document, drawing and manufacturer cleanup in
        ' Remove(objEditorIDs, isStructural) does not run.
        Dim objChildKeywords() As Keyword = Me.GetChildKeywords(False)

        For Each objKeyword As Keyword In objChildKeywords
            objKeyword.RemoveWithChildren(objEditorIDs, isStructural, hardRemove, removeFromCache)
        Next

        Me.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)

        Dim objParameters As New Hashtable
        NotificationCentre.DefaultCentre.PostNotification("KeywordDataMapper.Remove", Me, objParameters)

    End Sub

    Public Overrides Sub Clean()
        MyBase.Clean()

        Dim objParentEnt As Entity = Me.ParentEntity
        ' After the base clean, a persisted keyword clears its parent entity's dirty flag unless
        ' that entity is queued in the save list. A queued entity keeps its flag.
        If Me.IsPersisted AndAlso Not objParentEnt Is Nothing Then
            If objParentEnt.IsDirty AndAlso Not ParentSpec.SaveListManager.IsInSaveList(Me.ParentEntity) Then
                objParentEnt.IsDirty = False
            End If
        End If
    End Sub

#End Region

#Region "System Functions"

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' An object of any other runtime type, including a subclass, falls back to base equality.
        ' Two Keywords are equal when their KeywordIDs match.
        If obj.GetType IsNot Me.GetType() Then Return MyBase.Equals(obj)

        Dim d As Keyword = DirectCast(obj, Keyword)
        Return Object.Equals(Me.KeywordID, d.KeywordID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Uses the same ID as Equals. Changing KeywordID while the keyword sits in a hash set or
        ' dictionary leaves it filed under the old hash.
        Return Me.KeywordID.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' Combines the runtime type name and KeywordID, so a subclass instance with the same
            ' ID gets a different key.
            Dim strKey As String = Me.GetType.Name & "|" & Me.KeywordID.ToString
            Return strKey.GetHashCode
        End Get
    End Property

    Public Function GetLastValidateGuidanceDate() As Date
        Try
            ' Uses OfficeMasterID when it is set and non-empty, otherwise SourceKeywordID, which
            ' is Guid.Empty when unset.
            Dim sourceID As Guid = Me.SourceKeywordID.GetValueOrDefault
            If Me.OfficeMasterID.HasValue AndAlso Me.OfficeMasterID <> Guid.Empty Then
                sourceID = Me.OfficeMasterID.GetValueOrDefault
            End If
            Return Me.ParentSpec.GetLastValidateGuidanceDateBySourceID(sourceID)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetOutstandingValidateActions() As List(Of ValidateAction)
        Try
            ' IsBasedOnOfficeMaster is called with its default, so it is False in the office
            ' master editor.
            Return Me.ParentSpec.GetOutstandingValidateActions(Me.KeywordID, False, Me.IsBasedOnOfficeMaster())
        Catch ex As Exception
            Throw
        End Try
    End Function


    Public Function HasOutstandingValidateActions() As Boolean
        Try
            ' Counts only unconfirmed, unparked actions for this keyword whose polling ID differs
            ' from the one returned here. ValidateGuidanceLink must be set on every candidate
            ' action.
            Dim incompleteValidatePollingID As Guid = Me.ParentSpec.GetIncompleteValidatePollingIDOrEmpty()
            Return (From va As ValidateAction In Me.ParentSpec.CacheAccessor.Read(Of ValidateAction)
                    Where va.ActionStatus = ValidateAction.ValidateActionStatus.Unconfirmed AndAlso _
                         va.IsParked = False AndAlso va.ItemID = Me.KeywordID AndAlso
                         (va.ValidateGuidanceLink.ValidatePollingID <> incompleteValidatePollingID)).Any
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This method rejects changes made by the user when the use selected to convert a validated clause or keyword to a user clause.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RejectAndSwitchToUserCreated(Optional ByVal updateMetadata As Boolean = True, Optional ByVal suppressNotification As Boolean = False)
        ' Turns the keyword into a user-owned one. It optionally stamps now and the logged-in
        ' user, suffixes the IDs with "_USR", clears SourceKeywordID and OfficeMasterID, marks its
        ' validate actions rejected, and saves with notification suppressed. It then posts
        ' SwitchToUser followed by Validate.Rejected unless either suppression is on. Errors are
        ' logged and rethrown.
        Try
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Information, "Reject and Switching Keyword to be user created for """ + Me.KeywordID.ToString)
            If updateMetadata Then
                Me.LastModifiedDate = Date.Now
                Me.LastModifiedUserID = QUAVOVEXSpecMan.LoggedInUser.UserID
            End If
            ' GuidanceID is suffixed only for QUAVOVEXAuthored and QUAVOVEXPlus keywords.
            ' QUAVOVEXKeywordID is suffixed for every type.
            If Me.KeywordType = KeywordTypes.QUAVOVEXAuthored OrElse Me.KeywordType = KeywordTypes.QUAVOVEXPlus Then
                ' Each call appends the suffix again: "ABC" becomes "ABC_USR", then "ABC_USR_USR".
                ' Nothing + "_USR" gives "_USR". The type becomes UserAuthored only in this
                ' branch.
                Me.GuidanceID = Me.GuidanceID + "_USR"
                Me.KeywordType = KeywordTypes.UserAuthored
            End If
            Me.QUAVOVEXKeywordID = Me.QUAVOVEXKeywordID + "_USR"
            Me.SourceKeywordID = Nothing
            Me.OfficeMasterID = Nothing

            ValidateActionHelper.CurrentActionHelper.MarkAllItemsAsRejected(False, New Guid() {Me.KeywordID}.ToList)
            ' The first argument suppresses notification during the save. The UI notifications are
            ' posted explicitly afterwards.
            Me.Update(True, False, updateMetadata, ValidateActionHelper.CurrentActionHelper.ParentSystemOrPrelimIDs.ToList, SaveListItemType.Editor)

            If Not ValidateActionHelper.CurrentActionHelper.SuppressNotificationToUI AndAlso Not suppressNotification Then
                Dim objParameters As New Hashtable
                objParameters.Add("Specification", m_objParentSpec)
                NotificationCentre.DefaultCentre.PostNotification("KeywordDataMapper.SwitchToUser", Me, objParameters)
                'Notify Validate only after the post to the parent System has completed
                NotificationCentre.DefaultCentre.PostNotification("Validate.Rejected", Me, objParameters)
            End If
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(ex)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' This method rejects changes made to the keyword. No Spec Resolve forms are requred for this action.
    ''' This is called deom the revision acceptance form for a Keyword Rename
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RejectKeywordRename(ByVal newID As String)
        Try
            ' VB treats Nothing as equal to "", so a Nothing newID also skips the child rewrite.
            ' Children are rewritten using the keyword's current IDs as the search text, before
            ' this keyword's own QUAVOVEXKeywordID gets the "_USR" suffix.
            If newID <> "" Then

                'Update Guidance and QUAVOVEX Keyword IDs of child keywords before generating new Keyword ID
                Me.UpdateChildGuidanceIDs(newID, Me.QUAVOVEXKeywordID, Me.GuidanceID, ValidateActionHelper.CurrentActionHelper.ParentSystemOrPrelimIDs.ToList, SaveListItemType.Editor)
            End If
            Me.RejectAndSwitchToUserCreated()
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites only two levels, children and grandchildren, by substring Replace. Child "A_1_K2"
    ''' with old "A_1" and new "B_7" becomes "B_7_K2", and every occurrence is replaced. Deeper
    ''' descendants keep the old text. The old IDs must be non-empty, since String.Replace throws on
    ''' a Nothing or empty search string.
    ''' </summary>
    Private Sub UpdateChildGuidanceIDs(ByVal newID As String, ByVal oldQUAVOVEXKeywordID As String, ByVal oldGuidanceID As String, ByVal editorIDs As List(Of Guid), ByVal saveListItemType As SaveListItemType)
        Dim childKeywords() As Keyword = Me.GetChildKeywords(False)

        For Each childKeyword As Keyword In childKeywords
            childKeyword.QUAVOVEXKeywordID = childKeyword.QUAVOVEXKeywordID.Replace(oldQUAVOVEXKeywordID, newID)

            childKeyword.GuidanceID = childKeyword.GuidanceID.Replace(oldGuidanceID, newID)
            ' Saves suppress notification and skip the metadata update. Grandchildren are always
            ' saved as Editor changes whatever saveListItemType says.
            childKeyword.Update(True, False, False, editorIDs, saveListItemType)
            For Each grandChildkeyword As Keyword In childKeyword.GetChildKeywords(False)
                grandChildkeyword.QUAVOVEXKeywordID = grandChildkeyword.QUAVOVEXKeywordID.Replace(oldQUAVOVEXKeywordID, newID)
                grandChildkeyword.GuidanceID = grandChildkeyword.GuidanceID.Replace(oldGuidanceID, newID)
                grandChildkeyword.Update(True, False, False, editorIDs, SaveListItemType.Editor)
            Next
        Next

    End Sub

    ''' <summary>
    ''' This function determines what Keyword would be directly above the keyword being rejected if it was
    ''' still present in the user's spec. The function is used to position a user keyword that has been rejected
    ''' to move it back into the position it should be in.
    ''' </summary>
    ''' <param name="xPrevKeyword"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetKeywordPreviousToCurrent(ByVal xPrevKeyword As XElement) As Keyword
        ' Finds the keyword whose OfficeMasterID, or SourceKeywordID when it has no
        ' OfficeMasterID, equals the Guid in xPrevKeyword's ID element. Failing that, it picks a
        ' neighbour by depth. A Nothing element or a missing ID element gives Nothing, and a
        ' non-Guid ID throws.
        Dim objKeywordPreviousToCurrent As Keyword = Nothing
        Try
            If xPrevKeyword Is Nothing Then
                Return Nothing
            End If
            If xPrevKeyword.Elements("ID").FirstOrDefault Is Nothing Then
                Return Nothing
            End If
            Dim prevKWID As Guid = Guid.Parse(xPrevKeyword.Elements("ID").Value)
            Dim isOMEditor As Boolean = ParentSpec.IsOfficeMasterEditor
            For Each objKeyword As Keyword In Me.ParentEntity.GetAllKeywords
                ' AndAlso binds tighter than OrElse, so this reads: (non-empty OfficeMasterID and
                ' not the office master editor) or no OfficeMasterID. In the editor, keywords
                ' carrying an OfficeMasterID are skipped.
                If objKeyword.OfficeMasterID.HasValue AndAlso objKeyword.OfficeMasterID.Value <> Guid.Empty AndAlso Not isOMEditor OrElse Not objKeyword.OfficeMasterID.HasValue Then
                    If Not objKeyword.OfficeMasterID.HasValue Then
                        ' A Nothing SourceKeywordID makes the comparison Nothing, which If treats
                        ' as False.
                        If objKeyword.SourceKeywordID = prevKWID Then
                            objKeywordPreviousToCurrent = objKeyword
                            Exit For
                        End If
                    Else
                        If objKeyword.OfficeMasterID.Value.Equals(prevKWID) Then
                            objKeywordPreviousToCurrent = objKeyword
                            Exit For
                        End If
                    End If
                End If
            Next

            If objKeywordPreviousToCurrent Is Nothing Then
                Dim parentKeyword As Keyword = Nothing
                Dim grandParentKeyword As Keyword = Nothing

                'get the last keyword of the same parent (if has a parent)
                'get the last keyword of the same grandparent (if has a parent and a grandparent)
                'get the same level, same entity, but higher up keyword
                Dim parentLevel As Integer
                If Me.ParentKeyword Is Nothing Then
                    parentLevel = 1 'same entity, at read level
                ElseIf Me.ParentKeyword.ParentKeyword Is Nothing Then
                    parentLevel = 2 'same parent keyword
                Else
                    parentLevel = 3 'same grand parent keyword
                End If

                Select Case parentLevel
                    Case 1
                        ' At top level, the fallback is the last non-temporary keyword from
                        ' ParentEntity.GetAllKeywords, ordered by SortOrder.
                        Dim objLastKeywordOfCurrentLevel As Keyword = Me.GetNonValidateFilteredKeywordList.LastOrDefault

                        If objLastKeywordOfCurrentLevel IsNot Nothing Then
                            objKeywordPreviousToCurrent = objLastKeywordOfCurrentLevel
                        Else
                            objKeywordPreviousToCurrent = Nothing
                        End If
                    Case 2
                        'after/ above the parent Keyword
                        parentKeyword = Me.ParentKeyword
                        'after / above the last kw of the parents level
                        Dim lastKeywordOfParentLevel As Keyword = Me.GetNonValidateFilteredKeywordList(parentKeyword).LastOrDefault

                        ' When the parent has no remaining non-temporary children, the parent
                        ' itself is the previous keyword.
                        If lastKeywordOfParentLevel IsNot Nothing Then
                            objKeywordPreviousToCurrent = lastKeywordOfParentLevel
                        Else
                            objKeywordPreviousToCurrent = parentKeyword
                        End If
                    Case 3
                        grandParentKeyword = Me.ParentKeyword.ParentKeyword
                        'after the grand parent
                        Dim lastKeywordOfGrandParentLevel As Keyword = Me.GetNonValidateFilteredKeywordList(grandParentKeyword).LastOrDefault

                        If lastKeywordOfGrandParentLevel IsNot Nothing Then
                            objKeywordPreviousToCurrent = lastKeywordOfGrandParentLevel
                        Else
                            ' Same rule one level higher: the grandparent's last non-temporary
                            ' child, or the grandparent itself.
                            objKeywordPreviousToCurrent = grandParentKeyword
                        End If
                End Select
            End If

            Return objKeywordPreviousToCurrent
        Catch ex As Exception
            Throw
        End Try

    End Function

    Private Function GetNonValidateFilteredKeywordList(Optional ByVal keywordRoot As Keyword = Nothing) As List(Of Keyword)
        Dim objFilteredList As New List(Of Keyword)
        Dim objUnfilteredKeyword As New List(Of Keyword)
        ' Draws from all keywords of ParentEntity, or from the non-excluded children of
        ' keywordRoot. It drops IsTemporaryValidate ones (Nothing counts as False) and orders the
        ' rest by SortOrder with unset values first.
        If keywordRoot Is Nothing Then
            objUnfilteredKeyword = Me.ParentEntity.GetAllKeywords().ToList
        Else
            objUnfilteredKeyword = keywordRoot.GetChildKeywords(False).ToList
        End If

        Try
            For Each objKeyword As Keyword In objUnfilteredKeyword
                objKeyword.GetChildKeywords(False)
                If Not objKeyword.IsTemporaryValidate.GetValueOrDefault Then
                    objFilteredList.Add(objKeyword)
                End If
            Next

        Catch ex As Exception
            Throw
        End Try

        Return objFilteredList.OrderBy(Function(x) x.SortOrder).ToList()
    End Function
    ''' <summary>
    ''' This method rejects changes made to the keyword. No Spec Resolve forms are requred for this action.
    ''' The child kws are marked as CorrectedPM_S and as deleted. You cannot reject the selection of a CorrectedPM_S child Keyword.
    ''' Unless the Child EntityLink (KeywordLinkInfo) was OM pegged. For example, you can reject the selection of a UserAuthored KW child clause.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RejectKeywordAdded()
        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Information, "Rejecting Keyword added for """ + Me.KeywordID.ToString())
        ' Passes Nothing as the item list. notificationState is empty, so the posted name is
        ' exactly "Validate.Rejected". No keyword data is changed here.
        ValidateActionHelper.CurrentActionHelper.MarkAllItemsAsRejected(False, Nothing)
        If Not ValidateActionHelper.CurrentActionHelper.SuppressNotificationToUI Then
            Dim objParameters As New Hashtable
            objParameters.Add("Specification", m_objParentSpec)
            With ValidateActionHelper.CurrentActionHelper
                Dim notificationState As String = ""
                ' Post a notification that the action was completed, rather than post savelist empty notification which messes up the command buttost
                NotificationCentre.DefaultCentre.PostNotification("Validate.Rejected" & notificationState, Me, objParameters)
            End With
        End If

    End Sub

    ''' <summary>
    ''' This method rejects changes made to the keyword moves . No Spec Resolve forms
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RejectKeywordMove()
        Try
            'Doesnt look like there is anything to be done here

        Catch ex As Exception
            Throw
        End Try
    End Sub


    Public Sub RejectDefaultValue()
        'Upddate the savelist so it has an update action for this keyword
        Try
            'While collecting parent systemids include the UserModified termination of entity
            Dim parentSystemIDs As List(Of Guid) = ValidateActionHelper.CurrentActionHelper.ParentSystemOrPrelimIDs.ToList
            ValidateActionHelper.CurrentActionHelper.MarkAllItemsAsRejected(False, Nothing)
            Me.ParentSpec.SaveListManager.AddToSaveList(Me.ParentEntity, SaveListManager.ActionTypes.Update, parentSystemIDs, SaveListItemType.Editor)
            Me.ParentEntity.IsDirty = True
            If Not ValidateActionHelper.CurrentActionHelper.SuppressNotificationToUI Then

                Dim objParameters As New Hashtable
                objParameters.Add("Specification", m_objParentSpec)

                ' Post a notification that the action was completed, rather than post savelist empty notification which messes up the command buttost
                NotificationCentre.DefaultCentre.PostNotification("Validate.Rejected", Me, objParameters)

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' In A014.1 when USER modified specs are allowed to be OMVERSIONED again the difficulty will be to spot
    ''' USER modified keywords are original. These can then be treadted as OM pegged and the UMT logic will not be called.
    ''' This change to the datastructure feature delivery will depend on whether this is possible.
    ''' </summary>
    ''' <param name="bCheckParentOMTest">Set this to false if you want to check if this keyword is based on an office master and ignore the parent specification</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsBasedOnOfficeMaster(Optional ByVal bCheckParentOMTest As Boolean = True) As Boolean
        ' A non-empty OfficeMasterID marks a keyword as office master based. By default it counts
        ' only outside the office master editor. With OfficeMasterID set and IsOfficeMasterEditor
        ' True, the result is False by default and True when False is passed.
        If bCheckParentOMTest Then
            Return (Me.OfficeMasterID.GetValueOrDefault <> Guid.Empty AndAlso Not ParentSpec.IsOfficeMasterEditor)
        Else
            Return (Me.OfficeMasterID.GetValueOrDefault <> Guid.Empty)
        End If
    End Function

    'Rename methods
    Public Sub UpdateQUAVOVEXKeywordIDAndGuidanceID(ByVal strNewNumber As String, Optional ByVal editorIds As List(Of Guid) = Nothing, Optional ByVal saveListType As SaveListItemType = SaveListItemType.Editor)
        ' Rebuilds both IDs as strNewNumber followed by every "_"-separated part from index 4
        ' onward, dropping parts 0 to 3. For example, "A_B_C_D_E_F" with "123" becomes "123_E_F".
        ' An ID with five or fewer parts becomes just strNewNumber. Split keeps empty parts, so
        ' "A__B" counts three.
        Dim strGuidanceIDPrefix As String = Me.GuidanceID
        Dim strNBSIDPrefix As String = Me.QUAVOVEXKeywordID

        Logging.WriteLogEntry(Logging.enumItemSeverity.Information, "Updating QUAVOVEX Keyword ID and Guidance ID for """ + Me.KeywordID.ToString)

        'Update the basic prefixes
        If Not String.IsNullOrEmpty(strGuidanceIDPrefix) Then
            ' A GuidanceID starting with "U_" passes through unchanged.
            Dim strGIDs As String() = strGuidanceIDPrefix.Split(New Char() {"_"c})
            'Remove the last 3 digits in case of user keywords (Keyoword U_* would not be affected as guidance id is user-free text)
            If Not Me.GuidanceID.StartsWith("U_") Then
                ' Guidance IDs that start with "U_" are left unchanged. QUAVOVEXKeywordID
                ' below is renamed regardless.
                strGuidanceIDPrefix = strNewNumber
                For i As Integer = 4 To strGIDs.Count - 1 'Avoid renaming MasterFormat/Uniformat prefix
                    strGuidanceIDPrefix &= "_" & strGIDs(i)
                Next
            End If
        End If

        If Not String.IsNullOrEmpty(strNBSIDPrefix) Then
            Dim strIDs As String() = strNBSIDPrefix.Split(New Char() {"_"c})
            'Remove the last 3 digits in case of user keywords (Keyoword U_* would not be affected as guidance id is user-free text)
            strNBSIDPrefix = strNewNumber
            For i As Integer = 4 To strIDs.Count - 1 'Avoid renaming MasterFormat/Uniformat prefix
                strNBSIDPrefix &= "_" & strIDs(i)
            Next
        End If
        ' Nothing or empty IDs are written back as they were. Both changes go out in one save.
        Me.GuidanceID = strGuidanceIDPrefix
        Me.QUAVOVEXKeywordID = strNBSIDPrefix
        Me.Update(editorIds, saveListType)
    End Sub

    ''' <summary>
    ''' Gets a list of validate guidance for the item
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetValidateGuidanceForOfficeMasters() As List(Of ValidateGuidance)
        Try
            Dim objList As New List(Of ValidateGuidance)
            ' AddRange copies the returned items into a new list, so the caller can change it
            ' freely.
            objList.AddRange(Me.ParentSpec.GetValidateGuidanceByItemID(Me.KeywordID))
            Return objList

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Stamps the checkout fields on the universal keywords of every entity that is not a
    ''' SystemOutline, all with one timestamp and lock count 1. The owner comes from the existing
    ''' UniversalKeywordFlag when there is one, otherwise from the logged-in user and this machine.
    ''' Only in-memory fields change: no notification and no Update.
    ''' </summary>
    Public Shared Sub CheckoutUniversalKeywords(ByVal objSpec As Specification, ByVal objEntities As List(Of Entity))
        Dim strUser As String = String.Empty
        Dim strMachineName As String = String.Empty
        Dim objNow As Date = Date.Now
        Dim flag As QUAVOVEXMultiplayerManager.IFlagItem = objSpec.MultiplayerManager.GetFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.UniversalKeywordFlag)

        If flag IsNot Nothing Then
            strUser = flag.User
            strMachineName = flag.MachineName
        Else
            strUser = UserUtility.LoggedInUserID
            strMachineName = System.Environment.MachineName
        End If

        For Each objEntity As Entity In objEntities
            If (objEntity.Type = Entity.enumEntityType.SystemOutline) Then Continue For

            Dim objUnivKWs As Keyword() = objEntity.GetUniversalKeywords

            For Each objKW As Keyword In objUnivKWs
                objKW.CheckedOutUserId = strUser
                objKW.CheckedOutTime = objNow
                objKW.CheckedOutMachine = strMachineName
                objKW.CheckedOutLockCount = 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' checks in all Keywords that are marked as checked out by the current user.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub CheckinAllUniversalKeywords(ByVal objSpec As Specification)
        ' A logged-in user ID is required. The flag is removed first, then the checkout fields are
        ' cleared on every universal keyword in the spec, whoever holds them. Any failure,
        ' including a missing user, is rethrown wrapped in a generic Exception.
        Try
            If String.IsNullOrEmpty(UserUtility.LoggedInUserID) Then
                Throw New DorvaBexException("User ID is null")
            End If

            objSpec.MultiplayerManager.RemoveFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.UniversalKeywordFlag)

            Dim objKeywords() As Keyword = objSpec.GetAllUniversalKeywords()

            For Each objKeyword As Keyword In objKeywords
                objKeyword.CheckedOutTime = Nothing
                objKeyword.CheckedOutLockCount = Nothing
                objKeyword.CheckedOutMachine = Nothing
                objKeyword.CheckedOutUserId = Nothing
            Next
        Catch ex As Exception
            Throw New Exception("Unable to Checkin universal keywords", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works out four UI permissions through ByRef outputs. Universal and Relational keywords may
    ''' do nothing. Exceptions are logged and swallowed, leaving whatever values the flags already
    ''' had.
    ''' </summary>
    Public Sub CanMoveKeyword(ByRef bCanMoveUp As Boolean, ByRef bCanMoveDown As Boolean, ByRef bCanPromote As Boolean, ByRef bCanDemote As Boolean)
        Try

            'If sortorder is -1 then keyword is probably a duplicate!
            'It also causes errors in determining if the kewords can be moved here. 

            'Simple enough if excluded or duplicate then cannot move

            If Me.KeywordType = Keyword.KeywordTypes.Universal OrElse Me.KeywordType = Keyword.KeywordTypes.Relational Then
                bCanMoveUp = False
                bCanMoveDown = False
                bCanDemote = False
                bCanPromote = False
                Return
            End If

            Dim arrAllKeywords() As Keyword = Me.ParentEntity.GetAllKeywords

            'find the previous keyword, has sort order lower than us
            Dim objAdjacentBelow As Keyword = Nothing
            Dim objAdjacentAbove As Keyword = Nothing

            If Me.ParentKeyword Is Nothing Then
                ' The neighbours are the last non-excluded keyword with a lower SortOrder and the
                ' first with a higher one, in the order GetAllKeywords returns them, across the
                ' whole entity whatever their parent.
                objAdjacentBelow = (From kw As Keyword In arrAllKeywords
                                    Where Not kw.Excluded AndAlso kw.SortOrder < Me.SortOrder).LastOrDefault
            Else
                objAdjacentBelow = (From kw As Keyword In arrAllKeywords
                                    Where Not kw.Excluded AndAlso kw.SortOrder < Me.SortOrder).LastOrDefault

            End If


            'find the next keyword, has sort order greater than us
            If Me.ParentKeyword Is Nothing Then
                objAdjacentAbove = (From kw As Keyword In arrAllKeywords
                                      Where Not kw.Excluded AndAlso kw.SortOrder > Me.SortOrder).FirstOrDefault
            Else
                objAdjacentAbove = (From kw As Keyword In arrAllKeywords
                                    Where Not kw.Excluded AndAlso kw.SortOrder > Me.SortOrder).FirstOrDefault


            End If
            ' A Universal or Relational neighbour blocks the move. A component may swap only with
            ' a blank neighbour, and a non-component may not swap with a component neighbour
            ' unless both values are blank. For example, with Me non-component and non-blank and
            ' the neighbour a component, moving up is blocked.
            If objAdjacentBelow IsNot Nothing Then
                If objAdjacentBelow.KeywordType = KeywordTypes.Universal OrElse objAdjacentBelow.KeywordType = KeywordTypes.Relational Then
                    bCanMoveUp = False
                ElseIf Me.IsComponent = True Then
                    If IsKeywordValueBlank(objAdjacentBelow) Then
                        bCanMoveUp = True
                    Else
                        bCanMoveUp = False
                    End If
                ElseIf (Not IsKeywordValueBlank(Me) Or Not IsKeywordValueBlank(objAdjacentBelow)) AndAlso objAdjacentBelow.IsComponent = True Then
                    bCanMoveUp = False
                Else
                    bCanMoveUp = True
                End If

            Else
                bCanMoveUp = False
            End If

            'move down 
            If objAdjacentAbove IsNot Nothing Then
                If objAdjacentAbove.KeywordType = KeywordTypes.Universal OrElse objAdjacentAbove.KeywordType = KeywordTypes.Relational Then
                    bCanMoveDown = False
                ElseIf Me.IsComponent = True Then
                    If IsKeywordValueBlank(objAdjacentAbove) Then
                        bCanMoveDown = True
                    Else
                        bCanMoveDown = False
                    End If
                ElseIf (Not IsKeywordValueBlank(Me) Or Not IsKeywordValueBlank(objAdjacentAbove)) AndAlso objAdjacentAbove.IsComponent = True Then
                    bCanMoveDown = False
                Else
                    bCanMoveDown = True
                End If

            Else
                bCanMoveDown = False
            End If


            'promote 
            'if has parent
            If Me.ParentKeyword IsNot Nothing Then
                ' Promotion needs the destination level to have no keyword with the same name: the
                ' grandparent's children, or the entity's top-level keywords for a second-level
                ' keyword. For a second-level keyword, the top-level check runs only when the next
                ' keyword is absent or top-level, or when this keyword's value is blank; otherwise
                ' promotion is refused.
                Dim objParent As Keyword = Me.ParentKeyword
                'can promote if grandparent doesnt have a child keyword with the same name
                Dim strName As String = Me.KeywordName
                If objParent.ParentKeyword IsNot Nothing Then
                    bCanPromote = Not KeywordCollectionContainsName(objParent.ParentKeyword.GetChildKeywords.ToList, strName)
                Else 'it's top level, check if parent entity has a keyword with the same name at the top level
                    If Me.ParentKeyword IsNot Nothing AndAlso (objAdjacentAbove Is Nothing OrElse objAdjacentAbove.ParentKeyword Is Nothing) Then
                        'check against the entity classification lvl toplvl collection of kws.
                        If objParent.ParentKeyword Is Nothing Then
                            bCanPromote = Not KeywordCollectionContainsName((From kTop As Keyword In objParent.ParentEntity.GetAllKeywords
                                                                                 Where kTop.ParentKeyword Is Nothing).ToList, strName)
                        Else
                            bCanPromote = Not KeywordCollectionContainsName(objParent.ParentKeyword.GetChildKeywords.ToList, strName)
                        End If
                    ElseIf IsKeywordValueBlank(Me) Then
                        bCanPromote = Not KeywordCollectionContainsName((From kTop As Keyword In objParent.ParentEntity.GetAllKeywords
                                                                                 Where kTop.ParentKeyword Is Nothing).ToList, strName)
                    Else

                        bCanPromote = False

                    End If
                End If
            Else
                bCanPromote = False
            End If

            'demote - can demote if not first kw of the level (others than lvl 0) that has a previous sibling
            If objAdjacentBelow IsNot Nothing Then
                If objAdjacentBelow.KeywordType = KeywordTypes.Universal OrElse objAdjacentBelow.KeywordType = KeywordTypes.Relational Then

                    bCanDemote = False

                ElseIf Me.ParentKeyword Is Nothing AndAlso objAdjacentBelow.ParentKeyword Is Nothing Then
                    ' A top-level keyword with a top-level previous neighbour may demote only when
                    ' that neighbour is blank. When the neighbour is not blank, bCanDemote keeps
                    ' the value the caller passed in.
                    If IsKeywordValueBlank(objAdjacentBelow) Then
                        If objAdjacentBelow.KeywordType <> Keyword.KeywordTypes.Universal Then
                            bCanDemote = True
                        Else
                            bCanDemote = False
                        End If
                    End If
                ElseIf Me.ParentKeyword IsNot Nothing AndAlso Me.ParentKeyword.ParentKeyword IsNot Nothing Then 'if we have at least 3 levels
                    bCanDemote = False
                Else 'lvl 1 can demote if following sibling doesn't have a parent
                    ' A second-level keyword whose neighbour also has a parent needs three things:
                    ' no child of its own with the same name; no same-named child under the first
                    ' child of the neighbour's parent, unless that first child is its own parent;
                    ' and a blank neighbour.
                    If Me.ParentKeyword IsNot Nothing AndAlso objAdjacentBelow.ParentKeyword IsNot Nothing Then
                        'we are not the first kid
                        'can demote if previous sibling does not have kw children with the demoted kw name or sort order of those less than the demoted keyword sort order is null or 1 higher than the parent
                        Dim strName As String = Me.KeywordName

                        bCanDemote = Not KeywordCollectionContainsName(Me.GetChildKeywords.ToList, strName)

                        If bCanDemote Then
                            'now check siblings forchildren with the same names
                            Dim objFirstSiblingOfDestinationLevel As Keyword = objAdjacentBelow.ParentKeyword.GetChildKeywords.First()

                            'only check previous siblings if this we are not demoting into the first level children
                            If Not Me.ParentKeyword.KeywordID = objFirstSiblingOfDestinationLevel.KeywordID Then
                                bCanDemote = Not KeywordCollectionContainsName(objFirstSiblingOfDestinationLevel.GetChildKeywords.ToList, strName)
                            End If

                            If Not IsKeywordValueBlank(objAdjacentBelow) Then
                                bCanDemote = False
                            End If
                        End If

                    ElseIf Me.ParentKeyword Is Nothing Then
                        ' A top-level keyword whose previous neighbour is nested can always be
                        ' demoted.
                        bCanDemote = True


                    Else
                        'other cases are not considered
                        bCanDemote = False

                    End If
                End If
            Else
                'first item, so cannot demote
                bCanDemote = False
            End If


        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps SortOrder and IsComponent (Nothing read as False) between the two keywords. Upper
    ''' moves under lower's parent, or under lower itself when lower was its child, and lower takes
    ''' upper's old parent. The non-excluded children of the two are then exchanged and saved. Lower
    ''' must have a SortOrder, or CInt throws. The two keywords themselves are not saved here.
    ''' </summary>
    Private Sub InvertKeywordPostions(ByRef upperKeyword As Keyword, ByRef lowerKeyword As Keyword, ByRef objInfo As Hashtable, ByVal parentSystemIDs As List(Of Guid))
        'positions normally
        Dim actualPosition = CInt(lowerKeyword.SortOrder)
        ' For example, upper at 5 and lower at 6 end with upper at 6 and lower at 5.
        lowerKeyword.SortOrder = upperKeyword.SortOrder
        upperKeyword.SortOrder = actualPosition

        'we swapp only the isComponent property between upper and lower KW
        Dim bTemp As Boolean = If(lowerKeyword.IsComponent, False)
        lowerKeyword.IsComponent = If(upperKeyword.IsComponent, False)
        upperKeyword.IsComponent = bTemp

        'now change the parents
        Dim objNewParent As Keyword
        Dim objPreviousParent As Keyword = upperKeyword.ParentKeyword
        If Me.ParentKeyword Is upperKeyword Then
            objNewParent = lowerKeyword
        Else
            objNewParent = lowerKeyword.ParentKeyword
        End If

        ' Is compares references, so this relies on ParentKeyword returning the same cached
        ' instance that was passed in.
        If lowerKeyword.ParentKeyword Is upperKeyword Then
            objNewParent = lowerKeyword
        Else
            objNewParent = lowerKeyword.ParentKeyword
        End If


        If Not objNewParent Is Nothing Then
            upperKeyword.ParentKeywordID = objNewParent.KeywordID
        Else
            upperKeyword.ParentKeywordID = Nothing

        End If

        If Not objPreviousParent Is Nothing Then
            lowerKeyword.ParentKeywordID = objPreviousParent.KeywordID
        Else
            lowerKeyword.ParentKeywordID = Nothing
        End If

        ' The child lists are read after the parent IDs have changed. The Is checks below stop
        ' either keyword being re-parented under itself.
        Dim objAllUpperKeywords As Keyword() = upperKeyword.GetChildKeywords()
        Dim objAllLowerKeywords As Keyword() = lowerKeyword.GetChildKeywords

        For Each objKeyword As Keyword In objAllLowerKeywords
            If objKeyword Is upperKeyword OrElse objKeyword Is lowerKeyword Then
                'do nothing
            Else
                objKeyword.ParentKeywordID = upperKeyword.KeywordID
                objKeyword.Update(False, False, False, parentSystemIDs, SaveListItemType.Editor)
            End If
        Next

        For Each objKeyword As Keyword In objAllUpperKeywords
            If objKeyword Is upperKeyword OrElse objKeyword Is lowerKeyword Then
                'do nothing
            Else
                objKeyword.ParentKeywordID = lowerKeyword.KeywordID
                objKeyword.Update(False, False, False, parentSystemIDs, SaveListItemType.Editor)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Moves a Keyword Up in the Keyword
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MoveKeywordUp()
        Dim objParameters As New Hashtable
        With objParameters
            .Add("MoveBeforeKeywordID", Nothing)
            .Add("MoveAfterKeywordID", Nothing)
            .Add("KeywordID", Me.KeywordID)
        End With

        ' All of the entity's keywords, ordered by SortOrder. The previous neighbour is the last
        ' non-excluded one below this keyword's SortOrder.
        Dim arrAllKeywords As List(Of Keyword) = (From kw As Keyword In Me.ParentEntity.GetAllKeywords                'no need to only get top level ones
                                                  Order By kw.SortOrder).ToList

        'find previous keyword, has sort order lower than us
        Dim objAdjacent As Keyword = (From kw As Keyword In arrAllKeywords
                                      Where Not kw.Excluded AndAlso kw.SortOrder < Me.SortOrder).LastOrDefault
        ' At the top there is no neighbour, so nothing moves and no move notification is sent, but
        ' the office master guidance update below still runs.
        If objAdjacent IsNot Nothing Then
            ' The neighbour takes the upper role and this keyword the lower role.
            Me.InvertKeywordPostions(objAdjacent, Me, objParameters, Me.ParentSystemIDs())

            ' Levels are read after the swap, so they describe the new positions.
            objParameters.Item("BulletLevel") = Me.KeywordLevel
            objParameters.Item("AdjacentBulletLevel") = objAdjacent.KeywordLevel
            objParameters.Item("MoveBeforeKeywordID") = objAdjacent.KeywordID

            ' The neighbour is saved without a metadata update, and this keyword with one through
            ' the default overload.
            objAdjacent.Update(False, False, False, Me.ParentSystemIDs(), SaveListItemType.Editor)
            Me.Update(Me.ParentSystemIDs(), SaveListItemType.Editor)

            objParameters.Add("Specification", Me.ParentSpec)
            NotificationCentre.DefaultCentre.PostNotification("KeywordDataMapper.MoveKeywordUpDown", Me, objParameters)
        End If

        If Me.ParentSpec.IsOfficeMasterEditor Then
            ValidateActionHelper.CurrentActionHelper.UpdateKeywordOMValidateGuidance(Me, True)
        End If
    End Sub

    ''' <summary>
    ''' Moves a Keyword Down in the Keyword
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MoveKeywordDown()
        Dim objParameters As New Hashtable
        With objParameters
            .Add("MoveBeforeKeywordID", Nothing)
            .Add("MoveAfterKeywordID", Nothing)
            .Add("KeywordID", Me.KeywordID)
        End With

        Dim arrAllKeywords As List(Of Keyword) = (From kw As Keyword In Me.ParentEntity.GetAllKeywords
                                                  Order By kw.SortOrder).ToList

        'find next kw, has sort order greater than us
        Dim objAdjacent As Keyword = (From kw As Keyword In arrAllKeywords
                                      Where Not kw.Excluded AndAlso kw.SortOrder > Me.SortOrder).FirstOrDefault
        If objAdjacent IsNot Nothing Then
            ' This keyword takes the upper role and the following neighbour the lower role,
            ' mirroring MoveKeywordUp. Only MoveAfterKeywordID is filled.
            Me.InvertKeywordPostions(Me, objAdjacent, objParameters, Me.ParentSystemIDs())

            objParameters.Item("BulletLevel") = Me.KeywordLevel
            objParameters.Item("AdjacentBulletLevel") = objAdjacent.KeywordLevel
            objParameters.Item("MoveAfterKeywordID") = objAdjacent.KeywordID

            objAdjacent.Update(False, False, False, Me.ParentSystemIDs(), SaveListItemType.Editor)
            Me.Update(Me.ParentSystemIDs(), SaveListItemType.Editor)

            objParameters.Add("Specification", Me.ParentSpec)
            NotificationCentre.DefaultCentre.PostNotification("KeywordDataMapper.MoveKeywordUpDown", Me, objParameters)
        End If
        If Me.ParentSpec.IsOfficeMasterEditor Then
            ValidateActionHelper.CurrentActionHelper.UpdateKeywordOMValidateGuidance(Me, True)
        End If
    End Sub

    ''' <summary>
    ''' Checks if a keyword is blank or not and return boolean
    ''' </summary>
    ''' <param name="objKeyword"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function IsKeywordValueBlank(ByVal objKeyword As Keyword) As Boolean
        ' Blank means Nothing, "", or exactly "<Txt />" or "<Txt></Txt>"; whitespace or attributes
        ' make a value non-blank. Both literal forms are needed because the KeywordValue getter
        ' re-serialises the parsed XML, and XElement keeps whichever form it was parsed from.
        If String.IsNullOrEmpty(objKeyword.KeywordValue) OrElse objKeyword.KeywordValue = "<Txt />" OrElse objKeyword.KeywordValue = "<Txt></Txt>" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' returns true is specified collection of keywords containd a keyword with the specified name
    ''' </summary>
    ''' <param name="lstKeywords"></param>
    ''' <param name="strKeywordName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function KeywordCollectionContainsName(ByVal lstKeywords As List(Of Keyword), ByVal strKeywordName As String) As Boolean
        For Each objKeyword As Keyword In lstKeywords
            ' Exact string equality on KeywordName, returning at the first hit.
            If objKeyword.KeywordName = strKeywordName Then Return True
        Next
        Return False
    End Function




    ''' <summary>
    ''' The name is "New clause item " plus the next free number among the siblings: a parent
    ''' keyword's non-excluded children, otherwise the entity's top-level keywords. On any error it
    ''' logs and uses suffix "1", which can repeat an existing name.
    ''' </summary>
    Private Shared Function GetUniqueNewKeywordName(ByVal objParentKeyword As Keyword, ByVal objParentEntity As Entity) As String
        Dim strNewDefaultKeywordName As String = "New clause item "
        Try
            If Not objParentKeyword Is Nothing Then
                strNewDefaultKeywordName &= GetUniqueKeywordNameSuffix(objParentKeyword.GetChildKeywords.ToList, strNewDefaultKeywordName)
            ElseIf Not objParentEntity Is Nothing Then
                strNewDefaultKeywordName &= GetUniqueKeywordNameSuffix((From kw As Keyword In objParentEntity.GetAllKeywords Where kw.ParentKeyword Is Nothing).ToList, strNewDefaultKeywordName)
            End If
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, ex.Message)
            strNewDefaultKeywordName &= "1"
        End Try

        Return strNewDefaultKeywordName
    End Function

    ''' <summary>
    ''' Considers names that start with the prefix and whose last space-separated word is an
    ''' integer, and returns the largest plus 1, or 1 when there are none. "New clause item 2" and
    ''' "New clause item 5" give "6", so gaps are not filled. A Nothing name throws, which the
    ''' caller turns into "1".
    ''' </summary>
    Private Shared Function GetUniqueKeywordNameSuffix(ByVal lstKeywords As List(Of Keyword), ByVal strKeywordNamePrefix As String) As String
        Dim iMax As Integer = 1 'initialise as 1 in case all kws with prefix strKeywordNamePrefix exist
        Dim objExistingSuffixes As New List(Of Integer)
        For Each objKeyword As Keyword In lstKeywords
            Dim strKeywordName As String = objKeyword.KeywordName

            If strKeywordName.StartsWith(strKeywordNamePrefix) Then
                Dim arrWords() As String = strKeywordName.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim iSuffix As Integer
                If Integer.TryParse(arrWords.Last, iSuffix) Then
                    objExistingSuffixes.Add(iSuffix)
                End If
            End If
        Next

        If objExistingSuffixes.Count > 0 Then
            iMax = objExistingSuffixes.Max + 1
        End If

        Return iMax.ToString
    End Function

    ''' <summary>
    ''' Delegates placement to InsertKeywordAfter with a factory that builds the copy. The copy
    ''' reuses keywordToCopy's KeywordID, so Equals and GetHashCode treat it as the source.
    ''' SortOrder comes from this keyword, while the parent comes from keywordToCopy. The result is
    ''' returned as Object.
    ''' </summary>
    Public Function InsertKeywordCopyAfter(ByVal keywordToCopy As Keyword, ByVal editorIds As List(Of Guid), Optional ByVal isStructural As Boolean = False) As Object
        Dim newKeyword = InsertKeywordAfter(Function(currentKeyword As Keyword)
                                                'get a new Keyword

                                                Dim objNewKeyword As Keyword = Keyword.CreateKeyword(currentKeyword.ParentSpec)
                                                With objNewKeyword
                                                    .KeywordID = keywordToCopy.KeywordID
                                                    .HasSVals = True
                                                    .IsComponent = keywordToCopy.IsComponent
                                                    .IsEditableByDefault = True
                                                    .KeywordName = keywordToCopy.KeywordName
                                                    ' The value is read through the getter, so the copy
                                                    ' stores the refreshed link titles.
                                                    .KeywordValue = keywordToCopy.KeywordValue
                                                    .KeywordType = keywordToCopy.KeywordType
                                                    .LastModifiedDate = keywordToCopy.LastModifiedDate
                                                    .LastModifiedUserID = keywordToCopy.LastModifiedUserID
                                                    .SortOrder = Me.SortOrder
                                                    .QUAVOVEXKeywordID = keywordToCopy.QUAVOVEXKeywordID
                                                    .AuthEnvID = keywordToCopy.AuthEnvID
                                                    .ParentEntityID = currentKeyword.ParentEntityID
                                                    If keywordToCopy.ParentKeyword IsNot Nothing Then
                                                        .ParentKeywordID = keywordToCopy.ParentKeyword.KeywordID
                                                    End If
                                                End With
                                                Return objNewKeyword


                                            End Function, False, editorIds, isStructural)
        Return newKeyword


    End Function

    ''' <summary>
    ''' The factory builds a blank UserAuthored keyword with value "&lt;Txt /&gt;", which
    ''' IsKeywordValueBlank treats as blank, and a unique "New clause item N" name. Its
    ''' QUAVOVEXKeywordID is the entity's GuidanceID, the new KeywordID and "_USR", joined with "_".
    ''' It is placed under this keyword's parent at this keyword's SortOrder.
    ''' </summary>
    Public Function InsertNewKeywordAfter(ByVal editorIds As List(Of Guid), ByVal isStructural As Boolean) As Keyword
        'insertNewKeyword
        Dim newKeyword As Keyword = DirectCast(InsertKeywordAfter(Function(currentKeyword As Keyword)
                                                                      'get a new Keyword
                                                                      Dim objNewKeyword As Keyword = CreateKeyword(currentKeyword.ParentSpec)
                                                                      With objNewKeyword
                                                                          .HasSVals = True
                                                                          .IsComponent = False
                                                                          .IsEditableByDefault = True
                                                                          .KeywordName = GetUniqueNewKeywordName(Me.ParentKeyword, currentKeyword.ParentEntity)
                                                                          .KeywordValue = "<Txt />"
                                                                          .KeywordType = KeywordTypes.UserAuthored
                                                                          .LastModifiedDate = Date.Now
                                                                          .LastModifiedUserID = QUAVOVEXSpecMan.LoggedInUser.UserID
                                                                          .SortOrder = Me.SortOrder
                                                                          ' CreateKeyword has already assigned KeywordID, so
                                                                          ' the new ID can be embedded here.
                                                                          .QUAVOVEXKeywordID = String.Concat(currentKeyword.ParentEntity.GuidanceID, "_", objNewKeyword.KeywordID.ToString, "_USR")
                                                                          .ParentEntityID = currentKeyword.ParentEntityID
                                                                          If Me.ParentKeyword IsNot Nothing Then
                                                                              .ParentKeywordID = Me.ParentKeyword.KeywordID
                                                                          End If
                                                                      End With
                                                                      Return objNewKeyword
                                                                  End Function, True, editorIds, isStructural), Keyword)

        Return newKeyword
    End Function

    Public Sub Clone(ByVal objParentEntity As Entity, ByVal objParentKeyword As Keyword, Optional ByVal editorIds As List(Of Guid) = Nothing)
        ' Maps the entity and keyword objects to their IDs for the five-argument Clone, with True
        ' and False fixed for the last two arguments. A top-level clone passes Nothing as the
        ' parent keyword ID.
        If objParentKeyword IsNot Nothing Then
            Me.Clone(objParentEntity.EntityID, objParentKeyword.KeywordID, editorIds, True, False)
        Else
            Me.Clone(objParentEntity.EntityID, Nothing, editorIds, True, False)
        End If
    End Sub

#End Region


End Class
