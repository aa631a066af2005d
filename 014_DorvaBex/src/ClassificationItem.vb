Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports QUAVOVEXMultiplayerManager
Imports DorvaBex.Factories
Imports DorvaBex.ValidateActionMinimiser


''' <summary>
''' This is one node of the classification tree. Equality and hashing use ClassificationItemID,
''' and most lookups read the owning specification's cache.
''' </summary>
Public Class ClassificationItem
	Inherits QUAVOVEXSpecObject
	Implements ICheckOutable, IHasUserGuidance

       ''' <summary>
       ''' These values are stored as integers in the type column, so existing numbers must not
       ''' change.
       ''' </summary>
       Public Enum ClassificationItemType
           Normal = 0
           PrelimContractSpecific = 1
           PrelimContractCommon = 2
           WorkSection = 3
           NRM2_Group = 4
           NRM2_Preliminaries = 5
           NRM2_Employers_Requirements = 6
       End Enum

       ''' <summary>
       ''' Group is 0. CAWSNumberingLevel returns it for non-CAWS items and empty notations.
       ''' </summary>
       Public Enum enumCawsLevel
           [Group]
           SubGroup
           Worksection
           Clause
           NoClauseNumber
           ClauseDisplayForPrelims
       End Enum

#Region "Private Class-level Variables"

       Private m_objClassificationItemID As Guid
       Private m_strTitle As String
       Private m_strNotation As String
       Private m_strGuidanceID As String
       Private m_strDescription As String
       Private m_intStatus As System.Nullable(Of Integer)
       Private m_bIsWorkSection As System.Nullable(Of Boolean)
       Private m_intType As System.Nullable(Of Integer)
       Private m_bExcluded As Boolean
       Private m_strCheckedOutUserId As String
       Private m_objCheckedOutDate As Nullable(Of DateTime)
       Private m_strCheckedOutMachine As String
       Private m_objSourceClassificationItemID As System.Nullable(Of Guid)
       Private m_objCreatedDate As System.Nullable(Of DateTime)
       Private m_objLastQUAVOVEXValidatedDate As System.Nullable(Of DateTime)
       Private m_objLastOMValidatedDate As System.Nullable(Of DateTime)
       Private m_objClassificationID As System.Nullable(Of Guid)
       Private m_objParentClassificationItemID As System.Nullable(Of Guid)

#End Region

#Region "Constructors"

       ''' <summary>
       ''' ParentSpec is not set here. Most lookups read the specification's cache and need it set
       ''' first.
       ''' </summary>
       Public Sub New()
       End Sub

       ''' <summary>
       ''' This sets the item ID directly and raises no change notification.
       ''' </summary>
       Public Sub New(ByVal classificationId As Guid)
           m_objClassificationItemID = classificationId
       End Sub

#End Region

#Region "Static Methods for an instance of this class"

       ''' <summary>
       ''' The item is created but not added. The caller must call Add to store it.
       ''' </summary>
       Public Shared Function CreateClassificationItem(ByVal objParent As Specification, Optional ByVal Id As Guid = Nothing) As ClassificationItem
           Dim ci As New ClassificationItem
           With ci
               'Ensure that this new classification has its own GUID
               If Not Id = Nothing Then
                   .ClassificationItemID = Id
               Else
                   .ClassificationItemID = System.Guid.NewGuid()
               End If
               .ParentSpec = objParent

               'This is coming in as excluded == TRUE as the database default excluded == true
               .DescriptionStatus = Keyword.KeywordStatuses.Excluded
               .CreatedDate = DateTime.Now 'Set created date to Now
           End With
           Return ci
       End Function

       ''' <summary>
       ''' The item is returned from inside both Using blocks, so the repository and the connection
       ''' are disposed before the caller uses it.
       ''' </summary>
       Public Shared Function GetClassificationItemFromDB(objSpec As Specification, id As Guid)

           Using objConnection As IDbConnection = ConnectionFactory.GetIDBConnection(objSpec.URL)

               objConnection.Open()
               Using repository As New ClassificationItemRepository(objSpec, objConnection)
                   Return repository.Get(id)
               End Using
           End Using

       End Function

#End Region

#Region "Accessor Methods for the Private Class-level Variables"

       ''' <summary>
       ''' The clone gets a new ID, the same parent, type and check-out fields. Title, Description,
       ''' exclusion and description status are not copied, so the status reads as Visible. The
       ''' parent must resolve. Example: parent "24_67_09" with "13" gives "24_67_09_13", which is
       ''' also used as the GuidanceID.
       ''' </summary>
       Public Function Clone(newClauseNumber As String) As ClassificationItem
           Dim newClassItem As New ClassificationItem

           With newClassItem

               .ClassificationItemID = Guid.NewGuid()
               .ClassificationID = Me.ClassificationID
               .CheckedOutTime = Me.CheckedOutTime
               .CheckedOutMachine = Me.CheckedOutMachine
               .CheckedOutUserId = Me.CheckedOutUserId
               .Type = Me.Type
               .ParentClassificationItemID = Me.ParentClassificationItemID
               .Notation = String.Format("{0}_{1}", Me.ParentClassificationItem.Notation, newClauseNumber)
               .GuidanceID = .Notation
               .ParentSpec = Me.ParentSpec

           End With


           Return newClassItem

       End Function

       ''' <summary>
       ''' Gets or sets the GenericId
       ''' </summary>
       ''' <value>A Guid</value>
       Public Property GenericId() As Guid Implements IHasUserGuidance.GenericId
           Get
               Return Me.ClassificationItemID
           End Get
           Set(ByVal Value As Guid)
               Me.ClassificationItemID = Value
           End Set
       End Property

	'Direct match to Database field
       Public Property ClassificationItemID() As Guid
           Get
               Return m_objClassificationItemID
           End Get
           Set(ByVal Value As Guid)
               If Not (Value = m_objClassificationItemID) Then
                   Dim oldId = m_objClassificationItemID
                   m_objClassificationItemID = Value
                   Me.OnPropertyChanged("ClassificationItemID", oldId)
               End If
           End Set
       End Property

	'Direct match to Database field
       Public Property Title() As String
           Get
               Return m_strTitle
           End Get
           Set(ByVal Value As String)
               If Not (Value = m_strTitle) Then
                   Dim oldTitle As String = m_strTitle
                   m_strTitle = Value
                   Me.OnPropertyChanged("Title", oldTitle)
               End If
           End Set
       End Property

	'Direct match to Database field
       Public Property Notation() As String
           Get
               Return m_strNotation
           End Get
           Set(ByVal Value As String)
               If Not (Value = m_strNotation) Then
                   Dim strCachedNotation As String = m_strNotation
                   m_strNotation = Value
                   Me.OnPropertyChanged("Notation", strCachedNotation)
               End If
           End Set
       End Property

	'Not a database field or a member field.
	'Replace underscores with hyphens
       Public ReadOnly Property FormatedNotation As String
           Get
               Dim ci_Notation As String = Nothing
               If Not String.IsNullOrEmpty(Me.Notation) Then
                   ci_Notation = Me.Notation.Replace("_", "-")
               End If
               Return ci_Notation
           End Get
       End Property

	'Direct match to Database field
       Public Property GuidanceID() As String
           Get
               Return m_strGuidanceID
           End Get
           Set(ByVal Value As String)
               If Not (Value = m_strGuidanceID) Then
                   Dim strCachedGuidanceID As String = m_strGuidanceID
                   m_strGuidanceID = Value
                   Me.OnPropertyChanged("GuidanceID", strCachedGuidanceID)
               End If
           End Set
       End Property

	'Direct match to Database field
       Public Property Description() As String
           Get
               Return m_strDescription
           End Get
           Set(ByVal Value As String)
               If Not (Value = m_strDescription) Then
                   Dim oldTitle As String = m_strDescription
                   m_strDescription = Value
                   Me.OnPropertyChanged("Description", oldTitle)
               End If
           End Set
       End Property


       ''' <summary>
	''' Classification item type used on prelims to differenciate and more. Backed by column type in the database
	''' </summary>
	''' <value>Integer (enumeration)</value>
	''' <returns>Integer (enumeration)</returns>
       Public Property Type() As ClassificationItemType
           Get
               ' An unset type reads as Normal. Enum.Parse accepts numbers that are not named
               ' members and returns them as they are.
               If Not m_intType.HasValue Then
                   Return ClassificationItemType.Normal
               Else
                   Return DirectCast([Enum].Parse(GetType(ClassificationItemType), CInt(m_intType).ToString), ClassificationItemType)
               End If
           End Get
           Set(ByVal value As ClassificationItemType)
               If Not m_intType.Equals(Value) Then
                   Dim oldType As System.Nullable(Of Integer) = m_intType
                   m_intType = System.Convert.ToInt32(value)
                   Me.OnPropertyChanged("Type", oldType)
               End If
           End Set
       End Property

       ''' <summary>
       ''' This bypasses change notification and accepts Nothing, which reads back as Normal.
       ''' </summary>
       Friend Property TypeInternal As Integer?
           Get
               Return m_intType
           End Get
           Set(value As Integer?)
               m_intType = value
           End Set
       End Property

	' These two properties can be used by the interface to define either a "hidden" description or an excluded description, will suit the 
	' current CAWS bahaviour, routine.
	''' <summary>
	''' Set or get if a classification item is excluded from the Specification level.
	''' </summary>
	''' <value>Boolean</value>
       Public Overrides Property IsExcluded As Boolean
           Get
               Return Excluded
           End Get
           Set(Value As Boolean)
               Excluded = Value
           End Set
       End Property

       Public Property Excluded As Boolean
           Get
               Return m_bExcluded
           End Get
           Set(ByVal Value As Boolean)
               If Not (Value = m_bExcluded) Then
                   Dim bCachedExcluded As Boolean = m_bExcluded
                   m_bExcluded = Value
                   OnPropertyChanged("Excluded", bCachedExcluded)
               End If
           End Set
       End Property


       ''' <summary>
       ''' Set or get the classification item name - e.g visible - parked - excluded
       ''' <para>Used only by QUAVOVEX Create.</para>
       ''' </summary>
       ''' <value>Integer value of Keyword.KeywordStatus</value>
       Public Property DescriptionStatus() As Keyword.KeywordStatuses
           Get
               If Not m_intStatus.HasValue Then
                   Return Keyword.KeywordStatuses.Visible
               Else
                   Return DirectCast([Enum].Parse(GetType(Keyword.KeywordStatuses), CInt(m_intStatus).ToString), Keyword.KeywordStatuses)
               End If
           End Get
           Set(ByVal Value As Keyword.KeywordStatuses)
               If Not m_intStatus.Equals(Value) Then
                   Dim oldStatus As System.Nullable(Of Integer) = m_intStatus
                   m_intStatus = System.Convert.ToInt32(value)
                   Me.OnPropertyChanged("DescriptionStatus", oldStatus)
               End If
           End Set
       End Property

       ''' <summary>
       ''' This bypasses change notification and accepts Nothing, which reads back as Visible.
       ''' </summary>
       Friend Property DescriptionStatusInternal As Integer?
           Get
               Return m_intStatus
           End Get
           Set(value As Integer?)
               m_intStatus = value
           End Set
       End Property


       ''' <summary>
       ''' Indicates is the classification items name status is set to excluded
       ''' </summary>
       ''' <value>Boolean</value>
       ''' <returns>True/False</returns>
       ''' <remarks>No Not to be confused with the concept of excluded classification items or clauses</remarks>
       Public ReadOnly Property IsDescriptionExcluded As Boolean
           Get
               Dim blnIsDescriptionExcluded As Boolean = False
               If DescriptionStatus = Keyword.KeywordStatuses.Excluded Then
                   blnIsDescriptionExcluded = True
               End If
               Return blnIsDescriptionExcluded
           End Get
       End Property


       ''' <summary>
       ''' Indicates if the description/name of the classification item has been "Parked"
       ''' </summary>
       ''' <value>Boolean</value>
       ''' <returns>True/False</returns>
       Public ReadOnly Property IsDescriptionParked As Boolean
           Get
               Dim blnIsDescriptionParked As Boolean = False
               If DescriptionStatus = Keyword.KeywordStatuses.Parked Then
                   blnIsDescriptionParked = True
               End If
               Return blnIsDescriptionParked
           End Get
       End Property


       ''' <summary>
       ''' Indicates if the description/name of the classification item has not been "Parked or excluded"
       ''' </summary>
       ''' <value>Boolean</value>
       ''' <returns>True/False</returns>
       ''' <remarks>Helper Method</remarks>
       Public ReadOnly Property IsDescriptionVisible As Boolean
           Get
               Dim blnIsDescriptionVisible As Boolean = False
               If DescriptionStatus = Keyword.KeywordStatuses.Visible Then
                   blnIsDescriptionVisible = True
               End If
               Return blnIsDescriptionVisible
           End Get
       End Property


	'Direct match to Database field
       Public Overridable Property CheckedOutUserId As String Implements ICheckOutable.CheckedOutUserId
           Get
               Return m_strCheckedOutUserId
           End Get
           Set(ByVal Value As String)
               If Not (Value = m_strCheckedOutUserId) Then
                   Dim oldUser As String = m_strCheckedOutUserId
                   m_strCheckedOutUserId = Value
               End If
           End Set
       End Property

	'Direct match to Database field
       Public Overridable Property CheckedOutMachine() As String Implements ICheckOutable.CheckedOutMachine
           Get
               Return m_strCheckedOutMachine
           End Get
           Set(ByVal Value As String)
               If Not (Value = m_strCheckedOutMachine) Then
                   Dim oldMachine As String = m_strCheckedOutMachine
                   m_strCheckedOutMachine = Value
               End If
           End Set
       End Property

	'Direct match to Database field
       Public Overridable Property CheckedOutTime() As Nullable(Of Date) Implements ICheckOutable.CheckedOutTime
           Get
               Return m_objCheckedOutDate

           End Get
           Set(ByVal Value As Nullable(Of Date))
               Dim dateOldDate As System.Nullable(Of DateTime) = m_objCheckedOutDate
               If Not (m_objCheckedOutDate.Equals(Value)) Then
                   m_objCheckedOutDate = Value
               End If
           End Set
       End Property

       Public Overridable Property CheckedOutLockCount As Integer? Implements ICheckOutable.CheckedOutLockCount
           Get

           End Get
           Set(value As Integer?)

           End Set
       End Property

	'Direct match to Database field
       Public Overridable Property SourceClassificationItemID() As System.Nullable(Of Guid)
           Get
               Return m_objSourceClassificationItemID

           End Get
           Set(ByVal Value As System.Nullable(Of Guid))
               If Not (m_objSourceClassificationItemID.Equals(Value)) Then
                   Dim objOldSourceClassificationItemID As System.Nullable(Of Guid) = m_objSourceClassificationItemID
                   m_objSourceClassificationItemID = Value
                   Me.OnPropertyChanged("SourceClassificationItemID", objOldSourceClassificationItemID)
               End If
           End Set
       End Property

	'Direct match to Database field
       Public Overridable Property CreatedDate() As System.Nullable(Of DateTime)
           Get
               Return m_objCreatedDate

           End Get
           Set(ByVal Value As System.Nullable(Of DateTime))
               If Not (m_objCreatedDate.Equals(Value)) Then
                   Dim dateOldCreatedDate As System.Nullable(Of DateTime) = m_objCreatedDate
                   m_objCreatedDate = Value
                   Me.OnPropertyChanged("CreatedDate", dateOldCreatedDate)
               End If
           End Set
       End Property

	''' <summary>
	''' Created For QUAVOVEX CAD. Get the user name of the last user whose entity has been modified.
	''' </summary>
	''' <value></value>
	''' <returns>String</returns>
       Public ReadOnly Property LastModifiedUserId As String
           Get
               ' Entities are sorted by LastModifiedDate descending, and those with no date sort
               ' last. CreatedDate must have a value whenever LastModifiedDate does, or .Value
               ' throws.
               Dim entity As Entity = Me.GetEntities() _
                   .OrderByDescending(Function(f) f.LastModifiedDate) _
                   .FirstOrDefault()
               If entity IsNot Nothing Then

                   ' check if the entity has been modified, if not return the created user name.
                   If Not entity.LastModifiedDate.HasValue OrElse entity.LastModifiedDate.Value <= entity.CreatedDate.Value Then
                       Return entity.CreatedUserID
                   End If
                   Return entity.LastModifiedUserID
               End If
               Return Nothing
           End Get
       End Property

       Public Overridable Property LastQUAVOVEXValidatedDate() As System.Nullable(Of DateTime)
           Get
               Return m_objLastQUAVOVEXValidatedDate
           End Get
           Set(ByVal Value As System.Nullable(Of DateTime))
               If Not (m_objLastQUAVOVEXValidatedDate.Equals(Value)) Then
                   Dim dateOldLastQUAVOVEXValidatedDate As System.Nullable(Of DateTime) = m_objLastQUAVOVEXValidatedDate
                   m_objLastQUAVOVEXValidatedDate = Value
                   Me.OnPropertyChanged("LastQUAVOVEXValidatedDate", dateOldLastQUAVOVEXValidatedDate)
               End If
           End Set
       End Property

       Public Overridable Property LastOMValidatedDate() As System.Nullable(Of DateTime)
           Get
               Return m_objLastOMValidatedDate
           End Get
           Set(ByVal Value As System.Nullable(Of DateTime))
               If Not (m_objLastOMValidatedDate.Equals(Value)) Then
                   Dim dateOldLastOMValidatedDate As System.Nullable(Of DateTime) = m_objLastOMValidatedDate
                   m_objLastOMValidatedDate = Value
                   Me.OnPropertyChanged("LastOMValidatedDate", dateOldLastOMValidatedDate)
               End If
           End Set
       End Property

       Public Property ClassificationID() As System.Nullable(Of Guid)
           Get
               Return m_objClassificationID

           End Get
           Set(ByVal Value As System.Nullable(Of Guid))
               If Not (m_objClassificationID.Equals(Value)) Then
                   Dim objOldClassificationID As System.Nullable(Of Guid) = m_objClassificationID
                   m_objClassificationID = Value
                   Me.OnPropertyChanged("ClassificationID", objOldClassificationID)
               End If
           End Set
       End Property

	'Direct match to Database field
       Public Property ParentClassificationItemID() As System.Nullable(Of Guid)
           Get
               Return m_objParentClassificationItemID
           End Get
           Set(ByVal Value As System.Nullable(Of Guid))
               If Not (m_objParentClassificationItemID.Equals(Value)) Then
                   Dim objOldParentClassificationItemID As System.Nullable(Of Guid) = m_objParentClassificationItemID
                   m_objParentClassificationItemID = Value
                   Me.OnPropertyChanged("ParentClassificationItemID", objOldParentClassificationItemID)
               End If
           End Set
       End Property

#End Region

#Region "Load Methods for Child Data Objects"

       ''' <summary>
       ''' Any exception returns Nothing, so a missing entity and a failed read look the same to
       ''' callers.
       ''' </summary>
       Public Function GetEntityByID(ByVal objGUID As Guid) As Entity
           Try
               Dim key As Integer = GetEntityKey(Of Entity)(objGUID)
               Return Me.ParentSpec.CacheAccessor.Read(Of Entity)(key)
           Catch ex As Exception
               'Broad Catch for obtuse cases - this is a little alien
               Return Nothing
           End Try
       End Function

       Public Overrides ReadOnly Property UsedByCount As Integer
           Get
               ' The count uses the same substring match as GetEntityLinksByNotation, so links
               ' under descendant items are counted too.
               Return Me.GetEntityLinksByNotation().Count
           End Get
       End Property

       ''' <summary>
       ''' Each entity's primary item is added once per entity. Distinct removes the repeats using
       ''' Equals, which compares items by ID. For prelims, contract links for each entity are
       ''' added as well.
       ''' </summary>
       Public Function GetAllLinkedItems() As List(Of QUAVOVEXSpecObject)
           Try
               Dim lstLinkedItems As New List(Of QUAVOVEXSpecObject)
               Dim lstEntities As List(Of Entity) = Me.GetEntitiesByNotation().ToList()

               For Each ent As Entity In lstEntities
                   lstLinkedItems.Add(ent)
                   lstLinkedItems.Add(ent.PrimaryClassificationItem)
                   lstLinkedItems.AddRange(ent.GetAllKeywords())
                   lstLinkedItems.AddRange(ent.GetExternalDocuments())
                   If Me.IsPrelim Then lstLinkedItems.AddRange(Me.ParentSpec.CacheAccessor.Read(Of ContractLinkInfo)().Where(Function(cli) cli.EntityID = ent.EntityID).ToList())
               Next

               Return lstLinkedItems.Distinct().ToList()
           Catch ex As Exception
               Throw ex
           End Try
       End Function

