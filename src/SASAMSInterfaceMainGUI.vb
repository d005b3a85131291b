' Walks the user through choosing a processing mode, a database or source interface folder, and a
' transmission target. It then either generates interface files and posts them to LURITS over FTP
' or HTTP, or saves the choices as encrypted XML configuration and schedules a batch task. All
' state lives in form fields that each button handler reads and rewrites. Each handler enables
' only the next button, so the intended order is: processing mode, Select Database (school and
' provincial only), Create Interface, then Post File pressed twice. btCreateInterface_Click sets
' up the folder layout and fills emisNumber, provinceFolder and schoolStatusId, which
' btPostFile_Click needs to decide whether to upload and whether to fetch feedback. The library
' processor objects do the generation, transfer, XML encryption and scheduling, and this class
' sequences them and shows their messages in lbProcessingStatus.
Imports SASAMSInterfaceCLBPrj

Public Class SASamsInterfaceMainGUI
    ''' <summary>
    ''' This is declared without a type, so it is Object and holds whatever the XML processor
    ''' returns.
    ''' </summary>
    Dim rootNode
    ''' <summary>
    ''' Working directory captured at load; the system configuration file is written here, which is
    ''' the current directory and not necessarily the folder of the executable.
    ''' </summary>
    Dim systemBaseDirectory As String
    Dim configurationFileNameSystem As String
    ''' <summary>
    ''' databaseSelection first holds the path the user picked; in school and provincial mode Create
    ''' Interface rewrites it to point at the copy inside the Imported databases folder, so later
    ''' processing reads the copy.
    ''' </summary>
    Dim databaseSelection, databaseUsername, databasePassword As String
    Dim databaseSourceLocation, databaseTargetLocation As String
    Dim databaseDirectory, databaseBackupDirectory, databaseFailedDirectory As String
    ''' <summary>
    ''' fileSelection starts as the drive or folder the user picked and is extended into the
    ''' EMIS-level interface folder; posting reads and writes its "sent" and "receiving" subfolders,
    ''' so it must be fully built before Post File runs.
    ''' </summary>
    Dim fileSelection, fileConfiguration As String, fileFailedConfiguration As String
    ''' <summary>
    ''' These hold the transmission settings; the text boxes are copied into them only in the second
    ''' stage of Post File, while the radio handlers clear or default them, and updateSelections
    ''' displays them.
    ''' </summary>
    Dim fileTransmissionMedium, fileTransmissionHost, fileTransmissionPort, fileTransmissionRoot, fileTransmissionUsername, fileTransmissionPassword As String
    Dim luritsKey, sasamsKey As String
    ''' <summary>
    ''' processingEnvironment is "o", "p" or "s", matching the POP, provincial and school choices;
    ''' schoolStatusId is paired with it in btPostFile_Click to decide which uploads and feedback
    ''' downloads happen.
    ''' </summary>
    Dim schoolStatusId As String, processingEnvironment As String, provinceFolder As String
    Dim emisNumber As String, districtName As String
    ''' <summary>
    ''' When True, the flow stops after writing configuration and scheduling the task; no interface
    ''' files are generated or sent.
    ''' </summary>
    Dim saveConfiguration As Boolean
    ''' <summary>
    ''' Kept from Create Interface to Post File, because the file name and path lists filled during
    ''' generation drive the upload loops; in POP mode Post File replaces it.
    ''' </summary>
    Dim interfaceProcessor As SASamsInterfaceProcessor
    Dim ftpProcessor As SASAMSInterfaceFTPProcessor
    Dim httpProcessor As SASamsInterfaceHTTPProcessor
    Dim xmlProcessor As SASamsInterfaceXMLProcessor
    Dim taskProcessor As SASAMSInterfaceTaskProcessor
    ''' <summary>
    ''' Cursor saved before a long operation so it can be restored on every exit path, including
    ''' early returns on error.
    ''' </summary>
    Dim savedCursor As Cursor
    ''' <summary>
    ''' Rebuilds the summary box from the current fields every time; both passwords are always shown
    ''' as a fixed mask, so their values never reach the display.
    ''' </summary>
    Private Sub updateSelections()
        ' Clearing the selection before and after the rewrite keeps the replaced text from
        ' appearing highlighted.
        Me.tbSelections.SelectionLength = 0
        Me.tbSelections.DeselectAll()
        Me.tbSelections.Text = "Processing environment = " & Me.processingEnvironment & vbCrLf
        Me.tbSelections.Text &= "Database path = " & Me.databaseSelection & vbCrLf
        Me.tbSelections.Text &= "Database username = " & Me.databaseUsername & vbCrLf
        Me.tbSelections.Text &= "Database password = *******" & vbCrLf
        Me.tbSelections.Text &= "Interface files path = " & Me.fileSelection & vbCrLf
        Me.tbSelections.Text &= "Transmission medium = " & Me.fileTransmissionMedium & vbCrLf
        Me.tbSelections.Text &= "Transmission host = " & Me.fileTransmissionHost & vbCrLf
        Me.tbSelections.Text &= "Transmission port = " & Me.fileTransmissionPort & vbCrLf
        Me.tbSelections.Text &= "FTP root directory  = " & Me.fileTransmissionRoot & vbCrLf
        Me.tbSelections.Text &= "Transmission username = " & Me.fileTransmissionUsername & vbCrLf
        Me.tbSelections.Text &= "Transmission password = *******" & vbCrLf
        Me.tbSelections.SelectionLength = 0
        Me.tbSelections.DeselectAll()
    End Sub
    ''' <summary>
    ''' Writes two XML files and then makes sure the batch task exists. It returns "" when the task
    ''' is in place and otherwise returns a message for the caller to show. File-system errors
    ''' during the save are not caught here; btPostFile_Click catches them.
    ''' </summary>
    Private Function saveConfigurationSettings() As String
        Dim taskStatusMessage As String
        ' A fresh processor and document on each call, so no nodes from an earlier save carry
        ' over.
        Me.xmlProcessor = New SASamsInterfaceXMLProcessor
        xmlProcessor.createDocument()
        ' Any exception from deleting an existing key is swallowed, so a first save with no stored
        ' key still goes on.
        Try
            xmlProcessor.deleteKey("lurits")
        Catch ex As Exception
        End Try
        Try
            xmlProcessor.deleteKey("sasams")
        Catch ex As Exception
        End Try
        Me.luritsKey = "<RSAKeyValue><Modulus>tMftkYkPiwmTQFHJfxHH9Ta065YYzoh2lQvsP8vlCXr6lXA7LQ9tjiRsE9dwfU+OzrkBvQZs3GUGC3EoVDIVQ/zsLvfvD3CudRJwXdJcpuvs/1osaZ6n0KJ8ioqqucrZmClJVL9/SfEEFCNoHsr2PVaVksMjXBVLO8D5ds7Cwj0=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"
        ' The sasams key pair is made on this machine and kept only in its key container.
        Me.sasamsKey = New Security.Cryptography.RSACryptoServiceProvider(1024).ToXmlString(True)
        ' Keys must be loaded before encryptXML runs below, since encryption names the "sasams"
        ' key.
        xmlProcessor.updateKeys(Me.luritsKey, Me.sasamsKey)
        ' rootNode receives whatever addChildOfRoot returns, and each setting becomes a child of
        ' it in the fixed order below.
        rootNode = xmlProcessor.addChildOfRoot("SASAMSInterfaceConfiguration", Nothing, Nothing, Nothing)
        xmlProcessor.addChildOfChild(rootNode, "ProcessingEnvironment", Nothing, Nothing, Me.processingEnvironment)
        xmlProcessor.addChildOfChild(rootNode, "DatabasePath", Nothing, Nothing, Me.databaseSelection)
        xmlProcessor.addChildOfChild(rootNode, "DatabaseUsername", Nothing, Nothing, Me.databaseUsername)
        xmlProcessor.addChildOfChild(rootNode, "DatabasePassword", Nothing, Nothing, Me.databasePassword)
        xmlProcessor.addChildOfChild(rootNode, "InterfaceFilesPath", Nothing, Nothing, Me.fileSelection)
        xmlProcessor.addChildOfChild(rootNode, "TransmissionMedium", Nothing, Nothing, Me.fileTransmissionMedium)
        xmlProcessor.addChildOfChild(rootNode, "TransmissionHostURL", Nothing, Nothing, Me.fileTransmissionHost)
        xmlProcessor.addChildOfChild(rootNode, "TransmissionPort", Nothing, Nothing, Me.fileTransmissionPort)
        xmlProcessor.addChildOfChild(rootNode, "TransmissionFTPDirectory", Nothing, Nothing, Me.fileTransmissionRoot)
        xmlProcessor.addChildOfChild(rootNode, "TransmissionUsername", Nothing, Nothing, Me.fileTransmissionUsername)
        xmlProcessor.addChildOfChild(rootNode, "TransmissionPassword", Nothing, Nothing, Me.fileTransmissionPassword)
        ' Both configuration folders are created on demand so saveDocument and any later
        ' failed-configuration handling have a target.
        If Not My.Computer.FileSystem.DirectoryExists(Me.fileConfiguration) Then
            My.Computer.FileSystem.CreateDirectory(Me.fileConfiguration)
        End If
        If Not My.Computer.FileSystem.DirectoryExists(Me.fileFailedConfiguration) Then
            My.Computer.FileSystem.CreateDirectory(Me.fileFailedConfiguration)
        End If
        ' Encryption runs only after the elements exist and before saving, so the password values
        ' are never written to disk in plain text by this method.
        xmlProcessor.encryptXML("DatabasePassword", "sasams")
        xmlProcessor.encryptXML("TransmissionPassword", "sasams")
        ' The per-school file name joins province and EMIS, for example provinceFolder "Gauteng"
        ' and emisNumber "700123456" give "SASAMSInterfaceConfiguration_Gauteng_700123456.xml"; an
        ' existing file is deleted first so saveDocument writes a new one.
        If My.Computer.FileSystem.FileExists(Me.fileConfiguration & "\SASAMSInterfaceConfiguration_" & Me.provinceFolder & "_" & Me.emisNumber & ".xml") Then
            My.Computer.FileSystem.DeleteFile(Me.fileConfiguration & "\SASAMSInterfaceConfiguration_" & Me.provinceFolder & "_" & Me.emisNumber & ".xml")
        End If
        xmlProcessor.saveDocument(Me.fileConfiguration & "\SASAMSInterfaceConfiguration_" & Me.provinceFolder & "_" & Me.emisNumber & ".xml")
        ' The second document holds only the encrypted location of the per-school configuration
        ' folder and goes to the system file in the working directory.
        xmlProcessor = New SASamsInterfaceXMLProcessor
        xmlProcessor.createDocument()
        rootNode = xmlProcessor.addChildOfRoot("SASAMSInterfaceConfiguration", Nothing, Nothing, Nothing)
        xmlProcessor.addChildOfChild(rootNode, "ConfigurationPath", Nothing, Nothing, Me.fileConfiguration)
        xmlProcessor.encryptXML("ConfigurationPath", "sasams")
        If My.Computer.FileSystem.FileExists(Me.configurationFileNameSystem) Then
            My.Computer.FileSystem.DeleteFile(Me.configurationFileNameSystem)
        End If
        xmlProcessor.saveDocument(Me.configurationFileNameSystem)
        ' A non-empty message from updateTask is treated as failure: the task is then scheduled
        ' and updated once more, and only a second non-empty message is returned. Any exception is
        ' turned into its message instead of reaching the caller.
        Try
            Me.taskProcessor = New SASAMSInterfaceTaskProcessor
            taskStatusMessage = taskProcessor.updateTask()
            If taskStatusMessage <> "" Then
                taskProcessor.scheduleTask()
                taskStatusMessage = taskProcessor.updateTask()
                If taskStatusMessage <> "" Then
                    Return taskStatusMessage
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ex.Message
        End Try

    End Function
    ''' <summary>
    ''' Sets the system configuration path and shows the mode choices with the first-step
    ''' instructions.
    ''' </summary>
    Private Sub SASamsInterfaceMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.systemBaseDirectory = System.IO.Directory.GetCurrentDirectory
        Me.configurationFileNameSystem = Me.systemBaseDirectory & "\SASAMSInterfaceConfiguration.xml"
        Me.lbProcessingEnvironment.Visible = True
        Me.pnlProcessingEnvironment.Visible = True
        Me.rbPointOfPresence.Visible = True
        Me.rbProvincial.Visible = True
        Me.rbSchool.Visible = True
        ' Checking the school option raises rbSchool_CheckedChanged when the state changes, which
        ' sets processingEnvironment to "s" and the button states, so school mode is the default.
        Me.rbSchool.Checked = True
        Me.lbProcessingStatus.TextAlign = ContentAlignment.MiddleLeft
        Me.lbProcessingStatus.Text = "1) Check to only configure (if so preferred), then" & vbCrLf
        Me.lbProcessingStatus.Text &= "2) Select processing mode (POP/provincial/school), then" & vbCrLf
        Me.lbProcessingStatus.Text &= "3) Press 'Select Database' to specify database path"
        Me.lbProcessingStatus.Show()

    End Sub
    ''' <summary>
    ''' Only records the choice; the flag is read later by the Select Database, Create Interface and
    ''' Post File handlers, and those handlers disable this check box once the flow starts.
    ''' </summary>
    Private Sub cbSaveConfiguration_CheckedChanged(sender As Object, e As EventArgs) Handles cbSaveConfiguration.CheckedChanged
        If Me.cbSaveConfiguration.CheckState = CheckState.Checked Then
            Me.lbSelectionStatus.Text = "Save Configuration Specification (No Execution)"
            Me.saveConfiguration = True
        Else
            Me.lbSelectionStatus.Text = "Execution Configuration Specification (No Save)"
            Me.saveConfiguration = False
        End If

    End Sub
    ''' <summary>
    ''' Also runs when the option becomes unchecked; then only the summary is refreshed. POP mode
    ''' skips database selection and enables Create Interface straight away.
    ''' </summary>
    Private Sub rbPointOfPresence_CheckedChanged(sender As Object, e As EventArgs) Handles rbPointOfPresence.CheckedChanged
        If Me.rbPointOfPresence.Checked Then
            Me.processingEnvironment = "o"
            Me.lbProcessingStatus.Text = "1) Check to only configure (if so preferred), then" & vbCrLf
            Me.lbProcessingStatus.Text &= "2) Select processing mode (POP/provincial/school), then" & vbCrLf
            Me.lbProcessingStatus.Text &= "3) Press 'Create Interface' for interface configuration"
            Me.btGetDatabasePath.Enabled = False
            Me.btCreateInterface.Enabled = True
            Me.btPostFile.Enabled = False
        End If
        Me.updateSelections()
    End Sub
    ''' <summary>
    ''' Provincial mode sets "p" and enables Select Database, as school mode does.
    ''' </summary>
    Private Sub rbProvincial_CheckedChanged(sender As Object, e As EventArgs) Handles rbProvincial.CheckedChanged
        If Me.rbProvincial.Checked Then
            Me.processingEnvironment = "p"
            Me.lbProcessingStatus.Text = "1) Check to only configure (if so preferred), then" & vbCrLf
            Me.lbProcessingStatus.Text &= "2) Select processing mode (POP/provincial/school), then" & vbCrLf
            Me.lbProcessingStatus.Text &= "3) Press 'Select Database' to specify database path"
            Me.btGetDatabasePath.Enabled = True
            Me.btCreateInterface.Enabled = False
            Me.btPostFile.Enabled = False
        End If
        Me.updateSelections()
    End Sub
    ''' <summary>
    ''' School mode sets "s"; this handler also runs once at load because of the default check.
    ''' </summary>
    Private Sub rbSchool_CheckedChanged(sender As Object, e As EventArgs) Handles rbSchool.CheckedChanged
        If Me.rbSchool.Checked Then
            Me.processingEnvironment = "s"
            Me.lbProcessingStatus.Text = "1) Check to only configure (if so preferred), then" & vbCrLf
            Me.lbProcessingStatus.Text &= "2) Select processing mode (POP/provincial/school), then" & vbCrLf
            Me.lbProcessingStatus.Text &= "3) Press 'Select Database' to specify database path"
            Me.btGetDatabasePath.Enabled = True
            Me.btCreateInterface.Enabled = False
            Me.btPostFile.Enabled = False
        End If
        Me.updateSelections()
    End Sub
    ''' <summary>
    ''' Hides the form while the file dialog is open, resets the transmission inputs, and locks the
    ''' mode choice so the chosen mode holds for the rest of the session.
    ''' </summary>
    Private Sub btGetDatabasePath_Click(sender As Object, e As EventArgs) Handles btGetDatabasePath.Click
        Me.Hide()
        Me.btPostFile.Text = "Post File"
        Me.tbUsername.Text = ""
        Me.tbPassword.Text = ""
        Me.tbHostAddress.Visible = False
        Me.lbHostAddress.Visible = False
        Me.tbFTPRoot.Visible = False
        Me.lbFTPRoot.Visible = False
        Me.tbPort.Visible = False
        Me.lbPort.Visible = False
        Me.rbUseFTPPost.Visible = False
        Me.rbUseHTTPPost.Visible = False
        Me.cbSaveConfiguration.Enabled = False
        Me.lbProcessingEnvironment.Visible = False
        Me.pnlProcessingEnvironment.Visible = False
        Me.rbPointOfPresence.Visible = False
        Me.rbProvincial.Visible = False
        Me.rbSchool.Visible = False
        ' FileName is cleared before showing the dialog, so a cancelled dialog leaves
        ' databaseSelection empty rather than keeping an earlier path.
        Me.ofdDatabasePath.FileName = ""
        Me.ofdDatabasePath.ShowDialog()
        Me.databaseSelection = Me.ofdDatabasePath.FileName
        ' Clearing the path and transmission fields means a new database choice starts a new
        ' session and does not reuse earlier targets.
        Me.databaseUsername = ""
        Me.fileSelection = ""
        Me.fileTransmissionMedium = ""
        Me.fileTransmissionHost = ""
        Me.fileTransmissionPort = ""
        Me.fileTransmissionRoot = ""
        Me.fileTransmissionUsername = ""
        Me.btExit.Enabled = True
        Me.updateSelections()
        ' An empty path means the dialog was cancelled: credentials are hidden and only Select
        ' Database stays usable.
        If Me.databaseSelection = "" Then
            Me.lbProcessingStatus.Text = "Press 'Select Database' to specify database path"
            Me.btGetDatabasePath.Enabled = True
            Me.btCreateInterface.Enabled = False
            Me.btPostFile.Enabled = False
            Me.lbUsername.Hide()
            Me.tbUsername.Hide()
            Me.tbPassword.Hide()
            Me.lbPassword.Hide()
        Else
            ' Both branches show the same controls; only the second instruction line differs
            ' between executing and saving configuration.
            If Not Me.saveConfiguration Then
                Me.lbProcessingStatus.Text = "1) Enter database username/password, then " & vbCrLf
                Me.lbProcessingStatus.Text &= "2) Press 'Create Interface'"
            Else
                Me.lbProcessingStatus.Text = "1) Enter database username/password, then " & vbCrLf
                Me.lbProcessingStatus.Text &= "2) Press 'Create Interface' for interface configuration"
            End If
            Me.lbUsername.Show()
            Me.tbUsername.Show()
            Me.tbPassword.Show()
            Me.lbPassword.Show()
            Me.btGetDatabasePath.Enabled = True
            Me.btCreateInterface.Enabled = True
            Me.btPostFile.Enabled = False
        End If
        Me.Show()
    End Sub
    ''' <summary>
    ''' Builds the interface folder layout and then either generates files (school or provincial),
    ''' copies a school EMIS folder into the POP area (POP), or prepares for saving configuration.
    ''' Each early return leaves a message in lbProcessingStatus.
    ''' </summary>
    Private Sub btCreateInterface_Click(sender As Object, e As EventArgs) Handles btCreateInterface.Click
        Dim sourcePath, sourceSubfolder As String
        Dim emisNumericValue As Integer = 0
        Dim errorsFolderFlag As Boolean = False
        Dim logsFolderFlag As Boolean = False
        Dim processedFolderFlag As Boolean = False
        Dim receivingFolderFlag As Boolean = False
        Dim sendingFolderFlag As Boolean = False
        Dim sentFolderFlag As Boolean = False
        Dim updatedFolderFlag As Boolean = False
        Dim invalidDatabaseMessage As String = ""

        Me.cbSaveConfiguration.Enabled = False
        ' Credentials are taken from the text boxes and then cleared, so the same boxes can be
        ' reused for transmission credentials.
        Me.databaseUsername = Me.tbUsername.Text
        Me.databasePassword = Me.tbPassword.Text
        Me.tbUsername.Text = ""
        Me.tbPassword.Text = ""
        Me.tbHostAddress.Text = ""
        ' POP mode has no database, so EMIS and district come from the source folder later instead
        ' of these queries.
        If Me.processingEnvironment <> "o" Then
            Me.interfaceProcessor = New SASamsInterfaceProcessor
            ' A failed lookup leaves Select Database and Create Interface enabled so the user can
            ' retype the credentials and try again.
            If Not Me.interfaceProcessor.retrieveEmisNumber(Me.databaseSelection, Me.databaseUsername, Me.databasePassword) Then
                Me.btGetDatabasePath.Enabled = True
                Me.btCreateInterface.Enabled = True
                Me.btPostFile.Enabled = False
                Me.btExit.Enabled = True
                Me.lbProcessingStatus.Text = "Cannot retrieve EMIS from the database" & vbCrLf
                Me.lbProcessingStatus.Text &= "(possibly due to invalid username/password)"
                Return
            End If
            ' The EMIS is trimmed because it is used in folder and file names.
            Me.emisNumber = Me.interfaceProcessor.getEmisNumber.Trim
            If Not Me.interfaceProcessor.retrieveDistrictName(Me.databaseSelection, Me.databaseUsername, Me.databasePassword) Then
                Me.btGetDatabasePath.Enabled = True
                Me.btCreateInterface.Enabled = True
                Me.btPostFile.Enabled = False
                Me.btExit.Enabled = True
                Me.lbProcessingStatus.Text = "Cannot retrieve district from the database" & vbCrLf
                Me.lbProcessingStatus.Text &= "(possibly due to invalid username/password)"
                Return
            End If
            Me.districtName = Me.interfaceProcessor.getDistrictName.Trim
            ' District names are normalised: repeated spaces are collapsed, then spaces become
            ' underscores, so "North  West District" becomes "North West District" and then
            ' "North_West_District".
            While Me.districtName.Contains("  ")
                Me.districtName = Me.districtName.Replace("  ", " ")
            End While
            While Me.districtName.Contains(" ")
                Me.districtName = Me.districtName.Replace(" ", "_")
            End While

        End If
        ' The first digit of the EMIS number picks the province folder. For example, "700123456"
        ' gives "Gauteng", and any other first character gives "National". In POP mode
        ' provinceFolder is set again from the source folder name.
        Select Case Strings.Left(Me.emisNumber, 1)
            Case "1"
                Me.provinceFolder = "WesternCape"
            Case "2"
                Me.provinceFolder = "EasternCape"
            Case "3"
                Me.provinceFolder = "NorthernCape"
            Case "4"
                Me.provinceFolder = "FreeState"
            Case "5"
                Me.provinceFolder = "KwazuluNatal"
            Case "6"
                Me.provinceFolder = "NorthWest"
            Case "7"
                Me.provinceFolder = "Gauteng"
            Case "8"
                Me.provinceFolder = "Mpumalanga"
            Case "9"
                Me.provinceFolder = "Limpopo"
            Case Else
                Me.provinceFolder = "National"

        End Select
        ' SelectedPath is cleared first, so a cancelled dialog yields "" and the handler returns
        ' with the buttons set for a retry.
        Me.fbdInterfaceFile.SelectedPath = ""
        Me.fbdInterfaceFile.Description = "Select the drive/folder containing " & ChrW(34) & "SASAMSInterface" & ChrW(34)
        Me.fbdInterfaceFile.ShowDialog()
        Me.fileSelection = Me.fbdInterfaceFile.SelectedPath.Trim()
        If Me.fileSelection = "" Then
            If Me.processingEnvironment <> "o" Then
                Me.btGetDatabasePath.Enabled = True
                Me.btCreateInterface.Enabled = True
                Me.btPostFile.Enabled = False
                Me.btExit.Enabled = True
            Else
                Me.btGetDatabasePath.Enabled = False
                Me.btCreateInterface.Enabled = True
                Me.btPostFile.Enabled = False
                Me.btExit.Enabled = True
            End If
            Return
        End If
        ' The last clause makes each of these three tests reject any selection whose path contains
        ' "\SASAMSInterface", so the user must pick the folder above it, such as a drive root.
        If Me.fileSelection.Contains("\SASAMSInterface\SASAMSInterfacePOP\SASAMSInterfacePOPFiles") Or Me.fileSelection.Contains("\SASAMSInterface\SASAMSInterfacePOP") Or Me.fileSelection.Contains("\SASAMSInterface") Then
            Me.lbProcessingStatus.Text = "The selected " & ChrW(34) & "SASAMSInterface" & ChrW(34) & " folder may not be used"
            Return
        End If
        If Me.fileSelection.Contains("\SASAMSInterface\SASAMSInterfaceProvince\SASAMSInterfaceProvinceFiles") Or Me.fileSelection.Contains("\SASAMSInterface\SASAMSInterfaceProvince") Or Me.fileSelection.Contains("\SASAMSInterface") Then
            Me.lbProcessingStatus.Text = "The selected " & ChrW(34) & "SASAMSInterface" & ChrW(34) & " folder may not be used"
            Return
        End If

        If Me.fileSelection.Contains("\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceSchoolFiles") Or Me.fileSelection.Contains("\SASAMSInterface\SASAMSInterfaceSchool") Or Me.fileSelection.Contains("\SASAMSInterface") Then
            Me.lbProcessingStatus.Text = "The selected " & ChrW(34) & "SASAMSInterface" & ChrW(34) & " folder may not be used"
            Return
        End If
        ' Repeated backslashes are collapsed and one trailing backslash is dropped, so a drive
        ' root "D:\" becomes "D:" and the fixed subpaths appended below start with a single
        ' separator.
        While Me.fileSelection.Contains("\\")
            Me.fileSelection = Me.fileSelection.Replace("\\", "\")
        End While
        If Me.fileSelection.EndsWith("\") Then
            Me.fileSelection = Me.fileSelection.Remove(Me.fileSelection.LastIndexOf("\"), 1)
        End If
        ' For school and provincial mode, the configuration, database and files folders all sit
        ' under the mode's own branch of SASAMSInterface.
        If Me.processingEnvironment <> "o" Then
            Me.databaseSourceLocation = Me.databaseSelection
            If Me.processingEnvironment = "p" Then
                Me.fileConfiguration = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceProvince\SASAMSInterfaceProvinceConfigurations"
                Me.fileFailedConfiguration = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceProvince\SASAMSInterfaceProvinceFailedConfigurations"
                Me.databaseDirectory = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceProvince\SASAMSInterfaceProvinceDatabases\SASAMSInterfaceProvinceDatabasesImported"
                Me.databaseBackupDirectory = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceProvince\SASAMSInterfaceProvinceDatabases\SASAMSInterfaceProvinceDatabasesProcessed"
                Me.databaseFailedDirectory = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceProvince\SASAMSInterfaceProvinceDatabases\SASAMSInterfaceProvinceDatabasesFailed"
                ' The files folder ends in province and EMIS, for example "D:" with "Gauteng" and
                ' "700123456" gives
                ' "D:\SASAMSInterface\SASAMSInterfaceProvince\SASAMSInterfaceProvinceFiles\Gauteng\700123456".
                Me.fileSelection = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceProvince\SASAMSInterfaceProvinceFiles\" & Me.provinceFolder & "\" & Me.emisNumber
            Else
                Me.fileConfiguration = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceSchoolConfigurations"
                Me.fileFailedConfiguration = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceProvinceFailedConfigurations"
                Me.databaseDirectory = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceSchoolDatabases\SASAMSInterfaceSchoolDatabasesImported"
                Me.databaseFailedDirectory = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceSchoolDatabases\SASAMSInterfaceSchoolDatabasesFailed"
                Me.databaseBackupDirectory = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceSchoolDatabases\SASAMSInterfaceSchoolDatabasesProcessed"
                Me.fileSelection = Me.fileSelection & "\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceSchoolFiles\" & Me.provinceFolder & "\" & Me.emisNumber
            End If
            ' Target and new selection are the same path: the Imported folder plus the original
            ' file name, so "C:\data\school.mdb" maps to "<Imported folder>\school.mdb".
            Me.databaseTargetLocation = Me.databaseDirectory & "\" & Me.databaseSelection.Substring(Me.databaseSelection.LastIndexOf("\") + 1)
            Me.databaseSelection = Me.databaseDirectory & "\" & Me.databaseSelection.Substring(Me.databaseSelection.LastIndexOf("\") + 1)
            ' The three database folders are created on demand because CopyFile below needs the
            ' Imported folder to exist.
            If Not My.Computer.FileSystem.DirectoryExists(Me.databaseDirectory) Then
                My.Computer.FileSystem.CreateDirectory(Me.databaseDirectory)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(Me.databaseBackupDirectory) Then
                My.Computer.FileSystem.CreateDirectory(Me.databaseBackupDirectory)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(Me.databaseFailedDirectory) Then
                My.Computer.FileSystem.CreateDirectory(Me.databaseFailedDirectory)
            End If
            ' Copies the chosen database into the Imported folder, overwriting any earlier copy
            ' with the same name.
            My.Computer.FileSystem.CopyFile(Me.databaseSourceLocation, Me.databaseTargetLocation, True)
        Else
            ' In POP mode only the POP files folder is created now; the province and EMIS
            ' subfolders are appended after the source folder has been checked.
            Me.fileConfiguration = Me.fileSelection & "\SASAMSInterface\SASAMSInterfacePOP\SASAMSInterfacePOPConfigurations"
            Me.fileFailedConfiguration = Me.fileSelection & "\SASAMSInterface\SASAMSInterfacePOP\SASAMSInterfacePOPFailedConfigurations"
            Me.fileSelection = Me.fileSelection & "\SASAMSInterface\SASAMSInterfacePOP\SASAMSInterfacePOPFiles"
            If Not My.Computer.FileSystem.DirectoryExists(Me.fileSelection) Then
                My.Computer.FileSystem.CreateDirectory(Me.fileSelection)
            End If
        End If
        Me.updateSelections()
        ' POP mode takes its EMIS and province from a second folder choice, which must be an EMIS
        ' folder under the school files tree.
        If Me.processingEnvironment = "o" Then
            Me.fbdInterfaceFile.SelectedPath = ""
            Me.fbdInterfaceFile.Description = "Select the EMIS folder containing interface files"
            Me.fbdInterfaceFile.ShowDialog()
            ' Forward slashes are turned into backslashes so the substring and LastIndexOf steps
            ' below see a single separator style.
            sourcePath = Me.fbdInterfaceFile.SelectedPath.Trim().Replace("/", "\")
            If sourcePath = "" Then
                Return
            End If
            ' The trailing backslash in the required text means the selection must lie below
            ' SASAMSInterfaceSchoolFiles, not be that folder itself.
            If Not sourcePath.Contains("\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceSchoolFiles\") Then
                Me.lbProcessingStatus.Text = "The selected source folder may not be used"
                Return
            End If
            If sourcePath = Me.fileSelection.Trim() Then
                Me.lbProcessingStatus.Text = "The source and target folders cannot be the same"
                Return
            End If
            ' The last path segment is the EMIS; CInt throws for a non-numeric name such as "abc",
            ' which is reported as an invalid folder name.
            Me.emisNumber = sourcePath.Substring(sourcePath.LastIndexOf("\") + 1)
            Try
                emisNumericValue = CInt(Me.emisNumber)
            Catch ex As Exception
                Me.lbProcessingStatus.Text = "The EMIS source folder name is not valid"
                Return
            End Try
            ' Two levels are stripped: the first removal exposes the province name, the second
            ' must leave a path that still contains the school files folder. For example
            ' "...\SASAMSInterfaceSchoolFiles\Gauteng\700123456" gives EMIS "700123456" and
            ' province "Gauteng".
            sourcePath = sourcePath.Remove(sourcePath.LastIndexOf("\"))
            Me.provinceFolder = sourcePath.Substring(sourcePath.LastIndexOf("\") + 1)
            sourcePath = sourcePath.Remove(sourcePath.LastIndexOf("\"))
            If Not sourcePath.Contains("\SASAMSInterface\SASAMSInterfaceSchool\SASAMSInterfaceSchoolFiles") Then
                Me.lbProcessingStatus.Text = "The selected source folder may not be used"
                Return
            End If
            ' The source EMIS folder must contain all seven working subfolders; matching is by
            ' exact, case-sensitive suffix, so "Errors" would not count as "errors".
            For Each sourceSubfolder In My.Computer.FileSystem.GetDirectories(Me.fbdInterfaceFile.SelectedPath.Trim)
                sourceSubfolder = sourceSubfolder.Replace("/", "\")
                If sourceSubfolder.EndsWith("\errors") Then
                    errorsFolderFlag = True
                End If
                If sourceSubfolder.EndsWith("\logs") Then
                    logsFolderFlag = True
                End If
                If sourceSubfolder.EndsWith("\processed") Then
                    processedFolderFlag = True
                End If
                If sourceSubfolder.EndsWith("\receiving") Then
                    receivingFolderFlag = True
                End If
                If sourceSubfolder.EndsWith("\sending") Then
                    sendingFolderFlag = True
                End If
                If sourceSubfolder.EndsWith("\sent") Then
                    sentFolderFlag = True
                End If
                If sourceSubfolder.EndsWith("\updated") Then
                    updatedFolderFlag = True
                End If
            Next sourceSubfolder
            ' Missing folders are reported one at a time in this fixed order, so the user sees
            ' only the first missing one.
            If Not errorsFolderFlag Then
                Me.lbProcessingStatus.Text = "Missing the " & ChrW(34) & "errors" & ChrW(34) & " folder"
                Return
            End If
            If Not logsFolderFlag Then
                Me.lbProcessingStatus.Text = "Missing the " & ChrW(34) & "logs" & ChrW(34) & " folder"
                Return
            End If
            If Not processedFolderFlag Then
                Me.lbProcessingStatus.Text = "Missing the " & ChrW(34) & "processed" & ChrW(34) & " folder"
                Return
            End If
            If Not receivingFolderFlag Then
                Me.lbProcessingStatus.Text = "Missing the " & ChrW(34) & "receiving" & ChrW(34) & " folder"
                Return
            End If
            If Not sendingFolderFlag Then
                Me.lbProcessingStatus.Text = "Missing the " & ChrW(34) & "sending" & ChrW(34) & " folder"
                Return
            End If
            If Not sentFolderFlag Then
                Me.lbProcessingStatus.Text = "Missing the " & ChrW(34) & "sent" & ChrW(34) & " folder"
                Return
            End If
            If Not updatedFolderFlag Then
                Me.lbProcessingStatus.Text = "Missing the " & ChrW(34) & "updated" & ChrW(34) & " folder"
                Return
            End If
            ' The whole source folder is copied, overwriting, into POP files\province\EMIS, which
            ' becomes the folder whose "sent" files are posted.
            Me.fileSelection = Me.fileSelection & "\" & Me.provinceFolder & "\" & Me.emisNumber
            My.Computer.FileSystem.CopyDirectory(Me.fbdInterfaceFile.SelectedPath.Trim, Me.fileSelection, True)
            ' Status "9" is the value that, paired with POP mode, lets btPostFile_Click both
            ' upload and fetch feedback.
            Me.schoolStatusId = "9"
            Me.updateSelections()
            ' With or without saving configuration, POP mode goes straight to Post File, since no
            ' generation step is needed.
            If Not Me.saveConfiguration Then
                Me.lbProcessingStatus.Text = "Press 'Post File' to proceed with post transmission"
                Me.btGetDatabasePath.Enabled = False
                Me.btCreateInterface.Enabled = True
                Me.btPostFile.Enabled = True
                Me.btExit.Enabled = True
            Else
                Cursor.Current = Me.savedCursor
                Me.Enabled = True
                Me.lbUsername.Visible = False
                Me.tbUsername.Visible = False
                Me.lbPassword.Visible = False
                Me.tbPassword.Visible = False
                Me.lbProcessingStatus.Text = "Press 'Post File' to proceed with post configuration"
                Me.btPostFile.Text = "Post File"
                Me.btGetDatabasePath.Enabled = False
                Me.btCreateInterface.Enabled = True
                Me.btPostFile.Enabled = True
                Me.btExit.Enabled = True
            End If
            Return
        End If
        ' School and provincial execution: generation runs on the UI thread, so the form is
        ' disabled and a wait cursor shown until createInterfaceFiles returns.
        If Not Me.saveConfiguration Then
            Me.lbUsername.Visible = False
            Me.tbUsername.Visible = False
            Me.lbPassword.Visible = False
            Me.tbPassword.Visible = False
            Me.btGetDatabasePath.Enabled = False
            Me.btCreateInterface.Enabled = False
            Me.btPostFile.Enabled = False
            Me.btExit.Enabled = False
            Me.lbProcessingStatus.Text = "Please wait - SASAMS interface generation in progress"
            Me.savedCursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            Me.Enabled = False
            Me.interfaceProcessor = New SASamsInterfaceProcessor
            ' Generation gets the common application data folder, the copied database, the
            ' credentials, the EMIS-level files folder and the mode letter; an empty return string
            ' means success and any other string is shown as the error.
            invalidDatabaseMessage = Me.interfaceProcessor.createInterfaceFiles(Me.getAppDataPath, Me.databaseSelection, Me.databaseUsername, Me.databasePassword, Me.fileSelection, Me.processingEnvironment)
            Cursor.Current = Me.savedCursor
            Me.Enabled = True
            ' On success the EMIS and school status are taken from the processor, and the status
            ' decides in Post File which transfers are allowed.
            If invalidDatabaseMessage = "" Then
                Me.emisNumber = Me.interfaceProcessor.getEmisNumber
                Me.schoolStatusId = Me.interfaceProcessor.getSchoolStatusId
                Me.lbProcessingStatus.Text = "SASAMS interface generated successfully"
                Me.btGetDatabasePath.Enabled = False
                Me.btCreateInterface.Enabled = False
                Me.btPostFile.Enabled = True
                Me.btExit.Enabled = True
            Else
                Me.lbProcessingStatus.Text = invalidDatabaseMessage
                Me.btGetDatabasePath.Enabled = True
                Me.btCreateInterface.Enabled = True
                Me.btPostFile.Enabled = False
                Me.btExit.Enabled = True
            End If
        Else
            ' In save mode no files are generated; the user goes straight to Post File to enter
            ' transmission settings for the saved configuration.
            Cursor.Current = Me.savedCursor
            Me.Enabled = True
            Me.lbUsername.Visible = False
            Me.tbUsername.Visible = False
            Me.lbPassword.Visible = False
            Me.tbPassword.Visible = False
            Me.lbProcessingStatus.Text = "Press 'Post File' to proceed with post configuration"
            Me.btPostFile.Text = "Post File"
            Me.btGetDatabasePath.Enabled = True
            Me.btCreateInterface.Enabled = False
            Me.btPostFile.Enabled = True
            Me.btExit.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Two-stage handler keyed by the button text: with "Post File" it shows the transmission
    ''' inputs and renames the button; with any other text it validates the inputs and then either
    ''' saves configuration or uploads files and downloads feedback.
    ''' </summary>
    Private Sub btPostFile_Click(sender As Object, e As EventArgs) Handles btPostFile.Click
        ' The counters report how many files were posted and received; they are reset before each
        ' upload run.
        Dim i As Integer, fileCounter As Integer, errorFilesCounter As Integer, updateFilesCounter As Integer = 0
        Dim sentFilePath As String
        Dim failureMessage As String = ""

        Me.lbProcessingEnvironment.Visible = False
        Me.pnlProcessingEnvironment.Visible = False
        Me.rbPointOfPresence.Visible = False
        Me.rbProvincial.Visible = False
        Me.rbSchool.Visible = False
        Me.cbSaveConfiguration.Enabled = False
        Me.lbHostAddress.Visible = True
        Me.tbHostAddress.Visible = True
        Me.lbUsername.Visible = True
        Me.tbUsername.Visible = True
        Me.lbPassword.Visible = True
        Me.tbPassword.Visible = True
        Me.rbUseFTPPost.Visible = True
        Me.rbUseHTTPPost.Visible = True
        Me.btCreateInterface.Enabled = False
        ' If FTP is not chosen, HTTP is forced, so a medium is always set when the second stage
        ' begins.
        If Me.btPostFile.Text.Trim = "Post File" Then
            If Me.rbUseFTPPost.Checked Then
                Me.tbPort.Text = "21"
                Me.lbPort.Visible = True
                Me.tbPort.Visible = True
                Me.tbFTPRoot.Text = "/ftproot"
                Me.lbFTPRoot.Visible = True
                Me.tbFTPRoot.Visible = True
                If Not Me.saveConfiguration Then
                    Me.btPostFile.Text = "Start FTP"
                Else
                    Me.btPostFile.Text = "Save Configuration"
                End If
                Me.fileTransmissionMedium = "ftp"
            Else
                Me.tbPort.Text = "" 'Disabled for http post
                Me.lbPort.Visible = False
                Me.tbPort.Visible = False
                ' Setting this option can raise the radio handlers, which clear the host and
                ' credential boxes; the button text is set again just after, so the final state
                ' matches the chosen medium.
                Me.rbUseHTTPPost.Checked = True
                If Not Me.saveConfiguration Then
                    Me.btPostFile.Text = "Start HTTP"
                Else
                    Me.btPostFile.Text = "Save Configuration"
                End If
                Me.fileTransmissionMedium = "http"
            End If
            If Not Me.saveConfiguration Then
                Me.lbProcessingStatus.Text = "Enter all fields before starting the transmission"
            Else
                Me.lbProcessingStatus.Text = "Enter all fields before saving the configuration"
            End If
            Me.updateSelections()
        Else
            ' Inputs are trimmed copies of the text boxes, so leading or trailing spaces never
            ' reach the checks or the saved configuration.
            Me.fileTransmissionHost = Me.tbHostAddress.Text.Trim
            Me.fileTransmissionPort = Me.tbPort.Text.Trim
            Me.fileTransmissionRoot = Me.tbFTPRoot.Text.Trim
            Me.fileTransmissionUsername = Me.tbUsername.Text.Trim
            Me.fileTransmissionPassword = Me.tbPassword.Text.Trim
            ' FTP needs host, root and port but not credentials; HTTP needs host, username and
            ' password, and its port and root are blanked.
            If (Me.fileTransmissionMedium = "ftp" And (Me.fileTransmissionHost = "" Or Me.fileTransmissionRoot = "" Or Me.fileTransmissionPort = "")) Then
                If Me.saveConfiguration Then
                    Me.lbProcessingStatus.Text = "Enter all fields before saving the configuration"
                Else
                    Me.lbProcessingStatus.Text = "Enter all fields before starting the transmission"
                End If
                Return
            ElseIf (Me.fileTransmissionMedium = "http" And (Me.fileTransmissionHost = "" Or Me.fileTransmissionUsername = "" Or Me.fileTransmissionPassword = "")) Then
                Me.fileTransmissionPort = ""
                Me.fileTransmissionRoot = ""
                If Me.saveConfiguration Then
                    Me.lbProcessingStatus.Text = "Enter all fields before saving the configuration"
                Else
                    Me.lbProcessingStatus.Text = "Enter all fields before starting the transmission"
                End If
                Return
            End If
            If (Me.fileTransmissionHost.StartsWith("http://") And Me.fileTransmissionHost.Length > 7) Or (Me.fileTransmissionHost.StartsWith("https://") And Me.fileTransmissionHost.Length > 8) Then
                Me.updateSelections()
            Else
                Me.lbProcessingStatus.Text = "Invalid format provided for host URL"
                Return
            End If
            ' In save mode the form is disabled and sent to the back while configuration and the
            ' task are written, and Finally restores it even when saving throws.
            If Me.saveConfiguration Then
                Me.lbProcessingStatus.Text = "Use 'Set password' to authorize batch job execution"
                Me.Enabled = False
                Me.SendToBack()
                Try
                    failureMessage = Me.saveConfigurationSettings()
                Catch ex As Exception
                    Me.lbProcessingStatus.Text = ex.Message
                    Return
                Finally
                    Me.Enabled = True
                    Me.BringToFront()
                End Try
                If failureMessage = "" Then
                    Me.lbProcessingStatus.Text = "1) Interface configuration saved successfully" & vbCrLf
                    Me.lbProcessingStatus.Text &= "2) Batch processing schedule created successfully" & vbCrLf
                    Me.lbProcessingStatus.Text &= "3) Remember that unauthorized batch jobs will not execute"
                Else
                    Me.lbProcessingStatus.Text = "1) Interface configuration saved successfully" & vbCrLf
                    Me.lbProcessingStatus.Text &= "2) Batch processing schedule could not be created" & vbCrLf
                    Me.lbProcessingStatus.Text &= "3) Try 'Control Panel/Scheduled Tasks' to create it)" & vbCrLf & failureMessage
                End If
                Return
            End If
            Me.btGetDatabasePath.Enabled = False
            Me.btCreateInterface.Enabled = False
            Me.btPostFile.Enabled = False
            Me.btExit.Enabled = False
            Me.lbProcessingStatus.Text = "Please wait while the SASAMS entries are being posted to LURITS"
            Me.savedCursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            Me.Enabled = False
            ' POP mode builds a fresh processor whose register lists the files under
            ' fileSelection; the other modes reuse the processor filled by Create Interface.
            If Me.processingEnvironment = "o" Then
                Me.interfaceProcessor = New SASamsInterfaceProcessor
                Me.interfaceProcessor.createPOPTransmissionRegister(Me.fileSelection)
            End If
            ' The three guard branches restore the cursor and form and leave Post File and Exit
            ' enabled so the user can retry or leave.
            If Me.interfaceProcessor Is Nothing Then
                Me.lbProcessingStatus.Text = "Internal Error: Missing interface processor object"
                Me.btPostFile.Enabled = True
                Me.btExit.Enabled = True
                Cursor.Current = Me.savedCursor
                Me.Enabled = True
                Return
            ElseIf Me.interfaceProcessor.getFileNames.Length <= 0 Or Me.interfaceProcessor.getFilePaths.Length <= 0 Then
                Me.lbProcessingStatus.Text = "No interface files need be posted at this time"
                Me.btPostFile.Enabled = True
                Me.btExit.Enabled = True
                Cursor.Current = Me.savedCursor
                Me.Enabled = True
                Return
            ElseIf (Me.schoolStatusId = "9" And Me.processingEnvironment = "o") Or (Me.schoolStatusId = "1" And Me.processingEnvironment = "s") Or (Me.schoolStatusId = "7" And Me.processingEnvironment = "p") Or (Me.schoolStatusId = "8" And Me.processingEnvironment = "p") Then
                fileCounter = 0
                updateFilesCounter = 0
                errorFilesCounter = 0
                ' The FTP processor is built from the text boxes; CInt on the port text throws for
                ' a non-number such as "abc", and that error is shown and ends the run.
                If Me.fileTransmissionMedium = "ftp" Then
                    Try
                        Me.ftpProcessor = New SASAMSInterfaceFTPProcessor(Me.tbHostAddress.Text.Trim, Me.tbFTPRoot.Text.Trim, Me.tbUsername.Text.Trim, Me.tbPassword.Text.Trim, CInt(Me.tbPort.Text.Trim))
                    Catch ex As Exception
                        Me.lbProcessingStatus.Text = ex.Message
                        Me.btPostFile.Enabled = True
                        Me.btExit.Enabled = True
                        Cursor.Current = Me.savedCursor
                        Me.Enabled = True
                        Return
                    End Try
                    ' Entries with an empty or missing path are skipped; login is attempted before
                    ' each file, and the first failed login or upload error stops the loop,
                    ' leaving later files in place.
                    For i = 0 To Me.interfaceProcessor.getFileNames.Length - 1
                        If Me.interfaceProcessor.getFilePaths(i) IsNot Nothing AndAlso Me.interfaceProcessor.getFilePaths(i).Trim <> "" Then
                            Try
                                If Me.ftpProcessor.Login Then
                                    Me.ftpProcessor.UploadFile(Me.interfaceProcessor.getFilePaths(i).Trim)
                                    ' After a successful upload the file is moved into the "sent"
                                    ' subfolder under its own name, overwriting, so a rerun does
                                    ' not send it again and the feedback step can find it.
                                    My.Computer.FileSystem.MoveFile(Me.interfaceProcessor.getFilePaths(i), Me.fileSelection & "\sent\" & Me.interfaceProcessor.getFilePaths(i).Trim.Substring(Me.interfaceProcessor.getFilePaths(i).LastIndexOf("\") + 1), True)
                                    fileCounter += 1
                                Else
                                    Me.lbProcessingStatus.Text = "FTP login did not succeed"
                                    Me.btPostFile.Enabled = True
                                    Me.btExit.Enabled = True
                                    Cursor.Current = Me.savedCursor
                                    Me.Enabled = True
                                    Return
                                End If
                            Catch ex As Exception
                                Me.lbProcessingStatus.Text = ex.Message
                                Me.btPostFile.Enabled = True
                                Me.btExit.Enabled = True
                                Cursor.Current = Me.savedCursor
                                Me.Enabled = True
                                Return
                            End Try
                        End If
                    Next i
                    Me.lbProcessingStatus.Text = fileCounter & " files posted to LURITS via FTP"
                Else
                    If Me.fileTransmissionMedium = "http" Then
                        For i = 0 To Me.interfaceProcessor.getFileNames.Length - 1
                            If (Me.interfaceProcessor.getFileNames(i) IsNot Nothing And Me.interfaceProcessor.getFilePaths(i) IsNot Nothing) AndAlso (Me.interfaceProcessor.getFileNames(i).Trim <> "" And Me.interfaceProcessor.getFilePaths(i).Trim <> "") Then
                                Try
                                    ' A new HTTP processor is created for each file with the
                                    ' "UpdateFileSystemAction" action; a file is moved to "sent"
                                    ' only after sendFile returns without throwing.
                                    Me.httpProcessor = New SASamsInterfaceHTTPProcessor(Me.tbHostAddress.Text.Trim, "UpdateFileSystemAction")
                                    Me.httpProcessor.sendFile(Me.tbUsername.Text.Trim, Me.tbPassword.Text.Trim, Me.interfaceProcessor.getFileNames(i).Trim, Me.interfaceProcessor.getFilePaths(i).Trim, Me.emisNumber)
                                    My.Computer.FileSystem.MoveFile(Me.interfaceProcessor.getFilePaths(i), Me.fileSelection & "\sent\" & Me.interfaceProcessor.getFilePaths(i).Trim.Substring(Me.interfaceProcessor.getFilePaths(i).LastIndexOf("\") + 1), True)
                                    fileCounter += 1
                                Catch ex As Exception
                                    Me.lbProcessingStatus.Text = ex.Message
                                    Me.btPostFile.Enabled = True
                                    Me.btExit.Enabled = True
                                    Cursor.Current = Me.savedCursor
                                    Me.Enabled = True
                                    Return
                                End Try
                            End If
                        Next i
                        Me.lbProcessingStatus.Text = fileCounter & " files posted to LURITS via HTTP"
                    Else
                        ' Only "ftp" and "http" are handled; any other medium stops the run with
                        ' this message.
                        Me.lbProcessingStatus.Text = "Specified protocol not supported (only FTP and HTTP)"
                        Me.btPostFile.Enabled = True
                        Me.btExit.Enabled = True
                        Cursor.Current = Me.savedCursor
                        Me.Enabled = True
                        Return
                    End If
                End If
            End If
            ' Feedback download uses a different set of pairs from the upload test: POP with 9,
            ' school with 1, 7 or 8, provincial with 3. So provincial with 7 uploads without
            ' fetching feedback, and provincial with 3 fetches feedback without uploading.
            If (Me.schoolStatusId = "9" And Me.processingEnvironment = "o") Or (Me.schoolStatusId = "1" And Me.processingEnvironment = "s") Or (Me.schoolStatusId = "3" And Me.processingEnvironment = "p") Or (Me.schoolStatusId = "7" And Me.processingEnvironment = "s") Or (Me.schoolStatusId = "8" And Me.processingEnvironment = "s") Then
                Try
                    For Each sentFilePath In My.Computer.FileSystem.GetFiles(Me.fileSelection & "\sent")
                        Me.httpProcessor = New SASamsInterfaceHTTPProcessor(Me.tbHostAddress.Text.Trim, "DownloadFileSystemAction")
                        ' For each file in "sent", the request name swaps "SASAMSInterface" for
                        ' "LURITSFeedbackFile", so "SASAMSInterface_x.xml" asks for
                        ' "LURITSFeedbackFile_x.xml"; each True result from receiveFile is counted
                        ' as a received error file.
                        If Me.httpProcessor.receiveFile(Me.tbUsername.Text.Trim, Me.tbPassword.Text.Trim, sentFilePath.Trim.Substring(sentFilePath.LastIndexOf("\") + 1).Replace("SASAMSInterface", "LURITSFeedbackFile"), Me.fileSelection & "\receiving", "sending", Me.emisNumber) Then
                            errorFilesCounter += 1
                        End If
                    Next
                    ' The counts are appended to the upload message instead of replacing it.
                    Me.lbProcessingStatus.Text &= vbCr & errorFilesCounter & " error files received from LURITS via HTTP"
                    Me.lbProcessingStatus.Text &= vbCr & updateFilesCounter & " update files received from LURITS via HTTP"
                Catch ex As Exception
                    Me.lbProcessingStatus.Text = ex.Message
                    Me.btPostFile.Enabled = True
                    Me.btExit.Enabled = True
                    Cursor.Current = Me.savedCursor
                    Me.Enabled = True
                    Return
                End Try
            End If
            ' After a full run the transmission inputs are hidden and only Select Database and
            ' Exit stay enabled, so a new cycle starts from database selection.
            Me.lbHostAddress.Visible = False
            Me.tbHostAddress.Visible = False
            Me.lbPort.Visible = False
            Me.tbPort.Visible = False
            Me.lbFTPRoot.Visible = False
            Me.tbFTPRoot.Visible = False
            Me.lbUsername.Visible = False
            Me.tbUsername.Visible = False
            Me.lbPassword.Visible = False
            Me.tbPassword.Visible = False
            Me.rbUseFTPPost.Visible = False
            Me.rbUseHTTPPost.Visible = False
            Me.btPostFile.Text = "Post File"
            Me.btGetDatabasePath.Enabled = True
            Me.btCreateInterface.Enabled = False
            Me.btPostFile.Enabled = False
            Me.btExit.Enabled = True
            Me.fileTransmissionMedium = ""
            Cursor.Current = Me.savedCursor
            Me.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The FTP and HTTP handlers have the same body and both test rbUseHTTPPost, so whichever fires
    ''' when the choice flips produces the same state. Switching medium always clears host and
    ''' credentials.
    ''' </summary>
    Private Sub rbUseFTPPost_CheckedChanged(sender As Object, e As EventArgs) Handles rbUseFTPPost.CheckedChanged
        Me.fileTransmissionUsername = ""
        Me.tbUsername.Text = ""
        Me.fileTransmissionPassword = ""
        Me.tbPassword.Text = ""
        Me.fileTransmissionHost = ""
        Me.tbHostAddress.Text = ""
        ' Choosing HTTP clears and hides the FTP-only root and port; choosing FTP refills them
        ' with "/ftproot" and "21" only when they are empty, so values the user typed are kept.
        If Me.rbUseHTTPPost.Checked Then
            Me.fileTransmissionRoot = ""
            Me.tbFTPRoot.Text = ""
            Me.fileTransmissionPort = ""
            Me.tbPort.Text = ""
            Me.lbPort.Visible = False
            Me.tbPort.Visible = False
            Me.lbFTPRoot.Visible = False
            Me.tbFTPRoot.Visible = False
            If Me.saveConfiguration Then
                Me.btPostFile.Text = "Save Configuration"
            Else
                Me.btPostFile.Text = "Start HTTP"
            End If
            Me.fileTransmissionMedium = "http"
        Else
            If Me.tbFTPRoot.Text.Trim = "" Then
                Me.tbFTPRoot.Text = "/ftproot"
                Me.fileTransmissionRoot = Me.tbFTPRoot.Text
            End If
            Me.lbFTPRoot.Visible = True
            Me.tbFTPRoot.Visible = True
            If Me.tbPort.Text.Trim = "" Then
                Me.tbPort.Text = "21"
                Me.fileTransmissionPort = Me.tbPort.Text
            End If
            Me.lbPort.Visible = True
            Me.tbPort.Visible = True
            If Me.saveConfiguration Then
                Me.btPostFile.Text = "Save Configuration"
            Else
                Me.btPostFile.Text = "Start FTP"
            End If
            Me.fileTransmissionMedium = "ftp"
        End If
        Me.updateSelections()
    End Sub
    ''' <summary>
    ''' Same logic as the FTP handler, so the order in which the two events fire does not change the
    ''' result.
    ''' </summary>
    Private Sub rbUseHTTPPost_CheckedChanged(sender As Object, e As EventArgs) Handles rbUseHTTPPost.CheckedChanged
        Me.fileTransmissionUsername = ""
        Me.tbUsername.Text = ""
        Me.fileTransmissionPassword = ""
        Me.tbPassword.Text = ""
        Me.fileTransmissionHost = ""
        Me.tbHostAddress.Text = ""
        If Me.rbUseHTTPPost.Checked Then
            Me.fileTransmissionRoot = ""
            Me.tbFTPRoot.Text = ""
            Me.fileTransmissionPort = ""
            Me.tbPort.Text = ""
            Me.lbPort.Visible = False
            Me.tbPort.Visible = False
            Me.lbFTPRoot.Visible = False
            Me.tbFTPRoot.Visible = False
            If Me.saveConfiguration Then
                Me.btPostFile.Text = "Save Configuration"
            Else
                Me.btPostFile.Text = "Start HTTP"
            End If
            Me.fileTransmissionMedium = "http"
        Else
            If Me.tbFTPRoot.Text.Trim = "" Then
                Me.tbFTPRoot.Text = "/ftproot"
                Me.fileTransmissionRoot = Me.tbFTPRoot.Text
            End If
            Me.lbFTPRoot.Visible = True
            Me.tbFTPRoot.Visible = True
            If Me.tbPort.Text.Trim = "" Then
                Me.tbPort.Text = "21"
                Me.fileTransmissionPort = Me.tbPort.Text
            End If
            Me.lbPort.Visible = True
            Me.tbPort.Visible = True
            If Me.saveConfiguration Then
                Me.btPostFile.Text = "Save Configuration"
            Else
                Me.btPostFile.Text = "Start FTP"
            End If
            Me.fileTransmissionMedium = "ftp"
        End If
        Me.updateSelections()
    End Sub
    ''' <summary>
    ''' Closes the form and then disposes it.
    ''' </summary>
    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the school branch under the common application data folder, for example
    ''' "C:\ProgramData\SASAMSInterface\SASAMSInterfaceSchool" on a typical installation; it is
    ''' passed to createInterfaceFiles in provincial mode too.
    ''' </summary>
    Private Function getAppDataPath() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SASAMSInterface\SASAMSInterfaceSchool"
    End Function

End Class
