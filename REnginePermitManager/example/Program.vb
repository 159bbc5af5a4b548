Imports REnginePermitManager
Imports REnginePermitManager.REnginePermitManager

''' <summary>
''' The host program's part, and no more: loads the sample install's licence and opens what the
''' argument names. The install lies beside this program: SampleApp.ini, the SampleApp folder and
''' ServerSettings.xml. The seat check, or "corporate" after the argument, takes the corporate licence
''' instead of the trial one.
''' </summary>
Module Program
    Function Main(ByVal args As String()) As Integer
        Environment.CurrentDirectory = Application.StartupPath
        If args.Length = 0 Then
            Console.WriteLine("usage: PermitExample activate|deactivate|notice|ziplogs|seatcheck [corporate]")
            Return 2
        End If
        Dim lbCorporate As Boolean = Array.IndexOf(args, "corporate") > 0 OrElse args(0) = "seatcheck"
        Dim lobjLicense As New License("SampleApp.ini", If(lbCorporate, "SampleApp/Corporate.lic", "SampleApp/Trial.lic"), "SampleApp/Session.xml")
        If lbCorporate Then lobjLicense.ServerRequestManager = ConnectServer()
        Select Case args(0)
            Case "activate"
                Dim lobjWizard As New ActivationWizard
                lobjWizard.ShowDialog()
            Case "deactivate"
                Dim lobjWizard As New DeactivationWizard
                lobjWizard.ShowDialog()
            Case "notice"
                Dim lobjNotice As New frmLicenseNotification
                lobjNotice.ShowDialog()
            Case "ziplogs"
                Utils.AddLogFilesToZip()
                Console.WriteLine("Zipped " & lobjLicense.LogFilePath)
            Case "seatcheck"
                Dim lobjServer As ServerRequestManager = lobjLicense.ServerRequestManager
                Dim lbExit As Boolean = False
                If ServerRequestManager.server IsNot Nothing Then
                    Console.WriteLine("Seat available: " & lobjServer.IsRaptivityEssentialAvailable())
                    Console.WriteLine("Presence confirmed: " & lobjServer.PingServerForPresence(lbExit))
                    lobjServer.CloseRaptivityInstance()
                End If
                Console.WriteLine("Permitted to execute: " & lobjServer.PermittedToExecute)
        End Select
        Console.WriteLine("Licence mode " & lobjLicense.Mode & "; activated packs: " & lobjLicense.ActivatedPacks.Count & " of " & lobjLicense.PackList.Count)
        Return 0
    End Function

    ''' <summary>
    ''' Connects to the corporate licence server at the address that ServerSettings.xml holds.
    ''' </summary>
    Private Function ConnectServer() As ServerRequestManager
        Dim lobjSettings As New REngineSetupManager.ServerSettings
        lobjSettings.ServerXml = "ServerSettings.xml"
        lobjSettings.ParseServerXML()
        Dim lobjServer As New ServerRequestManager
        Console.WriteLine("Licence server " & lobjSettings.IPAddress & " running: " & lobjServer.IsServerRunning(lobjSettings.IPAddress, lobjSettings.IsRemote))
        Return lobjServer
    End Function
End Module
