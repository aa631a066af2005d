Option Explicit On

Imports STORAGELib
Imports System.IO
Imports System.Windows.Forms
Imports System.Environment
Imports LicenceManager_dotnet.modLicenceManagerGlobal
Imports System.ComponentModel

''' <summary>
''' Top level class for LicenceManager component. Handles running of polling timer,
''' prompting users for licences, creating licences, cancelling of licences and 
''' setting up SI in licence store.
''' </summary>
Partial Public Class clsLicenceManager

    ''' <summary>
    ''' The constructor maps each product to its licence store extension.
    ''' </summary>
    Public Enum Product
        Perspective
        Scheduler
        ContractAdministrator
        DefinIT
    End Enum

    ' Private declarations
    Private m_enProductType As Product = Product.ContractAdministrator ' enumerated type of product
    Private m_strClassName As String = "clsLicenceManager" ' Class name for error handling
    Private m_intMinutesInactive As Integer ' Number of minutes before device checked back in if left inactive - cleanup job
    Private m_intMinutesToShutDown As Integer = 5 ' Number of minutes before client machine is shutdown
    Private m_intPollCount As Integer ' Number of times this class has polled the licence store
    Private m_tmrMain As New System.Windows.Forms.Timer ' Timer used to check presence of client machine login token in LicenceStore
    Private m_strProduct As String ' Name of the SoftwareProduct requesting a LicenceToken
    Private m_bHasToken As Boolean ' Flag to record whether or not the ContractAdmin app has a valid softwareLicence token
    Private m_intClassDebugID As Integer ' Not used
    Private m_bSecurityEstablished As Boolean = False ' Flag to initialise whether or not the user has licenced CA software
    Private m_objLicenceStore As clsLicenceStore ' Handle to LicenceStore Component
    Private m_objLicenceToken As clsLicenceToken ' Handle to logged in LicenceToken
    Private WithEvents m_objLicenceManagerSettings As clsLicenceManagerSettings
    Private blnIsWarningCheckBoxTicked As Boolean
    Private m_boolHideDialogs As Boolean = False

    ''' <summary>
    ''' Browsable(False) keeps this property out of the designer's property grid.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property LicenceManagerSettings() As clsLicenceManagerSettings
        Get
            Return m_objLicenceManagerSettings
        End Get
    End Property

    ' Public declarations
    Public Property IsWarningCheckBoxTicked() As Boolean
        Get
            Return blnIsWarningCheckBoxTicked 'Used With Grace Period. Stores The Value Of The Check Box So That It Can Be Ticked Automatically In The Message Box
        End Get
        Set(ByVal Value As Boolean)
            blnIsWarningCheckBoxTicked = Value
        End Set
    End Property

    Public Property ProductName() As String
        Get
            Return m_strProduct
        End Get
        Set(ByVal Value As String)
            m_strProduct = Value
        End Set
    End Property

    Public ReadOnly Property HasToken() As Boolean
        Get
            Return m_bHasToken
        End Get
    End Property

    ''' <summary>
    ''' This is raised only from PollLicenceToken's Catch, after polling has stopped and the
    ''' settings are cleared.
    ''' </summary>
    Public Event LostContactWithLicenceStore()

