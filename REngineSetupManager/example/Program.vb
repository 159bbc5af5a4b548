''' <summary>
''' The installer's part, and no more. "install NAME" / "uninstall NAME" run GacManager on the
''' GacFileList.xml beside this program and print each entry's status; "server FILE" shows the
''' server address and remote flag of a settings file, and "server FILE ADDRESS" validates the
''' address and saves it there first.
''' </summary>
Module Program
    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: SetupExample install|uninstall APPNAME  or  SetupExample server FILE [ADDRESS]")
            Return 2
        End If
        If args(0) = "server" Then
            Dim lobjSettings As New ServerSettings
            lobjSettings.ServerXml = args(1)
            If args.Length > 2 Then
                If Not lobjSettings.ValidateIPAddress(args(2)) Then
                    Console.WriteLine("Not a valid server address: " & args(2))
                    Return 1
                End If
                lobjSettings.ParseServerXML()
                lobjSettings.IPAddress = args(2)
                lobjSettings.SaveServerXml()
            End If
            If Not lobjSettings.ParseServerXML() Then
                Console.WriteLine("Could not read " & args(1))
                Return 1
            End If
            Console.WriteLine("Server address: " & lobjSettings.IPAddress & ", remote server: " & lobjSettings.IsRemote)
            Return 0
        End If
        Dim lobjGacManager As New GacManager
        lobjGacManager.AppName = args(1)
        If args(0) = "install" Then lobjGacManager.Install() Else lobjGacManager.UnInstall()
        If lobjGacManager.GACLIST Is Nothing Then
            Console.WriteLine("GacFileList.xml could not be read")
            Return 1
        End If
        For Each lobjGACFile As GACFile In lobjGacManager.GACLIST
            Console.WriteLine(lobjGACFile.Assembly & ": " & lobjGACFile.GACStatus.ToString())
        Next
        Return 0
    End Function
End Module