#End Region

#Region "Methods used to access Child data objects or if the class itself has a relationship re the property IsExcluded on this class"

       ''' <summary>
       ''' Gets the general Classification this CI belongs to
       ''' </summary>
       ''' <value></value>
       ''' <returns></returns>
       <DebuggerBrowsable(DebuggerBrowsableState.Never)>
       Public ReadOnly Property ParentClassification As Classification
           Get
               Dim key As Integer = GetEntityKey(Of Classification)(Me.ClassificationID)
               Return Me.ParentSpec.CacheAccessor.Read(Of Classification)(key)
           End Get
       End Property


       ''' <summary>
       ''' Gets the classificationitems that make up the sub-sections (cf QUAVOVEXRoom-Bathroom,Toilet etc)
       ''' </summary>
       ''' <returns></returns>
       ''' <remarks>Use a System.Linq expression to query the base data list as opposed to the original recursive SQL version.
       ''' Passing in the CI here, we use the IsExcluded property by default.</remarks>
       Public Function GetChildClassificationItems(Optional filterExcluded As Boolean = True) As ClassificationItem()
           ' Only direct children are returned, sorted by notation. By default, excluded children
           ' are left out.
           Dim arClassificationitems As ClassificationItem()

           arClassificationitems = (From ci As ClassificationItem In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)()
                                    Where ci.ParentClassificationItemID = Me.ClassificationItemID
                                    Order By ci.Notation
                                    Select ci).ToArray()

           If filterExcluded Then
               Return (From ci As ClassificationItem In arClassificationitems
                       Where Not ci.IsExcluded
                       Select ci).ToArray()
           End If
           Return arClassificationitems
       End Function

       ''' <summary>
       ''' Gets the classificationitem that is the parent
       ''' </summary>
       ''' <returns>ClassificationItem</returns>
       <DebuggerBrowsable(DebuggerBrowsableState.Never)>
       Public ReadOnly Property ParentClassificationItem As ClassificationItem
           Get
               Dim key As Integer = GetEntityKey(Of ClassificationItem)(Me.ParentClassificationItemID)
               Return Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)(key)
           End Get
       End Property

       ''' <summary>
       ''' Gets all of the entities, be it clauses, system or prelim entities within this classification item.
       ''' </summary>
       ''' <returns>Entity</returns>
       ''' <remarks>We have to return the class Entity, because there is no generic way of handling the combined classes.</remarks>
       Public Function GetEntities() As Entity()
           ' This returns only entities whose primary item is exactly this one. Every cached
           ' entity must have a PrimaryClassificationItem; the overload below checks for Nothing.
           Dim arChildEnts As Entity()

           arChildEnts = (From e As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)()
                          Where e.PrimaryClassificationItem.ClassificationItemID = Me.ClassificationItemID
                          Order By e.PrimaryClassificationItem.Notation
                          Select e).ToArray()

           Return arChildEnts
       End Function

	''' <summary>
       ''' Returns the entities whose classification item notation starts with the passed notation.
       ''' </summary>
       ''' <param name="strNotation">The notation to match.</param>
	''' <returns>An array of Entity types</returns>
	Public Function GetEntities(ByVal strNotation As String) As Entity()

           ' Prefix matching includes entities of every descendant item. The whole result is
           ' sorted by one key, chosen from the first entity: by notation when its classification
           ' is visible, otherwise by SortOrder. The query is lazy, so Count, the first-element
           ' read and ToArray each read the cache again.
           Dim ents As IEnumerable(Of Entity) = From e As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)()
                                                Where e.PrimaryClassificationItem IsNot Nothing AndAlso e.PrimaryClassificationItem.Notation.StartsWith(strNotation)


           If ents.Count > 0 Then
               ' sort based on the type of entity
               If ents(0).IsClassificationVisible Then
                   ents = ents.OrderBy(Function(entity) entity.PrimaryClassificationItem.Notation)
               Else
                   ents = ents.OrderBy(Function(entity) entity.SortOrder)
               End If
           End If

           Return ents.ToArray()

       End Function

	''' <summary>
	''' Gets all of the ClassificationItemEntityLinks, that represent an order from an system entity and or a preliminary entity.
	''' </summary>
	''' <returns>An array of ClassificationItemEntityLinkInfo types</returns>
       Public Function GetEntityLinks() As ClassificationItemEntityLinkInfo()

           Dim cieli As ClassificationItemEntityLinkInfo()

           cieli = (From l As ClassificationItemEntityLinkInfo In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItemEntityLinkInfo)()
                    Where l.ClassificationItemID = Me.ClassificationItemID).ToArray()

           Return cieli

       End Function

	''' <summary>
	''' Gets all of the ClassificationItemEntityLinks, that represent an order from an system entity and or a preliminary entity.
	''' </summary>
	''' <returns>An array of ClassificationItemEntityLinkInfo types</returns>
       Public Function GetEntityLinksByNotation() As ClassificationItemEntityLinkInfo()

           Dim cieli As ClassificationItemEntityLinkInfo()

           ' Contains matches the notation anywhere in the linked entity's notation, not only at
           ' the start. For example, "67_09" also matches "24_67_09_13".
           cieli = (From l As ClassificationItemEntityLinkInfo In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItemEntityLinkInfo)()
                    Where l.EntityLink IsNot Nothing AndAlso l.EntityLink.Notation.Contains(Me.Notation)
                    Select l).ToArray()

           Return cieli

       End Function

       ''' <summary>
       ''' This returns every guidance item in the cache, not only those for this item.
       ''' </summary>
       Public Function GetUserGuidance() As UserGuidance()
           Dim userGuidances As UserGuidance()

           userGuidances = (From guidance As UserGuidance In Me.ParentSpec.CacheAccessor.Read(Of UserGuidance)()
                            Select guidance).ToArray()

           Return userGuidances
       End Function

       Public Sub AddUserGuidance(objGuidance As UserGuidance)
           Me.ParentSpec.CacheAccessor.AddUserGuidanceToCache(objGuidance)
       End Sub

	''' <summary>
	''' Gets all links between sourcedocuments and this classification item. This is used to obtain the serviceLevel of the document.
	''' </summary>
	''' <returns>An array of SourceDocumentCILinkInfo types</returns>
       Public Function GetSourceDocuments() As SourceDocumentCILinkInfo()

           Return (From sd As SourceDocumentCILinkInfo In Me.ParentSpec.CacheAccessor.Read(Of SourceDocumentCILinkInfo)()
                   Where sd.ClassificationItemID = Me.ClassificationItemID).ToArray()

       End Function

	''' <summary>
	''' Calculates the total service level for this classification item. Built for create.
	''' </summary>
	''' <returns>Integer</returns>
	''' <remarks>Uses bitwise operators to accumulate the servicelevel of affiliated Source documents.</remarks>
       Public Function GetTotalServiceLevel() As Integer
           ' Service levels are combined with bitwise Or, so a flag seen twice counts once: 1 Or
           ' 4 is 5, and 4 Or 4 is 4. No links gives 0, and links whose source document is gone
           ' are skipped.
           Dim intTotalServiceLevel As Integer = 0
           Dim objSouceDocumentLinks() As SourceDocumentCILinkInfo = Me.GetSourceDocuments()

           If objSouceDocumentLinks IsNot Nothing AndAlso objSouceDocumentLinks.Any() Then
               For Each link As SourceDocumentCILinkInfo In objSouceDocumentLinks
                   'check that the original object has been deleted and leaves an orphan behind
                   If link.SourceDocumentLink Is Nothing Then Continue For
                   intTotalServiceLevel = intTotalServiceLevel Or link.SourceDocumentLink.ServiceLevel
               Next
           End If

           Return intTotalServiceLevel
       End Function

#End Region

#Region "Other public methods"

       ''' <summary>
       ''' Store the classification item to the database
       ''' </summary>
       ''' <param name="bSuppressNotification"></param>
       ''' <param name="objEditorIDs"></param>
       Public Overrides Sub Add(Optional bSuppressNotification As Boolean = False, _
                          Optional ByVal objEditorIDs As System.Collections.Generic.List(Of Guid) = Nothing, _
                          Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
           MyBase.Add(bSuppressNotification, objEditorIDs, saveQueueItemType)
       End Sub

	''' <summary>
	''' Updates the classification item
	''' </summary>
	''' <param name="objEditorID">List of Guids as a list of child classification ID's. Maintains a deep nested relationship</param>
       Public Overrides Sub Update(Optional ByVal objEditorID As List(Of Guid) = Nothing, _
                          Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
           ' The base update runs before the notification is posted, and the notification carries
           ' the specification.
           MyBase.Update(objEditorID, saveQueueItemType)

           ' Create a new hashtable.
           Dim objHash As New Hashtable
           ' Fill the hashtable with information.
           objHash.Add("Specification", Me.ParentSpec) ' Objects can be passed, too.
           NotificationCentre.DefaultCentre.PostNotification("ClassificationItemDataMapper.Update", Me, objHash)

       End Sub

	''' <summary>
	''' Returns true if the id's of the 2 classification items are equal
	''' </summary>
	''' <param name="obj"></param>
	''' <returns>True or False</returns>
       Public Overrides Function Equals(obj As Object) As Boolean
           ' Objects of another runtime type fall back to the base comparison. Objects of the
           ' same type are equal when their IDs match. GetHashCode also uses the ID, so changing
           ' the ID of an item held in a hashed collection breaks lookups.
           If obj Is Nothing Then Return False
           If Not Me.GetType() Is obj.GetType() Then
               Return MyBase.Equals(obj)
           End If

           Dim ci As ClassificationItem = DirectCast(obj, ClassificationItem)

           Return Object.Equals(Me.ClassificationItemID, ci.ClassificationItemID)

       End Function

	''' <summary>
	''' Ensure that we return the same hashcode if the base Classification ID's are the same
	''' </summary>
	''' <returns></returns>
	''' <remarks>We use our guid hashcode to ensure there is no duplication.</remarks>
       Public Overrides Function GetHashCode() As Integer
           Return Me.ClassificationItemID.GetHashCode()
       End Function

#End Region

#Region "Notification Methods"

       Protected Friend Overrides ReadOnly Property EntityKey As Integer
           Get
               ' The key is the hash of the runtime type name plus the ID text, such as
               ' "ClassificationItem|" followed by the GUID. A derived type therefore gets a
               ' different key from a base instance with the same ID. String hash codes are only
               ' meaningful within the running process, so the key must not be stored.
               Dim strKeyData As String = Me.GetType().Name + "|" + Me.ClassificationItemID.ToString()
               Return strKeyData.GetHashCode()
           End Get
       End Property

       ''' <summary>
       ''' Gets the class and updates the notifcationqueue to rasie a add event
       ''' </summary>
       Public Overrides Sub RaiseAddNotification()
           MyBase.RaiseAddNotification()

           ' Create a new hashtable.
           Dim objHash As New Hashtable
           ' Fill the hashtable with information.
           objHash.Add("Specification", Me.ParentSpec) ' Objects can be passed, too.
           NotificationCentre.DefaultCentre.PostNotification("ClassificationItemDataMapper.Add", Me, objHash)

       End Sub

       ''' <summary>
       ''' This posts the remove notification directly and does not call the base implementation.
       ''' The payload names only this item's notation as removed, plus the entity IDs passed in.
       ''' </summary>
       Public Overrides Sub RaiseDeleteNotification(specObjectsToDelete() As Guid)

           Dim objHash As New Hashtable
           objHash.Add("Specification", Me.ParentSpec)
           objHash.Add("ChildClassificationItemsRemoved", New String() {Me.Notation})
           objHash.Add("ChildEntitiesRemoved", specObjectsToDelete)

           NotificationCentre.DefaultCentre.PostNotification("ClassificationItemDataMapper.Remove", Me, objHash)

       End Sub

#End Region

#Region "Remove methods for a classification item"

       ''' <summary>
       ''' e.Argument must be indexable, with element 0 convertible to an Integer total. Progress
       ''' reports throw unless the worker has WorkerReportsProgress set.
       ''' </summary>
       Public Sub RemoveAsync(sender As BackgroundWorker, e As DoWorkEventArgs)
           Dim totalItemsToRemove As Integer = CInt(e.Argument(0))
           RemoveClassificationItem(sender, totalItemsToRemove)
       End Sub

	''' <summary>
	''' Do an effective remove on this classification item.
	''' </summary>
	''' <remarks>This will remove all of the system, prelim and any classification items spidering down.</remarks>
	Private Sub RemoveClassificationItem(Optional listener As BackgroundWorker = Nothing, Optional ByVal totalItemsToRemove As Integer = 0)
		' Progress payloads are two-element string arrays holding a heading and a detail line.
		' A Nothing element leaves that line as it was.
		If listener IsNot Nothing Then listener.ReportProgress(0, {String.Format("Removing {0} {1}", FormatedNotation, Title), "Initialising..."})

		Dim ciToRemove As ClassificationItem = Me
		' A Group needs no parent walk. Because non-CAWS items also read as Group, they are
		' removed as they stand and never reach the Substring call.
		If Not Me.CAWSNumberingLevel = ClassificationItem.enumCawsLevel.Group Then
			' The first two characters of the notation are used as the group key, so a
			' non-group notation must be at least two characters long. For "24_67_09" the
			' links for group "24" are loaded.
			Dim dbLinks As Dictionary(Of Guid, Object()) = Me.ParentSpec.GetClassificationItemToClassificationItemLinkInfo(Notation.Substring(0, 2))
			FindClassificationItemToRemove(ciToRemove, dbLinks)
		End If

		Dim index As Integer = 0
		ciToRemove.RemoveClassificationItemSpidered(listener:=listener, totalItemsToRemove:=totalItemsToRemove, index:=index)

		' Saving runs only after all removals, so a failure partway through leaves nothing
		' saved by this call.
		If listener IsNot Nothing Then listener.ReportProgress(90, {String.Format("Removing {0} {1}", FormatedNotation, Title), "Saving"})

           ParentSpec.SaveListManager.SaveStructure()
       End Sub

       ''' <summary>
       ''' Recursive algorithm to spider down and remove all child classification items and entities
       ''' </summary>
       ''' <param name="hardRemove"></param>
       Public Sub RemoveClassificationItemSpidered(Optional hardRemove As Boolean = False, Optional listener As BackgroundWorker = Nothing, _
                           Optional ByVal totalItemsToRemove As Integer = 0, Optional ByRef index As Decimal = 0)

           ' Excluded children are included. A child that owns entities has those entities
           ' removed and is not recursed into. A child with no entities is handled recursively.
           Dim lstChildItems As List(Of ClassificationItem) = Me.GetChildClassificationItems(False).ToList()
           Dim lstEntityIDs As New List(Of Guid)

           For Each ciChild As ClassificationItem In lstChildItems
               Dim lstChildEnts As List(Of Entity) = ciChild.GetEntities().ToList()
               If lstChildEnts.Any Then
                   For Each childEnt In lstChildEnts
                       ' Entity IDs gathered here are sent with the delete notification at the
                       ' end. That includes IDs of entity types that are not removed below.
                       lstEntityIDs.Add(childEnt.EntityID)
                       ' A hard remove first deletes every entity link of the entity's primary
                       ' item. A soft remove reports progress instead.
                       If hardRemove Then
                           'Remove the entitylinkinfo's from the database
                           Dim lstEntityLinks As List(Of ClassificationItemEntityLinkInfo) = childEnt.PrimaryClassificationItem.GetEntityLinks().ToList()

                           For Each entityLink In lstEntityLinks
                               entityLink.Remove(Nothing, True, hardRemove)
                           Next
                       Else
                           If listener IsNot Nothing Then listener.ReportProgress(CInt(index), {Nothing, String.Format("Removing {0} {1}", childEnt.FormatedNotation, childEnt.Title)})
                       End If

                       'Then remove the entity and any other links
                       If TypeOf childEnt Is PreliminaryEntity Then
                           DirectCast(childEnt, PreliminaryEntity).Remove(IncludeRootEntity:=True, hardRemove:=hardRemove)

                       ElseIf TypeOf childEnt Is SystemEntity Then
                           Dim sysEnt As SystemEntity = DirectCast(childEnt, SystemEntity)
                           sysEnt.Remove(listener, totalItemsToRemove:=totalItemsToRemove, index:=index)

                       End If
                       'needs to be removed if all the collapse items have been deleted
                       'The ci is a parent
                       Dim entCount As Integer = (From link As ClassificationItemEntityLinkInfo In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItemEntityLinkInfo)()
                           Where link.EntityLink IsNot Nothing AndAlso Not link.EntityLink.IsExcluded AndAlso link.EntityLink.Notation.Contains(childEnt.PrimaryClassificationItem.Notation)
                           Select link).Count()

                       If entCount < 1 Then
                           childEnt.PrimaryClassificationItem.Remove(hardRemove:=hardRemove)
                       End If
                   Next
                   ' index advances once per child that owns entities, not once per entity.
                   index += 1

               Else
                   ciChild.RemoveClassificationItemSpidered(hardRemove, listener, totalItemsToRemove, index)
               End If

           Next

           'We've Removed all the sections from the Classification
           'Now remove the ci itself
           Dim ciToDelete As ClassificationItem = Me.ParentSpec.GetClassificationItemByID(Me.ClassificationItemID)
           If ciToDelete IsNot Nothing Then ciToDelete.Remove(hardRemove:=hardRemove)

           ' Raise the Cascading Delete Event
           Me.RaiseDeleteNotification(lstEntityIDs.ToArray())

       End Sub

	''' <summary>
	''' This implimentation will resolve issues where CAWS 05 classification items are deleted with  aprevious revision imported. Due to a restructure, the linkinfo's would not be removed and cause AV2 codes generation.
	''' </summary>
	''' <param name="ciToRemove">The classification item that is meant to be removed, however the reference is now pointed to the topmost collapsed classification item link</param>
	''' <param name="dbLinks">Dictionary Of classification item link info's(Guid, Object) and if the link info has been deleted.</param>
       Private Sub FindClassificationItemToRemove(ByRef ciToRemove As ClassificationItem, dbLinks As Dictionary(Of Guid, Object()))
           ' This climbs one level at a time. The parent becomes the target only while exactly
           ' one link entry names the parent's ID with its flag (element 1) still False. The
           ' climb stops at a Group, or at the first parent with zero or several live link
           ' entries. Every non-group item on the way must resolve its ParentClassificationItem.
           If Not ciToRemove.CAWSNumberingLevel = ClassificationItem.enumCawsLevel.Group Then
               Dim parentCI As ClassificationItem = ciToRemove.ParentClassificationItem

               ' Each dictionary value is an Object array: element 0 holds the Guid and element 1
               ' holds the flag compared with False. Example: a clause whose worksection has
               ' exactly one such entry moves the target to the worksection, and the check then
               ' repeats for the sub-group.
               If (Aggregate f In dbLinks.Values Where CType(f(0), Guid) = parentCI.ClassificationItemID AndAlso f(1) = False Into Count()) = 1 Then
                   ' ciToRemove is ByRef, so the caller's variable ends up pointing at the
                   ' topmost item reached, and that is the item removed.
                   ciToRemove = parentCI
                   FindClassificationItemToRemove(ciToRemove, dbLinks)
               End If
           End If
       End Sub

#End Region

#Region "Methods used to manage CawsClassifications under group,subgroup,workection,clause headings"

       ''' <summary>
       ''' Gets a Caws Classification based on a given code/notation
       ''' </summary>
       ''' <param name="objSpecification"></param>
       ''' <param name="strNotation"></param>
       ''' <returns></returns>
       Public Shared Function GetCAWSClassificationByNotation(ByVal objSpecification As Specification, ByVal strNotation As String) As ClassificationItem
           ' Prefix matching returns the first match in cache order. "24" may return any item
           ' under group 24, not necessarily the group. Any exception, such as an item with a
           ' Nothing notation, returns Nothing.
           Try
               Dim objci As ClassificationItem = (From ci As ClassificationItem In objSpecification.CacheAccessor.Read(Of ClassificationItem)()
                                                  Where ci.Notation.StartsWith(strNotation)).FirstOrDefault()
               Return objci
           Catch ex As Exception
               'Broad Catch for obtuse cases - this is a little alien
               Return Nothing
           End Try
       End Function

       ''' <summary>
       ''' Gets a Caws Classification based on a given id
       ''' </summary>
       ''' <param name="objSpecification"></param>
       ''' <param name="objID"></param>
       ''' <returns></returns>
       Public Shared Function GetCAWSClassificationByid(ByVal objSpecification As Specification, ByVal objID As Guid) As ClassificationItem
           ' Any exception returns Nothing, the same as when no item is found.
           Try
               Dim key As Integer = GetEntityKey(Of ClassificationItem)(objID)

               Return objSpecification.CacheAccessor.Read(Of ClassificationItem)(key)
           Catch ex As Exception
               'Broad Catch for obtuse cases - this is a little alien
               Return Nothing
           End Try
       End Function

       ''' <summary>
       ''' Only the group key becomes the notation. Example: "24".
       ''' </summary>
       Public Shared Function CreateCAWSGroup(ByVal objSpecification As Specification, ByVal strGroupKey As String, ByVal strGroupTitle As String, Optional ByVal Id As Guid = Nothing) As ClassificationItem
           Dim objGroup As ClassificationItem = ClassificationItem.CreateClassificationItem(objSpecification, Id)
           With objGroup
               .GuidanceID = Nothing
               .Notation = strGroupKey
               .Title = strGroupTitle
           End With

           Return objGroup
       End Function

       Public Shared Function CreateCAWSSubGroup(ByVal objSpecification As Specification, ByVal strGroupKey As String, _
                                   ByVal strSubGroupKey As String, ByVal strSubGroupTitle As String, Optional ByVal Id As Guid = Nothing) As ClassificationItem
           Dim objSubGroup As ClassificationItem = ClassificationItem.CreateClassificationItem(objSpecification, Id)
           With objSubGroup
               .GuidanceID = Nothing
               ' Example: "24" and "67" give "24_67".
               .Notation = strGroupKey & "_" & strSubGroupKey
               .Title = strSubGroupTitle
           End With

           Return objSubGroup
       End Function

    
       Public Shared Function CreateCAWSWorkSection(ByVal objSpecification As Specification, ByVal strGroupKey As String, _
                                   ByVal strSubGroupKey As String, ByVal strWorkSectionKey As String, ByVal strWorkSectionTitle As String, Optional ByVal Id As Guid = Nothing) As ClassificationItem
           ' Example: "24", "67" and "09" give "24_67_09".
           Dim strWorkSection As String = strGroupKey & "_" & strSubGroupKey & "_" & strWorkSectionKey
           Dim objWorkSection As ClassificationItem = ClassificationItem.CreateClassificationItem(objSpecification, Id)
           With objWorkSection
               .GuidanceID = Nothing
               .Notation = strWorkSection
               .Title = strWorkSectionTitle
           End With

           Return objWorkSection
       End Function


       Public Shared Function CreateCAWSClause(ByVal objSpecification As Specification, ByVal strGroupKey As String, _
       ByVal strSubGroupKey As String, ByVal strWorksectionKey As String, ByVal strClauseNumber As String, Optional ByVal Id As Guid = Nothing) As ClassificationItem

           ' An empty revision adds no suffix.
           Return CreateCAWSClause(objSpecification, strGroupKey, strSubGroupKey, strWorksectionKey, strClauseNumber, "", Id)

       End Function

       Public Shared Function CreateCAWSClause(ByVal objSpecification As Specification, ByVal strGroupKey As String, _
                                   ByVal strSubGroupKey As String, ByVal strWorksectionKey As String, ByVal strClauseNumber As String, ByVal strClauseRevision As String, Optional ByVal Id As Guid = Nothing) As ClassificationItem
           ' Example: "24", "67", "09" and "13" give "24_67_09_13"; a revision "04" adds "_04".
           ' The title is set to an empty string, not Nothing.
           Dim strClause As String = strGroupKey & "_" & strSubGroupKey & "_" & strWorksectionKey & "_" & strClauseNumber
           If Not String.IsNullOrEmpty(strClauseRevision) Then
               strClause += "_" + strClauseRevision
           End If

           Dim objClause As ClassificationItem = ClassificationItem.CreateClassificationItem(objSpecification, Id)
           With objClause
               .GuidanceID = Nothing
               .Title = ""
               .Notation = strClause
           End With

           Return objClause
       End Function

	''' <summary>
	''' Created For QUAVOVEX CAD. Get entities that match the classification item notations.
	''' </summary>
	''' <returns></returns>
       Public Function GetEntitiesByNotation() As Entity()
           ' This uses prefix matching and returns entities unsorted, including those of
           ' descendant items.
           Return (From ent As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)()
                   Where ent.PrimaryClassificationItem IsNot Nothing AndAlso ent.PrimaryClassificationItem.Notation.StartsWith(Me.Notation)).ToArray()
       End Function

       Public Function GetSubGroups(Optional ByVal filterExcluded = True) As ClassificationItem()
           Dim arSubGroups As ClassificationItem()
           ' This throws for Clause and Worksection items. Non-CAWS items read as Group, so they
           ' pass this check.
           If Me.CAWSNumberingLevel = enumCawsLevel.Group Then
               arSubGroups = (From ci As ClassificationItem In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)()
                              Where ci.ParentClassificationItemID = Me.ClassificationItemID
                              Order By ci.Notation
                              Select ci).ToArray()

               If filterExcluded = True Then
                   Return (From ci As ClassificationItem In arSubGroups
                           Where Not ci.IsExcluded
                           Select ci).ToArray()
               End If
               Return arSubGroups

           Else
               Throw New DorvaBexException("Can only return sub groups for a parent group!")
           End If

       End Function

       Public Function GetSubGroup(ByVal strSubGroupKey As String) As ClassificationItem

           If Me.CAWSNumberingLevel = enumCawsLevel.Group Then
               ' This is an exact match among all sub-groups, excluded ones included. Nothing is
               ' returned when none matches. Example: "24" with key "67" looks for "24_67".
               Dim strSubGroup As String = Me.Notation & "_" & strSubGroupKey

               Dim foundSubGroup As ClassificationItem = (From sg As ClassificationItem In Me.GetSubGroups(False)
                                                          Where sg.Notation = strSubGroup).FirstOrDefault()
               Return foundSubGroup

           Else
               Throw New DorvaBexException("Can only return sub groups for a parent group!")
           End If

       End Function

       Public Function GetWorkSections(Optional ByVal filterExcluded = True) As ClassificationItem()
           If Me.CAWSNumberingLevel = enumCawsLevel.SubGroup Then
               Dim arWorksections As ClassificationItem()
               arWorksections = (From ci As ClassificationItem In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)()
                                 Where ci.ParentClassificationItemID = Me.ClassificationItemID
                                 Order By ci.Notation
                                 Select ci).ToArray()

               If filterExcluded = True Then
                   Return (From ci As ClassificationItem In arWorksections
                           Where Not ci.IsExcluded
                           Select ci).ToArray()
               End If

               Return arWorksections
           Else
               Throw New DorvaBexException("Can only return worksections for a parent sub group!")
           End If

       End Function

       Public Function GetWorkSection(ByVal strWorkSectionKey As String) As ClassificationItem

           If Me.CAWSNumberingLevel = enumCawsLevel.SubGroup Then
               ' This is an exact match among all work sections, excluded ones included. Example:
               ' "24_67" with key "09" looks for "24_67_09".
               Dim strWorkSection As String = Me.Notation & "_" & strWorkSectionKey

               Dim foundWorkSection As ClassificationItem = (From ws As ClassificationItem In Me.GetWorkSections(False)
                                                             Where ws.Notation = strWorkSection).FirstOrDefault()
               Return foundWorkSection

           Else
               Throw New DorvaBexException("Can only return worksections for a parent sub group!")
           End If

       End Function

#End Region

#Region "Properties and methods used to produce Schedules for NBSCAD"

       ''' <summary>
       ''' This is copied onto each entity before its XML is built. Revision XML ignores it.
       ''' </summary>
       Public Property IncludeValidateInfo As Boolean = False

       ''' <summary>
       ''' Get the CAWS Notation for the current CAWS Items
       ''' </summary>
       ''' <value>String</value>
       ''' <returns>String</returns>
       <DebuggerBrowsable(DebuggerBrowsableState.Never)>
       Public ReadOnly Property CAWSNotation As String
           Get
               ' The part count minus two selects the format. "24_67" gives "24-67", "24_67_09"
               ' gives "24-67-09", "24_67_09_13" gives "24-67-09/13" and "24_67_09_13_04" gives
               ' "24-67-09/1304". A single part, or more than five parts, returns the notation
               ' unchanged. Empty parts are dropped, so "24__67" formats as "24-67".
               Dim strCawsCode As String = Me.Notation
               If Not String.IsNullOrEmpty(Me.Notation) Then
                   Dim arCaws As String() = Me.Notation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

                   Select Case arCaws.Count - 2
                       Case 0
                           strCawsCode = String.Format("{0}-{1}", arCaws(0), arCaws(1))
                       Case 1
                           strCawsCode = String.Format("{0}-{1}-{2}", arCaws(0), arCaws(1), arCaws(2))
                       Case 2
                           strCawsCode = String.Format("{0}-{1}-{2}/{3}", arCaws(0), arCaws(1), arCaws(2), arCaws(3))
                       Case 3
                           strCawsCode = String.Format("{0}-{1}-{2}/{3}{4}", arCaws(0), arCaws(1), arCaws(2), arCaws(3), arCaws(4))
                   End Select

               End If
               Return strCawsCode
           End Get
       End Property

	''' <summary>
	''' Readonly property for usercontrols which dont need to display the entire notation
	''' </summary>
	''' <value>String</value>
	''' <returns>String</returns>
       <DebuggerBrowsable(DebuggerBrowsableState.Never)>
       Public ReadOnly Property CAWSNotationShort As String
           Get
               ' This returns the last level only. "24_67_09" gives "09" and "24_67_09_13_04"
               ' gives "1304". One part or more than five parts returns the notation unchanged.
               Dim strCawsNotationShort As String = Me.Notation
               If Not String.IsNullOrEmpty(Me.Notation) Then
                   Dim arCaws As String() = Me.Notation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

                   Select Case arCaws.Count - 2
                       Case 0
                           strCawsNotationShort = arCaws(1)
                       Case 1
                           strCawsNotationShort = arCaws(2)
                       Case 2
                           strCawsNotationShort = arCaws(3)
                       Case 3
                           strCawsNotationShort = String.Format("{0}{1}", arCaws(3), arCaws(4))
                   End Select
               End If
               Return strCawsNotationShort
           End Get
       End Property

	''' <summary>
	''' Converts a normal QUAVOVEX notation (xx_xx_xx_xx_xx) into a more friendly notation (xx-xx-xx/xxxx) for the UI layer, a kind of vanity function.
	''' </summary>
	''' <param name="strNotation"></param>
	''' <returns></returns>
       Public Shared Function NotationToFriendlyCawsNotation(strNotation As String) As String
           ' This uses the same mapping as CAWSNotation, but it has no null check, so strNotation
           ' must not be Nothing.
           Dim strCawsCode = strNotation
           Dim arCaws As String() = strNotation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)
           Select Case arCaws.Count - 2
               Case 0
                   strCawsCode = String.Format("{0}-{1}", arCaws(0), arCaws(1))
               Case 1
                   strCawsCode = String.Format("{0}-{1}-{2}", arCaws(0), arCaws(1), arCaws(2))
               Case 2
                   strCawsCode = String.Format("{0}-{1}-{2}/{3}", arCaws(0), arCaws(1), arCaws(2), arCaws(3))
               Case 3
                   strCawsCode = String.Format("{0}-{1}-{2}/{3}{4}", arCaws(0), arCaws(1), arCaws(2), arCaws(3), arCaws(4))
           End Select

           Return strCawsCode
       End Function

	''' <summary>
	''' Readonly property generates the code based on the Notation Chars e.g 24_67_09_13_04
	''' </summary>
	''' <param name="objCawsLevel">Refer to the enumCawsLevel enumeration for param values</param>
	''' <value>String</value>
	''' <returns>String</returns>
       <DebuggerBrowsable(DebuggerBrowsableState.Never)>
       Public ReadOnly Property CAWSNotation(ByVal objCawsLevel As enumCawsLevel) As String
           Get

               ' When the requested level is missing, the full notation is returned unchanged.
               ' For "24_67_09_13_04", Group gives "24", SubGroup "67", Worksection "09", Clause
               ' "1304" and NoClauseNumber "24-67-09".
               Dim strCawsCode As String = Me.Notation

               If Not String.IsNullOrEmpty(Me.Notation) Then
                   Dim arCaws As String() = Me.Notation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

                   Select Case objCawsLevel
                       Case enumCawsLevel.Group
                           If arCaws.Length > 0 Then
                               strCawsCode = String.Format("{0}", arCaws(0))
                           End If
                       Case enumCawsLevel.SubGroup
                           If arCaws.Length > 1 Then
                               strCawsCode = String.Format("{0}", arCaws(1))
                           End If
                       Case enumCawsLevel.Worksection
                           If arCaws.Length > 2 Then
                               strCawsCode = String.Format("{0}", arCaws(2))
                           End If
                       Case enumCawsLevel.Clause
                           If arCaws.Length = 4 Then
                               strCawsCode = String.Format("{0}", arCaws(3))
                           ElseIf arCaws.Length > 4 Then
                               strCawsCode = String.Format("{0}{1}", arCaws(3), arCaws(4))
                           End If
                       Case enumCawsLevel.NoClauseNumber
                           If arCaws.Length > 2 Then
                               Return String.Format("{0}-{1}-{2}", arCaws(0), arCaws(1), arCaws(2))
                           ElseIf arCaws.Length > 1 Then
                               Return String.Format("{0}-{1}", arCaws(0), arCaws(1))
                           ElseIf arCaws.Length > 0 Then
                               Return arCaws(0)
                           End If
                       ' With exactly four parts, one trailing uppercase letter is dropped from
                       ' the clause part: "24_67_09_13A" gives "13". Lowercase letters are kept.
                       ' With five or more parts this behaves like Clause.
                       Case enumCawsLevel.ClauseDisplayForPrelims
                           If arCaws.Length = 4 Then
                               Const expression As String = "[A-Z]$"
                               If Regex.IsMatch(arCaws(3), expression) Then
                                   strCawsCode = String.Format("{0}", arCaws(3).Remove((arCaws(3).Length - 1), 1))
                               Else
                                   strCawsCode = String.Format("{0}", arCaws(3))
                               End If
                           ElseIf arCaws.Length > 4 Then
                               strCawsCode = String.Format("{0}{1}", arCaws(3), arCaws(4))
                           End If
                   End Select
               End If

               Return strCawsCode
           End Get
       End Property

	''' <summary>
	''' Get the CAWS Level of the classification item
	''' </summary>
	''' <value></value>
	''' <returns>enumCawsLevel</returns>
	''' <remarks>CAWS Level definition = [enumCawsLevel.Group, enumCawsLevel.SubGroup, enumCawsLevel.Worksection, enumCawsLevel.Clause]</remarks>
       Public ReadOnly Property CAWSNumberingLevel As enumCawsLevel
           Get
               ' Only a classification named "CAWS" with a non-empty notation gets a computed
               ' level. Every other item falls off the end of the getter and returns the enum
               ' default, which is Group, because Group is 0. Callers that branch on Group
               ' therefore also catch non-CAWS items and items with no notation.
               ' ParentClassification must resolve whenever Notation is non-empty, or the name
               ' check throws.
               If (Not String.IsNullOrEmpty(Notation)) AndAlso (ParentClassification.ClassificationName = "CAWS") Then

                   Dim strParentNotation As String = Me.Notation

                   Dim arCaws As String() = strParentNotation.Split(New [Char]() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

                   ' The level is the part count minus one, with empty parts dropped. "24" is
                   ' Group, "24_67" is SubGroup and "24_67_09" is Worksection. "24_67_09_13" and
                   ' "24_67_09_13_04" are both Clause.
                   Select Case arCaws.Count - 1
                       Case 0
                           Return enumCawsLevel.[Group]
                       Case 1
                           Return enumCawsLevel.SubGroup
                       Case 2
                           Return enumCawsLevel.Worksection
                       Case Else
                           Return enumCawsLevel.Clause
                   End Select
               End If

           End Get
       End Property

#End Region

#Region "functionality to build the schedule for NBSCAD"

       Public Function GetSystems(Optional ByVal bIgnoreExcluded As Boolean = True) As SystemEntity()

           ' Excluded and provisional systems are always left out. Systems are ordered by
           ' notation, then by suffix length, then by suffix, so "9" comes before "10". A Nothing
           ' suffix counts as length 0. Every system must have a PrimaryClassificationItem.
           Dim systems = (From e As SystemEntity In Me.ParentSpec.CacheAccessor.Read(Of SystemEntity)()
                               Where Not e.IsExcluded AndAlso Not e.IsProvisional AndAlso e.PrimaryClassificationItem.Notation.StartsWith(Me.Notation)
                               Select e Order By e.PrimaryClassificationItem.Notation, If(e.DisplaySuffix IsNot Nothing, e.DisplaySuffix.Length, 0), e.DisplaySuffix).ToArray()
           Return systems

       End Function

       <DebuggerBrowsable(DebuggerBrowsableState.Never)>
       <Obsolete("This property will be deprecated in v1.5.0 - Use GetWorksectionXML() method")>
       Public ReadOnly Property WorksectionXML As XDocument
           Get
               Return Me.GetWorksectionXML(False)
           End Get
       End Property


       ''' <summary>
       ''' Created for NBSCAD Schedules. Gets the revisable XML data for the schedule so the system or prelim data can be edited.
       ''' </summary>
       ''' <returns>XDocument</returns>
       ''' <remarks>Some items are hidden/not serialised to save performance, we then replaced them with the info we need. If you want to change the XML, don't do it here</remarks>
       Public Function GetWorksectionXML() As XDocument
           Return GetWorksectionXML(False)
       End Function

       <Obsolete("This property will be deprecated in v1.5.0 - Use GetWorksectionXMLForRevision() method")>
       <DebuggerBrowsable(DebuggerBrowsableState.Never)>
       Public ReadOnly Property WorksectionXMLForRevision As XDocument
           Get
               Return Me.GetWorksectionXML(True)
           End Get
       End Property


       ''' <summary>
       ''' Created for NBSCAD Schedules. Gets the revisable XML data for the schedule so the system or prelim data can be edited.
       ''' </summary>
       ''' <returns>XDocument</returns>
       ''' <remarks>Some items are hidden/not serialised to save performance, we then replaced them with the info we need. If you want to change the XML, don't do it here</remarks>
       Public Function GetWorksectionXMLForRevision() As XDocument
           Return GetWorksectionXML(True)
       End Function

       Private Function GetWorksectionXML(bIsRevision As Boolean) As XDocument
           Dim i As Integer = 0

           ' Any item not at Worksection level, including every non-CAWS item, gets a document
           ' holding only an empty QUAVOVEXPage element.
           If Not Me.CAWSNumberingLevel = enumCawsLevel.Worksection Then
               Dim blank() As Object = {New XElement("QUAVOVEXPage")}

               Return New XDocument(blank)

           End If

           Dim objEnts() As Entity = Me.GetEntities(Me.Notation)
           Dim lstValidateActions As New List(Of ValidateAction)
           If IncludeValidateInfo Then lstValidateActions = ValidateActionMinimiser.GetOutstandingValidateActionsForEntities(Me.ParentSpec, objEnts.ToList())

           Dim objEntitiesElement As New XElement("Ents")

           ' The sort keys are evaluated for every entity, so each must have a non-null
           ' DisplaySuffix, or its Length throws.
           For Each ent As Entity In objEnts.OrderBy(Function(e) e.SortPrelimNum).ThenBy(Function(e) e.DisplaySuffix.Length).ThenBy(Function(e) e.DisplaySuffix)
               Dim hashObj As New Hashtable
               i += 1
               hashObj("Index") = i
               ' Total is one more than the entity count, so the last Index posted is Total - 1.
               hashObj("Total") = objEnts.Count() + 1
               NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.LoadEditorProgress", Nothing, hashObj)

               If bIsRevision Then
                   objEntitiesElement.Add(ent.GetXMLForRevision())
               Else
                   ent.IncludeValidateInfo = IncludeValidateInfo
                   objEntitiesElement.Add(ent.GetXML())
               End If
           Next

           Dim objClassificationItem As XElement
           Dim objXml As New XDocument(New XDeclaration("1.0", "utf-8", Nothing), Nothing)

           Dim xnBlankPage As New XElement("QUAVOVEXPage")
           ' An empty xmlns is set on the page element so it carries no default namespace.
           xnBlankPage.Add(New XAttribute("xmlns", ""))

           'Setup the basic head of the file
           objClassificationItem = New XElement("PInf")
           ' Tpe is always WORKSECTION, prelims included.
           objClassificationItem.Add(New XElement("Tpe", "WORKSECTION"))
           objClassificationItem.Add(New XElement("ClsG", Me.CAWSNotation(enumCawsLevel.Group)))
           objClassificationItem.Add(New XElement("ClsSG", Me.CAWSNotation(enumCawsLevel.SubGroup)))
           objClassificationItem.Add(New XElement("ClsWS", Me.CAWSNotation(enumCawsLevel.Worksection)))
           objClassificationItem.Add(New XElement("Ttl", Me.Title))
           objClassificationItem.Add(New XElement("checkedOutUserId", Me.CheckedOutUserId))
           ' An item that is not checked out gets an empty string. Otherwise the time is written
           ' in the current culture's format.
           objClassificationItem.Add(New XElement("checkedOutTime", If(Me.CheckedOutTime Is Nothing, "", Me.CheckedOutTime.Value.ToString())))
           objClassificationItem.Add(New XElement("checkedOutMachine", Me.CheckedOutMachine))

           xnBlankPage.Add(objClassificationItem)
           xnBlankPage.Add(New XElement("Not", Me.Notation))
           xnBlankPage.Add(New XElement("CawsNot", Me.CAWSNotation))
           xnBlankPage.Add(New XElement("GncID", Me.GuidanceID))
           xnBlankPage.Add(objEntitiesElement)

           objXml.Add(xnBlankPage)


           Dim objDocument = objXml

           ' Prelim documents are regrouped after the XML is built. Top-level Ent elements that
           ' share a prelimCawsNot value are wrapped together in one AltEnts element.
           If Me.IsPrelim Then
               ' The list is copied with ToArray first because the loop moves Ent elements around
               ' the tree while iterating.
               For Each xItem In objDocument...<Ent>.ToArray()

                   'take only the first level system item from the prelim Alt
                   If Not (Me.Type = ClassificationItem.ClassificationItemType.PrelimContractCommon) Then
                       If String.IsNullOrEmpty(xItem.<alternativeNum>.Value) Then
                           Continue For
                       End If
                   End If

                   'This is a 2nd+ nested level alt
                   If xItem.Ancestors("AltEnts").FirstOrDefault() IsNot Nothing Then
                       Continue For
                   End If

                   Dim isExcluded As Boolean = True

                   'Need to get the classification item to ensure it is actually the prelim caws we want to edit
                   Dim tmpItemCawsNotation As String = xItem.<prelimCawsNot>.Value

                   Dim itemsByCawsNot() As XElement
                   If Me.Type = ClassificationItemType.PrelimContractSpecific Then
                       ' Each Ent must carry isUserClause as text CBool can parse, or the query
                       ' throws. User clauses, office master items and items without
                       ' createdDateQUAVOVEX are never grouped. Contract-specific groups are
                       ' ordered by alternativeNum, with unparsable values ordered as 0.
                       itemsByCawsNot = (From element In objDocument...<Ent>
                                         Where element.<prelimCawsNot>.Value = tmpItemCawsNotation AndAlso element.Ancestors().FirstOrDefault(Function(e) e.Name = "AltEnts") Is Nothing AndAlso Not CBool(element.<isUserClause>.Value) AndAlso
                                             String.IsNullOrEmpty(element.<OfficeMasterID>.Value) AndAlso Not String.IsNullOrEmpty(element.<createdDateQUAVOVEX>.Value)
                                         Order By If(Integer.TryParse(element.<alternativeNum>.Value, i), i, 0)).ToArray()
                   Else
                       itemsByCawsNot = (From element In objDocument...<Ent>
                                         Where element.<prelimCawsNot>.Value = tmpItemCawsNotation AndAlso element.Ancestors().FirstOrDefault(Function(e) e.Name = "AltEnts") Is Nothing AndAlso Not CBool(element.<isUserClause>.Value) AndAlso
                                             String.IsNullOrEmpty(element.<OfficeMasterID>.Value) AndAlso Not String.IsNullOrEmpty(element.<createdDateQUAVOVEX>.Value)).ToArray()
                   End If

                   ' A group is only made when at least two Ent elements match. A single match
                   ' stays where it is.
                   If itemsByCawsNot.Count > 1 Then
                       Dim groupElement As XElement = <AltEnts CNot=<%= tmpItemCawsNotation %>></AltEnts>

                       ' The AltEnts element is inserted before the first matching Ent so the
                       ' group keeps that element's place in the document.
                       itemsByCawsNot(0).AddBeforeSelf(groupElement)


                       For Each entXml As XElement In itemsByCawsNot
                           entXml.Remove()
                           groupElement.Add(entXml)

                           ' Each member must carry isExcluded as text CBool can parse.
                           If Not CBool(entXml.<isExcluded>.Value) Then isExcluded = False
                       Next

                       ' isx is True only when every member of the group is excluded. One
                       ' included member makes it False.
                       groupElement.SetAttributeValue("isx", isExcluded)
                   End If
               Next
           End If

           ' Validate information is added after the regrouping, so it sees the AltEnts
           ' structure.
           If IncludeValidateInfo Then

               If lstValidateActions.Count > 0 Then
                   ValidateActionMinimiser.AddValidateActionsXMLToSystemOrSection(objDocument, lstValidateActions)
               End If

               Dim intContractNumber As Integer = 0
               ' Only contract-specific prelims filter by contract. ContractNumber must then be a
               ' plain integer, or Int32.Parse throws. Common prelims and empty contract numbers
               ' pass 0, which turns the contract filter off.
               If Type = ClassificationItemType.PrelimContractSpecific AndAlso Not String.IsNullOrEmpty(ParentSpec.ContractNumber) Then
                   intContractNumber = Int32.Parse(ParentSpec.ContractNumber)
               End If

               Dim lstValidateAddedClauseInfo = GetPendingPrelimAddedClauseInfo(intContractNumber)
               If lstValidateAddedClauseInfo.Count > 0 Then
                   ValidateActionMinimiser.AddValidatePendingAddedClauseXML(objDocument, lstValidateAddedClauseInfo)
               End If

           End If

           Return objDocument

       End Function

#End Region

#Region "Checkout functionality for either a workection or a system within a classification item "

       ''' <summary>
       ''' After DoCheckout, the first item must implement IBinaryFileItem, or the casts throw. Its
       ''' machine, time and user are copied onto the item.
       ''' </summary>
       Public Shared Sub CheckoutWorkSection(ByRef itemTocheckout As ClassificationItem)
           Dim itemsToCheckout As New List(Of ICheckoutItem)
           Dim multiplayermanager As IMultiplayerManager = itemTocheckout.ParentSpec.MultiplayerManager

           itemsToCheckout.Add(multiplayermanager.CreateCheckoutItem(itemTocheckout.ClassificationItemID, itemTocheckout.Notation))

           multiplayermanager.DoCheckout(itemsToCheckout)

           itemTocheckout.CheckedOutMachine = CType(itemsToCheckout.First(), IBinaryFileItem).MachineName
           itemTocheckout.CheckedOutTime = itemsToCheckout.First().LastModified
           itemTocheckout.CheckedOutUserId = CType(itemsToCheckout.First(), IBinaryFileItem).User
       End Sub

       Public Sub Checkin()
           Dim items As New List(Of ICheckoutItem)

           items.Add(Me.ParentSpec.MultiplayerManager.CreateCheckoutItem(Me.ClassificationItemID, Me.Notation))

           ' The list is replaced with the check-in result, which must hold at least one
           ' IBinaryFileItem. An empty result makes the reads below throw.
           items = Me.ParentSpec.MultiplayerManager.DoCheckin(items.AsEnumerable()).ToList()
           Dim multiplayerItem = items.FirstOrDefault()

           Me.CheckedOutMachine = CType(multiplayerItem, IBinaryFileItem).MachineName
           Me.CheckedOutTime = multiplayerItem.LastModified
           Me.CheckedOutUserId = CType(multiplayerItem, IBinaryFileItem).User
           Me.CheckedOutLockCount = multiplayerItem.LockCount
       End Sub

#End Region

#Region "Helper Methods to determine if a specific worksection contains either a system or clause"

       Public Function HasSystems() As Boolean
           Dim objSysEnts = From c As SystemEntity In Me.ParentSpec.CacheAccessor.Read(Of SystemEntity)()
                            Where Not c.IsExcluded
           Return objSysEnts.Where(Function(e) e.PrimaryClassificationItem.Notation.StartsWith(Me.Notation)).Any()

       End Function

       ''' <summary>
       ''' A Nothing type list matches entities of any type. Every cached entity must have a
       ''' PrimaryClassificationItem.
       ''' </summary>
       Public Function HasClauses(ByVal objClauseTypes As Entity.enumEntityType()) As Boolean
           If objClauseTypes Is Nothing Then
               Return (From c As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)()
                       Where c.PrimaryClassificationItem.Notation.StartsWith(Me.Notation) AndAlso Not c.IsExcluded).Any()
           Else
               Return (From c As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)()
                       Where c.PrimaryClassificationItem.Notation.StartsWith(Me.Notation) AndAlso objClauseTypes.Contains(c.Type) AndAlso Not c.IsExcluded).Any()
           End If
       End Function

       <Obsolete("This property will be deprecated in v1.5.0 - use GetEditableWorksections() method")>
       <DebuggerBrowsable(DebuggerBrowsableState.Never)>
       Public ReadOnly Property HasEditableWorksections() As Boolean
           Get
               ' Length 8 matches notations of three two-character parts, such as "24_67_09".
               ' This item itself is counted when it matches.
               Return (From w As ClassificationItem In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)()
                       Where (w.Type = ClassificationItemType.PrelimContractSpecific Or w.Type = ClassificationItemType.PrelimContractCommon Or w.Type = ClassificationItemType.WorkSection) AndAlso
                           Not w.Excluded AndAlso w.Notation.StartsWith(Me.Notation) AndAlso
                           w.Notation.Length = 8).Any()
           End Get
       End Property

       Public Function GetEditableWorksections() As Boolean
           ' This returns True when at least one editable item exists below this notation. It
           ' uses the same rule as HasEditableWorksections.
           Return (From w As ClassificationItem In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)()
                   Where (w.Type = ClassificationItemType.PrelimContractSpecific Or w.Type = ClassificationItemType.PrelimContractCommon Or w.Type = ClassificationItemType.WorkSection) AndAlso
                       Not w.Excluded AndAlso w.Notation.StartsWith(Me.Notation) AndAlso
                       w.Notation.Length = 8).Any()
       End Function

       Public ReadOnly Property IsEditableWorksection() As Boolean
           Get
               ' This gives the same result as IsPrelimOrEditableWorksection. IsPrelim is the
               ' same test without WorkSection.
               Return (Me.Type = ClassificationItemType.PrelimContractCommon OrElse Me.Type = ClassificationItemType.PrelimContractSpecific) OrElse Me.Type = ClassificationItemType.WorkSection
           End Get
       End Property

       Public ReadOnly Property IsPrelim As Boolean
           Get
               Return (Me.Type = ClassificationItemType.PrelimContractCommon) OrElse (Me.Type = ClassificationItemType.PrelimContractSpecific)
           End Get
       End Property

       Public ReadOnly Property IsPrelimOrEditableWorksection() As Boolean
           Get
               Return (Me.Type = ClassificationItemType.PrelimContractCommon OrElse Me.Type = ClassificationItemType.PrelimContractSpecific) OrElse Me.Type = ClassificationItemType.WorkSection
           End Get
       End Property

#End Region

#Region "private methods used to build schedules for preliminary and system searches in NBSCAD"

       Private Function GetScheduleTableXML(objEntities As Entity(), objEntitiesElement As XElement) As XElement
           Dim usedBy As New List(Of XElement)
           ' Excluded entities are dropped from the Entities and UsedBy lists. An entity with no
           ' Ent element in objEntitiesElement is listed under Entities but adds nothing to
           ' UsedBy.
           Dim objEntitiesRange() As Entity = objEntities.Where(Function(x As Entity) Not x.IsExcluded).ToArray()
           Dim usedByElement As New List(Of XElement)
           For Each objEntity In objEntitiesRange
               usedByElement.Add(New XElement("EntitySuffix", New XAttribute("id", objEntity.EntityID), objEntity.Suffix))

               Dim strEntityID = objEntity.EntityID.ToString()
               Dim objXEntity = (From objEntry As XElement In objEntitiesElement...<Ent>
                                 Where objEntry.<ID>.Value = strEntityID).FirstOrDefault()

               If objXEntity Is Nothing Then Continue For

               objXEntity = (From objEntry As XElement In objXEntity.Descendants(XName.Get("PEnts"))
                             Select objEntry).FirstOrDefault()

               ' When the Ent has no PEnts descendant, Nothing is added to the list, and it
               ' produces no content in the UsedBy element.
               usedBy.Add(objXEntity)
           Next

           Dim objKeywordList As XElement = Me.GetScheduleKeywordList(objEntitiesRange, objEntitiesElement)

           ' sets system flag
           Dim isSystem As Boolean = objEntities.Any(Function(x As Entity) x.Type <> Entity.enumEntityType.SystemOutline)

           Return New XElement("Sched", New XAttribute("isSystem", Not isSystem), New XAttribute("ci", Me.Notation), New XElement("Entities", usedByElement), New XElement("UsedBy", usedBy), objKeywordList)

       End Function

       ''' <summary>
       ''' This builds the keyword tree and, for each unique keyword, one value element per entity
       ''' in entity order. Every Values list therefore has as many elements as there are entities.
       ''' An entity without that keyword contributes an empty Pr.
       ''' </summary>
       Private Function GetScheduleKeywordList(objEntities As Entity(), objEntitiesElement As XElement) As XElement

           Dim objUniqueKeywords = New Dictionary(Of String, Keyword)()
           Dim objKeywordValues = New Dictionary(Of String, List(Of XElement))()
           ' The Windows Forms TreeNode is used only as a general tree, with each Keyword held in
           ' Tag. It is never shown.
           Dim objRootNode = New TreeNode("ROOT")

           For Each entity In objEntities
               Me.GetUniqueKeywords(entity.GetFirstLevelKeywords(), objUniqueKeywords, objRootNode)
           Next

           For Each kvp As Keyword In objUniqueKeywords.Values
               For Each entity In objEntities
                   If Not objKeywordValues.ContainsKey(kvp.QUAVOVEXKeywordID) Then objKeywordValues.Add(kvp.QUAVOVEXKeywordID, New List(Of XElement)())

                   Dim xEnts = objKeywordValues(kvp.QUAVOVEXKeywordID)
                   Dim strEntityID = entity.EntityID.ToString()
                   ' First is used, not FirstOrDefault. Every entity passed in must have an Ent
                   ' element with a matching ID in objEntitiesElement, or
                   ' InvalidOperationException is thrown.
                   Dim objXEntity = (From x As XElement In objEntitiesElement...<Ent>
                                     Where x.<ID>.Value = strEntityID
                                     ).First()

                   Dim strQUAVOVEXKeywordID = kvp.QUAVOVEXKeywordID

                   Dim objXKeywordValue = (From x As XElement In objXEntity...<Pr>
                                     Where x.<quavovexKeywordID>.Value = strQUAVOVEXKeywordID
                                     Select x).FirstOrDefault()
                   If objXKeywordValue IsNot Nothing Then
                       ' This adds an entityID child to the Pr element inside objEntitiesElement
                       ' itself, so the entity XML passed in is changed by this call.
                       objXKeywordValue.Add(New XElement("entityID", New XElement("value", strEntityID)))
                       xEnts.Add(objXKeywordValue)
                   Else
                       xEnts.Add(New XElement("Pr"))
                   End If

               Next
           Next

           Dim objChildKeywords = New XElement(New XElement("Keywords", ""))
           Me.ParseKeywords(objRootNode, objChildKeywords, objKeywordValues)

           Return objChildKeywords
       End Function

       ''' <summary>
       ''' The first occurrence of a QUAVOVEXKeywordID wins. A keyword reached again under another
       ''' parent is not added a second time, so each ID appears once in the tree. This check also
       ''' stops the recursion if child keywords lead back to a keyword already visited.
       ''' </summary>
       Private Sub GetUniqueKeywords(objKeywords As Keyword(), objUniqueKeywords As Dictionary(Of String, Keyword), objParentNode As TreeNode)
           For Each objKeyword As Keyword In objKeywords
			If objUniqueKeywords.ContainsKey(objKeyword.QUAVOVEXKeywordID) Then
				Continue For
			End If
			objUniqueKeywords.Add(objKeyword.QUAVOVEXKeywordID, objKeyword)

               Dim objNode = New TreeNode()
               objNode.Tag = objKeyword
               objParentNode.Nodes.Add(objNode)

               Dim childKeywords As Keyword() = objKeyword.GetChildKeywords(False)
               If childKeywords.Count > 0 Then
                   Me.GetUniqueKeywords(childKeywords, objUniqueKeywords, objNode)
               End If
           Next

       End Sub

       ''' <summary>
       ''' The tree is written depth first. Each keyword's ChildKeywords element is fully built
       ''' before the keyword's own element, so the output nesting mirrors the tree built by
       ''' GetUniqueKeywords.
       ''' </summary>
       Private Sub ParseKeywords(objParentNode As TreeNode, ByRef objKeywords As XElement, objKeywordValues As Dictionary(Of String, List(Of XElement)))
           For Each objTreeNode As TreeNode In objParentNode.Nodes
               Dim objKeyword As Keyword = DirectCast(objTreeNode.Tag, Keyword)

               Dim objChildKeywords = New XElement(New XElement("ChildKeywords", ""))
               If objTreeNode.Nodes.Count > 0 Then
                   Me.ParseKeywords(objTreeNode, objChildKeywords, objKeywordValues)
               End If

               ' Parked and excluded start True and are cleared by any value whose element reads
               ' exactly "false". Empty Pr placeholders have neither element, so they never clear
               ' a flag. Example: values {isParked "true", isParked "false"} give isParked False.
               Dim bIsParked = True
               Dim bIsExcluded = True
               Dim bIsComponent = False

               ' Every node in the tree was registered in objUniqueKeywords, and the caller adds
               ' a value list for each of those. Without that, this lookup throws
               ' KeyNotFoundException.
               For Each objKeywordValue As XElement In objKeywordValues(objKeyword.QUAVOVEXKeywordID)
                   If objKeywordValue.@iscomp = "true" Then
                       bIsComponent = True
                   End If
                   If objKeywordValue.<isExcluded>.Value = "false" Then
                       bIsExcluded = False
                   End If
                   If objKeywordValue.<isParked>.Value = "false" Then
                       bIsParked = False
                   End If
                   ' The scan stops at the first value that clears either flag. Values after that
                   ' point can no longer set isComponent or clear the other flag, so the result
                   ' depends on the order of values, which is the entity order.
                   If bIsParked = False OrElse bIsExcluded = False Then
                       Exit For
                   End If
               Next

               Dim objKeywordElement As XElement = <Keyword id=<%= objKeyword.KeywordID %> quavovexKeywordID=<%= objKeyword.QUAVOVEXKeywordID %> isParked=<%= bIsParked %> isExcluded=<%= bIsExcluded %> isComponent=<%= bIsComponent %>>
                                                        <Name><%= objKeyword.KeywordName %></Name>
                                                        <Values><%= objKeywordValues(objKeyword.QUAVOVEXKeywordID) %></Values>
                                                        <%= objChildKeywords %>
                                                    </Keyword>

               objKeywords.Add(objKeywordElement)
           Next
       End Sub

#End Region

#Region "Core sorting and excluded handler methods"

       ''' <summary>
       ''' Null items and empty notations sort first and compare equal to each other. Other
       ''' notations use String.CompareTo, which follows culture rules.
       ''' </summary>
       Friend Shared Function CompareClassiciationItemsByNotation(x As ClassificationItem, y As ClassificationItem) As Integer
           If x Is Nothing OrElse String.IsNullOrEmpty(x.Notation) Then
               If y Is Nothing OrElse String.IsNullOrEmpty(y.Notation) Then
                   Return 0
               Else
                   Return -1
               End If
           Else
               If y Is Nothing OrElse String.IsNullOrEmpty(y.Notation) Then
                   Return 1
               Else
                   Return x.Notation.CompareTo(y.Notation)
               End If
           End If
       End Function
       ''' <summary>
       ''' Given a classification item this method will ensure any entities lying in this classification item branch have their excluded flag refreshed. This method should only be called when needed as it will require circa 5 sql queries to achieve the needed result.
       ''' </summary>
       Public Function RefreshExcludedFlag() As Boolean
           ' Entities are gathered before the flags are refreshed. Entity flags are refreshed
           ' only when this item is not excluded and the cache reports at least one changed item,
           ' and True is returned only in that case.
           Dim objEntitiesInBranch As List(Of Entity) = Me.ParentSpec.GetEntitiesByClassificationItemNotation(Me.Notation).ToList()

           If Me.IsExcluded = False AndAlso Me.ParentSpec.CacheAccessor.RefreshClassificationExcludedFlags(New List(Of ClassificationItem)({Me})).Any() Then
               Entity.RefreshExcludedFlags(objEntitiesInBranch, Me.ParentSpec)
               Return True
           End If

           Return False
       End Function

       ''' <summary>
       ''' Given one or many classification items this method will update their excluded flag to equal the excluded state of their ancestor classification items. Eg setting them to their correct state which should be the same as their ancestors. If you want the entities in the given branch to be updated then please call CacheAccessor.GetEntitiesByClassificationItemNotation and ensure the entities excluded flag is refreshed. 
       ''' </summary>
       Public Shared Function RefreshExcludedFlags(items As List(Of ClassificationItem), spec As Specification) As List(Of Guid)
           ' The returned IDs are those whose flag the cache changed. Entities under these items
           ' are not refreshed here.
           Return spec.CacheAccessor.RefreshClassificationExcludedFlags(items)
       End Function
#End Region

       <Obsolete("This needs refactoring for 1.5 - calls deprecated functionality", True)>
       Public Function GetLastValidateGuidanceDate(bIsPrelimWorksection As Boolean) As DateTime
           ' Marked obsolete as an error, so any call fails to compile. It returns
           ' DateTime.MinValue.
           Return Nothing
       End Function

	''' <summary>
	''' Determine if the classification item has an outstanding validate action of type add clause.
	''' </summary>
	''' <returns>Boolean</returns>
       Public Function HasOutstandingValidateActions() As Boolean

           Try

               ' This check changes the item. A WorkSection under "05" whose notation has one or
               ' two parts, such as "05" or "05_10", is reset to Normal through the Type setter,
               ' which raises a Type change notification. Split keeps empty parts here, so
               ' "05__10" counts as three parts.
               If Me.Type = ClassificationItemType.WorkSection AndAlso Me.Notation.StartsWith("05") Then
                   Dim arLevels As String() = Me.Notation.Split("_"c)
                   Dim contractNumberCount As Integer = arLevels.Count
                   If contractNumberCount = 1 OrElse contractNumberCount = 2 Then
                       Me.Type = ClassificationItemType.Normal
                   End If
               End If


               ' Prelims are checked through the specification with the contract number.
               ' Contract-specific prelims require ContractNumber to be an integer when it is
               ' set.
               If Me.Type = ClassificationItemType.PrelimContractCommon OrElse Me.Type = ClassificationItemType.PrelimContractSpecific Then
                   Dim intContractNumber As Integer = 0
                   If Me.Type = ClassificationItemType.PrelimContractSpecific AndAlso Not String.IsNullOrEmpty(Me.ParentSpec.ContractNumber) Then
                       intContractNumber = Int32.Parse(Me.ParentSpec.ContractNumber)
                   End If

                   Return Me.ParentSpec.PrelimWorksectionHasOutstandingValidateActions(Me.ClassificationItemID, intContractNumber)
               End If


               'Not interested in parked items
               Dim pollingID As Guid = Me.ParentSpec.GetIncompleteValidatePollingIDOrEmpty()
               ' Only incomplete, unparked actions whose parent notation starts with this
               ' notation count, and actions from the polling run returned above are skipped.
               ' Prefix matching means actions on descendant items count as well.
               Dim hasOutstandingAdds As Boolean = Aggregate va In Me.ParentSpec.CacheAccessor.Read(Of ValidateAction)() _
                                                   Where _
                                                       va.ParentSystemOrPrelimNotation.StartsWith(Me.Notation) AndAlso
                                                       Not va.IsParked AndAlso
                                                       va.ValidateGuidanceLink.ValidatePollingID <> pollingID AndAlso
                                                       va.ActionStatus = ValidateAction.ValidateActionStatus.Incomplete _
                                                   Into Any()

               Return hasOutstandingAdds

           Catch ex As Exception
               Throw

           End Try

       End Function

	''' <summary>
	''' Re: Helps in determining if the address of the destination classification item of a clause added
	''' <para>is the same as the prelim. if not then show them the add clause dialog once the specification</para>
	''' <para> is finished loading.</para> 
	''' </summary>
	''' <returns>An list of contain, source, office master guid's and the destination's notation</returns>
       Public Function GetPendingPrelimAddedClauseInfo(Optional ByVal contractNumber As Integer = 0) As List(Of ValidateAddedClauseWrapper)
           Try
               Dim lstAddedClauseInfo As New List(Of ValidateAddedClauseWrapper)
               ' Only incomplete add-clause actions whose parent is exactly this item are read.
               ' Descendant items are not included.
               Dim lstIncompleteActionInfoItems As IEnumerable(Of ValidateAction) = From va In Me.ParentSpec.CacheAccessor.Read(Of ValidateAction)()
                                                                                    Where _
                                                                                        va.ParentSystemOrPrelimID = Me.ClassificationItemID AndAlso
                                                                                        va.ValidateGuidanceLink.ValidateFlagType = quavovexVFAddClause AndAlso
                                                                                        va.ActionStatus = ValidateAction.ValidateActionStatus.Incomplete _
                                                                                    Select va


               For Each addAction In lstIncompleteActionInfoItems

                   If Not String.IsNullOrEmpty(addAction.AdditionalInfo) Then

                       ' AdditionalInfo must be well-formed XML with a SourceID holding a valid
                       ' GUID, or Parse throws and the exception propagates. Actions with no
                       ' AdditionalInfo are skipped.
                       Dim additionalInfo As XElement = XElement.Parse(addAction.AdditionalInfo)
                       Dim vaInfo As New ValidateAddedClauseWrapper

                       vaInfo.Notation = additionalInfo.<Notation>.Value
                       vaInfo.SourceID = Guid.Parse(additionalInfo.<SourceID>.Value)
                       vaInfo.Title = additionalInfo.<Title>.Value
                       vaInfo.Source = CType(addAction.ValidateGuidanceLink.SourceType, ValidateResultWrapper.SourceType)
                       vaInfo.ParentSystemOrPrelimID = addAction.ParentSystemOrPrelimID.GetValueOrDefault()

                       Dim contract = 0
                       If additionalInfo.Element(XName.Get("Contracts")) IsNot Nothing Then
                           For Each el As XElement In additionalInfo.Elements(XName.Get("Contracts")).Elements(XName.Get("Contract"))
                               ' Contract values that are not integers, or that are negative, are
                               ' dropped.
                               If Integer.TryParse(el.Value, contract) AndAlso contract >= 0 Then vaInfo.ContractNumbers.Add(Int32.Parse(el.Value))
                           Next
                       End If

                       ' The contract filter applies only when a positive contract number is
                       ' given and the action lists contracts. Example: contract 3 with Contracts
                       ' {1, 2} is skipped; contract 3 with no Contracts element is kept.
                       If contractNumber > 0 And vaInfo.ContractNumbers.Count > 0 Then
                           If Not vaInfo.ContractNumbers.Contains(contractNumber) Then
                               Continue For
                           End If
                       End If


                       lstAddedClauseInfo.Add(vaInfo)
                   End If
               Next
               Return lstAddedClauseInfo

           Catch ex As Exception
               Throw

           End Try

       End Function


	''' <summary>
	''' Accept the clause being added by switching off the pending flag for all the actions whereby the classification item has been replicated into different prelim/system 
	''' </summary>
	''' <param name="strClauseSourceOrOfficeMasterID"></param>
	''' <param name="strClauseNotation"></param>
       Public Sub AcceptClauseAdd(strClauseSourceOrOfficeMasterID As String, strClauseNotation As String, isStructural As Boolean)

           Try
               ' The id must be a valid GUID string. Otherwise Guid.Parse throws before any
               ' action is marked or any save is queued.
               ValidateActionHelper.CurrentActionHelper().MarkAllItemsAsAccepted(isStructural, New List(Of Guid) From {Guid.Parse(strClauseSourceOrOfficeMasterID)})

               ' CreatedDate is set to Now and then back to its old value. Each assignment raises
               ' a CreatedDate change notification, but the date stored afterwards is the same as
               ' before.
               Dim dateCreated = Me.CreatedDate
               Me.CreatedDate = DateTime.Now
               ' Set this back for when loading the system in a moment, so the date remains
               ' the same if it is loaded from disk at a later date.
               Me.CreatedDate = dateCreated

               ' Structural accepts go to the structural save queue with no editor IDs. Editor
               ' accepts go to the editor queue for this item only.
               If isStructural Then
                   Me.Update(Nothing, SaveListItemType.Structural)
               Else
                   Me.Update(New List(Of System.Guid) From {Me.ClassificationItemID}, SaveListItemType.Editor)
               End If

               If Not ValidateActionHelper.CurrentActionHelper().SuppressNotificationToUI Then
                   Dim objHash = New Hashtable
                   objHash.Add("Specification", Me.m_objParentSpec)

                   'if failed to updated in db, then root cause has already been logged and the excpetion thrown and handled in the caller
                   'should the caller handle it - then the method will name a false positive add
                   With ValidateActionHelper.CurrentActionHelper
                       ' The notification is posted only when the helper's current ItemID is this
                       ' item and it reports a successful database update. Both conditions are
                       ' evaluated because And does not short-circuit.
                       If .ItemID = Me.ClassificationItemID And .SuccessfullyUpdatedInDB Then NotificationCentre.DefaultCentre.PostNotification("Validate.Accepted", Me, objHash)
                   End With
               End If

           Catch ex As Exception
               Throw

           End Try

       End Sub


	''' <summary>
	''' Re-written the routine.  It now only has to delete itself, of which the routine will spider down the specification structure to remove the child items.
	''' </summary>
	''' <param name="strClauseSourceOrOfficeMasterID"></param>
	''' <remarks>The last part to remove an added clause is recognition - however this is out of the domain of this object</remarks>
       Public Sub RejectClauseAdd(strClauseSourceOrOfficeMasterID As String, strClauseNotation As String)

           Try
               ' Rejects always pass False to the helper and always save through the editor queue
               ' with this item's ID.
               ValidateActionHelper.CurrentActionHelper().MarkAllItemsAsRejected(False, New List(Of Guid) From {Guid.Parse(strClauseSourceOrOfficeMasterID)})

               Dim dateCreated = Me.CreatedDate
               Me.CreatedDate = DateTime.Now
               ' Set this back for when loading the system in a moment, so the date remains
               ' the same if it is loaded from disk at a later date.
               Me.CreatedDate = dateCreated
               Me.Update(New List(Of System.Guid) From {Me.ClassificationItemID}, SaveListItemType.Editor)

               If Not ValidateActionHelper.CurrentActionHelper().SuppressNotificationToUI Then
                   Dim objHash = New Hashtable
                   objHash.Add("Specification", Me.m_objParentSpec)

                   'if failed to updated in db, then root cause has already been logged and the excpetion thrown and handled in the caller
                   'should the caller handle it - then the method will name a false positive add
                   With ValidateActionHelper.CurrentActionHelper
                       ' As with accepting, Validate.Rejected is posted only for this item, only
                       ' after a successful database update, and only when UI notifications are
                       ' not suppressed.
                       If .ItemID = Me.ClassificationItemID And .SuccessfullyUpdatedInDB Then NotificationCentre.DefaultCentre.PostNotification("Validate.Rejected", Me, objHash)
                   End With

               End If

           Catch ex As Exception
               Throw

           End Try

       End Sub

   End Class
