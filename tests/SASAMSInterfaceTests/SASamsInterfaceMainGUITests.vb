Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports SASAMSInterfaceCLBPrj
Imports SASAMSInterfacePrj

''' <summary>
''' Drives the main form as its user does: the buttons are clicked, and each dialog the form
''' opens is answered and closed. The stand-ins run as stubs/run starts them.
''' </summary>
Public Class SASamsInterfaceMainGUITests
    ''' <summary>
    ''' The FTP processor keeps only the host name of this URL and takes its port separately, so an
    ''' FTP post reaches the same host on the port typed into tbPort.
    ''' </summary>
    Const luritsUrl As String = "http://127.0.0.1:8080"
    ''' <summary>
    ''' The server compares the whole Authorization header with the one built from its start-up
    ''' username and password, so both values must match those exactly.
    ''' </summary>
    Const luritsUser As String = "lurits"
    Const luritsPassword As String = "lurits"
    ''' <summary>
    ''' Folder, under the folder chosen for the interface, where School mode keeps the files of the
    ''' school in school.mdb; the tests append subfolders such as /sending, /sent and /receiving to
    ''' it.
    ''' </summary>
    Const schoolFiles As String = "/SASAMSInterface/SASAMSInterfaceSchool/SASAMSInterfaceSchoolFiles/Gauteng/700123456"

    ''' <summary>
    ''' Each call returns a new, empty folder under the temp path with a random name, so tests and
    ''' loop passes never see each other's files; FullName gives the absolute path.
    ''' </summary>
    Private Function newFolder() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
    End Function
    ''' <summary>
    ''' The form is shown before its controls are used. The mode picks the radio button "rb" &amp;
    ''' mode inside pnlProcessingEnvironment, e.g. "PointOfPresence" gives rbPointOfPresence; an
    ''' unknown mode finds Nothing and PerformClick then throws NullReferenceException.
    ''' </summary>
    Private Function startForm(mode As String, saveConfiguration As Boolean) As SASamsInterfaceMainGUI
        Dim form As New SASamsInterfaceMainGUI
        form.Show()
        form.cbSaveConfiguration.Checked = saveConfiguration
        CType(form.pnlProcessingEnvironment.Controls("rb" & mode), RadioButton).PerformClick()
        Return form
    End Function
    ''' <summary>
    ''' Clicks the button and answers the dialogs that it opens, in turn: each answer sets the
    ''' dialog's choice once the dialog has been shown for a tick, and the dialog is closed.
    ''' </summary>
    Private Sub clickAnswering(button As Button, ParamArray answers As Action())
        ' One answer per dialog, taken in the order the button opens the dialogs.
        Dim pending As New Queue(Of Action)(answers)
        Dim shown As Form = Nothing
        ' A Windows Forms timer ticks on the UI thread, and ShowDialog runs its own message loop,
        ' so ticks keep firing while PerformClick is blocked inside a dialog; disposing the timer
        ' after the click stops them.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       ' Modal is True only for a form opened with ShowDialog, so
                                       ' the main form itself is never picked.
                                       Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(open) open.Modal)
                                       ' A dialog is answered only when the previous tick already
                                       ' saw it, so it has been open at least one tick. A dialog
                                       ' that appears after every answer is used is not closed
                                       ' here.
                                       If dialog IsNot Nothing AndAlso dialog Is shown AndAlso pending.Count > 0 Then
                                           pending.Dequeue()()
                                           dialog.Close()
                                       End If
                                       ' Remembered for the next tick; this becomes Nothing when
                                       ' no dialog is open, so a later dialog again waits one
                                       ' tick.
                                       shown = dialog
                                   End Sub
            timer.Start()
            button.PerformClick()
        End Using
    End Sub
    ''' <summary>
    ''' The dialog gets a full path because a relative name like "school.mdb" resolves against the
    ''' test's working folder. The password defaults to empty.
    ''' </summary>
    Private Sub selectDatabase(form As SASamsInterfaceMainGUI, database As String, Optional password As String = "")
        clickAnswering(form.btGetDatabasePath, Sub() form.ofdDatabasePath.FileName = IO.Path.GetFullPath(database))
        form.tbUsername.Text = "admin"
        form.tbPassword.Text = password
    End Sub
    ''' <summary>
    ''' Each folder answers one folder dialog in turn. In PointOfPresence mode two dialogs open: the
    ''' first gets the target folder, the second the source school folder.
    ''' </summary>
    Private Sub createInterface(form As SASamsInterfaceMainGUI, ParamArray folders As String())
        clickAnswering(form.btCreateInterface, folders.Select(Function(folder) New Action(Sub() form.fbdInterfaceFile.SelectedPath = folder)).ToArray())
    End Sub
    ''' <summary>
    ''' Configuration saving is off, so only the interface files are written; the returned form is
    ''' ready for post.
    ''' </summary>
    Private Function schoolInterface(database As String, mode As String, folder As String) As SASamsInterfaceMainGUI
        Dim form As SASamsInterfaceMainGUI = startForm(mode, False)
        selectDatabase(form, database)
        createInterface(form, folder)
        Return form
    End Function
    ''' <summary>
    ''' btPostFile is clicked twice: once before the host, username and password are filled in and
    ''' once after. With ftpPort Nothing the FTP option is left alone, and the tests then expect
    ''' HTTP messages.
    ''' </summary>
    Private Sub post(form As SASamsInterfaceMainGUI, host As String, password As String, Optional ftpPort As String = Nothing)
        form.btPostFile.PerformClick()
        If ftpPort IsNot Nothing Then
            form.rbUseFTPPost.PerformClick()
            form.tbPort.Text = ftpPort
        End If
        form.tbHostAddress.Text = host
        form.tbUsername.Text = luritsUser
        form.tbPassword.Text = password
        form.btPostFile.PerformClick()
    End Sub
    Private Function filesIn(folder As String) As String()
        Return IO.Directory.GetFiles(folder, "*", IO.SearchOption.AllDirectories)
    End Function
    ''' <summary>
    ''' Counts Learner elements at any depth. The feedback file copies each Learner element into its
    ''' record, so the same count serves both interface and feedback files.
    ''' </summary>
    Private Function learnersIn(file As String) As Integer
        Dim document As New XmlDocument
        document.Load(file)
        Return document.GetElementsByTagName("Learner").Count
    End Function

    <Fact>
    Public Sub FormStartsInSchoolModeReadyToSelectDatabase()
        Dim form As New SASamsInterfaceMainGUI
        form.Show()
        Assert.True(form.rbSchool.Checked)
        Assert.True(form.btGetDatabasePath.Enabled)
        Assert.False(form.btCreateInterface.Enabled)
        Assert.False(form.btPostFile.Enabled)
        Assert.Contains("3) Press 'Select Database' to specify database path", form.lbProcessingStatus.Text)
        Assert.NotNull(form.BackgroundImage)
    End Sub

    ''' <summary>
    ''' Three learners means only the learner rows whose EmisNumber equals the school's are written.
    ''' The file name ends in a 14-digit yyyyMMddHHmmss timestamp.
    ''' </summary>
    <Fact>
    Public Sub CreateInterfaceWritesSchoolFolderAndInterfaceFile()
        Dim folder As String = newFolder()
        Dim form As SASamsInterfaceMainGUI = schoolInterface("school.mdb", "School", folder)
        Assert.Equal("SASAMS interface generated successfully", form.lbProcessingStatus.Text)
        Assert.True(form.btPostFile.Enabled)
        For Each subfolder As String In {"errors", "logs", "processed", "receiving", "sending", "sent", "updated"}
            Assert.True(IO.Directory.Exists(folder & schoolFiles & "/" & subfolder), subfolder)
        Next
        Dim interfaceFile As String = Assert.Single(IO.Directory.GetFiles(folder & schoolFiles & "/sending"))
        Assert.Matches("SASAMSInterface_700123456_\d{14}\.xml$", interfaceFile)
        Assert.Equal(3, learnersIn(interfaceFile))
        Assert.Single(filesIn(folder & "/SASAMSInterface/SASAMSInterfaceSchool/SASAMSInterfaceSchoolDatabases/SASAMSInterfaceSchoolDatabasesImported"))
    End Sub

    ''' <summary>
    ''' A database with no school row and a file that is not a database both end in the same
    ''' refusal, and posting stays disabled.
    ''' </summary>
    <Fact>
    Public Sub DatabaseWithoutSchoolOrNoDatabaseIsRefused()
        Dim notADatabase As String = IO.Path.Combine(newFolder(), "notes.mdb")
        IO.File.WriteAllText(notADatabase, "not a database")
        For Each database As String In {"noschool.mdb", notADatabase}
            Dim form As SASamsInterfaceMainGUI = schoolInterface(database, "School", newFolder())
            Assert.StartsWith("Cannot retrieve EMIS from the database", form.lbProcessingStatus.Text)
            Assert.False(form.btPostFile.Enabled)
        Next
        Dim folder As String = newFolder()
        ' Straight through the processor: retrieveSchool finds no row, so the message is "No
        ' school found..."; the folders were already created, no XML is saved, yet the log still
        ' gets its one line of path and message.
        Assert.NotEqual("", New SASamsInterfaceProcessor().createInterfaceFiles(folder & "/appdata", IO.Path.GetFullPath("noschool.mdb"), "", "", folder & "/files", "s"))
        Assert.Empty(IO.Directory.GetFiles(folder & "/files/sending"))
        Assert.Single(IO.File.ReadAllLines(folder & "/appdata/SASAMSInterface.log"))
    End Sub

    <Fact>
    Public Sub SaveConfigurationEncryptsPasswordsAndSchedulesTask()
        Dim folder As String = newFolder()
        ' The variable is inherited by the schtasks process that the task processor starts, so the
        ' task lands in this test's own store file.
        Environment.SetEnvironmentVariable("SCHTASKS_STORE", folder & "/tasks.txt")
        Dim form As SASamsInterfaceMainGUI = startForm("School", True)
        selectDatabase(form, "school.mdb", "database secret")
        createInterface(form, folder)
        ' An empty host fails the field check first, and a host without a scheme fails the format
        ' check; neither saves anything.
        post(form, "", "transmission secret")
        Assert.Equal("Enter all fields before saving the configuration", form.lbProcessingStatus.Text)
        post(form, "127.0.0.1:8080", "transmission secret")
        Assert.Equal("Invalid format provided for host URL", form.lbProcessingStatus.Text)
        ' A file where the configuration folder belongs makes the save fail: the form shows why.
        Dim configurations As String = folder & "/SASAMSInterface/SASAMSInterfaceSchool/SASAMSInterfaceSchoolConfigurations"
        ' A file with the configuration folder's name makes creating that folder fail; the form
        ' must stay enabled and report no success.
        IO.File.WriteAllText(configurations, "")
        post(form, luritsUrl, "transmission secret")
        Assert.DoesNotContain("saved successfully", form.lbProcessingStatus.Text)
        Assert.True(form.Enabled)
        IO.File.Delete(configurations)
        post(form, luritsUrl, "transmission secret")
        Assert.Contains("1) Interface configuration saved successfully", form.lbProcessingStatus.Text)
        Assert.Contains("2) Batch processing schedule created successfully", form.lbProcessingStatus.Text)
        Dim configuration As New XmlDocument
        configuration.Load(configurations & "/SASAMSInterfaceConfiguration_Gauteng_700123456.xml")
        Assert.DoesNotContain("secret", configuration.OuterXml)
        Assert.Equal(luritsUrl, configuration.SelectSingleNode("//TransmissionHostURL").InnerText)
        Dim sasamsKey As New CspParameters With {.KeyContainerName = "sasams", .Flags = CspProviderFlags.UseMachineKeyStore Or CspProviderFlags.UseExistingKey}
        ' Mono's CryptoConfig lacks the name that Windows maps to AES-256.
        CryptoConfig.AddAlgorithm(GetType(RijndaelManaged), EncryptedXml.XmlEncAES256Url)
        Dim decryption As New EncryptedXml(configuration)
        Dim sasams As New RSACryptoServiceProvider(sasamsKey)
        ' encryptXML names the session key by its container name, so mapping "sasams" to the
        ' machine key of that container lets DecryptDocument find it.
        decryption.AddKeyNameMapping("sasams", sasams)
        decryption.DecryptDocument()
        Assert.Equal("database secret", configuration.SelectSingleNode("//DatabasePassword").InnerText)
        Assert.Equal("transmission secret", configuration.SelectSingleNode("//TransmissionPassword").InnerText)
        ' The key that decrypts the passwords is not shipped in the program.
        Dim program As String = IO.File.ReadAllText(GetType(SASamsInterfaceMainGUI).Assembly.Location, Text.Encoding.ASCII).Replace(vbNullChar, "")
        Assert.DoesNotContain(Convert.ToBase64String(sasams.ExportParameters(False).Modulus), program)
        Assert.Contains("EncryptedData", IO.File.ReadAllText("SASAMSInterfaceConfiguration.xml"))
        ' Each store line begins with the task name and a tab.
        Assert.StartsWith("SASAMSInterfaceBatch" & ControlChars.Tab, IO.File.ReadAllText(folder & "/tasks.txt"))
    End Sub

    <Fact>
    Public Sub TaskProcessorSchedulesMissingTask()
        Environment.SetEnvironmentVariable("SCHTASKS_STORE", newFolder() & "/tasks.txt")
        Dim taskProcessor As New SASAMSInterfaceTaskProcessor
        ' runSchtasks returns the trimmed error text on a nonzero exit, so changing a task that
        ' was never created fails; after the create returns "" on exit 0, the change succeeds.
        Assert.Equal("ERROR: The system cannot find the file specified.", taskProcessor.updateTask())
        Assert.Equal("", taskProcessor.scheduleTask())
        Assert.Equal("", taskProcessor.updateTask())
    End Sub

    <Fact>
    Public Sub FtpPostUploadsFileAndFetchesFeedback()
        Dim folder As String = newFolder()
        Dim form As SASamsInterfaceMainGUI = schoolInterface("school.mdb", "School", folder)
        Dim fileName As String = IO.Path.GetFileName(IO.Directory.GetFiles(folder & schoolFiles & "/sending")(0))
        post(form, luritsUrl, luritsPassword, "2121")
        Assert.StartsWith("1 files posted to LURITS via FTP", form.lbProcessingStatus.Text)
        Assert.Contains("1 error files received from LURITS via HTTP", form.lbProcessingStatus.Text)
        ' LURITS_HOME comes from the environment the tests run in; the FTP upload keeps the file's
        ' own name.
        Assert.True(IO.File.Exists(Environment.GetEnvironmentVariable("LURITS_HOME") & "/ftproot/" & fileName))
        Assert.True(IO.File.Exists(folder & schoolFiles & "/sent/" & fileName))
        ' Feedback is fetched over HTTP even after an FTP post; its name swaps SASAMSInterface for
        ' LURITSFeedbackFile, and the server maps it back to find the received file.
        Assert.True(IO.File.Exists(folder & schoolFiles & "/receiving/" & fileName.Replace("SASAMSInterface", "LURITSFeedbackFile")))
    End Sub

    <Fact>
    Public Sub RefusedPostLeavesFileInSending()
        For Each ftpPort As String In {"2121", Nothing}
            Dim folder As String = newFolder()
            Dim form As SASamsInterfaceMainGUI = schoolInterface("school.mdb", "School", folder)
            post(form, luritsUrl, "wrong password", ftpPort)
            ' HTTP shows the WebException text of the 401; FTP shows the login refusal, since
            ' Login returns False on NotLoggedIn. Either way the file stays in sending.
            Assert.Equal(If(ftpPort Is Nothing, "The remote server returned an error: (401) Unauthorized.", "FTP login did not succeed"), form.lbProcessingStatus.Text)
            Assert.Single(IO.Directory.GetFiles(folder & schoolFiles & "/sending"))
            Assert.Empty(IO.Directory.GetFiles(folder & schoolFiles & "/sent"))
        Next
    End Sub

    <Fact>
    Public Sub HttpPostSendsFileAndStoresFeedback()
        Dim folder As String = newFolder()
        Dim form As SASamsInterfaceMainGUI = schoolInterface("school.mdb", "School", folder)
        post(form, luritsUrl, luritsPassword)
        Assert.Equal("1 files posted to LURITS via HTTP" & vbCr & "1 error files received from LURITS via HTTP" & vbCr & "0 update files received from LURITS via HTTP", form.lbProcessingStatus.Text)
        Assert.Empty(IO.Directory.GetFiles(folder & schoolFiles & "/sending"))
        Assert.Single(IO.Directory.GetFiles(folder & schoolFiles & "/sent"))
        Assert.Equal(3, learnersIn(Assert.Single(IO.Directory.GetFiles(folder & schoolFiles & "/receiving", "LURITSFeedbackFile_700123456_*.xml"))))
    End Sub

    <Fact>
    Public Sub FeedbackThatServerLacksIsNotReceived()
        Dim folder As String = newFolder()
        Dim httpProcessor As New SASamsInterfaceHTTPProcessor(luritsUrl, "DownloadFileSystemAction")
        ' receiveFile keeps only the name part, "LURITSFeedbackFile_700123456_...xml"; the server
        ' holds no SASAMSInterface file with that timestamp, answers 404, and False comes back
        ' with nothing written.
        Assert.False(httpProcessor.receiveFile(luritsUser, luritsPassword, "/sent/LURITSFeedbackFile_700123456_19990101000000.xml", folder, "sending", "700123456"))
        Assert.Empty(IO.Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub ProvincialPostAsksForNoFeedback()
        Dim folder As String = newFolder()
        ' Provincial mode uses its own folder tree, and the post reports only the files sent, with
        ' no feedback line and nothing in receiving.
        Dim form As SASamsInterfaceMainGUI = schoolInterface("province.mdb", "Provincial", folder)
        Dim provinceFiles As String = folder & "/SASAMSInterface/SASAMSInterfaceProvince/SASAMSInterfaceProvinceFiles/WesternCape/100234567"
        Assert.Single(IO.Directory.GetFiles(provinceFiles & "/sending"))
        post(form, luritsUrl, luritsPassword)
        Assert.Equal("1 files posted to LURITS via HTTP", form.lbProcessingStatus.Text)
        Assert.Single(IO.Directory.GetFiles(provinceFiles & "/sent"))
        Assert.Empty(IO.Directory.GetFiles(provinceFiles & "/receiving"))
    End Sub

    <Fact>
    Public Sub PointOfPresenceCopiesSchoolFolderAndPostsIt()
        Dim school As String = newFolder()
        schoolInterface("school.mdb", "School", school)
        Dim pop As String = newFolder()
        Dim form As SASamsInterfaceMainGUI = startForm("PointOfPresence", False)
        ' The first answer is the target folder, the second the school folder whose sending file
        ' is copied.
        createInterface(form, pop, school & schoolFiles)
        Assert.Equal("Press 'Post File' to proceed with post transmission", form.lbProcessingStatus.Text)
        Dim popFiles As String = pop & "/SASAMSInterface/SASAMSInterfacePOP/SASAMSInterfacePOPFiles/Gauteng/700123456"
        Assert.Single(IO.Directory.GetFiles(popFiles & "/sending"))
        post(form, luritsUrl, luritsPassword)
        Assert.StartsWith("1 files posted to LURITS via HTTP" & vbCr & "1 error files received", form.lbProcessingStatus.Text)
        Assert.Single(IO.Directory.GetFiles(popFiles & "/receiving"))
    End Sub

    <Fact>
    Public Sub PointOfPresenceRefusesOtherSourceFolders()
        Dim school As String = newFolder()
        schoolInterface("school.mdb", "School", school)
        IO.Directory.Delete(school & schoolFiles & "/sent")
        ' An empty folder is not a school folder and is refused outright; the school folder, whose
        ' sent folder was deleted above, is refused for that missing folder.
        For Each source As String In {newFolder(), school & schoolFiles}
            Dim form As SASamsInterfaceMainGUI = startForm("PointOfPresence", False)
            createInterface(form, newFolder(), source)
            Assert.Equal(If(source.EndsWith("700123456"), "Missing the ""sent"" folder", "The selected source folder may not be used"), form.lbProcessingStatus.Text)
            Assert.False(form.btPostFile.Enabled)
        Next
    End Sub

End Class
