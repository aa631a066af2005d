' Holds a cost tracking spreadsheet made of priced items, numbered progress periods and cumulative
' costs to date, and works out tender, contract and per-period payment figures from them. The
' priced items are constructions (including the special prelims "00" and provisional sums "PS"
' entries), variations and additional payments. Progress details tie these together: each one is
' found by the item key, an underscore and the period key. Setters, readers, removal and the XML
' writer all depend on that one key scheme. XmlSerializer saves and loads the object through
' WriteXml (ReturnXML builds a Schedule document by hand) and ReadXml (PopulateFromXML rebuilds
' the collections from it). The payment for a period is the difference between the cumulative
' totals of consecutive periods, so period keys are expected to be the numbers 1, 2, 3 and so on.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Text
''' <summary>
''' Implements IXmlSerializable so that XmlSerializer writes and reads the hand-built Schedule
''' layout instead of reflecting over the public properties.
''' </summary>
<Serializable()> Public Class CostTrackingSpreadSheet
    Implements System.Xml.Serialization.IXmlSerializable

#Region "Members & Properties"
    ''' <summary>
    ''' May stay empty. The Title getter substitutes a default, but ReturnXML writes this raw field,
    ''' so the default text is never persisted.
    ''' </summary>
    Private m_strTitle As String
    ''' <summary>
    ''' Persisted by enum member name through ToString and read back with Enum.Parse.
    ''' </summary>
    Private m_enCurrency As QUAVOVEXCurrencyValue
    Private m_strCurrency As String
    Private m_strFileName As String

    ''' <summary>
    ''' Holds ordinary constructions plus the prelims item keyed "00" and the provisional sums item
    ''' keyed "PS". Counting, tender-sum and XML code tell them apart by those two Index values.
    ''' </summary>
    Private m_colConstructions As quavovexList(Of Construction)
    Private m_colVariations As quavovexList(Of Variation)
    Private m_colProgressPeriods As quavovexList(Of ProgressPeriod)
    ''' <summary>
    ''' One entry per item per progress period. It carries a cumulative cost to date and a complete
    ''' flag, and is looked up by item key &amp; "_" &amp; period key, for example "12_3". The key
    ''' holds no item type.
    ''' </summary>
    Private m_colProgressDetails As quavovexList(Of ProgressDetail)
    ''' <summary>
    ''' Additional payments reuse the Construction type. Their Index takes the form "pay" plus five
    ''' digits, such as "pay00003".
    ''' </summary>
    Private m_colAdditionalPayments As quavovexList(Of Construction)

    ''' <summary>
    ''' Added to the tender sum on its own. ReturnTenderSum skips the "PS" item's AgreedCost and
    ''' uses this value instead.
    ''' </summary>
    Private m_dblProvisionalSumsContractCost As Double
    ''' <summary>
    ''' A whole-number percentage: 5 means 5% is held back from amounts due in ReturnXML.
    ''' </summary>
    Private m_dblPercentageRetention As Double

    Private m_strCAJobDataFileLocation As String
    Private m_strOriginalSchedulerFileLocation As String
    Private m_strCAProjectName As String
    Private m_boolIsDirty As Boolean
    ''' <summary>
    ''' Defaults to False. PopulateFromXML overwrites it only when the loaded Schedule element
    ''' carries the attribute.
    ''' </summary>
    Private m_isSpecifierSpreadSheet As Boolean = False
#End Region
    ''' <summary>
    ''' Maps each listed currency to its symbol. Any other value gives Nothing, which
    ''' ReturnFormatedNumberForPrinting concatenates as an empty prefix, leaving a bare number.
    ''' </summary>
    Public Shared Function ReturnCurrencySymbol(ByVal value As QUAVOVEXCurrencyValue) As String

        Select Case value
            Case QUAVOVEXCurrencyValue.GPB
                Return "£"
            Case QUAVOVEXCurrencyValue.Euros
                Return "€"
            Case QUAVOVEXCurrencyValue.USD
                Return "$"
            Case QUAVOVEXCurrencyValue.Rand
                Return "R"
            Case Else
                Return Nothing
        End Select

    End Function

#Region "Constructor"
    ''' <summary>
    ''' Every collection is created up front because PopulateFromXML adds straight into them. It
    ''' never creates or clears them itself.
    ''' </summary>
    Public Sub New()
        m_colConstructions = New quavovexList(Of Construction)
        m_colVariations = New quavovexList(Of Variation)
        m_colProgressPeriods = New quavovexList(Of ProgressPeriod)
        m_colProgressDetails = New quavovexList(Of ProgressDetail)
        m_colAdditionalPayments = New quavovexList(Of Construction)
    End Sub
#End Region

#Region "Properties"

    Public Property FileName() As String
        Get
            Return m_strFileName
        End Get
        Set(ByVal value As String)
            m_strFileName = value
        End Set
    End Property

    ''' <summary>
    ''' An unset or empty title reads as "New Spreadsheet". Only what was explicitly set is saved.
    ''' </summary>
    Public Property Title() As String
        Get
            If String.IsNullOrEmpty(m_strTitle) Then
                Return "New Spreadsheet"
            Else
                Return m_strTitle
            End If
        End Get
        Set(ByVal value As String)
            m_strTitle = value
        End Set
    End Property

    Public Property QUAVOVEXCurrency() As QUAVOVEXCurrencyValue
        Get
            Return m_enCurrency
        End Get
        Set(ByVal value As QUAVOVEXCurrencyValue)
            m_enCurrency = value
        End Set
    End Property

    ''' <summary>
    ''' Returns only the symbol from ReturnCurrencySymbol, so it is Nothing for any currency that
    ''' has no case there.
    ''' </summary>
    Public ReadOnly Property NBSCurrencyString() As String
        Get
            Return ReturnCurrencySymbol(m_enCurrency)
        End Get
    End Property

    Public Property ProvisionalSumsContractCost() As Double
        Get
            Return m_dblProvisionalSumsContractCost
        End Get
        Set(ByVal value As Double)
            m_dblProvisionalSumsContractCost = value
        End Set
    End Property

    Public Property PercentageRetention() As Double
        Get
            Return m_dblPercentageRetention
        End Get
        Set(ByVal value As Double)
            m_dblPercentageRetention = value
        End Set
    End Property

    Public Property CAJobDataFileLocation() As String
        Get
            Return m_strCAJobDataFileLocation
        End Get
        Set(ByVal value As String)
            m_strCAJobDataFileLocation = value
        End Set
    End Property

    Public Property OriginalSchedulerFileLocation() As String
        Get
            Return m_strOriginalSchedulerFileLocation
        End Get
        Set(ByVal value As String)
            m_strOriginalSchedulerFileLocation = value
        End Set
    End Property

    Public Property CAProjectName() As String
        Get
            Return m_strCAProjectName
        End Get
        Set(ByVal value As String)
            m_strCAProjectName = value
        End Set
    End Property

    ''' <summary>
    ''' The setter swaps the whole list. Every calculation method reads the field afresh, so it sees
    ''' the replacement at once.
    ''' </summary>
    Public Property Constructions() As quavovexList(Of Construction)
        Get
            Return m_colConstructions
        End Get
        Set(ByVal value As quavovexList(Of Construction))
            m_colConstructions = value
        End Set
    End Property

    Public Property Variations() As quavovexList(Of Variation)
        Get
            Return m_colVariations
        End Get
        Set(ByVal value As quavovexList(Of Variation))
            m_colVariations = value
        End Set
    End Property

    Public Property ProgressPeriods() As quavovexList(Of ProgressPeriod)
        Get
            Return m_colProgressPeriods
        End Get
        Set(ByVal value As quavovexList(Of ProgressPeriod))
            m_colProgressPeriods = value
        End Set
    End Property

    Public Property ProgressDetails() As quavovexList(Of ProgressDetail)
        Get
            Return m_colProgressDetails
        End Get
        Set(ByVal value As quavovexList(Of ProgressDetail))
            m_colProgressDetails = value
        End Set
    End Property

    Public Property AdditionalPayments() As QUAVOVEXList(Of Construction)
        Get
            Return m_colAdditionalPayments
        End Get
        Set(ByVal value As QUAVOVEXList(Of Construction))
            m_colAdditionalPayments = value
        End Set
    End Property
    ' determines is this is a spreadsheet for an PPM user - the specifier not the contractor
    ' as some functions are dis-enabled
    Public Property isSpecifierSpreadSheet() As Boolean
        Get
            Return m_isSpecifierSpreadSheet
        End Get
        Set(ByVal value As Boolean)
            m_isSpecifierSpreadSheet = value
        End Set
    End Property
    ''' <summary>
    ''' Counts only ordinary constructions. With items "00", "PS", "1" and "2" the result is 2.
    ''' </summary>
    Public ReadOnly Property GetNumberOfConstructionItems() As Integer
        Get
            Dim counter As Integer = 0
            For Each c As Construction In m_colConstructions
                If c.Index <> "00" And c.Index <> "PS" Then
                    counter = counter + 1
                End If
            Next
            Return counter
        End Get
    End Property
#End Region

#Region "Return Functions"
    ''' <summary>
    ''' The tender sum plus every variation's and every additional payment's agreed cost. With a
    ''' tender sum of 8750, variations of 500 and -200 and one payment of 300, the result is 9350.
    ''' Negative variations reduce it.
    ''' </summary>
    Public Function ReturnContractSum() As Double
        Dim total As Double = ReturnTenderSum()

        For Each variation As Variation In m_colVariations
            total = total + variation.AgreedCost
        Next

        For Each addpayment As Construction In m_colAdditionalPayments
            total = total + addpayment.AgreedCost
        Next

        Return total
    End Function

    ''' <summary>
    ''' Sums every construction except "PS", which includes prelims "00", then adds the separate
    ''' provisional sums figure. Items 00=1000, 1=5000, 2=2000 and PS=800, with a provisional sums
    ''' cost of 750, give 8750.
    ''' </summary>
    Public Function ReturnTenderSum() As Double
        Dim total As Double = 0
        ' total non prov sum constructions then add the provisional sums contract cost
        For Each construction As Construction In m_colConstructions
            If construction.Index <> "PS" Then
                total = total + construction.AgreedCost
            End If
        Next
        total = total + m_dblProvisionalSumsContractCost
        Return total

    End Function

    ''' <summary>
    ''' Records the cumulative cost to date for one item in one period. It checks that the item and
    ''' period exist, then updates the matching progress detail or creates one. Any failed check
    ''' throws before anything is changed.
    ''' </summary>
    Public Sub SetItemCostToDate(ByVal itemType As SchedulerPriceableItemType, ByVal itemKey As String, ByVal progPeriodKey As String, ByVal paymentToDate As Double)
        ' check that the item exists
        Select Case itemType
            Case SchedulerPriceableItemType.Construction
                ' A Nothing result from Item is treated as "no item with this key". Validation
                ' goes through the collection matching itemType, but the stored detail key does
                ' not record the type.
                If m_colConstructions.Item(itemKey) Is Nothing Then Throw New Exception("Illegal construction ID")
            Case SchedulerPriceableItemType.Variation
                If m_colVariations.Item(itemKey) Is Nothing Then Throw New Exception("Illegal variation ID")
            Case SchedulerPriceableItemType.AdditionalPayment
                ' Additional payments are held as Construction objects, so this shares its message
                ' text with the construction check.
                If m_colAdditionalPayments.Item(itemKey) Is Nothing Then Throw New Exception("Illegal construction ID")
            Case Else
                Throw New Exception("Illegal item type")
        End Select

        ' check that the progress period has been inputed
        If m_colProgressPeriods.Item(progPeriodKey) Is Nothing Then Throw New Exception("Illegal progress payment ID")

        ' does the progress detail already exist - if so update
        Dim oldProgDetail As ProgressDetail
        ' The same composite key is used by every reader. Item "12" in period "3" is stored under
        ' "12_3".
        oldProgDetail = m_colProgressDetails.Item(itemKey & "_" & progPeriodKey)

        ' An existing detail is updated in place, so each item and period pair keeps only one
        ' entry. Its ItemComplete flag is left untouched.
        If oldProgDetail IsNot Nothing Then
            oldProgDetail.CostToDate = paymentToDate
            Return
        End If
        ' The new detail carries the item and period keys whose underscore join the lookups above
        ' use. If they differed, later reads would not find it.
        Dim progDetail As New ProgressDetail
        progDetail.ItemType = itemType
        progDetail.PriceableItemKey = itemKey
        progDetail.ProgressPeriodKey = progPeriodKey
        progDetail.CostToDate = paymentToDate
        m_colProgressDetails.Add(progDetail)
        Return
    End Sub

    ''' <summary>
    ''' Sets the complete flag for a construction with no price. It is the counterpart of
    ''' SetItemCostToDate for items whose progress is tracked as done or not done, not by cost.
    ''' </summary>
    Public Sub SetUnpricedConstructionComplete(ByVal itemKey As String, ByVal ProgPeriodKey As String, ByVal status As Boolean)

        ' check that the construction exists
        Dim construction As Construction
        construction = m_colConstructions.Item(itemKey)
        If construction IsNot Nothing Then
            ' Only constructions whose AgreedCost is exactly 0 qualify. A priced construction
            ' throws, because its completeness comes from cost to date instead.
            If construction.AgreedCost <> 0 Then
                Throw New Exception("Not an unpriced construction")
            End If
        Else
            Throw New Exception("Illegal construction ID")
        End If

        ' check that the progress period has been  inputed
        If m_colProgressPeriods.Item(ProgPeriodKey) Is Nothing Then Throw New Exception("Illegal progress payment ID")

        ' does the progress detail already exist - if so update
        Dim progDetail As ProgressDetail
        progDetail = m_colProgressDetails.Item(itemKey & "_" & ProgPeriodKey)

        If progDetail IsNot Nothing Then
            progDetail.ItemComplete = status
            Return
        End If

        ' The new detail gets a cost to date of 0, so unpriced items add nothing to period totals
        ' in ReturnTotalCostForWorkCompleted.
        progDetail = New ProgressDetail
        progDetail.ItemType = SchedulerPriceableItemType.Construction
        progDetail.PriceableItemKey = itemKey
        progDetail.ProgressPeriodKey = ProgPeriodKey
        progDetail.CostToDate = 0
        progDetail.ItemComplete = status

        m_colProgressDetails.Add(progDetail)

    End Sub

    ''' <summary>
    ''' Removes the item from the collection for its type, then deletes its progress details in
    ''' every period so that no orphaned costs stay in the period totals.
    ''' </summary>
    Public Sub RemoveItem(ByVal itemType As SchedulerPriceableItemType, ByVal itemKey As String)
        ' A null or empty key does nothing. Otherwise the loop below would build keys such as
        ' "_1".
        If String.IsNullOrEmpty(itemKey) Then
            Return
        End If
        ' An itemType with no case removes nothing here, but the loop below still clears progress
        ' details stored under itemKey.
        Select Case itemType
            Case SchedulerPriceableItemType.Construction
                If Not Constructions.Item(itemKey) Is Nothing Then
                    Constructions.Remove(itemKey)
                End If
            Case SchedulerPriceableItemType.Variation
                If Not Variations.Item(itemKey) Is Nothing Then
                    Variations.Remove(itemKey)
                End If
            Case SchedulerPriceableItemType.AdditionalPayment
                If Not AdditionalPayments.Item(itemKey) Is Nothing Then
                    AdditionalPayments.Remove(itemKey)
                End If
        End Select

        ' now remove any progress details for this construction
        Dim itemProgDeetsKey As String = Nothing
        ' Walks every known period and deletes "itemKey_periodIndex" if present. The key has no
        ' item type, so a detail stored under the same key for another type would go too.
        For Each progPeriod As ProgressPeriod In ProgressPeriods
            itemProgDeetsKey = itemKey & "_" & progPeriod.Index
            If Not ProgressDetails.Item(itemProgDeetsKey) Is Nothing Then
                ProgressDetails.Remove(itemProgDeetsKey)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the percentage of agreed cost reached by the cumulative cost to date. The two ByRef
    ''' flags report whether a progress detail exists and whether cost has reached the agreed cost.
    ''' </summary>
    Public Function ReturnItemPercentageComplete(ByVal itemType As SchedulerPriceableItemType, ByVal itemKey As String, ByVal progPeriodKey As String, Optional ByRef boolExists As Boolean = Nothing, Optional ByRef isComplete As Boolean = Nothing) As Double


        Dim progDetail As ProgressDetail
        progDetail = m_colProgressDetails.Item(itemKey & "_" & progPeriodKey)

        If progDetail IsNot Nothing Then
            boolExists = True
            Dim cost As Double = progDetail.CostToDate
            Dim agreedCost As Double
            Select Case itemType
                Case SchedulerPriceableItemType.Construction
                    agreedCost = m_colConstructions.Item(itemKey).AgreedCost
                Case SchedulerPriceableItemType.Variation
                    agreedCost = m_colVariations.Item(itemKey).AgreedCost
                Case SchedulerPriceableItemType.AdditionalPayment
                    agreedCost = m_colAdditionalPayments.Item(itemKey).AgreedCost
            End Select

            ' With no price, the answer is 100 or 0 from the stored complete flag. isComplete is
            ' not touched on this path.
            If agreedCost = 0 Then
                ' unpriced construction then just return the complete status
                If progDetail.ItemComplete Then
                    Return 100
                Else
                    Return 0
                End If
            End If
            ' isComplete is only ever set to True, never to False. Callers must reset it before
            ' each call, as ReturnXML does in each period loop.
            If cost >= agreedCost Then
                isComplete = True
            End If
            ' Format rounds to two decimals as a string, which is converted back to Double on
            ' return. A cost of 333 against 1000 gives 33.3.
            Return Format(((cost / agreedCost) * 100), "0.00")
        Else
            ' No detail means 0% and boolExists False. isComplete keeps whatever the caller passed
            ' in.
            boolExists = False
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns the stored cumulative cost to date for the item in that period. A missing detail
    ''' yields 0 with boolExists False, so totals can add it without checking.
    ''' </summary>
    Public Function ReturnItemCostToDate(ByVal itemKey As String, ByVal progPeriodKey As String, Optional ByRef boolExists As Boolean = Nothing) As Double

        Dim progDetail As ProgressDetail
        progDetail = m_colProgressDetails.Item(itemKey & "_" & progPeriodKey)

        If progDetail IsNot Nothing Then
            boolExists = True
            Return progDetail.CostToDate
        Else
            boolExists = False
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Reads the done flag for an unpriced item. A missing detail counts as not complete.
    ''' </summary>
    Public Function ReturnIsUnpricedConstructionComplete(ByVal itemKey As String, ByVal progPeriodKey As String, Optional ByRef boolExists As Boolean = Nothing) As Boolean

        Dim progDetail As ProgressDetail
        progDetail = m_colProgressDetails.Item(itemKey & "_" & progPeriodKey)

        If progDetail IsNot Nothing Then
            boolExists = True
            Return progDetail.ItemComplete
        Else
            boolExists = False
            Return False
        End If

    End Function
#End Region

#Region "Build / Save / Load / XML"
    ''' <summary>
    ''' Serializes the spreadsheet to XML through WriteXml and writes it to strLocation, or to the
    ''' sheet's FileName when no location is given. Failures are shown to the user, not thrown.
    ''' </summary>
    Public Shared Sub SaveToDisk(ByVal objSchedule As CostTrackingSpreadSheet, Optional ByVal strLocation As String = Nothing)
        Dim fs As FileStream = Nothing
        Dim w As XmlTextWriter = Nothing
        Try
            Dim s As New System.Xml.Serialization.XmlSerializer(GetType(CostTrackingSpreadSheet))
            ' With no location, FileName must already be set. Otherwise opening the stream fails
            ' and the error message names an empty path.
            If strLocation Is Nothing Then
                strLocation = objSchedule.FileName
            Else
                ' FileName takes the new location before the file is opened, so it keeps that path
                ' even if the write then fails.
                objSchedule.FileName = strLocation
            End If
            ' FileMode.Create truncates any existing file, so a failed write can leave a partial
            ' file at this path.
            fs = New FileStream(strLocation, FileMode.Create)
            ' The writer uses the 1252 code page encoding, and the document's encoding declaration
            ' follows it.
            w = New XmlTextWriter(fs, System.Text.Encoding.GetEncoding(1252))
            w.Formatting = Formatting.Indented
            ' XmlSerializer sees IXmlSerializable and calls WriteXml, which writes the document
            ' from ReturnXML inside its own wrapper element.
            s.Serialize(w, objSchedule)
        Catch ex As Exception
            ' The exception is not rethrown, so a caller cannot tell a failed save from a
            ' successful one.
            MessageBox.Show("Error saving the file:" & vbNewLine & strLocation & vbNewLine & vbNewLine & "Please check the file permissions.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The writer is flushed and closed before the stream, so buffered text reaches the
            ' file before the stream closes.
            If w IsNot Nothing Then
                w.Flush()
                w.Close()
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes a spreadsheet from the file through ReadXml. It returns Nothing on any failure,
    ''' such as a missing file, bad XML or a failure inside the serializer, so callers must check
    ''' the result.
    ''' </summary>
    Public Shared Function LoadFromDisk(ByVal filename As String) As CostTrackingSpreadSheet
        Dim s As New System.Xml.Serialization.XmlSerializer(GetType(CostTrackingSpreadSheet))
        Dim fs As FileStream = Nothing
        Dim objSchedule As CostTrackingSpreadSheet = Nothing
        Try
            Dim reader As XmlTextReader
            fs = New FileStream(filename, FileMode.Open, FileAccess.Read)
            reader = New XmlTextReader(fs)
            ' Documents containing a DTD are refused. The exception this raises is caught below
            ' and the method returns Nothing.
            reader.DtdProcessing = DtdProcessing.Prohibit
            ' The serializer creates the object with the parameterless constructor and then calls
            ' ReadXml, which hands the element to PopulateFromXML.
            objSchedule = CType(s.Deserialize(reader), CostTrackingSpreadSheet)
            fs.Flush()
            fs.Close()
            fs.Dispose()
            GC.Collect()
        Catch ex As Exception
            ' Only the stream is released on failure. objSchedule is still Nothing here unless the
            ' failure came after deserialization.
            If fs IsNot Nothing Then fs.Dispose()
        End Try
        Return objSchedule
    End Function

    ''' <summary>
    ''' Fills objSchedule from the first Schedule element in this order: header attributes, prelims,
    ''' provisional sums, constructions, variations, additional payments, then progress periods. It
    ''' adds to the existing collections without clearing them. Any exception is swallowed, leaving
    ''' whatever was read up to that point.
    ''' </summary>
    Public Shared Sub PopulateFromXML(ByRef objSchedule As CostTrackingSpreadSheet, ByVal xmlScheduleOfWork As XmlDocument)
        Dim xmlNode As XmlElement
        Try
            ' The element is searched for by tag name, not taken as the document root. When called
            ' from ReadXml, Schedule sits inside the serializer's wrapper element.
            xmlNode = CType(xmlScheduleOfWork.GetElementsByTagName("Schedule").Item(0), Xml.XmlElement)
            If xmlScheduleOfWork Is Nothing Then
                Exit Sub
            End If
            If xmlNode Is Nothing Then
                Exit Sub
            End If
            With xmlNode
                objSchedule.Title = .GetAttribute("title")
                ' The currency is parsed by member name, as ReturnXML writes it. An unknown name
                ' throws, which stops the load with only the title set.
                objSchedule.QUAVOVEXCurrency = CType([Enum].Parse(GetType(QUAVOVEXCurrencyValue), .GetAttribute("currency")), QUAVOVEXCurrencyValue)
                ' Reads values written with thousands separators by ReturnFormatedNumberAsString.
                ' Double.Parse's default styles accept the grouping character, for example
                ' "1,234.00".
                objSchedule.ProvisionalSumsContractCost = Double.Parse(.GetAttribute("provSumsCosts"))
                objSchedule.PercentageRetention = Double.Parse(.GetAttribute("retentionPer"))

                ' Path attributes are stored exactly as written, in the doubled-backslash form
                ' ReturnXML produced. The DoubleSlash helpers recognise that form and do not
                ' double it again on the next save.
                objSchedule.m_strCAJobDataFileLocation = .GetAttribute("caProjectLocation")
                objSchedule.m_strCAProjectName = .GetAttribute("caProjectName")
                objSchedule.m_strOriginalSchedulerFileLocation = .GetAttribute("scheduleOfWorkLocation")
                ' Checked with GetNamedItem because GetAttribute returns an empty string for a
                ' missing attribute, and CBool would fail on that.
                If Not (xmlNode.Attributes.GetNamedItem("isSpecifierSpreadSheet")) Is Nothing Then
                    objSchedule.m_isSpecifierSpreadSheet = CBool(.GetAttribute("isSpecifierSpreadSheet"))
                End If
            End With

            Dim xmlNodeItem As XmlElement
            Dim xmlElNodeList As XmlElement
            Dim xmlNodeList As XmlElement
            Dim itemElement As XmlElement
            Dim pdElement As XmlElement

            ' ============== PRELIMS 
            Dim objConstruction As Construction
            Dim xmlElPrelimsNodeList As XmlElement
            ' Prelims are rebuilt as a construction with the fixed key "00" and a fixed title. The
            ' title attribute in the file is ignored.
            xmlNodeItem = CType(xmlNode.GetElementsByTagName("Prelims").Item(0), Xml.XmlElement)
            If xmlNodeItem IsNot Nothing Then
                objConstruction = New Construction
                objConstruction.Index = "00"
                objConstruction.Title = "Prelims (excl prov sums)"
                ' The attribute string goes straight into AgreedCost by implicit conversion, so an
                ' empty or non-numeric value throws and ends the load.
                objConstruction.AgreedCost = xmlNodeItem.GetAttribute("contractCost")
                objConstruction.TopLevelHeadingTitle = ""

                objSchedule.m_colConstructions.Add(objConstruction)
                xmlElPrelimsNodeList = CType(xmlNodeItem.GetElementsByTagName("ProgressDetails").Item(0), Xml.XmlElement)
                If Not xmlElPrelimsNodeList Is Nothing AndAlso xmlElPrelimsNodeList.HasChildNodes Then
                    ' Reads every PD child. Only key, ctd and complete are used. The per and
                    ' isComp values in the file are ignored because ReturnXML recalculates them.
                    For Each itemElement In xmlElPrelimsNodeList
                        Dim objProgDetail As New ProgressDetail
                        objProgDetail.ItemType = SchedulerPriceableItemType.Construction
                        objProgDetail.PriceableItemKey = "00"
                        objProgDetail.ProgressPeriodKey = itemElement.GetAttribute("key")
                        objProgDetail.CostToDate = CType(itemElement.GetAttribute("ctd"), Double)
                        objProgDetail.ItemComplete = CType(itemElement.GetAttribute("complete"), Boolean)

                        objSchedule.ProgressDetails.Add(objProgDetail)
                    Next
                End If

            End If
            objConstruction = Nothing

            ' ============== PROV SUMS
            Dim xmlElProvSumsNodeList As XmlElement
            ' Provisional sums are rebuilt the same way under the fixed key "PS". That key makes
            ' ReturnTenderSum and GetNumberOfConstructionItems skip them.
            xmlNodeItem = CType(xmlNode.GetElementsByTagName("ProvSums").Item(0), Xml.XmlElement)
            If xmlNodeItem IsNot Nothing Then
                objConstruction = New Construction
                objConstruction.Index = "PS"
                objConstruction.Title = "Provisional Sums"
                objConstruction.AgreedCost = CType(xmlNodeItem.GetAttribute("contractCost"), Double)
                objConstruction.TopLevelHeadingTitle = ""
                objSchedule.m_colConstructions.Add(objConstruction)

                xmlElProvSumsNodeList = CType(xmlNodeItem.GetElementsByTagName("ProgressDetails").Item(0), Xml.XmlElement)
                If Not xmlElProvSumsNodeList Is Nothing AndAlso xmlElProvSumsNodeList.HasChildNodes Then
                    For Each itemElement In xmlElProvSumsNodeList
                        Dim objProgDetail As New ProgressDetail
                        objProgDetail.ItemType = SchedulerPriceableItemType.Construction
                        objProgDetail.PriceableItemKey = "PS"
                        objProgDetail.ProgressPeriodKey = itemElement.GetAttribute("key")
                        objProgDetail.CostToDate = CType(itemElement.GetAttribute("ctd"), Double)
                        objProgDetail.ItemComplete = CType(itemElement.GetAttribute("complete"), Boolean)

                        objSchedule.ProgressDetails.Add(objProgDetail)
                    Next
                End If

            End If
            objConstruction = Nothing

            ' ============= CONSTRUCTIONS
            xmlNodeList = CType(xmlNode.GetElementsByTagName("Constructions").Item(0), Xml.XmlElement)
            ' Each Construction child becomes an ordinary construction keyed by its key attribute.
            ' Its progress details are then read from its nested ProgressDetails element.
            If xmlNodeList IsNot Nothing AndAlso xmlNodeList.HasChildNodes Then

                ' ======== Add Construction
                For Each itemElement In xmlNodeList.ChildNodes
                    objConstruction = New Construction

                    With itemElement
                        objConstruction.Index = .GetAttribute("key")
                        ' visKey is optional. Without it, VisibleKey keeps the Construction
                        ' default.
                        If Not (itemElement.Attributes.GetNamedItem("visKey")) Is Nothing Then
                            objConstruction.VisibleKey = .GetAttribute("visKey")
                        End If
                        objConstruction.Title = .GetAttribute("title")
                        objConstruction.AgreedCost = .GetAttribute("contractCost")
                        'Gets the heading titles
                        If .GetAttribute("headingtitle") IsNot Nothing Then
                            objConstruction.TopLevelHeadingTitle = .GetAttribute("headingtitle")
                        Else
                            objConstruction.TopLevelHeadingTitle = ""
                        End If
                        ' Added before its details are read, so each detail can take
                        ' PriceableItemKey from objConstruction.Index.
                        objSchedule.m_colConstructions.Add(objConstruction)

                        ' NOW ADD PROGRESS DETAILS

                        xmlElNodeList = CType(itemElement.GetElementsByTagName("ProgressDetails").Item(0), Xml.XmlElement)
                        If xmlElNodeList IsNot Nothing AndAlso xmlElNodeList.HasChildNodes Then
                            ' A construction's details keep their complete flag, which is what
                            ' marks an unpriced construction as done.
                            For Each pdElement In xmlElNodeList
                                Dim objProgDetail As New ProgressDetail
                                objProgDetail.ItemType = SchedulerPriceableItemType.Construction
                                objProgDetail.PriceableItemKey = objConstruction.Index
                                objProgDetail.ProgressPeriodKey = pdElement.GetAttribute("key")
                                objProgDetail.CostToDate = CType(pdElement.GetAttribute("ctd"), Double)
                                objProgDetail.ItemComplete = CType(pdElement.GetAttribute("complete"), Boolean)

                                objSchedule.ProgressDetails.Add(objProgDetail)
                            Next
                        End If

                    End With
                Next

            End If
            objConstruction = Nothing

            ' ============ VARIATIONS
            Dim objVariation As Variation
            ' Variations are read with their three cost figures. Their progress details are then
            ' read, skipping any whose cost to date is zero.
            xmlNodeList = CType(xmlNode.GetElementsByTagName("Variations").Item(0), Xml.XmlElement)
            If Not xmlNodeList Is Nothing AndAlso xmlNodeList.HasChildNodes Then
                For Each itemElement In xmlNodeList.ChildNodes
                    objVariation = New Variation
                    With itemElement
                        objVariation.Key = .GetAttribute("key")
                        ' Keys not already in the "var0" form are rebuilt with five digits:
                        ' "var12" becomes "var00012". This matches what ReturnNextVarId produces.
                        If Not objVariation.Key.StartsWith("var0") Then
                            ' changed to 5 so we have var00001 etc
                            Dim intKey As Integer = Integer.Parse(objVariation.Key.Replace("var", ""))
                            objVariation.Key = "var" & intKey.ToString("00000")
                        End If
                        objVariation.Title = .GetAttribute("title")

                        objVariation.EstimatedCost = .GetAttribute("estimatedCost")
                        objVariation.ClaimedCost = .GetAttribute("claimedCost")
                        objVariation.AgreedCost = .GetAttribute("agreedCost")

                        objSchedule.m_colVariations.Add(objVariation)



                        ' NOW ADD PROGRESS DETAILS
                        ' ensure we set cost to date to zero if this is the first progress detail
                        ' this indicates that we have just added the variation to the spreadsheet
                        xmlElNodeList = CType(itemElement.GetElementsByTagName("ProgressDetails").Item(0), Xml.XmlElement)
                        If xmlElNodeList IsNot Nothing AndAlso xmlElNodeList.HasChildNodes Then
                            For Each pdElement In xmlElNodeList
                                ' Compares the raw text with "0.00", the form ReturnXML writes for
                                ' a zero cost. Leaving these out is harmless for costs because
                                ' ReturnItemCostToDate returns 0 for a missing detail.
                                If pdElement.GetAttribute("ctd") <> "0.00" Then
                                    Dim objProgDetail As New ProgressDetail
                                    objProgDetail.ItemType = SchedulerPriceableItemType.Variation
                                    objProgDetail.PriceableItemKey = objVariation.Key
                                    objProgDetail.ProgressPeriodKey = pdElement.GetAttribute("key")
                                    objProgDetail.CostToDate = CType(pdElement.GetAttribute("ctd"), Double)

                                    objSchedule.ProgressDetails.Add(objProgDetail)
                                End If
                            Next
                        End If

                    End With
                Next
            End If
            objVariation = Nothing

            ' ============= ADDITIONAL PAYMENTS
            Dim objPayment As Construction
            ' Additional payments are rebuilt as Construction objects keyed "pay" plus five
            ' digits, with their non-zero progress details.
            xmlNodeList = CType(xmlNode.GetElementsByTagName("AdditionalPayments").Item(0), Xml.XmlElement)
            If Not xmlNodeList Is Nothing AndAlso xmlNodeList.HasChildNodes Then
                For Each itemElement In xmlNodeList.ChildNodes
                    objPayment = New Construction
                    With itemElement
                        objPayment.Index = .GetAttribute("key")
                        ' Keys not already padded are normalised: "pay7" becomes "pay00007". This
                        ' matches ReturnNextAddPaymentId.
                        If Not objPayment.Index.StartsWith("pay0") Then
                            ' changed to 5 so we have pay00001 etc
                            Dim intKey As Integer = Integer.Parse(objPayment.Index.Replace("pay", ""))
                            objPayment.Index = "pay" & intKey.ToString("00000")
                        End If
                        objPayment.Title = .GetAttribute("title")
                        objPayment.AgreedCost = .GetAttribute("contractCost")
                        objPayment.TopLevelHeadingTitle = ""

                        objSchedule.m_colAdditionalPayments.Add(objPayment)

                        ' NOW ADD PROGRESS DETAILS
                        xmlElNodeList = CType(itemElement.GetElementsByTagName("ProgressDetails").Item(0), Xml.XmlElement)
                        If xmlElNodeList IsNot Nothing AndAlso xmlElNodeList.HasChildNodes Then
                            For Each pdElement In xmlElNodeList
                                ' Zero-cost details are skipped as for variations, and no complete
                                ' flag is read for payments.
                                If pdElement.GetAttribute("ctd") <> "0.00" Then

                                    Dim objProgDetail As New ProgressDetail
                                    objProgDetail.ItemType = SchedulerPriceableItemType.AdditionalPayment
                                    objProgDetail.PriceableItemKey = objPayment.Index
                                    objProgDetail.ProgressPeriodKey = pdElement.GetAttribute("key")
                                    objProgDetail.CostToDate = CType(pdElement.GetAttribute("ctd"), Double)

                                    objSchedule.ProgressDetails.Add(objProgDetail)
                                End If
                            Next
                        End If

                    End With
                Next
            End If
            objPayment = Nothing

            ' =========== PROGRESS PERIODS
            Dim objProgressPeriod As ProgressPeriod
            ' Progress periods are read last. Nothing above needs them, because progress details
            ' refer to periods only by key text.
            xmlNodeList = CType(xmlNode.GetElementsByTagName("ProgressPeriods").Item(0), Xml.XmlElement)
            If xmlNodeList IsNot Nothing AndAlso xmlNodeList.HasChildNodes Then
                For Each itemElement In xmlNodeList.ChildNodes
                    objProgressPeriod = New ProgressPeriod
                    With itemElement
                        objProgressPeriod.Index = .GetAttribute("key")
                        ' pp holds the period's progress payment file path and is kept as text.
                        objProgressPeriod.FilePathToProgressPayment = .GetAttribute("pp")
                        objProgressPeriod.Title = .GetAttribute("title")
                        objSchedule.m_colProgressPeriods.Add(objProgressPeriod)
                    End With
                Next
            End If
            objProgressPeriod = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the full Schedule document used for saving. Every item gets one PD entry per progress
    ''' period, with recomputed percentage, completion flag and cost to date. Every period gets its
    ''' amount due, retention and running totals.
    ''' </summary>
    Public Function ReturnXML() As XmlDocument
        Dim objXML As New XmlDocument
        objXML.LoadXml("<Schedule/>")
        With objXML.DocumentElement
            ' Writes the raw field, not Title, so an untitled sheet is saved without the "New
            ' Spreadsheet" default.
            .SetAttribute("title", m_strTitle)
            .SetAttribute("currency", m_enCurrency.ToString)
            .SetAttribute("provSumsCosts", ReturnFormatedNumberAsString(m_dblProvisionalSumsContractCost))
            .SetAttribute("retentionPer", m_dblPercentageRetention.ToString())
            ' tenderSum and contractSum are output only. PopulateFromXML never reads them back.
            .SetAttribute("tenderSum", ReturnFormatedNumberAsString(ReturnTenderSum))
            .SetAttribute("contractSum", ReturnFormatedNumberAsString(ReturnContractSum))
            ' Stored paths are written with backslashes doubled. PopulateFromXML keeps that form
            ' as is.
            .SetAttribute("scheduleOfWorkLocation", ReturnOriginalSchedulerFileLocationDoubleSlash())
            .SetAttribute("scheduleOfWorkTitle", ReturnScheduleOfWorkTitle())
            .SetAttribute("caProjectLocation", ReturnCAJobDataFileLocationDoubleSlash())
            .SetAttribute("caProjectName", m_strCAProjectName)
            ' The Boolean is converted implicitly to the text "True" or "False", which CBool reads
            ' back on load.
            .SetAttribute("isSpecifierSpreadSheet", m_isSpecifierSpreadSheet)
        End With

        ' Shared by every loop below and reset at the start of each period, because
        ' ReturnItemPercentageComplete can only set it to True.
        Dim isComplete As Boolean = False

        ' ============= CONSTRUCTIONS (inc prelims)
        Dim xmlNodeConstructions As XmlElement
        xmlNodeConstructions = objXML.CreateElement("Constructions")

        objXML.DocumentElement.AppendChild(xmlNodeConstructions)

        ' Prelims and ProvSums elements are always appended, but they only get attributes and
        ' details if a construction with Index "00" or "PS" exists.
        Dim xmlNodePrelims As XmlElement = objXML.CreateElement("Prelims")
        objXML.DocumentElement.AppendChild(xmlNodePrelims)
        Dim xmlNodeProvSums As XmlElement = objXML.CreateElement("ProvSums")
        objXML.DocumentElement.AppendChild(xmlNodeProvSums)

        Dim costToDate As Double = 0
        Dim i As Integer = 1

        Dim objProgressPeriod As ProgressPeriod

        ' Dispatches on Index. "00" fills Prelims, "PS" fills ProvSums, and every other
        ' construction gets its own Construction element.
        For Each construction As Construction In m_colConstructions

            Select Case construction.Index
                Case "00" ' prelims
                    xmlNodePrelims.SetAttribute("key", "00")
                    xmlNodePrelims.SetAttribute("title", construction.Title)
                    xmlNodePrelims.SetAttribute("contractCost", ReturnFormatedNumberAsString(construction.AgreedCost))
                    xmlNodePrelims.SetAttribute("headingtitle", "")
                    Dim xmlNodeProgressDetails As XmlElement
                    xmlNodeProgressDetails = objXML.CreateElement("ProgressDetails")
                    xmlNodePrelims.AppendChild(xmlNodeProgressDetails)

                    For Each objProgressPeriod In m_colProgressPeriods
                        isComplete = False
                        Dim xmlNodeProgressDetail As XmlElement = objXML.CreateElement("PD")
                        Dim percentageComplete As Double
                        ' An unpriced prelims item writes its done flag to complete and shows 100
                        ' or 0 percent. Its isComp stays False.
                        If construction.AgreedCost = 0 Then
                            If ReturnIsUnpricedConstructionComplete(construction.Index, objProgressPeriod.Index) Then
                                xmlNodeProgressDetail.SetAttribute("complete", True)
                                percentageComplete = 100
                            Else
                                xmlNodeProgressDetail.SetAttribute("complete", False)
                                percentageComplete = 0
                            End If
                        Else
                            ' Priced prelims take their percentage and isComp from cost to date.
                            ' complete is written False because completion is judged by cost here.
                            percentageComplete = Me.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, construction.Index, objProgressPeriod.Index, , isComplete)
                            xmlNodeProgressDetail.SetAttribute("complete", False)
                        End If

                        xmlNodeProgressDetail.SetAttribute("key", objProgressPeriod.Index)
                        ' per is rounded to a whole number: 33.3 is written as "33".
                        xmlNodeProgressDetail.SetAttribute("per", Format(percentageComplete, "0"))
                        xmlNodeProgressDetail.SetAttribute("isComp", isComplete.ToString)

                        ' Unpriced prelims always write a zero cost to date, whatever is stored.
                        If construction.AgreedCost = 0 Then
                            xmlNodeProgressDetail.SetAttribute("ctd", "0.00")
                        Else
                            xmlNodeProgressDetail.SetAttribute("ctd", ReturnFormatedNumberAsString(Me.ReturnItemCostToDate(construction.Index, objProgressPeriod.Index)))
                        End If
                        xmlNodeProgressDetails.AppendChild(xmlNodeProgressDetail)
                    Next

                Case "PS" ' prov sums
                    xmlNodeProvSums.SetAttribute("key", "PS")
                    xmlNodeProvSums.SetAttribute("title", construction.Title)
                    xmlNodeProvSums.SetAttribute("contractCost", ReturnFormatedNumberAsString(construction.AgreedCost))
                    xmlNodeProvSums.SetAttribute("headingtitle", "")
                    Dim xmlNodeProgressDetails As XmlElement
                    xmlNodeProgressDetails = objXML.CreateElement("ProgressDetails")
                    xmlNodeProvSums.AppendChild(xmlNodeProgressDetails)

                    For Each objProgressPeriod In m_colProgressPeriods
                        isComplete = False
                        Dim xmlNodeProgressDetail As XmlElement = objXML.CreateElement("PD")
                        Dim percentageComplete As Double

                        If construction.AgreedCost = 0 Then
                            ' unpriced construction so we just set to complete or not
                            If ReturnIsUnpricedConstructionComplete(construction.Index, objProgressPeriod.Index) Then
                                xmlNodeProgressDetail.SetAttribute("complete", True)
                                percentageComplete = 100
                            Else
                                xmlNodeProgressDetail.SetAttribute("complete", False)
                                percentageComplete = 0
                            End If
                        Else
                            percentageComplete = Me.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, construction.Index, objProgressPeriod.Index, , isComplete)
                            xmlNodeProgressDetail.SetAttribute("complete", False)
                        End If

                        xmlNodeProgressDetail.SetAttribute("key", objProgressPeriod.Index)
                        xmlNodeProgressDetail.SetAttribute("per", Format(percentageComplete, "0"))
                        xmlNodeProgressDetail.SetAttribute("isComp", isComplete.ToString)

                        ' Unlike prelims, provisional sums write the stored cost to date even when
                        ' unpriced.
                        xmlNodeProgressDetail.SetAttribute("ctd", ReturnFormatedNumberAsString(Me.ReturnItemCostToDate(construction.Index, objProgressPeriod.Index)))
                        xmlNodeProgressDetails.AppendChild(xmlNodeProgressDetail)
                    Next

                Case Else
                    ' ADD CONSTRUCTION
                    Dim xmlNodeConstruction As XmlElement
                    ' Ordinary constructions compute the percentage here from a single cost
                    ' lookup, without the two-decimal rounding that ReturnItemPercentageComplete
                    ' applies.
                    xmlNodeConstruction = objXML.CreateElement("Construction")

                    xmlNodeConstruction.SetAttribute("key", construction.Index)
                    xmlNodeConstruction.SetAttribute("visKey", construction.VisibleKey)
                    xmlNodeConstruction.SetAttribute("title", construction.Title)
                    xmlNodeConstruction.SetAttribute("contractCost", ReturnFormatedNumberAsString(construction.AgreedCost))
                    xmlNodeConstruction.SetAttribute("headingtitle", construction.TopLevelHeadingTitle)

                    Dim xmlNodeProgressDetails As XmlElement
                    xmlNodeProgressDetails = objXML.CreateElement("ProgressDetails")
                    xmlNodeConstruction.AppendChild(xmlNodeProgressDetails)

                    Dim itemCostToDate As Double
                    For Each objProgressPeriod In m_colProgressPeriods

                        isComplete = False
                        ' GET THE COST TO DATE
                        itemCostToDate = ReturnItemCostToDate(construction.Index, objProgressPeriod.Index)

                        ' ADD PROGRESS DETAIL
                        Dim xmlNodeProgressDetail As XmlElement = objXML.CreateElement("PD")

                        Dim percentageComplete As Double
                        ' Unpriced constructions follow the same done or not done rule as prelims,
                        ' but still write their stored cost to date below.
                        If construction.AgreedCost = 0 Then
                            ' unpriced construction so we just set to complete or not
                            If ReturnIsUnpricedConstructionComplete(construction.Index, objProgressPeriod.Index) Then
                                xmlNodeProgressDetail.SetAttribute("complete", True)
                                percentageComplete = 100

                            Else
                                xmlNodeProgressDetail.SetAttribute("complete", False)
                                percentageComplete = 0
                            End If
                        Else
                            ' A cost of 250 against 1000 gives 25. A cost of 1050 gives 105, which
                            ' is at or above 100 and sets isComp to True.
                            percentageComplete = itemCostToDate / construction.AgreedCost * 100
                            If percentageComplete >= 100 Then
                                isComplete = True
                            End If
                            xmlNodeProgressDetail.SetAttribute("complete", False)
                        End If

                        xmlNodeProgressDetail.SetAttribute("key", objProgressPeriod.Index)
                        xmlNodeProgressDetail.SetAttribute("per", Format(percentageComplete, "0"))
                        xmlNodeProgressDetail.SetAttribute("isComp", isComplete.ToString)
                        xmlNodeProgressDetail.SetAttribute("ctd", ReturnFormatedNumberAsString(itemCostToDate))

                        xmlNodeProgressDetails.AppendChild(xmlNodeProgressDetail)
                    Next

                    xmlNodeConstructions.AppendChild(xmlNodeConstruction)
                    xmlNodeConstruction = Nothing

            End Select
        Next

        ' ============= VARIATIONS

        Dim xmlNodeVariations As XmlElement
        ' Each variation is written with its three cost figures and one PD per period.
        xmlNodeVariations = objXML.CreateElement("Variations")
        objXML.DocumentElement.AppendChild(xmlNodeVariations)

        ' ADD CODE TO SAVE VARIATIONS
        For Each variation As Variation In m_colVariations
            Dim v As Variation = variation
            Dim xmlNodeVariation As XmlElement
            xmlNodeVariation = objXML.CreateElement("Variation")

            xmlNodeVariation.SetAttribute("key", v.Key)
            xmlNodeVariation.SetAttribute("title", v.Title)
            xmlNodeVariation.SetAttribute("estimatedCost", ReturnFormatedNumberAsString(v.EstimatedCost))
            xmlNodeVariation.SetAttribute("claimedCost", ReturnFormatedNumberAsString(v.ClaimedCost))
            xmlNodeVariation.SetAttribute("agreedCost", ReturnFormatedNumberAsString(v.AgreedCost))
            ' displayRed is True for negative agreed costs, that is, variations that reduce the
            ' contract sum.
            If v.AgreedCost < 0 Then
                xmlNodeVariation.SetAttribute("displayRed", True.ToString())
            Else
                xmlNodeVariation.SetAttribute("displayRed", False.ToString())
            End If

            ' NOW ADD PROGRESS DETAILS
            Dim xmlNodeProgressDetails As XmlElement
            xmlNodeProgressDetails = objXML.CreateElement("ProgressDetails")
            xmlNodeVariation.AppendChild(xmlNodeProgressDetails)

            For Each progressPeriod As ProgressPeriod In m_colProgressPeriods
                isComplete = False
                ' isComplete was reset just above, so it reflects only this variation and period.
                Dim percentageComplete As Double = Me.ReturnItemPercentageComplete(SchedulerPriceableItemType.Variation, variation.Key, progressPeriod.Index, , isComplete)
                Dim xmlNodeProgressDetail As XmlElement = objXML.CreateElement("PD")

                xmlNodeProgressDetail.SetAttribute("key", progressPeriod.Index)
                xmlNodeProgressDetail.SetAttribute("isComp", isComplete.ToString)
                xmlNodeProgressDetail.SetAttribute("per", Format(percentageComplete, "0"))

                ' A zero agreed cost writes ctd as "0.00", which makes PopulateFromXML skip those
                ' details on reload.
                If variation.AgreedCost = 0 Then
                    xmlNodeProgressDetail.SetAttribute("ctd", ReturnFormatedNumberAsString(variation.AgreedCost))
                Else
                    xmlNodeProgressDetail.SetAttribute("ctd", ReturnFormatedNumberAsString(Me.ReturnItemCostToDate(variation.Key, progressPeriod.Index)))
                End If

                xmlNodeProgressDetails.AppendChild(xmlNodeProgressDetail)

            Next

            xmlNodeVariations.AppendChild(xmlNodeVariation)
            xmlNodeVariation = Nothing
            v = Nothing
        Next

        ' ============= ADDITIONAL PAYMENTS

        Dim xmlNodeAdditionalPayments As XmlElement
        ' Payments are written like ordinary constructions, keyed by their "pay" Index.
        xmlNodeAdditionalPayments = objXML.CreateElement("AdditionalPayments")
        objXML.DocumentElement.AppendChild(xmlNodeAdditionalPayments)

        ' ADD CODE TO SAVE ADDITIONALPAYMENTS
        For Each addpayment As Construction In m_colAdditionalPayments
            Dim payment As Construction = addpayment
            Dim xmlNodePayment As XmlElement
            xmlNodePayment = objXML.CreateElement("Payment")

            xmlNodePayment.SetAttribute("key", payment.Index)
            xmlNodePayment.SetAttribute("title", payment.Title)
            xmlNodePayment.SetAttribute("contractCost", ReturnFormatedNumberAsString(payment.AgreedCost))
            xmlNodeProvSums.SetAttribute("headingtitle", "")

            If payment.AgreedCost < 0 Then
                xmlNodePayment.SetAttribute("displayRed", True.ToString())
            Else
                xmlNodePayment.SetAttribute("displayRed", False.ToString())
            End If

            ' NOW ADD PROGRESS DETAILS
            Dim xmlNodeProgressDetails As XmlElement
            xmlNodeProgressDetails = objXML.CreateElement("ProgressDetails")
            xmlNodePayment.AppendChild(xmlNodeProgressDetails)
            Dim paymentCostToDate As Double
            Dim percentageComplete As Double
            For Each progressPeriod As ProgressPeriod In m_colProgressPeriods
                isComplete = False
                ' GET THE COST TO DATE
                paymentCostToDate = ReturnItemCostToDate(payment.Index, progressPeriod.Index)

                ' The percentage comes straight from cost to date over agreed cost, with
                ' completion at 100 or more.
                percentageComplete = paymentCostToDate / payment.AgreedCost * 100

                If percentageComplete >= 100 Then
                    isComplete = True
                End If

                ' ADD PROGRESS DETAIL
                Dim xmlNodeProgressDetail As XmlElement = objXML.CreateElement("PD")

                xmlNodeProgressDetail.SetAttribute("key", progressPeriod.Index)
                xmlNodeProgressDetail.SetAttribute("per", Format(percentageComplete, "0"))
                xmlNodeProgressDetail.SetAttribute("isComp", isComplete.ToString)
                xmlNodeProgressDetail.SetAttribute("ctd", ReturnFormatedNumberAsString(paymentCostToDate))

                xmlNodeProgressDetails.AppendChild(xmlNodeProgressDetail)
            Next

            xmlNodeAdditionalPayments.AppendChild(xmlNodePayment)
            xmlNodePayment = Nothing
            payment = Nothing
        Next

        ' =========== PROGRESS PERIODS
        Dim xmlNodeProgPeriods As XmlNode

        ' Each period gets its amount due, the amount after retention, and running cumulative
        ' totals.
        xmlNodeProgPeriods = objXML.CreateElement("ProgressPeriods")

        objXML.DocumentElement.AppendChild(xmlNodeProgPeriods)

        ' costToDate now serves as the cumulative total of amounts due in earlier periods,
        ' starting at 0 for period 1.
        costToDate = 0
        i = 1

        ' THIS IS DONE ELSEWHERE IN THE EDIT MODULE
        ' Synchronise the m_colProgressPeriods list with the progress
        ' periods from the current cost spreadsheet

        ' ITERATE THROUGH THE PROG PERIOD LIST ADDING NODES

        For i = 1 To m_colProgressPeriods.Count
            ' Looks periods up by the text "1" up to Count, so period keys must run from 1 to
            ' Count with no gaps.
            objProgressPeriod = m_colProgressPeriods.Item(i.ToString)

            Dim xmlNodeProgressPeriod As XmlElement

            xmlNodeProgressPeriod = objXML.CreateElement("PP")

            With objProgressPeriod
                xmlNodeProgressPeriod.SetAttribute("key", objProgressPeriod.Index)
                xmlNodeProgressPeriod.SetAttribute("title", objProgressPeriod.Title)
                xmlNodeProgressPeriod.SetAttribute("pp", objProgressPeriod.FilePathToProgressPayment)
            End With

            ' calc the works done in this progress period
            Dim amountDue As Double = 0
            amountDue = ReturnAmountToPayThisProgressPeriod(objProgressPeriod.Index)
            ' amountDue is the increase in cumulative cost over the previous period. The
            ' with-retention figure removes the retention share: 10000 at 5% gives 9500.
            xmlNodeProgressPeriod.SetAttribute("costAmountDue", ReturnFormatedNumberAsString(amountDue))

            ' calc the works done in this progress period plus retention
            xmlNodeProgressPeriod.SetAttribute("costAmountDueWithRetention", ReturnFormatedNumberAsString((amountDue * (100 - m_dblPercentageRetention) / 100)))
            ' Written before this period's amount is added, so it shows the total to the end of
            ' the previous period. Period 1 always shows 0.00.
            xmlNodeProgressPeriod.SetAttribute("costToDate", ReturnFormatedNumberAsString(costToDate))
            costToDate = costToDate + amountDue
            ' Retention is charged on the new cumulative total. A prior total of 20000 plus 30000
            ' due, at 5%, gives retention of 1500 and 48500 after retention.
            Dim retDue As Double = costToDate * m_dblPercentageRetention / 100
            xmlNodeProgressPeriod.SetAttribute("costToDateRetention", ReturnFormatedNumberAsString(retDue))
            xmlNodeProgressPeriod.SetAttribute("costToDateMinusRetention", ReturnFormatedNumberAsString((costToDate - retDue)))

            xmlNodeProgPeriods.AppendChild(xmlNodeProgressPeriod)
            xmlNodeProgressPeriod = Nothing
        Next

        Return objXML
    End Function
#End Region

    ''' <summary>
    ''' Totals the amounts due for every period before the current, that is, the highest, period.
    ''' Each amount is a difference of cumulative totals, so the sum equals the cumulative total at
    ''' the period before the current one.
    ''' </summary>
    Public Function ReturnCertifiedCostToDate() As Double
        Dim total As Double = 0
        Dim i As Integer = 1
        ' With zero or one period there is nothing certified yet, so the result is 0.
        If m_colProgressPeriods.Count > 1 Then
            ' With cumulative totals of 4000, 9000 and 15000 and current period 3, the loop adds
            ' 4000 and 5000, giving 9000.
            For i = 1 To (CInt(CurrentPPKey()) - 1)
                total = total + ReturnAmountToPayThisProgressPeriod(i.ToString)
            Next
        End If
        Return total
    End Function

    ''' <summary>
    ''' The same calculation, stopping before the given period key. Any exception, such as a
    ''' non-numeric key, is swallowed and the total so far is returned.
    ''' </summary>
    Public Function ReturnCertifiedCostToDate(ByVal strPPKey As String) As Double
        Dim total As Double = 0
        Try
            Dim i As Integer = 1
            If m_colProgressPeriods.Count > 1 Then
                For i = 1 To (CInt(strPPKey) - 1)
                    total = total + ReturnAmountToPayThisProgressPeriod(i.ToString)
                Next
            End If
        Catch ex As Exception
        End Try
        Return total
    End Function

    ''' <summary>
    ''' Adds the cumulative cost to date of every construction, variation and additional payment for
    ''' one period. Items with no detail for that period add 0.
    ''' </summary>
    Public Function ReturnTotalCostForWorkCompleted(ByVal key As String) As Double
        Dim total As Double
        Dim isComplete As Boolean = False

        For Each construction As Construction In m_colConstructions
            total += ReturnItemCostToDate(construction.Index, key, isComplete)
        Next

        For Each variation As Variation In m_colVariations
            ' Variations with no agreed cost are left out, matching ReturnXML, which writes zero
            ' for their cost to date.
            If variation.AgreedCost <> 0 Then
                total += ReturnItemCostToDate(variation.Key, key, isComplete)
            End If
        Next
        For Each addpayment As Construction In m_colAdditionalPayments
            total += ReturnItemCostToDate(addpayment.Index, key, isComplete)
        Next

        Return total
    End Function

    ''' <summary>
    ''' The cost of work completed in this period, found by subtracting the previous period's
    ''' cumulative total from this one's. A cumulative total of 9000 after 4000 gives 5000.
    ''' </summary>
    Public Function ReturnAmountToPayThisProgressPeriod(ByVal key As String) As Double
        Dim prev As Double = 0
        Dim current As Double = ReturnTotalCostForWorkCompleted(key)
        ' Period "1" has no predecessor, so its whole cumulative total is due. Other keys must be
        ' numeric, or CInt throws.
        If key <> "1" Then
            prev = ReturnTotalCostForWorkCompleted(CStr(CInt(key) - 1))
        End If

        Return (current - prev)
    End Function

    ''' <summary>
    ''' Takes the highest numeric period Index plus 1, so the result is "1" when there are no
    ''' periods. Gaps are not filled.
    ''' </summary>
    Public Function ReturnNextPPId() As String
        Dim highestId As Integer = 0
        Dim id As Integer
        For Each progressPeriod As ProgressPeriod In m_colProgressPeriods
            id = CType(progressPeriod.Index, Integer)
            If id > highestId Then
                highestId = id
            End If
        Next
        Return (highestId + 1).ToString
    End Function

    ''' <summary>
    ''' Strips "var" from each Index, takes the highest number plus 1 and pads it to five digits.
    ''' From var00007 the next is var00008. With no variations it is var00001.
    ''' </summary>
    Public Function ReturnNextVarId() As String
        Dim prefix As String = "var"
        Dim highestId As Integer = 0
        Dim id As Integer
        For Each v As iQUAVOVEXListable In m_colVariations
            id = CType(v.Index.Replace(prefix, ""), Integer)
            If id > highestId Then
                highestId = id
            End If
        Next
        Return prefix & (highestId + 1).ToString("00000")
    End Function
    ''' <summary>
    ''' The same scheme with the "pay" prefix. With no payments the result is pay00001.
    ''' </summary>
    Public Function ReturnNextAddPaymentId() As String
        Dim prefix As String = "pay"
        Dim highestId As Integer = 0
        Dim id As Integer
        For Each p As Construction In m_colAdditionalPayments
            id = CType(p.Index.Replace(prefix, ""), Integer)
            If id > highestId Then
                highestId = id
            End If
        Next
        Return prefix & (highestId + 1).ToString("00000")
    End Function
    ''' <summary>
    ''' The highest numeric period Index as text, or "0" when there are no periods.
    ''' ReturnCertifiedCostToDate counts up to one less than this.
    ''' </summary>
    Public Function CurrentPPKey() As String
        Dim maxValue As Integer = 0
        Dim intId As Integer
        If m_colProgressPeriods.Count > 0 Then
            For Each v As ProgressPeriod In m_colProgressPeriods
                intId = CType(v.Index, Integer)
                If intId > maxValue Then
                    maxValue = intId
                End If
            Next
        End If

        Return maxValue.ToString
    End Function

    ''' <summary>
    ''' Returns Nothing when there are no periods or when the lookup by key throws.
    ''' </summary>
    Public Function ReturnThisProgressPeriodTitle(ByVal strKey As String) As String
        Dim strReturn As String = Nothing

        If m_colProgressPeriods.Count > 0 Then
            Try
                strReturn = m_colProgressPeriods(strKey).Title
            Catch ex As Exception
            End Try
        End If
        Return strReturn
    End Function