#Region "Licence Requests"


    ''' <Summary>
    ''' The following function will check the you are using 
    ''' regional settings sutable for this application, if it returns
    ''' false, then the application will terminate.
    ''' </Summary>
    Private Function CheckRegionalSettings() As Boolean
        ' CultureInfo.ToString gives the culture name, so this is an exact match on that name
        ' against STR_VALID_LICENCE_LOCALE.
        If System.Globalization.CultureInfo.CurrentCulture.ToString <> modLicenceManagerGlobal.STR_VALID_LICENCE_LOCALE Then
            MessageBox.Show("To use this software, you must set your system to use English (UK) Regional Settings." & vbCrLf & vbCrLf & modLicenceManagerGlobal.STR_SOFTWARE_SUPPORT_MESSAGE & ".", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    ' Function called when product requests a LicenceToken. Token is
    ' removed from LicenceStore when SI logs in. Function obtains product
    ' software properties from XML & registry, deals with production code
    ' access to legacy clients using this component, retrieves user machine ID 
    ' from licence store etc. Function also calculates number of licences 
    ' remaining.
    ' Checks if token is being saved in LicenceStore - if so, either an error
    ' has occurred or no licence is available. If no licence is available,
    ' the calling application must decide what to do - wait or exit.
    ''' <summary>
    ''' Function called when product requests a LicenceToken. 
    ''' </summary>
    ''' <param name="strProduct">String containing the product name this token is being requested for.</param>
    ''' <param name="hideInitDialogs">Boolean describing whether or not to hide most dialog boxes displayed by 
    ''' the library. Use with care, as if setting to true, you must also ensure you handle all possible error 
    ''' conditions. This is mostly used during product testing when several LICMAN enabled products are being tested
    ''' and this component would use CPU if it had to pop up messageboxes.</param>
    ''' <returns><TokenClass>clsLicenceToken</TokenClass>Token object for the supplied product name.</returns>
    ''' <remarks>Token is removed from LicenceStore when SI logs in. Function obtains 
    ''' product software properties from XML & registry, deals with production code software 
    ''' access to legacy clients using this component, retrieves user machine ID 
    ''' from licence store etc. Function also calculates number of licences 
    ''' remaining. This function checks if token is being saved in LicenceStore - if so, either an error
    ''' has occurred or no licence is available. If no licence is available,
    ''' the calling application must decide what to do - wait or exit.</remarks>
    Public Function RequestLicenceToken(ByVal strProduct As String, Optional ByVal hideInitDialogs As Boolean = False) As clsLicenceToken

        Dim objTempLicenceToken As clsLicenceToken = Nothing
        Dim objTempLicence As clsLicence
        Dim strMachineID As String

        Try
            ' Check regional settings are correct.
            m_strProduct = strProduct
            ' m_strProduct is set first because GetProduct reads it when given no name, both from
            ' InitializeLicenceManager and from the branch below.
            If CheckRegionalSettings() = False Then Return Nothing

            ' The first call builds the store and settings. Later calls rebuild only the Product
            ' when it is missing or its name is blank.
            If Me.m_objLicenceManagerSettings Is Nothing Then
                If InitializeLicenceManager(, hideInitDialogs) = False Then
                    Return Nothing
                End If
            Else
                If Me.m_objLicenceManagerSettings.Product Is Nothing OrElse Me.m_objLicenceManagerSettings.Product.RegProductName Is Nothing OrElse Me.m_objLicenceManagerSettings.Product.RegProductName.Trim = "" Then
                    m_objLicenceManagerSettings.Product = GetProduct()
                End If
            End If

            ' Pass the path to the licence file to open the store
            m_objLicenceStore.OpenStore(Me.m_objLicenceManagerSettings.LicenceFilePath)

            ' Check if CA app already has a licence token - multiple calls should be prevented here
            ' in CA software rather than with the licence manager.
            If Not m_objLicenceToken Is Nothing Then Return Nothing

            ' Authenticate token being requested
            objTempLicence = GetLicenceDetails(m_strProduct, False)

            ' A Nothing licence from GetLicenceDetails also fails here. Reading its DateLastUsed
            ' throws, and AuthenticateLicence's Catch turns that into False.
            If AuthenticateLicence(objTempLicence) = False Then
                m_objLicenceToken = Nothing
                Return Nothing
            End If

            ' Get user machine (SI) ID - need to recover unique number to open this user's token in licence store
            strMachineID = GetUserMachineID(m_objLicenceManagerSettings.LicenceFilePath)

            ' Check user machine ID - if the user machine ID is already being written in licence store, then 
            ' this client already has a valid token (and exists as a licence file item). If this is the case, 
            ' log the user in and return the token.
            objTempLicenceToken = m_objLicenceStore.GetLicenceTokenFromStore(m_strProduct, strMachineID)

            ' A token already held by this machine is reused without a seat check, so reopening
            ' the product on the same machine never takes a second seat.
            If Not objTempLicenceToken Is Nothing Then
                m_objLicenceToken = objTempLicenceToken

            Else
                ' If the call to GetLicenceTokenFromStore returned nothing, and another user is currently logging
                ' in, then look for a gap in the token array, log in the new machine and exit this loop (and function)
                ' after log in token into LicenceStore. Before logging in a new token, check number of tokens 
                ' againts seats before issuing a new client token.

                If m_objLicenceStore.TokenCount(m_strProduct) >= objTempLicence.Seats Then
                    ' Check if any client machines have been powered down and not logged off, leaving
                    ' tokens in an unused state. If this has happened and thus a licence is not available 
                    ' for a new user, flush out the zombie token. 
                    m_objLicenceStore.FlushZombies(m_strProduct)

                    ' Then check whether or not there is an available licence token for this product.
                    If m_objLicenceStore.TokenCount(m_strProduct) >= objTempLicence.Seats Then
                        ' This is reached only when the count still meets Seats after the flush.
                        ' For example, with Seats 3 and three live tokens, a fourth machine is
                        ' refused.
                        m_objLicenceToken = Nothing ' required by calling product to check for failure
                        ' Contains is case-sensitive. Only names containing "Perspective" or
                        ' "perspective" skip this message.
                        If m_strProduct.Contains("Perspective") = False And m_strProduct.Contains("perspective") = False Then
                            MessageBox.Show("A Licence token for " & m_strProduct & " is not available now." & vbCrLf & "All seats are in use - please try later.", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        Return Nothing ' falls out before trying to log in token
                    End If
                End If

                ' Create a new token and add to store (no other tokens exist)
                m_objLicenceToken = New LicenceManager_dotnet.clsLicenceToken
                ' The product and machine ID must be set before CreateState, which reads
                ' SoftwareProduct and UserID from the token.
                m_objLicenceToken.Init(m_strProduct, strMachineID)
                ' Create state for login token
                m_objLicenceToken.State = CreateState(m_objLicenceToken)

            End If

            ' Increment licence token usage count, and check into store. Pass user's machine
            ' ID to store to log this user into store. First, increment the usage count.
            m_objLicenceToken.UsageCount += 1
            ' UsageCount counts opens of this machine's token. Two running instances give 2.
            ' ReturnLicenceToken decrements it and deletes the token stream only at zero.
            m_objLicenceStore.SetLicenceTokenInStore(m_strProduct, m_objLicenceToken, strMachineID)
            ' Nothing written to the store is kept until Commit.
            m_objLicenceStore.Commit()

            m_bHasToken = True

            ' Start licence polling timer running.
            StartPolling()

            Return m_objLicenceToken

        Catch ex As Exception
            ' Any failure returns Nothing. m_bHasToken and polling keep whatever state they had
            ' before the call.
            Return Nothing
        End Try

    End Function

    ' Function called when product returns a LicenceToken.
    ' Token is being removed from LicenceStore when SI logs off.
    Public Sub ReturnLicenceToken()

        Dim strMachineID As String

        Try

            m_objLicenceStore.OpenStore(Me.m_objLicenceManagerSettings.LicenceFilePath)

            strMachineID = GetUserMachineID(m_objLicenceManagerSettings.LicenceFilePath)

            ' Get a handle to the current licence token running on this device
            m_objLicenceToken = m_objLicenceStore.GetLicenceTokenFromStore(m_strProduct, strMachineID)

            ' Decrement licence usage count, and check out of store. Pass user's machine
            ' ID to Token store to log this user out of store.
            m_objLicenceToken.UsageCount = m_objLicenceToken.UsageCount - 1
            m_objLicenceStore.SetLicenceTokenInStore(m_strProduct, m_objLicenceToken, strMachineID)

            ' The stream is deleted only at zero, so another instance on the same machine keeps
            ' the seat.
            If m_objLicenceToken.UsageCount <= 0 Then
                'DELETE background token file as User has closed application
                m_objLicenceStore.DeleteLicenceTokenStream(m_strProduct, strMachineID)
            End If

            ' One Commit covers both the decremented count and any deletion.
            m_objLicenceStore.Commit()

            StopPolling()

            ' Then get rid of class object representing this SI's token.
            m_objLicenceToken = Nothing
            ' Clearing the settings makes the next RequestLicenceToken run
            ' InitializeLicenceManager again.
            m_objLicenceManagerSettings = Nothing

        Catch ex As Exception

        End Try

    End Sub

#End Region

    ' Function to obtain SoftwareProduct from the current LicenceToken
    Public Function TokenSoftwareProduct() As String
        ' Need to return property TokenSoftwareProduct from the active licence token
        If Not m_objLicenceToken Is Nothing Then
            Return m_objLicenceToken.SoftwareProduct
        Else
            ' On failure this returns a text, not Nothing, so callers must test for this exact
            ' string.
            Return "error: token is nothing"
        End If

    End Function

#Region "Licence State"

    ' Function called when product applies for LicenceToken (logging in Token)
    Private Function CreateState(ByVal objLicToken As clsLicenceToken) As String

        Dim xmlDoc As System.Xml.XmlDocument
        Dim xmlElemCurrentLicence As System.Xml.XmlElement
        Dim xmlRoot As System.Xml.XmlElement

        xmlDoc = New System.Xml.XmlDocument()
        xmlRoot = xmlDoc.CreateElement("root")
        xmlDoc.AppendChild(xmlRoot)

        ' The attributes sit on the root element itself, so the state is a single element carrying
        ' ProductID, TimeCheckedOut, TimeLastPolled, UsageCount and UserID.
        xmlElemCurrentLicence = xmlRoot
        xmlElemCurrentLicence.SetAttribute("ProductID", objLicToken.SoftwareProduct)
        ' Check-out and last-poll times start equal. The UsageCount attribute in this state string
        ' is always "0", whatever the token's property holds.
        xmlElemCurrentLicence.SetAttribute("TimeCheckedOut", myNow)
        xmlElemCurrentLicence.SetAttribute("TimeLastPolled", myNow)
        xmlElemCurrentLicence.SetAttribute("UsageCount", CStr(0))
        xmlElemCurrentLicence.SetAttribute("UserID", objLicToken.UserID)

        xmlElemCurrentLicence = Nothing

        Return xmlDoc.OuterXml

    End Function

#End Region

    ' Function to start licence polling timer - interval is set to 60 seconds
    Public Sub StartPolling()
        Try
            With m_tmrMain
                ' 60000 ms is one poll per minute. This is a Windows Forms timer, so ticks run on
                ' the UI thread and need its message loop.
                .Interval = 60000
                .Enabled = True
                ' Removing before adding keeps exactly one Tick handler, however often
                ' StartPolling is called. Removing a handler that is not attached does nothing.
                RemoveHandler m_tmrMain.Tick, AddressOf PollLicenceToken
                AddHandler m_tmrMain.Tick, AddressOf PollLicenceToken
            End With
        Catch ex As Exception
        End Try
    End Sub

    ' Handler for polling timer - checks for presence of Token
    ' If token is not there, either SI wants product to be closed down, or Lic Man
    ' has failed and ProdMan is detecting it. In this case, remove the SI token from
    ' LicenceStore and start polling. Polling will only stop if token is created in 
    ' LicenceStore. This could happen automatically if another SI logs off.
    Public Sub PollLicenceToken(ByVal objSender As Object, ByVal e As EventArgs)

        ' The count goes up before the Try, so failed ticks are counted too.
        ' InitializeLicenceManager resets it to zero.
        m_intPollCount += 1

        Dim strUserMachineID As String
        Dim objTempLicence As clsLicence

        Try
            ' Should be no need to check if this is a Software Institute.  Polling will only take place if a licence 
            ' has already been obtained and therefore, if that licence was for a Token based version (Software Institute)
            ' it should still have a token.  If not, it should be removed

            m_objLicenceStore.OpenStore(Me.m_objLicenceManagerSettings.LicenceFilePath)

            objTempLicence = GetLicenceDetails(m_strProduct, True)
            If AuthenticateLicence(objTempLicence) = False Then
                ' We have had a problem authenticating the licence (i.e. the licence has expired and / or 
                ' the system clock has been rolled back and / or
                ' the file where the licence file is stored is not where it was installed. Raise an error here and
                ' respond for the error in the handler below
                Err.Raise(2001)
            End If

            strUserMachineID = GetUserMachineID(m_objLicenceManagerSettings.LicenceFilePath)

            ' A True result means this machine's token is still in the store. It is committed and
            ' reloaded so the held copy matches the file. A False result sends the machine through
            ' the full request path again, and that result replaces the held token (Nothing when
            ' no seat is free).
            If m_objLicenceStore.SetLicenceTokenInStore(m_strProduct, m_objLicenceToken, strUserMachineID) = True Then
                m_objLicenceStore.Commit()

                m_objLicenceToken = m_objLicenceStore.GetLicenceTokenFromStore(m_strProduct, strUserMachineID)
            Else
                m_objLicenceToken = RequestLicenceToken(m_strProduct)
            End If

            objTempLicence = Nothing

        Catch ex As Exception
            ' File connection failed
            m_objLicenceManagerSettings = Nothing
            StopPolling()
            MessageBox.Show("Licence Manager has lost contact with the licence store file", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            RaiseEvent LostContactWithLicenceStore()

        End Try

    End Sub

    ' Simple sub to stop polling.
    Public Sub StopPolling()
        Try
            With m_tmrMain
                .Enabled = False
            End With
        Catch ex As Exception
        End Try
    End Sub

    ' Function authenticates the licence in the licence store. Function checks to
    ' see if the system has rolled back. If the recorded time the licence was last used
    ' is later than the current time by more than 20 minutes, then rollback of time is
    ' assumed. Function also checks the licence file name, directory, expiry date,
    ' host machine and, for standalone licences, that the licence drive is local.
    Private Function AuthenticateLicence(ByRef objLicence As clsLicence) As Boolean

        Try
            AuthenticateLicence = False

            If CDate(objLicence.DateLastUsed) > CDate(myNow) Then
                ' Inside this branch DateLastUsed is later than now, so the difference is
                ' negative. The test fires when the last recorded use is more than 20 minutes
                ' ahead of the clock. For example, last used 10:30 and now 10:00 gives -30, which
                ' counts as a rollback; last used 10:15 and now 10:00 gives -15, which is
                ' tolerated.
                If DateDiff(DateInterval.Minute, CDate(objLicence.DateLastUsed), CDate(myNow)) > 20& Or DateDiff(DateInterval.Minute, CDate(objLicence.DateLastUsed), CDate(myNow)) < -20& Then
                    MessageBox.Show("Licence Manager reports that your system clock has been rolled back." & _
                        vbCrLf & "Please set your system clock to the correct time." & vbCrLf & vbCrLf & STR_SOFTWARE_SUPPORT_MESSAGE, "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Err.Raise throws straight into the empty Catch at the bottom. The function
                    ' then returns the False set on entry, so every failed check below ends the
                    ' same way.
                    Err.Raise(2110, "LM.LicenceManager.AuthenticateLicence")
                    Exit Function
                End If
            End If

            If objLicence.LicenceFileName.ToLower <> m_objLicenceManagerSettings.LicenceFileName.ToLower Then
                MessageBox.Show("Licence Manager reports that the licence file name has been changed." & vbCrLf & vbCrLf & STR_SOFTWARE_SUPPORT_MESSAGE, "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Err.Raise(2120, "LM.LicenceManager.AuthenticateLicence")
                Exit Function
            End If

            If objLicence.LicenceFileDirectory.ToLower <> m_objLicenceManagerSettings.LicenceFileDirectory.ToLower Then
                MessageBox.Show("Licence Manager reports that the licence file is not stored in the directory where it was installed." & vbCrLf & vbCrLf & STR_SOFTWARE_SUPPORT_MESSAGE, "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Err.Raise(2111, "LM.LicenceManager.AuthenticateLicence")
                Exit Function
            End If

            If CheckDaysLeftToRun(objLicence.ExpiryDate) = False Then
                Exit Function
            End If

            'Match retrieved information
            If CompareHostMachineID(objLicence.PathToLicence, objLicence.HostComputerID) = False Then
                MessageBox.Show("Licence Manager reports that the licence file is not stored on the machine that it was installed." & vbCrLf & vbCrLf & STR_SOFTWARE_SUPPORT_MESSAGE, "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Err.Raise(2112, "LM.LicenceManager.AuthenticateLicence")
                Exit Function
            End If

            If objLicence.IsStandalone = STR_TRUE Then
                If CheckLicenceDriveIsLocal(objLicence.LicenceFileDrive) = False Then
                    MessageBox.Show("Licence Manager reports that the licence you are trying to use is a standalone licence." & _
                        vbCrLf & "Standalone licences can only be used from a local fixed drive." & vbCrLf & vbCrLf & STR_SOFTWARE_SUPPORT_MESSAGE, _
                        "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Err.Raise(2123, "LM.LicenceManager.AuthenticateLicence")
                    Exit Function
                End If
            End If

            AuthenticateLicence = True

        Catch ex As Exception
        End Try

    End Function

#Region "Licence store functions"

    ' Function used to obtain the full licence details of a given product
    Public Function GetLicenceDetails(ByRef SoftwareProduct As String, Optional ByVal bJustPolling As Boolean = False, Optional ByVal bJustStatusQuery As Boolean = False) As clsLicence
        ' THIS FUNCTION CAN FAIL WHEN FOLDER LOCATION OF LICENCE & LICENCE MANAGER HAS CHANGED

        Dim objTempLic As clsLicence
        Dim intVal As MsgBoxResult

        Try

            objTempLic = New clsLicence

            If m_objLicenceManagerSettings Is Nothing Then
                InitializeLicenceManager()
            End If

            ' The loop only ends through Exit Do, Return or Throw. After a Yes and the wizard, the
            ' store is reopened and the read retried, so the user is asked again until a licence
            ' is found or No is chosen.
            Do
                Try
                    objTempLic = m_objLicenceStore.GetLicenceFromStore(SoftwareProduct)
                    Exit Do
                Catch ex As Exception
                    'check if this error may have anything to do with a lack of permissions
                    If bJustStatusQuery = False AndAlso HasReadWritePermissions(Me.m_objLicenceManagerSettings.LicenceFilePath) = False Then
                        ' The timer is stopped around the modal box because Windows Forms timer
                        ' ticks keep firing while a dialog pumps messages. Without this, a poll
                        ' could re-enter this method while the user is still answering.
                        StopPolling()
                        MessageBox.Show("QUAVOVEX Licence Manager cannot access the licence store file, please check you have the neccessary permissions to use this licence.", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        StartPolling()
                        ' bJustStatusQuery is always False in this branch, so only polling callers
                        ' reach the rethrow.
                        If bJustPolling Or bJustStatusQuery = True Then
                            ' This rethrow lands in the outer Catch ex2 below, so the caller gets
                            ' Nothing back, not an exception.
                            Throw ex
                        Else
                            Return Nothing
                        End If
                    Else
                        If bJustPolling = True Or bJustStatusQuery = True Then
                            Throw ex
                        Else
                            StopPolling()
                            intVal = MessageBox.Show("No licence of that name exists, would you like to add one now?", "QUAVOVEX Licence Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            StartPolling()
                            If intVal = MsgBoxResult.Yes Then
                                If ShowLicenceWizard(LicenceViewerTask.NewLicence.ToString) Then
                                End If
                            Else
                                Return Nothing
                            End If
                        End If
                    End If

                    ' Reopen the store and try again
                    m_objLicenceStore.OpenStore(m_objLicenceManagerSettings.LicenceFilePath)

                End Try
            Loop

            ' Update the time that this licence was accessed.
            If CDate(objTempLic.DateLastUsed) < CDate(myNow) Then objTempLic.DateLastUsed = myNow

            ' Save the change.
            m_objLicenceStore.SetLicenceInStore(SoftwareProduct, objTempLic)

            ' DateLastUsed only ever moves forward here, which feeds the rollback check in
            ' AuthenticateLicence. This function does not call Commit, so the change persists only
            ' when a later Commit runs.
            Return objTempLic

        Catch ex2 As Exception
            Return Nothing
        End Try

    End Function

    ' Function to get number of licence tokens in use for a given product
    Public Function LicenceTokensInUse(ByVal SoftwareProduct As String) As Int16
        Try
            ' On failure the function returns the Int16 default, 0.
            LicenceTokensInUse = m_objLicenceStore.TokenCount(SoftwareProduct)
        Catch ex As Exception
        End Try
    End Function

    ' Gets path to licence store file that is used by this component
    Public Function GetPathToLicenceStoreFile() As String

        Try
            Return m_objLicenceManagerSettings.LicenceFilePath

        Catch ex As Exception
            Return vbNullString
        End Try
    End Function

    ' Returns a Collection of licence names
    Public Function GetAllLicenceNames() As Collection

        Try
            Return m_objLicenceStore.GetAllLicenceNames

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#End Region

#Region "Initialize Licence Manager, Get product details, Create new licences"

    ' Initializes the component. Currently opens reference to licence store file
    Public Function InitializeLicenceManager(Optional ByVal regKeyParent As String = "", Optional ByVal hideInitDialogs As Boolean = False, Optional ByVal Product As clsProduct = Nothing) As Boolean

        Dim strLicence As String
        Dim intVal As MsgBoxResult

        ' Create a new instance of cls_MgrSettings and individually set up the properties.
        ' Setting a LicenceManagerSettings.Product will cascade changes to RegistryKey and LicenceStoreFile
        ' Setting LicenceFileDirectory will cascade changes to LicenceFilePath

        Try

            ' Each call discards any earlier store and settings, so calling it again fully resets
            ' the component.
            m_objLicenceStore = New clsLicenceStore
            m_objLicenceManagerSettings = New clsLicenceManagerSettings

            ' This flag outlives the call. CheckDaysLeftToRun reads it on every later
            ' authentication.
            m_boolHideDialogs = hideInitDialogs

            If Not Product Is Nothing Then
                m_objLicenceManagerSettings.Product = Product
            Else
                m_objLicenceManagerSettings.Product = GetProduct()
            End If

            ' GetProduct returns Nothing for a name it does not recognise, which ends
            ' initialisation here.
            If m_objLicenceManagerSettings.Product Is Nothing Then
                Return False
            End If

            m_objLicenceManagerSettings.RegistryKey = Me.m_objLicenceManagerSettings.Product.RegKey
            ' A non-empty regKeyParent replaces the product's own registry key.
            If regKeyParent <> "" Then
                m_objLicenceManagerSettings.RegistryKey = regKeyParent
            End If

            If m_objLicenceManagerSettings.GetSettingsFromRegistry = True Then
                ' Have your old settings so see if they work...
                If Not m_objLicenceManagerSettings.LicenceFileExists Then
                    ' Have your old settings but the file doesn't work
                    If Not m_boolHideDialogs AndAlso Not ShowLicenceWizard(LicenceViewerTask.FirstNewLicence.ToString) Then
                        Return False
                    End If
                End If
            Else
                ' Can't find file location from registry - first time licence manager used for this product.
                ' registry location for licence store file - run first new licence wizard.
                If Not m_boolHideDialogs AndAlso Not ShowLicenceWizard(LicenceViewerTask.FirstNewLicence.ToString) Then
                    Return False
                End If
            End If

            ' Check the licence file exists here and open the licence store
            strLicence = Dir(m_objLicenceManagerSettings.LicenceFilePath, FileAttribute.Normal)

            ' At this point, we want to pop up the file select dialog box to let the user select an 
            ' alternative file.

            If strLicence <> m_objLicenceManagerSettings.LicenceFileName Then
                ' Dir returns the bare file name only when the file exists, and an empty string
                ' otherwise.
                If Not m_boolHideDialogs Then
                    intVal = MessageBox.Show("The LicenceStore File - " & m_objLicenceManagerSettings.LicenceFileName & " was not found" & vbCrLf & _
                                             "in " & m_objLicenceManagerSettings.LicenceFileDrive & "\" & m_objLicenceManagerSettings.LicenceFileDirectory & vbCrLf & _
                                             "Would you like to select an alternative LicenceStore?", _
                                             "QUAVOVEX Licence Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If intVal = MsgBoxResult.No Then
                        If (m_objLicenceManagerSettings.Product.RegProductName.Contains("DefinIT")) Then
                            MessageBox.Show("This software will not function without a valid LicenceStore File." & vbCrLf & _
                                            "Please contact BRIROVIO Bookshops Customer Centre.", _
                                             "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show("This software will not function without a valid LicenceStore File." & vbCrLf & _
                                            "Please ring QUAVOVEX Customer Centre between 9am and 5pm Monday to Friday on 0800 000 0001.", _
                                             "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                        m_objLicenceStore = Nothing
                    Else
                        If m_objLicenceManagerSettings.Product Is Nothing Then
                            m_objLicenceManagerSettings.Product = GetProduct()
                        End If
                        m_objLicenceManagerSettings.SelectLicenceFile("please locate licence file to use....")
                        ' The result is False even after a file is chosen. The caller must
                        ' initialise again to open the new file.
                        Return False
                    End If
                End If
            End If

            Try
                If File.Exists(m_objLicenceManagerSettings.LicenceFilePath) Then
                    m_objLicenceStore.OpenStore(m_objLicenceManagerSettings.LicenceFilePath)
                Else
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show("The LicenceStore file " & vbCrLf & m_objLicenceManagerSettings.LicenceFilePath & vbCrLf & "could not be opened." & vbCrLf, "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End Try

            ' The poll count restarts at zero for each initialisation.
            m_intPollCount = 0

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ' Gets the default software product information.

    ''' <summary>
    ''' Function called to obtain the license settings for the given product name. 
    ''' </summary>
    ''' <param name="product">String containing the name of the product to get license settings for.</param>
    ''' <returns>Returns a clsProduct object containing the licensing information for the specified product.</returns>
    Public Function GetProduct(Optional ByVal product As String = "") As clsProduct
        '
        ' what product are we running?...

        Try
            Dim oProduct As New clsProduct

            Dim strProduct As String

            strProduct = ""

            ' An explicit name wins over m_strProduct. If neither is set, Contains on Nothing
            ' throws and the Catch returns Nothing.
            If product <> "" Then
                strProduct = product
            Else
                strProduct = m_strProduct ' obtained in call to RequestLicenceToken() at initialization of worksheet object
            End If

            ' Matching is by case-sensitive substring, first match wins. A name containing two
            ' product names takes the earliest branch.
            If strProduct.Contains("ContractAdministrator") Then
                oProduct.RegProductName = "QUAVOVEX Contract Administrator"
                oProduct.RegCallingApplication = "QUAVOVEX Contract Administrator"
                oProduct.RegParentFolderName = "Software\QUAVABEX Ltd.\"
                oProduct.RegInstallFolderName = "Install\"
                oProduct.RegInstallPath = "InstallLocation"
                oProduct.RegLicenceDrive = "LicenceFileDrive"
                oProduct.RegLicenceDirectory = "LicenceFileDirectory"
                oProduct.RegLicenceFilename = "LicenceFileName"
                oProduct.RegBackupPath = "BackupPath"
                oProduct.RegKey = "Software\QUAVABEX Ltd.\LicenceManager"
            ElseIf strProduct.Contains("Scheduler") Then
                oProduct.RegProductName = "QUAVOVEX Scheduler"
                oProduct.RegCallingApplication = "QUAVOVEX Scheduler"
                oProduct.RegParentFolderName = "Software\QUAVABEX Ltd.\"
                oProduct.RegInstallFolderName = "Installation\"
                oProduct.RegInstallPath = "InstallPath"
                oProduct.RegLicenceDrive = "LicenceFileDrive"
                oProduct.RegLicenceDirectory = "LicenceFileDirectory"
                oProduct.RegLicenceFilename = "LicenceFileName"
                oProduct.RegKey = "Software\QUAVABEX Ltd.\QUAVOVEXScheduler\LicenceManager"
            ElseIf strProduct.Contains("DefinIT") Then
                oProduct.RegProductName = "DefinIT"
                oProduct.RegCallingApplication = "DefinIT"
                oProduct.RegParentFolderName = "Software\QUAVABEX Ltd.\"
                oProduct.RegInstallFolderName = "Install\"
                oProduct.RegInstallPath = "InstallLocation"
                oProduct.RegLicenceDrive = "LicenceFileDrive"
                oProduct.RegLicenceDirectory = "LicenceFileDirectory"
                oProduct.RegLicenceFilename = "LicenceFileName"
                oProduct.RegBackupPath = "BackupPath"
                oProduct.RegKey = "Software\QUAVABEX Ltd.\DefinIT\LicenceManager"
                'This helps us to pick out errors in other system files.  Firstly DefinIT Help and Reports
                STR_SOFTWARE_SUPPORT_MESSAGE = "Please ring BRIROVIO Bookshops Customer Centre between 9am and 5pm Monday to Friday" & vbCrLf & _
                                                "on 0800 000 0002 or e-mail support@helpdesk.example for assistance.  Alternatively, software " & _
                                                "support is also provided 24 hours a day, 7 days a week in the new QUAVOVEX software support " & _
                                                "area at www.helpdesk.example/support/"
            ElseIf strProduct.Contains("Perspective") Then
                oProduct.RegProductName = "QUAVOVEXPerspective"
                oProduct.RegCallingApplication = "QUAVOVEXPerspective"
                oProduct.RegParentFolderName = "Software\QUAVABEX Ltd.\"
                oProduct.RegInstallFolderName = "Install\" ' CA install directory used (all licences will be stored there)
                oProduct.RegInstallPath = "InstallLocation" ' installpath
                oProduct.RegLicenceDrive = "LicenceFileDrive" ' licencedrive
                oProduct.RegLicenceDirectory = "LicenceFileDirectory" ' licencedirectory
                oProduct.RegLicenceFilename = "LicenceFileName" ' licencefilename
                oProduct.RegBackupPath = "BackupPath" ' backuppath
                oProduct.RegCreationInfo = "CreationInfo"
                ' Perspective has an empty registry key, and Scheduler sets no RegBackupPath.
                oProduct.RegKey = ""

            Else
                ' Unknown product
                Return Nothing
            End If

            Return oProduct

        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    ' Allows product to show licence wizard from within product
    Public Function ShowLicenceWizard(Optional ByVal strLicenceModRen As String = "", Optional ByVal productList As ListView = Nothing) As Boolean

        Dim objums As DialogResult
        Dim objFrmLicenceWizard As frmLicenceWizard
        Dim objGenerateLicenceRequestCode As clsLicenceUtils
        Dim objSaveSettingsInConst As clsLicenceManagerSettings
        Dim intVal As MsgBoxResult
        Dim strLicenceType As String

        ' Used to obtain a new licence for new product or add seats to 
        ' existing product.
        Try

            ' For tasks other than first-new and new, this form is replaced below by one built
            ' from the stored licence, and productList is not passed to it.
            objFrmLicenceWizard = New frmLicenceWizard(productList)

            ' Get required information from Licence Store for a New Licence and display in wizard
            ' Create wizard based on information already in store and task being performed on licence.

            If Not strLicenceModRen = LicenceViewerTask.FirstNewLicence.ToString And Not strLicenceModRen = LicenceViewerTask.NewLicence.ToString Then
                ' An empty task string also takes this path. If the lookup throws because no
                ' licence exists, the Catch returns False.
                objFrmLicenceWizard = New frmLicenceWizard(m_objLicenceStore.GetLicenceFromStore(m_strProduct))
            End If

            With objFrmLicenceWizard
                .Product = m_strProduct
                If m_enProductType = clsLicenceManager.Product.Scheduler Then .IsScheduler = True
                ' The wizard edits a copy, so cancelling leaves the live settings untouched.
                .LicenceManagerSettingsCopy = CopySettings(m_objLicenceManagerSettings)

                ' Create public instance of clsLicenceUtils component and create a new license code to be 
                ' used to request a new license.
                objGenerateLicenceRequestCode = New clsLicenceUtils()
                .txtLicCode.Text = objGenerateLicenceRequestCode.GenerateLicenceRequestCode(Me.m_objLicenceManagerSettings.LicenceFilePath)
                If m_enProductType = clsLicenceManager.Product.Scheduler Then
                    ' Scheduler request codes carry an "-E" suffix.
                    .txtLicCode.Text = .txtLicCode.Text & "-E"
                End If

                ' Decide type of licence wizard
                If strLicenceModRen = LicenceViewerTask.FirstNewLicence.ToString Then 'first new licence
                    .FirstNewLic = True
                    .NewLic = False
                    .ModifyLic = False
                    .RenewLic = False
                ElseIf strLicenceModRen = LicenceViewerTask.NewLicence.ToString Then
                    .FirstNewLic = False
                    .NewLic = True
                    .ModifyLic = False
                    .RenewLic = False
                ElseIf strLicenceModRen = LicenceViewerTask.ModifyLicence.ToString Then
                    .FirstNewLic = False
                    .NewLic = False
                    .ModifyLic = True
                    .RenewLic = False
                ElseIf strLicenceModRen = LicenceViewerTask.RenewLicence.ToString Then
                    .FirstNewLic = False
                    .NewLic = False
                    .ModifyLic = False
                    .RenewLic = True
                Else
                    .FirstNewLic = False
                    .NewLic = False
                    .ModifyLic = False
                    .RenewLic = False
                End If
            End With

            objums = objFrmLicenceWizard.ShowDialog()
            ' Wizard is cancelled, existing licence is not amended, just close the modal form.
            If objums = Windows.Forms.DialogResult.OK Then

                ' Set up temporary settings in case system has to roll back
                objSaveSettingsInConst = m_objLicenceManagerSettings
                ' Point licence manager settings to the settings chosen in the wizard
                m_objLicenceManagerSettings = CopySettings(objFrmLicenceWizard.LicenceManagerSettingsCopy)
                ' The live settings now point at the wizard's copy. Only a first licence keeps
                ' them; other tasks restore the saved settings below.
                m_objLicenceManagerSettings.RequestCode = objFrmLicenceWizard.RequestCode

                If objFrmLicenceWizard.IsNew = True Then
                    ' Stops the polling of licence in other applications;
                    ' The licence may have changed by the time it's called again

                    StopPolling()

                    ' The licence is written to its own PathToLicence, which may create that file
                    ' and leaves the store open on it.
                    CreateLicence(objFrmLicenceWizard.Licence)

                    ' Only a first licence keeps the location chosen in the wizard. Other tasks go
                    ' back to the previous settings.
                    If objFrmLicenceWizard.FirstNewLic = False Then
                        ' Sets back to original settings
                        m_objLicenceManagerSettings = objSaveSettingsInConst
                    End If

                    ' Display a message here to confirm new licence has been created
                    strLicenceType = ""
                    If objFrmLicenceWizard.Licence.IsStandalone = STR_TRUE Then
                        strLicenceType = STR_STANDALONE
                    ElseIf objFrmLicenceWizard.Licence.IsStandalone = STR_FALSE Then
                        strLicenceType = STR_NETWORK
                    End If

                    If objFrmLicenceWizard.ModifyLic = True Then
                        intVal = MessageBox.Show("A " & strLicenceType & " licence for " & objFrmLicenceWizard.Licence.ProductID & _
                                                 " " & objFrmLicenceWizard.Licence.ServiceLevel & _
                                                 " has been successfully installed in the file:" & vbCrLf & _
                                                 objFrmLicenceWizard.Licence.PathToLicence & vbCrLf & _
                                                 "This licence expires " & objFrmLicenceWizard.Licence.ExpiryDate & " and is for " & _
                                                 CStr(objFrmLicenceWizard.Licence.Seats) & " user(s)", _
                                                 "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' A cleared BackupPath means no backup copy is made below for a modified
                        ' licence.
                        m_objLicenceManagerSettings.BackupPath = ""
                        objFrmLicenceWizard.ModifyLic = False
                    ElseIf objFrmLicenceWizard.RenewLic = True Then
                        intVal = MessageBox.Show("A " & strLicenceType & " licence for " & objFrmLicenceWizard.Licence.ProductID & _
                                                 " " & objFrmLicenceWizard.Licence.ServiceLevel & _
                                                 " has been successfully installed in the file:" & vbCrLf & _
                                                 objFrmLicenceWizard.Licence.PathToLicence & vbCrLf & _
                                                 "This licence expires " & objFrmLicenceWizard.Licence.ExpiryDate & " and is for " & _
                                                 CStr(objFrmLicenceWizard.Licence.Seats) & " user(s)", _
                                                 "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' A cleared BackupPath means no backup copy is made below for a renewed
                        ' licence.
                        m_objLicenceManagerSettings.BackupPath = ""
                        objFrmLicenceWizard.RenewLic = False
                    Else
                        MessageBox.Show("A " & strLicenceType & " licence for " & objFrmLicenceWizard.Licence.ProductID & _
                                        " " & objFrmLicenceWizard.Licence.ServiceLevel & _
                                        " has been successfully installed in the file:" & vbCrLf & _
                                        objFrmLicenceWizard.Licence.PathToLicence & vbCrLf & _
                                        "This licence expires " & objFrmLicenceWizard.Licence.ExpiryDate & " and is for " & _
                                        CStr(objFrmLicenceWizard.Licence.Seats) & " user(s)", _
                                        "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    ' Call polling of other applications
                    StartPolling()

                    ' Save settings in registry for first licence.
                    ' Sets the backup path in registry first (for Modify/Replace/Renew) so that other
                    ' Registry entires remain the right 'reference'.
                    m_objLicenceManagerSettings.RequestCode = objFrmLicenceWizard.RequestCode
                    If Not m_objLicenceManagerSettings.BackupPath = "" Then
                        ' This copy overwrites any existing file at BackupPath. CreateBackup
                        ' ignores copy failures.
                        CreateBackup(m_objLicenceManagerSettings.LicenceFilePath, m_objLicenceManagerSettings.BackupPath)
                    End If
                    If objFrmLicenceWizard.FirstNewLic = True Then
                        If m_objLicenceManagerSettings.Product Is Nothing Then
                            m_objLicenceManagerSettings.Product = GetProduct()
                        End If
                    End If
                    ' Reading back straight after saving makes the in-memory settings match what
                    ' the registry now holds.
                    m_objLicenceManagerSettings.SaveSettingsInRegistry()
                    m_objLicenceManagerSettings.GetSettingsFromRegistry()

                End If

                'Reset Boolean value to allow Warning messageBox to be displayed - Grace Period Stuff
                IsWarningCheckBoxTicked = False

                ' This is set only when the wizard ends with OK.
                m_bSecurityEstablished = True

                m_objLicenceManagerSettings.RequestCode = objFrmLicenceWizard.RequestCode

                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function CreateLicence(ByVal objTempLicence As clsLicence) As Boolean

        ' Function used to create a licence based on details stored in a licence file.
        ' For this function to work, you need to have a valid licence file and the 
        ' contents description file. 
        ' LicenceFile represents details of licence purchased from licence server.  It is the clearinghouse
        ' of information between the licence server and client machine, as well as the application
        ' and client machine.  
        ' Application server logs content of license file here - then passes it onto the client
        ' machine to store. Licence Content Description file is an XML file which describes 
        ' the contents of the licence within the licence file. Licence Manager reads the licence
        ' file (with the support of the Licence Content Description file) and saves it as a license
        ' on commit. This function reads the two files to create & read a new licence in the 
        ' encrypted licence store file.

        If m_objLicenceStore Is Nothing Then
            ' The store can be Nothing here after InitializeLicenceManager gave up, or when the
            ' wizard runs before initialisation.
            m_objLicenceStore = New clsLicenceStore
        End If

        With objTempLicence
            If Not File.Exists(.PathToLicence) Then
                m_objLicenceStore.CreateLicenceFile(.PathToLicence)
            End If
        End With

        With objTempLicence
            m_objLicenceStore.OpenStore(.PathToLicence)
        End With

        With objTempLicence
            ' The storage name joins ProductID and ServiceLevel with no separator. ProductID "X"
            ' and ServiceLevel "Y" give "XY". The storage is created before the licence is written
            ' into it.
            m_objLicenceStore.CreateLicenceStorage(.ProductID + .ServiceLevel)
        End With

        With objTempLicence
            m_objLicenceStore.SetLicenceInStore(.ProductID + .ServiceLevel, objTempLicence)
        End With


        ' There is no Try here, so failures reach the caller. ShowLicenceWizard turns them into
        ' False.
        m_objLicenceStore.Commit()

    End Function

    'Creates a backup of settings

    Private Sub CreateBackup(ByVal strSource As String, ByVal strDest As String)
        Try
            File.Copy(strSource, strDest, True)
        Catch ex As Exception
        End Try

    End Sub

    ' Function to validate the destination of a stored licence file (user machine) against the
    ' host machine ID recorded in the licence.
    Private Function CompareHostMachineID(ByVal strLicPath As String, ByRef licMachineID As String) As Boolean

        ' If the machine ID does not map onto the licence file (i.e. the licence file has been moved
        ' to another machine), function returns false.

        Try
            Dim objDirInfo As DirectoryInfo
            ' GetParent gives the folder holding the licence file, and that folder must still
            ' exist.
            objDirInfo = Directory.GetParent(strLicPath)

            If Directory.Exists(objDirInfo.ToString) Then
                ' Authorise against the ID of the drive holding the licence file.
                If licMachineID <> HardDriveSerial(strLicPath) Then
                    Return False
                End If
                ' Any exception falls into the empty Catch and returns the default False.
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try

    End Function
#End Region

#Region "Public Properties for Application Usage"

    ' Opens the licence store file used by this component
    Public Sub OpenLicenceStoreFile()

        Try
            m_objLicenceStore.OpenStore(m_objLicenceManagerSettings.LicenceFilePath)
        Catch e As Exception
        End Try

    End Sub

#End Region

#Region "Public Function for new Licence Viewer"

    ' Public function for new Licence Viewer, used to renew, modify or add a server licence or new seats
    Public Sub AddUpgradeLicence(Optional ByVal strLicenceModRen As String = "")

        Try
            ' The seat is returned before the wizard runs so the token does not survive a licence
            ' change.
            If m_bHasToken = True AndAlso Not m_objLicenceToken Is Nothing Then
                ReturnLicenceToken()
            End If

            ' Fresh settings are reloaded from the registry, because ReturnLicenceToken clears
            ' them.
            m_objLicenceManagerSettings = New clsLicenceManagerSettings

            If m_objLicenceManagerSettings.Product Is Nothing Then
                m_objLicenceManagerSettings.Product = GetProduct()
            End If

            m_objLicenceManagerSettings.GetSettingsFromRegistry()

            ' Call to funtion to obtain a new licence for new product or add seats to 
            ' existing product.
            OpenLicenceStoreFile()

            ShowLicenceWizard(strLicenceModRen)

            ' Set up a new licence token for the current operator
            If m_bHasToken = True Then
                RequestLicenceToken(m_strProduct)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ' Public function for new Licence Viewer, used to renew, modify or add a server licence or new seats
    Public Sub RenewLicence(Optional ByVal strLicenceModRen As String = "")

        Try
            ' The seat is returned before the wizard runs so the token does not survive a licence
            ' change.
            If m_bHasToken = True AndAlso Not m_objLicenceToken Is Nothing Then
                ReturnLicenceToken()
            End If

            m_objLicenceManagerSettings = New clsLicenceManagerSettings
            If m_objLicenceManagerSettings.Product Is Nothing Then
                m_objLicenceManagerSettings.Product = GetProduct()
            End If
            m_objLicenceManagerSettings.GetSettingsFromRegistry()

            ' Call to funtion to obtain a new licence for new product or add seats to 
            ' existing product.
            
            OpenLicenceStoreFile()

            ShowLicenceWizard(strLicenceModRen)

            ' Set up a new licence token for the current operator
            If m_bHasToken = True Then
                RequestLicenceToken(m_strProduct)
            End If


        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Public methods for accessing licence and token sets"

    Public Function ChangeLicenceStore() As Boolean

        Try

            ' If the settings are Nothing, this throws and the empty Catch returns the default
            ' False.
            If m_objLicenceManagerSettings.Product Is Nothing Then
                m_objLicenceManagerSettings.Product = GetProduct()
            End If

            ' Set a new licence store file
            If m_objLicenceManagerSettings.SelectLicenceFile("Select LicenceStoreFile...") = True Then
                If m_bHasToken = True Then
                    RequestLicenceToken(m_strProduct)

                End If
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Public function to change LicenceStore. Inlcludes native checking and handling
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function ChangeLicenceStore(ByVal licenceStoreFileName As String) As Boolean
        Dim configFile As String
        Try
            ' The name is given without an extension, and the settings' extension is appended
            ' after a dot.
            m_objLicenceManagerSettings.LicenceFileName = licenceStoreFileName & "." & m_objLicenceManagerSettings.LicenceFileExtension
            ' The file is created where OpenStore below opens it.
            configFile = m_objLicenceManagerSettings.LicenceFilePath
            'If file  doesn't exist, assume we are installation and attempt to create
            If System.IO.File.Exists(configFile) = False Then
                ' The store can be Nothing when the component was never initialised, as during
                ' installation.
                If Me.m_objLicenceStore Is Nothing Then
                    Me.m_objLicenceStore = New clsLicenceStore
                End If
                Me.m_objLicenceStore.CreateLicenceFile(configFile)
            End If

            m_objLicenceStore.OpenStore(Me.m_objLicenceManagerSettings.LicenceFilePath)
            If m_bHasToken = True Then
                RequestLicenceToken(m_strProduct)
            End If
            Return True

        Catch ex As clsLicenceManagerException
            Me.ErrorManager(ex)
            Return False
        Catch ex As Exception
            Me.ErrorManager(ex)
            Return False
        End Try
    End Function

    ' Current function for Licence Viewer dll, uses LicenceManagerWrapper
    Public Function GetAllLicenceTokenNames(ByRef SoftwareProduct As String) As Collection

        Try
            ' Returns a collection of licence token names.
            GetAllLicenceTokenNames = m_objLicenceStore.GetAllLicenceTokenNames(SoftwareProduct)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ' Current function for Licence Viewer dll, uses LicenceManagerWrapper
    Public Function GetLicenceTokenDetails(ByRef SoftwareProduct As String, ByRef tokenName As String) As clsLicenceToken

        Try
            GetLicenceTokenDetails = m_objLicenceStore.GetLicenceTokenFromStore(SoftwareProduct, tokenName)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    ' Current function for Licence Viewer dll, uses LicenceManagerWrapper
    Public Function GetLicenceDetailsAsString(ByRef SoftwareProduct As String) As String
        ' THIS FUNCTION CAN FAIL WHEN FOLDER LOCATION OF LICENCE & LICENCE MANAGER HAS CHANGED
        ' Returns a State string
        Dim objTempLic As clsLicence

        Try
            objTempLic = New clsLicence
            objTempLic = m_objLicenceStore.GetLicenceFromStore(SoftwareProduct)

            'Update the time that this licence was accessed once
            If CDate(objTempLic.DateLastUsed) < CDate(myNow) Then objTempLic.DateLastUsed = myNow
            ' There is no Commit here, so the new DateLastUsed persists only with a later Commit.
            m_objLicenceStore.SetLicenceInStore(SoftwareProduct, objTempLic)

            'Pass this pure Xml back

            GetLicenceDetailsAsString = objTempLic.State

            objTempLic = Nothing

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Code to get a licence status from licence
    ''' </summary>
    ''' <param name="strSoftwareProduct">Product name to get the licence status for</param>
    Public Function GetLicenceInfoForStartup(ByVal strSoftwareProduct As String) As String
        ' Returns a State string

        Try
            Dim objTempLic As New clsLicence
            Dim objStateXml As New Xml.XmlDocument
            Dim strReturn As String
            Dim dtExpiry As Date
            Dim intSeats As Integer
            Dim strStandAlone As String

            objTempLic = m_objLicenceStore.GetLicenceFromStore(strSoftwareProduct)
            objStateXml.LoadXml(objTempLic.State)

            If Not objStateXml Is Nothing Then

                dtExpiry = objStateXml.DocumentElement.GetAttribute("ExpiryDate").ToString
                ' A missing or non-numeric Seats attribute throws, and the caller gets Nothing.
                intSeats = CType(objStateXml.DocumentElement.GetAttribute("Seats").ToString, Integer)
                strStandAlone = objStateXml.DocumentElement.GetAttribute("IsStandAlone").ToString

                ' The comparison ignores case, so "True" and "TRUE" also count as standalone.
                If strStandAlone.ToLower = "true" Then
                    strReturn = intSeats & " stand alone licence - licence expires " & dtExpiry
                Else
                    strReturn = intSeats & " network seat(s) - licence expires " & dtExpiry
                End If

            Else
                'Shouldn't get to here as should be guaranteed to be fine 
                strReturn = "Could not retrieve Licence Status"
            End If
            
            'Update the time that this licence was accessed
            If CDate(objTempLic.DateLastUsed) < CDate(myNow) Then objTempLic.DateLastUsed = myNow 
            ' There is no Commit here, so the new DateLastUsed persists only with a later Commit.
            m_objLicenceStore.SetLicenceInStore(strSoftwareProduct, objTempLic)

            Return strReturn

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Function to return a simple string to whoever asks
    ''' </summary>
    ''' <param name="strSoftwareProduct">Product name to get the licence status for</param>
    ''' <remarks>Works out which message to display and returns it</remarks>
    Public Function GetLicenceStatus(ByVal strSoftwareProduct As String) As String

        Try

            Dim dtExpiry As Date
            Dim intGracePeriod As Integer
            Dim intReminderPeriod As Integer
            Dim strStatus As String

            Dim objTempLic As New clsLicence
            Dim objStateXml As New Xml.XmlDocument

            ' This needs an open store. If m_objLicenceStore is Nothing, the call throws and
            ' Nothing is returned.
            objTempLic = m_objLicenceStore.GetLicenceFromStore(strSoftwareProduct)
            objStateXml.LoadXml(objTempLic.State)

            If Not objStateXml Is Nothing Then

                ' The string converts to Date under the current culture, which RequestLicenceToken
                ' requires to match STR_VALID_LICENCE_LOCALE.
                dtExpiry = objStateXml.DocumentElement.GetAttribute("ExpiryDate").ToString
                ' A missing attribute gives an empty string, the Integer conversion throws, and
                ' the caller gets Nothing.
                intGracePeriod = CType(objStateXml.DocumentElement.GetAttribute("GracePeriod").ToString, Integer)
                intReminderPeriod = CType(objStateXml.DocumentElement.GetAttribute("ReminderPeriod").ToString, Integer)

                If Now.AddDays(intGracePeriod) > dtExpiry Then
                    strStatus = "Your subscription has expired."

                ElseIf dtExpiry < Now And dtExpiry.AddDays(-intGracePeriod) > Now Then
                    strStatus = "You are in your grace period which will expire soon."

                ElseIf dtExpiry.AddDays(-intReminderPeriod) < Now And dtExpiry > Now Then
                    strStatus = "You are in the last month of your subscription."

                Else
                    strStatus = "Your subscription will expire on " & dtExpiry.ToLongDateString
                End If

            Else
                strStatus = "Could not retrieve Licence Status"
            End If

            'Update the time that this licence was accessed
            If CDate(objTempLic.DateLastUsed) < CDate(myNow) Then objTempLic.DateLastUsed = myNow
            ' There is no Commit here, so the new DateLastUsed persists only with a later Commit.
            m_objLicenceStore.SetLicenceInStore(strSoftwareProduct, objTempLic)

            Return strStatus

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ' Used by other functions to see if a Licence file name exists in the MgrSettings set - testing that
    ' It has been selected. 
    Private Function LicenceFileExists() As Boolean
        ' This is False when no settings exist or the file path does not exist.
        If Not (m_objLicenceManagerSettings Is Nothing) Then
            If Not File.Exists(m_objLicenceManagerSettings.LicenceFilePath) Then
                Return False
            End If

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Code to flush any zombie (i.e. those over a defined time for use) 
    ''' tokens from the store.
    ''' </summary>
    ''' <param name="strSoftwareProduct">Product name to check licences for</param>
    ''' <remarks>Sub to flush zombie tokens (power outages, abnormal shutdowns from crashes).
    ''' Provides a method for the system administrator to be able to free up licences when users do not
    ''' log off using the shutdown methods supplied in each product.</remarks>
    Public Sub FlushZombies(ByRef strSoftwareProduct As String)

        ' Flush Zombie tokens that still hold a licence when they are left unused for an amount of time defined
        ' in clsLicenceStore class
        Try
            'Call method in Licence store object that will flush the tokens
            'we will commit the store if Successful
            Me.m_objLicenceStore.FlushZombies(strSoftwareProduct)
            ' The flush is saved only if Commit runs. Failures anywhere are ignored.
            m_objLicenceStore.Commit()
        Catch ex As Exception
        End Try
    End Sub


#End Region

#Region "Private Licence manager code methods"

    ''' <summary>
    ''' Only five fields are copied. Product is shared, not duplicated, and RegistryKey and
    ''' RequestCode start empty. On failure the result is Nothing.
    ''' </summary>
    Private Function CopySettings(ByRef sourceSettings As clsLicenceManagerSettings) As clsLicenceManagerSettings
        Try
            Dim newSettings As clsLicenceManagerSettings = New clsLicenceManagerSettings
            With newSettings
                .LicenceFileDirectory = sourceSettings.LicenceFileDirectory
                .LicenceFileDrive = sourceSettings.LicenceFileDrive
                .LicenceFileName = sourceSettings.LicenceFileName
                .BackupPath = sourceSettings.BackupPath
                .Product = sourceSettings.Product
            End With
            CopySettings = newSettings
            newSettings = Nothing
        Catch ex As Exception
        End Try

    End Function

    ' Function to check if the licence drive is local or remote
    Private Function CheckLicenceDriveIsLocal(ByVal strDrive As String) As Boolean

        'Check if licence drive is local.  If it is a pathway, it must not be
        Dim strComputerName, strStringArray(), strString As String

        ' A drive string shorter than two characters makes Substring throw. There is no Try here,
        ' so AuthenticateLicence's Catch turns that into a refusal.
        strComputerName = Environment.MachineName
        strString = ""

        'Check if it is a pathway, i.e. starts with "\\"
        If strDrive.Substring(0, 2) = "\\" Then
            ' Splitting "\\HOST\share" on backslashes gives "", "", "HOST", "share", so index 2 is
            ' the host name. It is compared with this machine's name without regard to case.
            strStringArray = strDrive.Split("\"c)
            If Not strStringArray Is Nothing Then
                strString = strStringArray(2)
            End If
            'If found a pathway, check if that computer is this computer
            If strString.ToUpper = strComputerName.ToUpper Then
                'ie pathway specifies this computer.  So still local
                Return True
            Else
                '"Licence file is not local, Then, standalone will not work
                Return False
            End If
        Else
            'it is not a pathway so this is a local disk and therefore valid.
            Return True
        End If

    End Function

    ' Function to check the number of days remaining before the current licence expires.
    Private Function CheckDaysLeftToRun(ByRef ExpiryDate As String) As Boolean

        'If product is Perspective, don't check as perspective is not in this product and doesn't need to be stopped
        If m_strProduct.Contains("Perspective") Or m_strProduct.Contains("perspective") Then Return True

        Dim datToday As Date
        Dim datExp As Date
        Dim shtDaysLeft As Short
        Dim intVal As MsgBoxResult
        Dim strTitle As String, strMsg1 As String, strMsg2 As String, strMsg3 As String, strMsg4 As String, strHelpMsg As String, strQuestion As String, bleAutoTick As Boolean

        Try

            CheckDaysLeftToRun = False

            ' Find the date expected as the expiry date in the (encrypted) licence store.
            datToday = CDate(myNow())
            datExp = CDate(ExpiryDate)
            ' The count includes today, and the If below takes one day back once the expiry day is
            ' reached. With whole-day differences: expiry 10 days ahead gives 10+1 = 11; expiry
            ' today gives 0+1-1 = 0; expired 5 days ago gives -5+1-1 = -5.
            shtDaysLeft = CType(DateDiff(DateInterval.Day, datToday, datExp) + 1, Int16)
            ' Take one off the result if the licence expires today or has expired
            If datToday.Date >= datExp.Date Then
                shtDaysLeft -= 1
            End If

            ' Get fullname for selected product
            Dim strProdName As String
            ' Only names starting with ContractAdministrator are mapped to a display name. Other
            ' names appear as given.
            If m_strProduct.StartsWith("ContractAdministrator") Then
                strProdName = "QUAVOVEX Contract Administrator"
            Else
                strProdName = m_strProduct
            End If

            Select Case shtDaysLeft
                ' Below -30 the 30-day grace period is over. A False result makes
                ' AuthenticateLicence fail, so the product may not start.
                Case Is < -30
                    strMsg1 = "Your subscription to " & strProdName & " has expired."
                    strMsg2 = "You may no longer use the software."
                    strMsg3 = "For details on renewing your subscription please see the link below or contact" & vbCrLf & _
                                "QUAVOVEX Customer Centre on 0800 000 0001."
                    ' DefinIT licences show a different contact line.
                    If (m_objLicenceManagerSettings.Product.RegProductName.Contains("DefinIT")) Then
                        strMsg3 = "For details on renewing your subscription please see the link below or contact" & vbCrLf & _
                                    "BRIROVIO Bookshops Customer Centre on 0800 000 0002."
                    End If
                    strMsg4 = ""
                    strHelpMsg = ""
                    strTitle = "More about renewing your subscription"
                    strQuestion = "Do you wish to renew your subscription now?"
                    bleAutoTick = False


                    Dim frmMsgBox As New frmLicenceMsgBox(strMsg1, strMsg2, strMsg3, strMsg4, strHelpMsg, strTitle, strQuestion, bleAutoTick, LicenceStatus.LicenceExpired.ToString)

                    ' This is the only case that checks m_boolHideDialogs. With dialogs hidden, an
                    ' expired licence fails silently instead of offering renewal.
                    If m_boolHideDialogs = True Then Return False
                    intVal = frmMsgBox.ShowDialog()
                    ' The result is True only if the renewal wizard finishes with OK. Cancelling
                    ' it, or answering No, leaves the licence refused.
                    If intVal = MsgBoxResult.Yes Then
                        'Show Licence Wizard
                        If ShowLicenceWizard(LicenceViewerTask.RenewLicence.ToString) Then
                            CheckDaysLeftToRun = True
                        End If
                    Else
                        CheckDaysLeftToRun = False
                    End If

                Case Is < 0 And m_intPollCount < 1
                    'Still in grace period

                    ' Grace period warning messages
                    If m_intPollCount Mod 20 = 0 Then
                        strMsg1 = "Warning - Your subscription to " & strProdName & " expired" & vbCrLf & _
                                    "on " & ExpiryDate & "."
                        ' Days left in the grace period are shtDaysLeft + 30. For example, expired
                        ' 5 days ago (shtDaysLeft -5) reports 25 day(s), and the licence stops at
                        ' -31.
                        strMsg2 = "Unless you renew your subscription the software will cease to function at the" & vbCrLf & _
                                    "end of the grace period in " & CType(shtDaysLeft - (-30), Int16) & " day(s) time."
                        strMsg3 = "If you do not wish to renew please ensure that you export your data before" & vbCrLf & _
                                    "this grace period ends."
                        strMsg4 = "For details on renewing your subscription please see the link below or contact" & vbCrLf & _
                                    "QUAVOVEX Customer Centre on 0800 000 0001."
                        If (m_objLicenceManagerSettings.Product.RegProductName.Contains("DefinIT")) Then
                            strMsg4 = "For details on renewing your subscription please see the link below or contact" & vbCrLf & _
                                   "BRIROVIO Bookshops Customer Centre on 0800 000 0002."
                        End If
                        strHelpMsg = "Select No to continue using the software."
                        strTitle = "More about renewing your subscription"
                        strQuestion = "Do you wish to renew your subscription now?"
                        bleAutoTick = False


                        Dim frmMsgBox As New frmLicenceMsgBox(strMsg1, strMsg2, strMsg3, strMsg4, strHelpMsg, strTitle, strQuestion, bleAutoTick, LicenceStatus.LicenceInGracePeriod.ToString)
                        intVal = frmMsgBox.ShowDialog()

                        If intVal = MsgBoxResult.Yes Then
                            'Show Licence Wizard
                            ShowLicenceWizard(LicenceViewerTask.RenewLicence.ToString)
                        End If
                    End If
                    CheckDaysLeftToRun = True
                Case Is <= 30 And m_intPollCount < 1

                    ' The box is ticked from the warning dialog below. It suppresses this warning
                    ' until ShowLicenceWizard clears it after a successful wizard run.
                    If IsWarningCheckBoxTicked = True Then
                        CheckDaysLeftToRun = True
                        Exit Select
                    Else

                        strMsg1 = "Warning - your subscription will soon expire."
                        strMsg2 = "Your subscription to " & strProdName & " will expire on " & ExpiryDate & "," & vbCrLf & _
                                    "in " & shtDaysLeft & " day(s) time."
                        strMsg3 = "For details on renewing your subscription please see the link below or contact" & vbCrLf & _
                                    "QUAVOVEX Customer Centre on 0800 000 0001."
                        If (m_objLicenceManagerSettings.Product.RegProductName.Contains("DefinIT")) Then
                            strMsg3 = "For details on renewing your subscription please see the link below or contact" & vbCrLf & _
                                    "BRIROVIO Bookshops Customer Centre on 0800 000 0002."
                        End If
                        strMsg4 = ""
                        strHelpMsg = "Select No to continue using the software."
                        strTitle = "More about renewing your subscription"
                        strQuestion = "Do you wish to renew your subscription now?"
                        bleAutoTick = True

                        Dim frmMsgBox As New frmLicenceMsgBox(strMsg1, strMsg2, strMsg3, strMsg4, strHelpMsg, strTitle, strQuestion, bleAutoTick, LicenceStatus.LicenceInDate.ToString)
                        intVal = frmMsgBox.ShowDialog()

                        ' The tick is stored so later checks in this session skip this warning.
                        If frmMsgBox.CheckBox1.Checked = True Then
                            IsWarningCheckBoxTicked = True
                        Else
                            IsWarningCheckBoxTicked = False
                        End If

                        If intVal = MsgBoxResult.Yes Then
                            'shows LicenceWizard if user selects yes to renew now
                            ShowLicenceWizard()
                        End If

                        CheckDaysLeftToRun = True
                    End If
                Case Else
                    CheckDaysLeftToRun = True
            End Select
        Catch ex As Exception
        End Try

    End Function

#End Region


#Region "Class Initialize and Class Terminate"
    ''' <summary>
    ''' Initialise LicenceManager for known types of product
    ''' </summary>
    ''' <param name="Prod">Type of product using the licence manager</param>
    Public Sub New(Optional ByVal Prod As Product = Product.ContractAdministrator)
        ' The store extension is module-level, so the most recently constructed instance sets it
        ' for all. ContractAdministrator leaves it at its existing value.
        m_enProductType = Prod
        If Prod = Product.Perspective Then
            STR_LICSTORE_EXTENSION = ".persp"
        ElseIf Prod = Product.Scheduler Then
            STR_LICSTORE_EXTENSION = ".mgw"
        ElseIf Prod = Product.DefinIT Then
            STR_LICSTORE_EXTENSION = ".dit"
        End If
    End Sub
#End Region



End Class
