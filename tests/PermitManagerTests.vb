Imports System.IO.Compression
Imports System.Xml

''' <summary>
''' Part 001 through its own code, joined as the example joins it. No licence here ever holds an
''' activated pack: every activation and deactivation ends at a refusal.
''' </summary>
Public Class PermitManagerTests
    ''' <summary>
    ''' Typed into txtSerialkey by the wizard tests; the request-code test decrypts the request and
    ''' expects this serial back unchanged in reqSerialKey.
    ''' </summary>
    Private Const SERIAL As String = "ABCD-1234-EFGH-5678"
    ''' <summary>
    ''' Compared in order with NonActivatedPacks, the wizard's checked items and the unavailable
    ''' list, so it must follow the pack order of the licence files; the first entry is the one
    ''' GetEssentialPackName returns.
    ''' </summary>
    Private Shared ReadOnly SAMPLE_PACKS As String() = {"Essential Pack", "Quiz Pack", "Game Pack"}
    ''' <summary>
    ''' Folder under common application data where the tests look for License_ViewLog.txt and
    ''' Logs.zip; it is the parent of License.LogFilePath only while the INI names the application
    ''' SampleApp.
    ''' </summary>
    Private Shared ReadOnly APP_DATA As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SampleApp")

    ''' <summary>
    ''' Unchecks every pack in the list, then marks packs 0 and 2 through AppendPackInfo, so the
    ''' corporate request holds exactly those two pack bits; the asserts after it pin down the Utils
    ''' conversions behind that sum.
    ''' </summary>
    <Fact>
    Public Sub RequestBitsEncodeTheChosenPacks()
        Dim lobjLicense As License = OpenInstall("Trial.lic")
        Using lobjWizard As New ActivationWizard
            Dim lobjHandler As New ActivationWizardHandler(lobjWizard)
            Dim lobjPacks As CheckedListBox = Find(Of CheckedListBox)(lobjWizard, "clbPackList")
            For liIndex As Integer = 0 To lobjPacks.Items.Count - 1
                lobjPacks.SetItemChecked(liIndex, False)
            Next
            lobjHandler.AppendPackInfo(0)
            lobjHandler.AppendPackInfo(2)
            lobjHandler.GenerateRequestCode_Corporate()
        End Using
        ' Packs 0 and 2 give 1 + 4, filled from the left to 7 characters.
        Assert.Equal("??????5", lobjLicense.RequestCode)
        ' DecialtoBinary writes the lowest bit first and pads on the right to 24 characters: 5 = 1
        ' + 4 sets positions 0 and 2, giving "101" and 21 zeros.
        Assert.Equal("101" & New String("0"c, 21), Utils.DecialtoBinary(5))
        ' A 1 at position 22 of 23 characters is 2^22 = 4194304, which confirms that
        ' BinarytoDecimal also reads the leftmost character as bit 0.
        Dim lsLastPack As String = New String("0"c, 22) & "1"
        Assert.Equal(4194304L, Utils.BinarytoDecimal(lsLastPack))
        ' A value that already has 7 digits passes through StringFiller unchanged.
        Assert.Equal("4194304", Utils.StringFiller("4194304", 7, True))
        ' The round trip comes back 24 characters long, one more than the 23 given, so a trailing
        ' "0" is expected.
        Assert.Equal(lsLastPack & "0", Utils.DecialtoBinary(Utils.BinarytoDecimal(lsLastPack)))
    End Sub

    ''' <summary>
    ''' GenerateRequestCode runs with the default pack selection, then Validate parses its output;
    ''' the same check is also run on strings chosen to pass or fail.
    ''' </summary>
    <Fact>
    Public Sub RequestFormatIsCheckedByLengthAndDecryption()
        Dim lobjLicense As License = OpenInstall("Trial.lic")
        Using lobjWizard As New ActivationWizard
            Dim lobjHandler As New ActivationWizardHandler(lobjWizard)
            Find(Of TextBox)(lobjWizard, "txtSerialkey").Text = SERIAL
            lobjHandler.GenerateRequestCode()
        End Using
        Dim lobjValidate As New Validate
        ' The encrypted request is written as hex, two digits per byte, which gives 208 characters
        ' here.
        Assert.Equal(208, lobjLicense.RequestCode.Length)
        Assert.True(lobjValidate.CheckValidRequestCodeFormat(lobjLicense.RequestCode))
        ' CheckValidRequestCodeFormat also splits the decrypted request into these fields. All
        ' three packs are checked by default, 1 + 2 + 4 = 7, zero-padded to 7 digits on this path,
        ' unlike the corporate request code.
        Assert.Equal("0000007", lobjValidate.reqPacksKey)
        Assert.StartsWith("V77", lobjValidate.reqRandomKey)
        Assert.Equal(SERIAL, lobjValidate.reqSerialKey)
        ' Lengths 64 and 96 pass and 207 does not; 208 characters of "Z" fail because "ZZ" is not
        ' a hex byte, so the code cannot be decrypted.
        Assert.True(lobjValidate.CheckValidRequestCodeFormat(New String("A"c, 64)))
        Assert.True(lobjValidate.CheckValidRequestCodeFormat(New String("A"c, 96)))
        Assert.False(lobjValidate.CheckValidRequestCodeFormat(New String("A"c, 207)))
        Assert.False(lobjValidate.CheckValidRequestCodeFormat(New String("Z"c, 208)))
    End Sub

    <Fact>
    Public Sub LicenceFileIsReadAndAPendingRequestWrittenBack()
        Dim lobjLicense As License = OpenInstall("Trial.lic")
        ' Writes out a change that an earlier test left marked, so that the flag starts cleared.
        lobjLicense.ReloadLicenceData()
        ' Mode is "trial", so the case-insensitive comparison with "CORPORATE" fails.
        Assert.Equal("trial", lobjLicense.Mode)
        Assert.False(lobjLicense.CheckLicenseMode(License.Licensetype.CORPORATE))
        ' Every pack lands in NonActivatedPacks, since LoadLicenceData sorts each pack by its
        ' Activated flag.
        Assert.Equal(SAMPLE_PACKS, lobjLicense.NonActivatedPacks)
        Assert.Empty(lobjLicense.ActivatedPacks)
        Assert.Equal("Essential Pack", lobjLicense.GetEssentialPackName())
        ' A change nobody marked is dropped by the reload.
        lobjLicense.SerialKey = SERIAL
        lobjLicense.ReloadLicenceData()
        Assert.Equal("NA", lobjLicense.SerialKey)
        Using lobjWizard As New ActivationWizard
            Dim lobjHandler As New ActivationWizardHandler(lobjWizard)
            ' ReloadLicenceData writes only while gbLicenceDataChanged is set, so finding the
            ' request in the reopened install shows that generating it marked the licence as
            ' changed.
            lobjHandler.GenerateRequestCode_Corporate()
        End Using
        lobjLicense.ReloadLicenceData()
        Dim lobjReopened As License = ReopenInstall("Trial.lic")
        ' All three packs are checked by default, so the pack sum is 7.
        Assert.Equal("??????7", lobjReopened.RequestCode)
        Assert.Equal("Activation", lobjReopened.ActionPending)
        Assert.Empty(lobjReopened.ActivatedPacks)
    End Sub

    <Fact>
    Public Sub RequestCarriesTheVersionLetterOfEachChosenPack()
        OpenInstall("Trial.lic")
        Using lobjWizard As New ActivationWizard
            Dim lobjHandler As New ActivationWizardHandler(lobjWizard)
            ' Quiz Pack 2.0 and Game Pack 3.0 are the 2nd and 3rd versions of PackVersions.xml; the
            ' essential pack carries none.
            Assert.Equal("AB" & New String("0"c, 46), lobjHandler.ReadPacksVersion())
        End Using
    End Sub

    <Fact>
    Public Sub ActivationOfflineRefusesAnInvalidResponse()
        Dim lobjLicense As License = OpenInstall("Trial.lic")
        Dim lsRequest As String
        Using lobjAnswerer As New MsgBoxAnswerer, lobjWizard As New ActivationWizard
            lobjWizard.Show()
            ' All three packs start checked, so the first Next keeps every pack.
            Assert.Equal(SAMPLE_PACKS, Find(Of CheckedListBox)(lobjWizard, "clbPackList").CheckedItems.Cast(Of String)())
            Click(lobjWizard, "btnNext2")
            Find(Of TextBox)(lobjWizard, "txtSerialkey").Text = SERIAL
            Find(Of RadioButton)(lobjWizard, "rbOffline").Checked = True
            ' With offline chosen, this Next produces the request in tbRequest and stores it on
            ' the licence with ActionPending set, before any response is typed.
            Click(lobjWizard, "btnNext2")
            lsRequest = Find(Of TextBox)(lobjWizard, "tbRequest").Text
            Assert.Equal(208, lsRequest.Length)
            Assert.Equal(lsRequest, lobjLicense.RequestCode)
            Assert.Equal("Activation", lobjLicense.ActionPending)
            Find(Of TextBox)(lobjWizard, "tbResponse").Text = "NOT-A-RESPONSE"
            Click(lobjWizard, "btnNext2")
            ' Exactly one message is expected, so no other dialog may appear on this path.
            Assert.Equal({"The response code is not valid for this request."}, lobjAnswerer.Messages)
            lobjWizard.Close()
        End Using
        Dim lobjReopened As License = ReopenInstall("Trial.lic")
        Assert.Empty(lobjReopened.ActivatedPacks)
        ' The rejected response leaves the pending request on disk, so the same code can be used
        ' again.
        Assert.Equal(lsRequest, lobjReopened.RequestCode)
    End Sub

    <Fact>
    Public Sub ActivationResumesAPendingRequestAndLeavingTheSerialStepDiscardsIt()
        ' Nothing listens on the activation port, so the online step fails to connect.
        Dim lobjLicense As License = OpenInstall("Trial.lic", FreePort())
        Using lobjWizard As New ActivationWizard
            Dim lobjHandler As New ActivationWizardHandler(lobjWizard)
            Find(Of TextBox)(lobjWizard, "txtSerialkey").Text = SERIAL
            lobjHandler.GenerateRequestCode()
        End Using
        ' Writes the generated request, so the next wizard finds an activation pending when it is
        ' shown.
        lobjLicense.ReloadLicenceData()
        Dim lsRequest As String = lobjLicense.RequestCode
        Using lobjAnswerer As New MsgBoxAnswerer
            Using lobjWizard As New ActivationWizard
                lobjWizard.Show()
                ' Showing the wizard asks whether to continue; with the answerer's default reply
                ' it resumes at the request/response panel with the stored code.
                Assert.Equal("An activation request is pending. Do you want to continue with it?", lobjAnswerer.Messages.Last())
                Assert.True(Find(Of Panel)(lobjWizard, "grpReqResHandler").Visible)
                Assert.Equal(lsRequest, Find(Of TextBox)(lobjWizard, "tbRequest").Text)
                lobjWizard.Close()
            End Using
            ' Closing the wizard while resuming keeps the request on disk.
            Assert.Equal(lsRequest, ReopenInstall("Trial.lic").RequestCode)

            ' No to the pending question starts over at the pack list; Yes is set before the first
            ' Next so that any later question is accepted.
            lobjAnswerer.Answer = "No"
            Using lobjWizard As New ActivationWizard
                lobjWizard.Show()
                lobjAnswerer.Answer = "Yes"
                Click(lobjWizard, "btnNext2")
                Find(Of TextBox)(lobjWizard, "txtSerialkey").Text = SERIAL
                Click(lobjWizard, "btnNext2")
                ' The failed connection keeps the wizard at the serial step and the activation
                ' still pending on disk.
                Assert.Equal("The activation server cannot be reached. Check the connection, or activate offline.", lobjAnswerer.Messages.Last())
                Assert.True(Find(Of Panel)(lobjWizard, "grpSerialKey").Visible)
                Assert.Equal("Activation", ReopenInstall("Trial.lic").ActionPending)
                lobjWizard.Close()
            End Using
        End Using
        ' Closing from the serial step has reset both fields to "NA" on disk.
        Dim lobjReopened As License = ReopenInstall("Trial.lic")
        Assert.Equal("NA", lobjReopened.RequestCode)
        Assert.Equal("NA", lobjReopened.ActionPending)
    End Sub

    <Fact>
    Public Sub ActivationOnlineIsRefusedByTheActivationServer()
        Dim liPort As Integer = FreePort()
        Dim lobjLicense As License = OpenInstall("Trial.lic", liPort)
        ' Runs ActivationServer.exe under mono on a free port; it answers every request with the
        ' refusal key.
        Dim lobjStart As New ProcessStartInfo("mono", """" & Path.Combine(TestsFolder, "ActivationServer.exe") & """ " & liPort)
        lobjStart.UseShellExecute = False
        lobjStart.RedirectStandardOutput = True
        Dim lobjServer As Process = Process.Start(lobjStart)
        Try
            ' Reading its first line waits until it listens, before the wizard connects.
            Assert.StartsWith("Activation stand-in listening", lobjServer.StandardOutput.ReadLine())
            Using lobjAnswerer As New MsgBoxAnswerer, lobjWizard As New ActivationWizard
                lobjWizard.Show()
                Click(lobjWizard, "btnNext2")
                Find(Of TextBox)(lobjWizard, "txtSerialkey").Text = SERIAL
                Click(lobjWizard, "btnNext2")
                Assert.Equal({"The activation server refused this request. No pack was activated."}, lobjAnswerer.Messages)
                ' The server prints the raw URL, so this checks that the request code went out as
                ' the code query value.
                Assert.Equal("Refused /activate?code=" & Find(Of TextBox)(lobjWizard, "tbRequest").Text, lobjServer.StandardOutput.ReadLine())
                ' A refusal clears the pending request in memory as well as on disk.
                Assert.Equal("NA", lobjLicense.RequestCode)
                Assert.Equal("NA", lobjLicense.ActionPending)
                Assert.Empty(lobjLicense.ActivatedPacks)
                lobjWizard.Close()
            End Using
        Finally
            ' The server loops until stopped, so it is killed even when an assert fails.
            lobjServer.Kill()
        End Try
        Assert.Empty(ReopenInstall("Trial.lic").ActivatedPacks)
    End Sub

    <Fact>
    Public Sub ActivationCorporateListsEveryChosenPackAsUnavailable()
        Dim lobjLicense As License = OpenInstall("Corporate.lic")
        Dim lsViewLog As String = Path.Combine(APP_DATA, "License_ViewLog.txt")
        ' The log length is noted first so that only text this test appends is searched.
        Dim liLogStart As Integer = If(File.Exists(lsViewLog), File.ReadAllText(lsViewLog).Length, 0)
        lobjLicense.ServerRequestManager = New ServerRequestManager
        ' server is shared, so the refusing object is set on the type and used directly without
        ' remoting; the Finally clears it for the other tests.
        ServerRequestManager.server = New LicenceServer.RefusingLicenceServer
        Try
            Using lobjWizard As New ActivationWizard
                lobjWizard.Show()
                Click(lobjWizard, "btnNext2")
                Assert.True(Find(Of Panel)(lobjWizard, "grpUnavailablePacks").Visible)
                ' Every pack is refused ("0" sets no pack bit), so all three appear as
                ' unavailable.
                Assert.Equal(SAMPLE_PACKS, Find(Of CheckedListBox)(lobjWizard, "clbUnavlPacks").Items.Cast(Of String)())
            End Using
        Finally
            ServerRequestManager.server = Nothing
        End Try
        Dim lsLog As String = File.ReadAllText(lsViewLog).Substring(liLogStart)
        ' The essential pack's log line has a space before the colon and the others do not, so
        ' each text must match exactly.
        Assert.Contains("Essential Pack : Not Activated", lsLog)
        Assert.Contains("Quiz Pack: Not Activated", lsLog)
        Assert.Contains("Game Pack: Not Activated", lsLog)
        Assert.Empty(ReopenInstall("Corporate.lic").ActivatedPacks)
    End Sub

    <Fact>
    Public Sub DeactivationOfAFreshLicenceSaysSoAndCloses()
        OpenInstall("Trial.lic")
        Using lobjAnswerer As New MsgBoxAnswerer, lobjWizard As New DeactivationWizard
            lobjWizard.Show()
            ' Lets queued window messages run before the message list and visibility are checked.
            Application.DoEvents()
            Assert.Equal({"No pack is activated, so there is nothing to deactivate."}, lobjAnswerer.Messages)
            Assert.False(lobjWizard.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DeactivationAsksOnceWhenEscapeIsPressed()
        ' The installer's uninstall starts the wizard at the serial key step.
        OpenInstall("Trial.lic").InInstallshieldFlag = True
        Using lobjAnswerer As New MsgBoxAnswerer("No"), lobjWizard As New DeactivationWizard
            lobjWizard.Show()
            ' Escape raises the leave question once; the answer No keeps the wizard open.
            PressKey(lobjWizard, Keys.Escape)
            Assert.Equal({"No pack has been deactivated. Do you want to leave the deactivation wizard?"}, lobjAnswerer.Messages)
            Assert.True(lobjWizard.Visible)
            ' Yes is set before Close so that, if closing asks the same question, the wizard does
            ' close.
            lobjAnswerer.Answer = "Yes"
            lobjWizard.Close()
        End Using
    End Sub

    <Fact>
    Public Sub NoticeTellsOfTheExpiredEvaluationAndOfABlockedKey()
        ' The License constructor makes this object LicenseUtils.LicenceObj, so the in-memory
        ' change of IsKeyEnabled below reaches the second notice without saving.
        Dim lobjLicense As License = OpenInstall("Trial.lic")
        Using lobjNotice As New frmLicenseNotification
            lobjNotice.Show()
            Assert.Equal("Your evaluation period has expired", Find(Of Label)(lobjNotice, "lblTitle").Text)
            Assert.Equal("Your extended period is over.", Find(Of Label)(lobjNotice, "lblMessage").Text)
        End Using
        lobjLicense.IsKeyEnabled = False
        Using lobjNotice As New frmLicenseNotification
            lobjNotice.Show()
            Assert.Equal("Your serial key has been blocked.", Find(Of Label)(lobjNotice, "lblMessage").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ZipLogsPacksTheLogFolder()
        Dim lobjLicense As License = OpenInstall("Trial.lic")
        ' A fresh name per run, so finding it in the zip proves this run's file was packed.
        Dim lsLogName As String = Guid.NewGuid().ToString("N") & ".log"
        ' LogFilePath exists because the License constructor creates it.
        File.WriteAllText(Path.Combine(lobjLicense.LogFilePath, lsLogName), "installed")
        Utils.AddLogFilesToZip()
        Using lobjZip As New ZipArchive(File.OpenRead(Path.Combine(APP_DATA, "Logs.zip")))
            Assert.Contains(lsLogName, lobjZip.Entries.Select(Function(lobjEntry) lobjEntry.FullName))
        End Using
    End Sub

    <Fact>
    Public Sub SessionIdIsRewrittenAndTheRestKept()
        Dim lobjLicense As License = OpenInstall("Trial.lic")
        Dim lobjCryptography As New FusionCryptoLayer.FusionCryptography
        ' Writes a session file with both fields NA, encrypted the same way as the licence files.
        lobjCryptography.EncryptLicense("<SessionInfo applicationname=""SampleApp"" dateofCreation=""12/15/2026""><MagicNo>NA</MagicNo><SessionID>NA</SessionID></SessionInfo>", lobjLicense.System32FilePath)
        ' SetPyramidEntry replaces only SessionID; MagicNo and the applicationname attribute must
        ' survive.
        Assert.True(lobjLicense.SetPyramidEntry("abcde"))
        Dim lobjSession As New XmlDocument
        lobjSession.LoadXml(lobjCryptography.DecryptLicense(lobjLicense.System32FilePath))
        Assert.Equal("abcde", lobjSession.SelectSingleNode("/SessionInfo/SessionID").InnerText)
        Assert.Equal("NA", lobjSession.SelectSingleNode("/SessionInfo/MagicNo").InnerText)
        Assert.Equal("SampleApp", lobjSession.DocumentElement.GetAttribute("applicationname"))
        File.Delete(lobjLicense.System32FilePath)
        ' With the file gone the call reports False rather than throwing.
        Assert.False(lobjLicense.SetPyramidEntry("fghij"))
    End Sub

    <Fact>
    Public Sub CorporateSeatCheckIsRefused()
        Dim lobjLicense As License = OpenInstall("Corporate.lic")
        Assert.True(lobjLicense.CheckLicenseMode(License.Licensetype.CORPORATE))
        Dim lobjServer As New ServerRequestManager
        ServerRequestManager.server = New LicenceServer.RefusingLicenceServer
        Try
            Using lobjAnswerer As New MsgBoxAnswerer
                ' StartRaptivity is refused, so no seat is free and exactly one message is shown.
                Assert.False(lobjServer.IsRaptivityEssentialAvailable())
                Assert.Equal({"All permitted copies are in use." & vbCrLf & "Close another running copy, or ask your administrator for more seats."}, lobjAnswerer.Messages)
            End Using
            ' After the refused seat, PermittedToExecute stays False.
            Assert.False(lobjServer.PermittedToExecute)
            Dim lbExit As Boolean = False
            ' ConfirmPresence answers False every time; the first refused ping leaves the exit
            ' flag clear and the second sets it.
            Assert.False(lobjServer.PingServerForPresence(lbExit))
            Assert.False(lbExit)
            Assert.False(lobjServer.PingServerForPresence(lbExit))
            Assert.True(lbExit)
        Finally
            ' Cleared so that the shared server does not carry over into other tests.
            ServerRequestManager.server = Nothing
        End Try
    End Sub
End Class
