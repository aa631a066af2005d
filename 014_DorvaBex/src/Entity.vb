Imports System.ComponentModel
Imports System.Xml.Serialization

Imports QUAVOVEX.SpecificationUpdater

Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable
    Implements IHasUserGuidance

    ''' <summary>
    ''' Every setter below writes its field only when the value differs, then raises
    ''' OnPropertyChanged with the property name and the previous value.
    ''' </summary>
    Protected m_objEntityID As Guid
    Protected m_strSuffix As String
    Protected m_bIsClassificationVisible As Boolean?
    Protected m_strQUAVOVEXPlusID As String
    Protected m_strTitle As String
    Protected m_strTitleWithSuffix As String
    Protected m_strBodyXml As String
    Protected m_strIdentifierTextValue As String
    Protected m_strIfcEntityID As String
    Protected m_strIfcGUID As String
    Protected m_strIfcIdentifierName As String
    Protected m_strIfcIdentifierValue As String


    Protected m_objGuidanceID As String
    Protected m_objCostGuidanceID As String
    Protected m_strLastModifiedQUAVOVEXAuthorID As String
    Protected m_strLastModifiedQUAVOVEXEditorID As String

    Protected m_strCreatedUserID As String
    Protected m_strLastModifiedUserID As String


    Protected m_objLastModifiedDate As DateTime?
    Protected m_objBodyLastModifiedDate As DateTime?
    Protected m_objCreatedDate As DateTime?
    Protected m_strQUAVOVEXPublicationLabel As String
    Protected m_objPreviousClauseID As Guid?
    Protected m_objLinkedClauseID As Guid?
    Protected m_strAnnotationText As String
    Protected m_intSortOrder As Integer?

    'Properies for checking out a node
    Protected m_strCheckedOutUserId As String
    Protected m_objCheckedOutTime As DateTime?
    Protected m_strCheckedOutMachine As String
    Protected m_intCheckedOutLockCount As Integer?

    'These fields used to store the status of a node for a variety of stages of the document.  However, as some stages have been retired, new
    'status`s are implemented, theses fields can be recycled (renamed if necessary).
    Protected m_intStatus01 As Integer
    Protected m_intStatus02 As Integer
    Protected m_intStatus03 As Integer
    Protected m_intStatus04 As Integer
    Protected m_intStatus05 As Integer

    ''' <summary>
    ''' Kept apart from the status slots. Status returns Excluded whenever this is True, whatever
    ''' the current stage's slot holds.
    ''' </summary>
    Protected m_bExcluded As Boolean

    Protected m_objSourceEntityID As Guid?
    Protected m_objOfficeMasterID As Guid? 'This is the GUID belonging to the RevitOfficeMaster tag.

    Protected m_bIsHeading As Boolean?
    Protected m_bIsUserClause As Boolean?

  'A flag for to  Track entity has been validated, this is one of new combined validated with QUAVOVEX database and OM database
    Private m_bIsTemporaryValidate As Boolean?
    Private m_objValidatePollingID As Guid?

    Protected m_objCreatedDateQUAVOVEX As DateTime?
    Protected m_objLastQUAVOVEXValidatedDate As DateTime? 'Last date is checked with QUAVOVEX

    Protected m_objLastOMValidatedDate As DateTime? 'Last date is checked with OfficeMaster

    Protected m_objPrimarySourceDocumentID As Guid? 'QUAVOVEX HasSourceDocument

    Private m_lstOfficeMasterTags As List(Of String)

    Protected m_objRelatedEntities As Dictionary(Of String, Entity)

    Protected m_objPrimaryClassificationItemID As Guid?

    Private Shared _removeEntitySpideredProgressIndex As Integer
    Private Shared _entitiesReported As List(Of String)

    Public MustOverride ReadOnly Property Type As enumEntityType

    ''' <summary>
    ''' Fields are set directly, so a new entity raises no change events for its ID or dates. Each
    ''' DateTime.Now call is separate local time, so created and modified dates need not be
    ''' identical.
    ''' </summary>
    Public Sub New()
        m_objCreatedDate = DateTime.Now
        m_objLastModifiedDate = DateTime.Now
        m_objEntityID = Guid.NewGuid()
    End Sub

    Public Sub New(objParent As QUAVOVEXSpecObject)
        ' Chains to the default constructor first so the ID and dates exist. The parent is then
        ' stored directly, without a change event.
        Me.New()
        m_objParentSpec = objParent
    End Sub

    ''' <summary>
    ''' Alias of EntityID. Setting it goes through EntityID and so raises an "EntityID" event, not a
    ''' "GenericId" one.
    ''' </summary>
    Public Property GenericId As Guid Implements IHasUserGuidance.GenericId
        Get
            Return EntityID
        End Get
        Set(value As Guid)
            EntityID = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the unique identifier for this entity.
    ''' </summary>
    ''' <value>A GUID that contains this entity's unique identifier.</value>
    ''' <returns>The current value of this entity's unique identifier.</returns>
    Public Overridable Property EntityID() As Guid
        Get
            Return m_objEntityID
        End Get
        Set(ByVal value As Guid)
            If value <> m_objEntityID Then
                Dim _previousValue As Guid = m_objEntityID
                m_objEntityID = value
                OnPropertyChanged("EntityID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the suffix for this clause.  Suffixes are used for situations where alternative titles are
    ''' required so normally when a user adds an alternative to a clause, the title is updated with the alternative
    ''' information.  This allows a user to figure out just title without all of the extraneous information.
    ''' </summary>
    ''' <value>The suffix for this clause.</value>
    ''' <returns>The current value of this clause's suffix.</returns>
    Public Overridable Property Suffix() As String
        Get
            Return m_strSuffix
        End Get
        Set(ByVal value As String)
            ' VB's <> on strings treats Nothing and "" as equal. Switching between them raises no
            ' change event and leaves the stored value unchanged. The same holds for every String
            ' setter in this class.
            If value <> m_strSuffix Then
                Dim _previousValue As String = m_strSuffix
                m_strSuffix = value
                ' The field is written before the parent is told, so the parent sees the new
                ' suffix. PropertyChanged is raised only after the parent has been notified. An
                ' entity without a parent only raises the event.
                If Me.m_objParentSpec IsNot Nothing Then
                    Me.m_objParentSpec.OnTitleOrSuffixChanged(Me)
                End If
                OnPropertyChanged("Suffix", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets the suffix to display or an empty string if no suffix is supposed to be displayed.
    ''' </summary>
    Public ReadOnly Property DisplaySuffix As String
        Get
            If ShowSuffix Then
                ' A suffix that should be shown but is unset becomes String.Empty, so this
                ' property never returns Nothing.
                Return If(m_strSuffix Is Nothing, String.Empty, m_strSuffix)
            End If

            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Determines whether the entity should display its suffix or not.
    ''' </summary>
    Public ReadOnly Property ShowSuffix As Boolean
        Get
            ' Preliminary entities show any non-empty suffix. All other types need a visible
            ' keyword: the type keyword is checked first, and the identifier keyword only when the
            ' type keyword is missing or not visible.
            Dim _result As Boolean = False

            If Type <> enumEntityType.Preliminary Then
                If IsTypeKeywordVisible Then
                    _result = True
                Else
                    Dim IdentifierKeyword As Keyword = GetIdentifierKeyword()

                    If IdentifierKeyword IsNot Nothing AndAlso _
                            IdentifierKeyword.KeywordStatus = Keyword.KeywordStatuses.Visible Then
                        _result = True
                    End If

                End If

            Else
                ' This reads through the overridable Suffix property, while DisplaySuffix and the
                ' other branch read the field.
                _result = Not String.IsNullOrEmpty(Suffix)
            End If

            Return _result
        End Get
    End Property

    Private ReadOnly Property IsTypeKeywordVisible As Boolean
        Get
            Dim typeKeyword As Keyword = GetLatestTypeKeyword()

            If typeKeyword IsNot Nothing AndAlso typeKeyword.KeywordStatus = Keyword.KeywordStatuses.Visible Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the boolean indication the entity's classification display is currently visible.
    ''' </summary>
    ''' <value>True if currently visible, false if currently hidden or nothing if not specifed.</value>
    ''' <returns>The current value of this entity's classification display setting.</returns>
    Public Overridable Property IsClassificationVisible() As Boolean?
        Get
            Return m_bIsClassificationVisible
        End Get
        Set(ByVal value As Boolean?)
            ' Nullable Equals is used instead of <> because <> with a Nothing operand yields
            ' Nothing, which If treats as False. Equals counts two Nothing values as equal and
            ' Nothing against a value as different. Every nullable setter below relies on the same
            ' rule.
            If Not m_bIsClassificationVisible.Equals(value) Then
                Dim _previousValue As Boolean? = m_bIsClassificationVisible
                m_bIsClassificationVisible = value
                OnPropertyChanged("IsClassificationVisible", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the QUAVOVEXPlus ID.
    ''' </summary>
    ''' <value>the ID.</value>
    ''' <returns>The current value of the ID.</returns>
    Public Overridable Property QUAVOVEXPlusID() As String
        Get
            Return m_strQUAVOVEXPlusID
        End Get
        Set(ByVal value As String)
            If value <> m_strQUAVOVEXPlusID Then
                Dim _previousValue As String = m_strQUAVOVEXPlusID
                m_strQUAVOVEXPlusID = value
                OnPropertyChanged("QUAVOVEXPlusID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the title for this clause.  Use the suffix to hold an alternative to the title
    ''' if an alternative is required for calculation purposes.
    ''' </summary>
    ''' <value>The title for this clause.</value>
    ''' <returns>The current value of this clause's title.</returns>
    Public Overridable Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal value As String)
            If value <> m_strTitle Then
                Dim _previousValue As String = m_strTitle
                m_strTitle = value
                ' Same order as Suffix: the new title is stored first, then the parent is
                ' notified, then PropertyChanged is raised.
                If Me.m_objParentSpec IsNot Nothing Then
                    Me.m_objParentSpec.OnTitleOrSuffixChanged(Me)
                End If
                OnPropertyChanged("Title", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the body XML for this clause.  An entity may have many bodies, however only one is allowed
    ''' to be visible at any one time.
    ''' </summary>
    ''' <value>The body XML as a string.</value>
    ''' <returns>The body XML for the visible body.</returns>
    Public Overridable Property BodyXml() As String
        Get
            Return m_strBodyXml
        End Get
        Set(ByVal value As String)
            ' The body is stored as text as given, with no parsing in this setter.
            If value <> m_strBodyXml Then
                Dim _previousValue As String = m_strBodyXml
                m_strBodyXml = value
                OnPropertyChanged("BodyXml", _previousValue)
            End If
        End Set
    End Property



    ''' <summary>
    ''' This property is used to store materials information while Importing standards and Dubplicating specifications
    ''' </summary>
    ''' <value>The IdentifierText</value>
    ''' <returns>The current value of this IdentifierText's title.</returns>
    Public Overridable Property IdentifierTextValue() As String
        Get
            Return m_strIdentifierTextValue
        End Get
        Set(ByVal value As String)
            If value <> m_strIdentifierTextValue Then
                Dim _previousValue As String = m_strIdentifierTextValue
                m_strIdentifierTextValue = value
                OnPropertyChanged("IdentifierTextValue", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the ifcEntity ID for this Entity.
    ''' </summary>
    ''' <value>The ifcEntity ID for this Entiry .</value>
    ''' <returns>The current value of this entity's ifcEntity ID.</returns>
    Public Overridable Property IfcEntityID() As String
        Get
            Return m_strIfcEntityID
        End Get
        Set(ByVal value As String)
            If value <> m_strIfcEntityID Then
                Dim _previousValue As String = m_strIfcEntityID
                m_strIfcEntityID = value
                OnPropertyChanged("IfcEntityID", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the ifcGuid ID for this Entity.
    ''' </summary>
    ''' <value>The ifcGuid ID for this Entiry .</value>
    ''' <returns>The current value of this entity's ifcGuid ID.</returns>
    Public Overridable Property IfcGUID() As String
        Get
            Return m_strIfcGUID
        End Get
        Set(ByVal value As String)
            If value <> m_strIfcGUID Then
                Dim _previousValue As String = m_strIfcGUID
                m_strIfcGUID = value
                OnPropertyChanged("IfcGUID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the ifcIdentifierName ID for this Entity.
    ''' </summary>
    ''' <value>The ifcIdentifierName ID for this Entiry .</value>
    ''' <returns>The current value of this entity's ifcIdentifierName.</returns>
    Public Overridable Property IfcIdentifierName() As String
        Get
            Return m_strIfcIdentifierName
        End Get
        Set(ByVal value As String)
            If value <> m_strIfcIdentifierName Then
                Dim _previousValue As String = m_strIfcIdentifierName
                m_strIfcIdentifierName = value
                OnPropertyChanged("IfcIdentifierName", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the ifcIdentifierValue ID for this Entity.
    ''' </summary>
    ''' <value>The ifcIdentifierValue ID for this Entiry .</value>
    ''' <returns>The current value of this entity's ifcIdentifierValue.</returns>
    Public Overridable Property IfcIdentifierValue() As String
        Get
            Return m_strIfcIdentifierValue
        End Get
        Set(ByVal value As String)
            If value <> m_strIfcIdentifierValue Then
                Dim _previousValue As String = m_strIfcIdentifierValue
                m_strIfcIdentifierValue = value
                OnPropertyChanged("IfcIdentifierValue", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    '''   Gets or sets the status of this entity given the current stage of the document.
    ''' </summary>
    ''' <value>The entity status.</value>
    ''' <returns>The current status of the entity.</returns>
    Public Property Status() As EntityStatus
        Get
            ' Exclusion is kept in its own flag and wins over every stage. An excluded entity
            ' reports Excluded without reading ParentSpec or any status slot.
            If Me.Excluded Then
                Return Entity.EntityStatus.Excluded
            End If

            Dim intStatus As Integer?

            ' Only the Generation and Rationalization stages map to a slot, Status01 and Status02.
            ' Any other stage throws, so reading Status, IsVisible, IsExcluded or IsParked fails
            ' while the document is in that stage. A missing ParentSpec also fails here.
            Select Case Me.ParentSpec.Stage
                Case Specification.enumStages.Generation
                    intStatus = Status01
                Case Specification.enumStages.Rationalization
                    intStatus = Status02
                Case Else
                    Throw New ArgumentException("Invalid document stage")
            End Select

            If Not intStatus.HasValue Then
                Return EntityStatus.Visible
            Else
                Dim objStatus As EntityStatus = Nothing
                ' The slot is parsed from its decimal text, so 2 becomes "2". Enum.Parse accepts a
                ' number that no EntityStatus member defines and returns it as that value instead
                ' of failing.
                objStatus = CType([Enum].Parse(GetType(EntityStatus), CStr(intStatus)), EntityStatus)
                Return objStatus
            End If
        End Get
        Set(ByVal value As EntityStatus)
            ' Excluding only sets the flag and leaves the current stage slot as it was. The
            ' earlier status stays stored but is hidden until a non-excluded value is written.
            If value = Entity.EntityStatus.Excluded Then
                Me.Excluded = True
            Else
                ' The flag is cleared before the stage is checked. On an unsupported stage the
                ' entity is already no longer excluded when the exception is thrown.
                Me.Excluded = False
                Select Case Me.ParentSpec.Stage
                    Case Specification.enumStages.Generation
                        Status01 = Convert.ToInt32(value)
                    Case Specification.enumStages.Rationalization
                        Status02 = Convert.ToInt32(value)
                    Case Else
                        Throw New ArgumentException("Invalid document stage")
                End Select
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the status of this clause during generation stage of the document.
    ''' </summary>
    ''' <value>The status of the clause during generation.</value>
    ''' <returns>The current status of the clause during generation.</returns>
    Friend Property Status01() As Integer
        Get
            ' Status reads and writes this slot while the document is in the Generation stage.
            Return m_intStatus01
        End Get
        Set(ByVal value As Integer)
            If value <> m_intStatus01 Then
                Dim _previousValue As Integer = m_intStatus01
                m_intStatus01 = value
                OnPropertyChanged("Status01", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the status of this clause during rationalization stage of the document.
    ''' </summary>
    ''' <value>The status of the clause during rationalization.</value>
    ''' <returns>The current status of the clause during rationalization.</returns>
    Friend Property Status02() As Integer
        Get
            ' Status reads and writes this slot while the document is in the Rationalization
            ' stage.
            Return m_intStatus02
        End Get
        Set(ByVal value As Integer)
            If value <> m_intStatus02 Then
                Dim _previousValue As Integer = m_intStatus02
                m_intStatus02 = value
                OnPropertyChanged("Status02", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the status of this clause during final review stage of the document.
    ''' </summary>
    ''' <value>The status of the clause during final review.</value>
    ''' <returns>The current status of the clause during final review.</returns>
    Friend Property Status03() As Integer
        Get
            ' Status maps no stage to this slot or to Status04 and Status05. These change only
            ' through direct writes.
            Return m_intStatus03
        End Get
        Set(ByVal value As Integer)
            If value <> m_intStatus03 Then
                Dim _previousValue As Integer = m_intStatus03
                m_intStatus03 = value
                OnPropertyChanged("Status03", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the status of this clause during completion stage of the document.
    ''' </summary>
    ''' <value>The status of the clause during completion.</value>
    ''' <returns>The current status of the clause during completion.</returns>
    Friend Property Status04() As Integer
        Get
            Return m_intStatus04
        End Get
        Set(ByVal value As Integer)
            If value <> m_intStatus04 Then
                Dim _previousValue As Integer = m_intStatus04
                m_intStatus04 = value
                OnPropertyChanged("Status04", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the status of the clause during exclusions stage of the document.
    ''' </summary>
    ''' <value>The status of the clause during exclusions.</value>
    ''' <returns>The current status of the clause during exclusions.</returns>
    Friend Property Status05() As Integer
        Get
            Return m_intStatus05
        End Get
        Set(ByVal value As Integer)
            If value <> m_intStatus05 Then
                Dim _previousValue As Integer = m_intStatus05
                m_intStatus05 = value
                OnPropertyChanged("Status05", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a boolean value indicating whether the entity is excluded or not.
    ''' </summary>
    ''' <value>A boolean value indicating whether the entity is excluded or not.</value>
    ''' <returns>True if the clause is excluded, false otherwise.</returns>
    Friend Overloads Property Excluded() As Boolean
        Get
            Return m_bExcluded
        End Get
        Set(ByVal value As Boolean)
            If value <> m_bExcluded Then
                Dim _previousValue As Boolean = m_bExcluded
                m_bExcluded = value
                OnPropertyChanged("Excluded", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets GuidanceID for this entity.
    ''' </summary>
    ''' <value>The ClauseGuidanceID GUID that contains this Entity's GuidancId.</value>
    ''' <returns>The current value of this clause's GuidanceId.</returns>
    Public Overridable Property GuidanceID() As String
        Get
            Return m_objGuidanceID
        End Get
        Set(ByVal value As String)
            If value <> m_objGuidanceID Then
                Dim _previousValue As String = m_objGuidanceID
                m_objGuidanceID = value
                OnPropertyChanged("GuidanceID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets CostGuidanceID for this entity.
    ''' </summary>
    ''' <value>The ClauseCostGuidanceID GUID that contains this Entity's CostGuidanceId.</value>
    ''' <returns>The current value of this clause's CostGuidanceId.</returns>
    Public Overridable Property CostGuidanceID() As String
        Get
            Return m_objCostGuidanceID
        End Get
        Set(ByVal value As String)
            If value <> m_objCostGuidanceID Then
                Dim _previousValue As String = m_objCostGuidanceID
                m_objCostGuidanceID = value
                OnPropertyChanged("CostGuidanceID", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets LastModifiedQUAVOVEXAuthorID for this entity.
    ''' </summary>
    ''' <value>The LastModifiedQUAVOVEXAuthorID</value>
    ''' <returns>The current value of this clause's LastModifiedQUAVOVEXAuthorID.</returns>
    Public Overridable Property LastModifiedQUAVOVEXAuthorID() As String
        Get
            Return m_strLastModifiedQUAVOVEXAuthorID
        End Get
        Set(ByVal value As String)
            If value <> m_strLastModifiedQUAVOVEXAuthorID Then
                Dim _previousValue As String = m_strLastModifiedQUAVOVEXAuthorID
                m_strLastModifiedQUAVOVEXAuthorID = value
                OnPropertyChanged("LastModifiedQUAVOVEXAuthorID", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets LastModifiedQUAVOVEXEditorID for this entity.
    ''' </summary>
    ''' <value>The LastModifiedQUAVOVEXEditorID</value>
    ''' <returns>The current value of this clause's LastModifiedQUAVOVEXEditorID.</returns>
    Public Overridable Property LastModifiedQUAVOVEXEditorID() As String
        Get
            Return m_strLastModifiedQUAVOVEXEditorID
        End Get
        Set(ByVal value As String)
            If value <> m_strLastModifiedQUAVOVEXEditorID Then
                Dim _previousValue As String = m_strLastModifiedQUAVOVEXEditorID
                m_strLastModifiedQUAVOVEXEditorID = value
                OnPropertyChanged("LastModifiedQUAVOVEXEditorID", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets CreatedUserID for this entity.
    ''' </summary>
    ''' <value>The CreatedUserID</value>
    ''' <returns>The current value of this clause's CreatedUserID.</returns>
    Public Overridable Property CreatedUserID() As String
        Get
            Return m_strCreatedUserID
        End Get
        Set(ByVal value As String)
            If value <> m_strCreatedUserID Then
                Dim _previousValue As String = m_strCreatedUserID
                m_strCreatedUserID = value
                OnPropertyChanged("CreatedUserID", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets LastModifiedUserID for this entity.
    ''' </summary>
    ''' <value>The LastModifiedUserID</value>
    ''' <returns>The current value of this clause's LastModifiedUserID.</returns>
    Public Overridable Property LastModifiedUserID() As String
        Get
            Return m_strLastModifiedUserID
        End Get
        Set(ByVal value As String)
            If value <> m_strLastModifiedUserID Then
                Dim _previousValue As String = m_strLastModifiedUserID
                m_strLastModifiedUserID = value
                OnPropertyChanged("LastModifiedUserID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets LastModifiedDate for this entity.
    ''' </summary>
    ''' <value>The LastModifiedDate</value>
    ''' <returns>The current value of this clause's LastModifiedDate.</returns>
    Public Overridable Property LastModifiedDate() As DateTime?
        Get
            Return m_objLastModifiedDate
        End Get
        Set(ByVal value As DateTime?)
            If Not m_objLastModifiedDate.Equals(value) Then
                Dim _previousValue As DateTime? = m_objLastModifiedDate
                m_objLastModifiedDate = value
                OnPropertyChanged("LastModifiedDate", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets BodyLastModifiedDate for this clause.
    ''' </summary>
    ''' <value>The BodyLastModifiedDate</value>
    ''' <returns>The current value of this clause's BodyLastModifiedDate.</returns>
    Public Overridable Property BodyLastModifiedDate() As DateTime?
        Get
            Return m_objBodyLastModifiedDate
        End Get
        Set(ByVal value As DateTime?)
            If Not m_objBodyLastModifiedDate.Equals(value) Then
                Dim _previousValue As DateTime? = m_objBodyLastModifiedDate
                m_objBodyLastModifiedDate = value
                OnPropertyChanged("BodyLastModifiedDate", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets CreatedDate for this entity.
    ''' </summary>
    ''' <value>The CreatedDate</value>
    ''' <returns>The current value of this clause's CreatedDate.</returns>
    Public Overridable Property CreatedDate() As DateTime?
        Get
            Return m_objCreatedDate
        End Get
        Set(ByVal value As DateTime?)
            If Not m_objCreatedDate.Equals(value) Then
                Dim _previousValue As DateTime? = m_objCreatedDate
                m_objCreatedDate = value
                OnPropertyChanged("CreatedDate", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets QUAVOVEXPublicationLabel for this clause.
    ''' </summary>
    ''' <value>The QUAVOVEXPublicationLable should match somewhere on the clause, gets hidden in PWS.</value>
    ''' <returns>The current value of this clause's QUAVOVEXPublicationLabel.</returns>
    Public Overridable Property QUAVOVEXPublicationLabel() As String
        Get
            Return m_strQUAVOVEXPublicationLabel
        End Get
        Set(ByVal value As String)
            If value <> m_strQUAVOVEXPublicationLabel Then
                Dim _previousValue As String = m_strQUAVOVEXPublicationLabel
                m_strQUAVOVEXPublicationLabel = value
                OnPropertyChanged("QUAVOVEXPublicationLabel", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets PreviousClauseID for this clause.
    ''' </summary>
    ''' <value>The ClauseID GUID.</value>
    ''' <returns>The current value of this clause's PreviousClauseID.</returns>
    Public Overridable Property PreviousClauseID() As Guid?
        Get
            Return m_objPreviousClauseID
        End Get
        Set(ByVal value As Guid?)
            If Not m_objPreviousClauseID.Equals(value) Then
                Dim _previousValue As Guid? = m_objPreviousClauseID
                m_objPreviousClauseID = value
                OnPropertyChanged("PreviousClauseID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets OfficeMasterID for this clause.
    ''' </summary>
    ''' <value>The ClauseID GUID.</value>
    ''' <returns>The current value of this clause's OfficeMasterID.</returns>
    Public Overridable Property OfficeMasterID() As Guid?
        Get
            Return m_objOfficeMasterID
        End Get
        Set(ByVal value As Guid?)
            If Not m_objOfficeMasterID.Equals(value) Then
                Dim _previousValue As Guid? = m_objOfficeMasterID
                m_objOfficeMasterID = value
                OnPropertyChanged("OfficeMasterID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets LinkedClauseID for this clause.
    ''' </summary>
    ''' <value>The ClauseID GUID.</value>
    ''' <returns>The current value of this clause's LinkedClauseID.</returns>
    Public Overridable Property LinkedClauseID() As Guid?
        Get
            Return m_objLinkedClauseID
        End Get
        Set(ByVal value As Guid?)
            If Not m_objLinkedClauseID.Equals(value) Then
                Dim _previousValue As Guid? = m_objLinkedClauseID
                m_objLinkedClauseID = value
                OnPropertyChanged("LinkedClauseID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the annotationText for this clause.
    ''' </summary>
    ''' <value>The annotationText for this clause.</value>
    ''' <returns>The current annotationText of this clause.</returns>
    Public Overridable Property AnnotationText() As String
        Get
            Return m_strAnnotationText
        End Get
        Set(ByVal value As String)
            If value <> m_strAnnotationText Then
                Dim _previousValue As String = m_strAnnotationText
                m_strAnnotationText = value
                OnPropertyChanged("AnnotationText", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets SortOrder for this entity.
    ''' </summary>
    ''' <value>The SortOrder value.</value>
    ''' <returns>The current value of this clause's SortOrder.</returns>
    Public Overridable Property SortOrder() As Integer?
        Get
            Return m_intSortOrder
        End Get
        Set(ByVal value As Integer?)
            ' Nothing and 0 count as different values, so changing between them raises a change
            ' event.
            If Not m_intSortOrder.Equals(value) Then
                Dim _previousValue As Integer? = m_intSortOrder
                m_intSortOrder = value
                OnPropertyChanged("SortOrder", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets CheckedOutUserId.  Gets Hidden in PWS.
    ''' </summary>
    ''' <value>The CheckedOutUserId guid.</value>
    ''' <returns>The current value of this clause's CheckedOutUserId.</returns>
    Public Overridable Property CheckedOutUserId() As String Implements ICheckOutable.CheckedOutUserId
        Get
            Return m_strCheckedOutUserId
        End Get
        Set(ByVal value As String)
            ' Unlike the other setters, none of the four check-out properties raise
            ' OnPropertyChanged. Check-out changes reach no change listener through this class.
            If value <> m_strCheckedOutUserId Then
                Dim _previousValue As String = m_strCheckedOutUserId
                m_strCheckedOutUserId = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets CheckedOutMachine.  Gets Hidden in PWS.
    ''' </summary>
    ''' <value>The CheckedOutMachine name.</value>
    ''' <returns>The current value of this clause's CheckedOutMachine.</returns>
    Public Overridable Property CheckedOutMachine() As String Implements ICheckOutable.CheckedOutMachine
        Get
            Return m_strCheckedOutMachine
        End Get
        Set(ByVal value As String)
            If value <> m_strCheckedOutMachine Then
                Dim _previousValue As String = m_strCheckedOutMachine
                m_strCheckedOutMachine = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the locking count.
    ''' </summary>
    ''' <value>The CheckedOutLockCount value.</value>
    ''' <returns>The current value of this clause's CheckedOutLockCount.</returns>
    Public Overridable Property CheckedOutLockCount() As Integer? Implements ICheckOutable.CheckedOutLockCount
        Get
            Return m_intCheckedOutLockCount
        End Get
        Set(ByVal value As Integer?)
            ' Nothing and 0 count as different here too, but as with the other check-out fields no
            ' event is raised.
            If Not m_intCheckedOutLockCount.Equals(value) Then
                Dim _previousValue As Integer? = m_intCheckedOutLockCount
                m_intCheckedOutLockCount = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets CheckedOutTime for this clause.
    ''' </summary>
    ''' <value>The CheckedOutTime when this is being checked out.</value>
    ''' <returns>The current value of this clause's CheckedOutTime.</returns>
    Public Overridable Property CheckedOutTime() As DateTime? Implements ICheckOutable.CheckedOutTime
        Get
            Return m_objCheckedOutTime
        End Get
        Set(ByVal value As DateTime?)
            If Not m_objCheckedOutTime.Equals(value) Then
                Dim _previousValue As DateTime? = m_objCheckedOutTime
                m_objCheckedOutTime = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets the full title of a clause, including the suffix.
    ''' </summary>
    ''' <value>The suffix.</value>
    ''' <returns>The full title, including the suffix.</returns>
    Public ReadOnly Property ClauseTitleFull() As String
        Get
            Dim _strTitleFull As String = Me.Title
            ' Both a non-empty suffix and ShowSuffix are required. For example, Title "Doors" with
            ' a shown suffix "B" gives "Doors B". Without a shown suffix the title comes back as
            ' stored, which may be Nothing.
            If Not String.IsNullOrEmpty(Me.Suffix) AndAlso Me.ShowSuffix Then
                _strTitleFull += " " & Me.Suffix
            End If
            Return _strTitleFull
        End Get
    End Property

    Public ReadOnly Property IsVisible As Boolean
        Get
            Dim _result As Boolean = False

            ' Goes through Status, so exclusion takes precedence and an unsupported stage throws.
            If Status = EntityStatus.Visible Then
                _result = True
            End If

            Return _result
        End Get
    End Property

    ''' <summary>
    ''' Gets a boolean value to indicate if this is excluded or not.
    ''' </summary>
    ''' <value>A boolean value indicating whether the entity is excluded or not.</value>
    ''' <returns>True if the entity is excluded, false otherwise.</returns>
    Public Overrides Property IsExcluded() As Boolean
        Get
            Dim _result As Boolean = False

            ' Same rule as IsVisible: the exclusion flag is checked first, and other stages throw.
            If Status = EntityStatus.Excluded Then
                _result = True
            End If

            Return _result
        End Get
        Set(value As Boolean)
            If value Then
                Status = EntityStatus.Excluded
            Else
                Me.Excluded = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets a boolean value to indicate if this is parked or not.
    ''' </summary>
    ''' <value>A boolean value indicating whether the entity is parked or not.</value>
    Public ReadOnly Property IsParked() As Boolean
        Get
            Dim _result As Boolean = False

            ' Goes through Status as well, so an excluded entity is never reported as parked.
            If Status = EntityStatus.Parked Then
                _result = True
            End If

            Return _result
        End Get
    End Property

    Public ReadOnly Property HasScheduleLinks() As Boolean
        Get
            ' The predicate accepts every link, so this is True as soon as GetScheduleLinks yields
            ' one item.
            Return GetScheduleLinks.Where(Function(objScheduleLink As ScheduleLinkInfo) True).Any
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets SourceEntityID for this entity.
    ''' </summary>
    ''' <value>The SourceEntityID corresponds with another entity unique identifier, namely a GUID.</value>
    ''' <returns>The current value of this clause's SourceEntityID.</returns>
    Public Overridable Property SourceEntityID() As Guid?
        Get
            Return m_objSourceEntityID
        End Get
        Set(ByVal value As Guid?)
            If Not m_objSourceEntityID.Equals(value) Then
                Dim _previousValue As Guid? = m_objSourceEntityID
                m_objSourceEntityID = value
                OnPropertyChanged("SourceEntityID", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets PrimarySourceDocumentID  for this section.
    ''' </summary>
    ''' <value>The ClauseID GUID.</value>
    ''' <returns>The current value of this clause's PrimarySourceDocumentID.</returns>
    Public Property PrimarySourceDocumentID() As Guid?
        Get
            Return m_objPrimarySourceDocumentID
        End Get
        Set(ByVal value As Guid?)
            If Not m_objPrimarySourceDocumentID.Equals(value) Then
                Dim _previousValue As Guid? = m_objPrimarySourceDocumentID
                m_objPrimarySourceDocumentID = value
                OnPropertyChanged("PrimarySourceDocumentID", _previousValue)
            End If
        End Set
    End Property

    Public ReadOnly Property PrimaryClassificationItem As ClassificationItem
        Get
            Dim _result As ClassificationItem = Nothing
            ' Returns Nothing only when no ID is set. Otherwise the cache is tried first, then the
            ' database. A database hit is added to the cache under the item's own EntityKey, so
            ' later reads skip the database.
            If PrimaryClassificationItemID IsNot Nothing Then
                Dim _key As Integer = GetEntityKey(Of ClassificationItem)(PrimaryClassificationItemID)
                _result = Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)(_key)
                If _result Is Nothing Then
                    _result = CType(ClassificationItem.GetClassificationItemFromDB(Me.ParentSpec, PrimaryClassificationItemID.Value), ClassificationItem)
                    ' A set ID that matches no stored item throws instead of returning Nothing.
                    If _result Is Nothing Then
                        Throw New ArgumentNullException(String.Format("Entity {0} does not have a primary classification item", Me.EntityID))
                    End If
                    Me.ParentSpec.CacheAccessor.Add(Of ClassificationItem)(_result.EntityKey, _result, False)
                End If
            End If

            Return _result
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets IsHeading for this entity.
    ''' </summary>
    ''' <value>The IsHeading flag.</value>
    ''' <returns>The current value of this clause's IsHeading.</returns>
    Public Overridable Property IsHeading() As Boolean?
        Get
            Return m_bIsHeading
        End Get
        Set(ByVal value As Boolean?)
            ' Nothing means not specified and is kept distinct from False, so a change between
            ' them is reported.
            If Not m_bIsHeading.Equals(value) Then
                Dim _previousValue As Boolean? = m_bIsHeading
                m_bIsHeading = value
                OnPropertyChanged("IsHeading", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets IsUserClause for this heading.
    ''' </summary>
    ''' <value>The IsUserClause flag.</value>
    ''' <returns>The current value of this clause's IsUserClause.</returns>
    Public Overridable Property IsUserClause() As Boolean?
        Get
            Return m_bIsUserClause
        End Get
        Set(ByVal value As Boolean?)
            If Not m_bIsUserClause.Equals(value) Then
                Dim _previousValue As Boolean? = m_bIsUserClause
                m_bIsUserClause = value
                OnPropertyChanged("IsUserClause", _previousValue)
            End If
        End Set
    End Property

    Public Overridable ReadOnly Property IsOfficeMaster As Boolean
        Get
            Return Not OfficeMasterID Is Nothing AndAlso Not Guid.Empty.Equals(OfficeMasterID)
        End Get
    End Property

    Public Property IsTemporaryValidate() As Boolean?
        Get
            Return m_bIsTemporaryValidate
        End Get
        Set(ByVal value As Boolean?)
            If Not m_bIsTemporaryValidate.Equals(value) Then
                Dim _previousValue As Boolean? = m_bIsTemporaryValidate
                m_bIsTemporaryValidate = value
                OnPropertyChanged("IsTemporaryValidate", _previousValue)
            End If
        End Set
    End Property

    Public Property ValidatePollingID() As Guid?
        Get
            Return m_objValidatePollingID
        End Get
        Set(ByVal value As Guid?)
            If Not m_objValidatePollingID.Equals(value) Then
                Dim _previousValue As Guid? = m_objValidatePollingID
                m_objValidatePollingID = value
                OnPropertyChanged("ValidatePollingID", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the created date in QUAVOVEX of this entity.
    ''' </summary>
    ''' <value>The value.</value>
    ''' <returns>The current value.</returns>
    Public Overridable Property CreatedDateQUAVOVEX() As DateTime?
        Get
            Return m_objCreatedDateQUAVOVEX
        End Get
        Set(ByVal value As DateTime?)
            If Not m_objCreatedDateQUAVOVEX.Equals(value) Then
                Dim _previousValue As DateTime? = m_objCreatedDateQUAVOVEX
                m_objCreatedDateQUAVOVEX = value
                OnPropertyChanged("CreatedDateQUAVOVEX", _previousValue)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the last validated with QUAVOVEX.
    ''' </summary>
    ''' <value>The value.</value>
    ''' <returns>The current value.</returns>
    Public Overridable Property LastQUAVOVEXValidatedDate() As DateTime?
        Get
            Return m_objLastQUAVOVEXValidatedDate
        End Get
        Set(ByVal value As DateTime?)
            If Not m_objLastQUAVOVEXValidatedDate.Equals(value) Then
                Dim _previousValue As DateTime? = m_objLastQUAVOVEXValidatedDate
                m_objLastQUAVOVEXValidatedDate = value
                OnPropertyChanged("LastQUAVOVEXValidatedDate", _previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the last validated with Office master.
    ''' </summary>
    ''' <value>The value.</value>
    ''' <returns>The current value.</returns>
    Public Overridable Property LastOMValidatedDate() As DateTime?
        Get
            Return m_objLastOMValidatedDate
        End Get
        Set(ByVal value As DateTime?)
            If Not m_objLastOMValidatedDate.Equals(value) Then
                Dim _previousValue As DateTime? = m_objLastOMValidatedDate
                m_objLastOMValidatedDate = value
                OnPropertyChanged("LastOMValidatedDate", _previousValue)
            End If
        End Set
    End Property

    Public Overridable Property PrimaryClassificationItemID() As Guid?
        Get
            Return m_objPrimaryClassificationItemID
        End Get
        Set(ByVal value As Guid?)
            If Not m_objPrimaryClassificationItemID.Equals(value) Then
                Dim _previousValue As Guid? = m_objPrimaryClassificationItemID
                m_objPrimaryClassificationItemID = value
                OnPropertyChanged("PrimaryClassificationItemID", _previousValue)
            End If
        End Set
    End Property

    Public Property IncludeValidateInfo() As Boolean = False

    Public Overrides ReadOnly Property UsedByCount() As Integer
        Get
            ' Counts every EntityParentSystemLinkInfo held in the cache that passes
            ' IsValidationOrCustomTag. Links not loaded into the cache are not counted.
            Dim _usedByLinks As List(Of EntityParentSystemLinkInfo) = Me.ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().Where(AddressOf IsValidationOrCustomTag).ToList()
            Return _usedByLinks.Count
        End Get
    End Property

    ''' <summary>
    ''' Type is read-only and supplied by the subclass. A subclass whose type changes calls this to
    ''' raise the "Type" event with the old value.
    ''' </summary>
    Public Sub TypeChanged(previousType As Integer)
        Me.OnPropertyChanged("Type", previousType)
    End Sub

    ''' <summary>
    ''' Gets the XElement definition of this object.
    ''' </summary>
    ''' <returns>The <see cref="XElement">XElement</see> definition of this object.</returns>
    Public Overridable Function GetXML() As XElement
        ' Plain export, with both flags off.
        Return Me.GetXML(False, False)
    End Function

    ''' <summary>
    ''' Gets the XElement definition of this object for revision purposes.
    ''' </summary>
    ''' <returns>The <see cref="XElement">XElement</see> definition of this object.</returns>
    Public Overridable Function GetXMLForRevision() As XElement
        ' Sets only the second flag, the same one GetSystemXMLForPrinting sets on GetSystemXML.
        Return Me.GetXML(False, True)
    End Function

    Public Function GetSystemXML() As XDocument
        Return GetSystemXML(False, False)
    End Function


    Public Function GetSystemXMLForRevision() As XDocument
        ' The revision flag is the first argument of GetSystemXML but the second argument of
        ' GetXML (see GetXMLForRevision). Check the position when adding another variant.
        Return GetSystemXML(True, False)
    End Function

    ''' <summary>
    ''' Gets the XElement definition of this object in Parent System XML.
    ''' </summary>
    ''' <returns>The <see cref="XElement">XElement</see> definition of this object.</returns>
    Public Overridable Function GetScopeXML() As XElement
        ' Scope XML sets the first GetXML flag and revision sets the second. Both False gives the
        ' plain export.
        Return Me.GetXML(True, False)
    End Function

    Public Function GetSystemXMLForPrinting() As XDocument
        ' Printing sets the second GetSystemXML flag. Both flags False gives the plain system XML.
        Return GetSystemXML(False, True)
    End Function

End Class