#Region "ReturnSortedProgressPeriods"
    'Code added to add sorted arraylist
    Public Function ReturnSortedProgressPeriods() As ArrayList

        ' Copies the periods into an ArrayList so they can be sorted without changing the order of
        ' the underlying collection.
        Dim objArrList As New ArrayList
        Try
            For Each objQUAVOVEXListable As ProgressPeriod In m_colProgressPeriods
                objArrList.Add(objQUAVOVEXListable)
            Next

            ' do the sort on the progress period list
            objArrList.Sort()

            ' Reached only if Sort succeeds. ArrayList.Sort compares elements through IComparable,
            ' and any failure there is caught and returns Nothing.
            Return objArrList
        Catch ex As Exception
            Return Nothing

        End Try
    End Function

#End Region

#Region "Formatting & XML Self Healing"

    ''' <summary>
    ''' Adds the currency symbol and grouping in the current culture: 1234.5 in GPB gives
    ''' "£1,234.50".
    ''' </summary>
    Public Function ReturnFormatedNumberForPrinting(ByVal value As Double) As String
        Return ReturnCurrencySymbol(m_enCurrency) & Format(value, "#,##0.00")
    End Function

    ''' <summary>
    ''' Grouped, with two decimals: 1234.5 gives "1,234.50". Used for every cost attribute in
    ''' ReturnXML.
    ''' </summary>
    Public Shared Function ReturnFormatedNumberAsString(ByVal value As Double) As String
        Return Format(value, "#,##0.00")
    End Function

    ''' <summary>
    ''' Two decimals without grouping: 1234.5 gives "1234.50".
    ''' </summary>
    Public Shared Function ReturnSimpleFormatedNumberAsString(ByVal value As Double) As String
        Return Format(value, "0.00")
    End Function

    ' ReturnOriginalSchedulerFileLocationDoubleSlash
    ' This replaces backe slash with double backslash when saving to XML
    Private Function ReturnOriginalSchedulerFileLocationDoubleSlash() As String
        ' In Visual Basic, Nothing compares equal to "", so an unset path also returns an empty
        ' string.
        If (m_strOriginalSchedulerFileLocation = "") Then
            Return ""
        Else
            ' A path that already contains "\\" is returned unchanged, so repeated save and load
            ' cycles do not keep doubling it. "C:\Jobs\a.xml" becomes "C:\\Jobs\\a.xml".
            If (m_strOriginalSchedulerFileLocation.Contains("\\")) Then
                ' ALREADY DOUBLE SLASHED
                Return m_strOriginalSchedulerFileLocation
            Else
                Return m_strOriginalSchedulerFileLocation.Replace("\", "\\")
            End If
        End If
    End Function

    ''' <summary>
    ''' Gives only the file name of the stored schedule path, and only if that file exists when
    ''' saving. Otherwise it gives an empty string.
    ''' </summary>
    Private Function ReturnScheduleOfWorkTitle() As String
        If (m_strOriginalSchedulerFileLocation <> "") Then
            If File.Exists(m_strOriginalSchedulerFileLocation) Then
                Dim objFileInfo As New FileInfo(m_strOriginalSchedulerFileLocation)
                Return objFileInfo.Name
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Uses the same doubling rule as the scheduler path: unset gives "", and an already doubled
    ''' path passes through unchanged.
    ''' </summary>
    Private Function ReturnCAJobDataFileLocationDoubleSlash() As String
        If (m_strCAJobDataFileLocation = "") Then
            Return ""
        Else
            If (m_strCAJobDataFileLocation.Contains("\\")) Then
                ' ALREADY DOUBLE SLASHED
                Return m_strCAJobDataFileLocation
            Else
                Return m_strCAJobDataFileLocation.Replace("\", "\\")
            End If
        End If
    End Function

#End Region

#Region "IXMLSerializable Interface Code"
    ''' <summary>
    ''' No schema is supplied, which is the usual return for IXmlSerializable.GetSchema.
    ''' </summary>
    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Return Nothing
    End Function

    ''' <summary>
    ''' ReadOuterXml consumes the whole current element and moves the reader past it, as
    ''' XmlSerializer expects from ReadXml.
    ''' </summary>
    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        Dim xmlNode As New XmlDocument
        ' The loaded text includes the wrapper element, so PopulateFromXML finds Schedule by tag
        ' name, not as the root.
        xmlNode.LoadXml(reader.ReadOuterXml())
        PopulateFromXML(Me, xmlNode)
    End Sub

    ''' <summary>
    ''' WriteRaw puts the Schedule markup inside the serializer's wrapper element without escaping
    ''' it. The text has no XML declaration because ReturnXML starts from "&lt;Schedule/&gt;".
    ''' </summary>
    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        writer.WriteRaw(ReturnXML.OuterXml)
    End Sub
#End Region

#Region "Enums"
    ' SEE MENUS FOR AN EXPLANATION OF WHY WE DON'T WANT TO ADD OR REMOVE ITEMS
    Public Enum QUAVOVEXCurrencyValue
        ''' <summary>
        ''' Member names are saved as text and parsed back by name, so renaming a member stops files
        ''' that use it from loading their currency or anything read after it.
        ''' </summary>
        GPB
        Euros
        USD
        Rand
    End Enum
#End Region

End Class
