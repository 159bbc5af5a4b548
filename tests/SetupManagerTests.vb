Imports System.Xml
Imports REngineSetupManager

''' <summary>
''' Part 002 through its own code: GacManager as the example installer runs it, ServerSettings
''' in-process.
''' </summary>
Public Class SetupManagerTests
    ''' <summary>
    ''' Runs the setup example under mono with RGAC_CACHE pointing at the given cache, and returns
    ''' its standard output split into lines.
    ''' </summary>
    Private Shared Function RunSetupExample(ByVal prmsCache As String, ByVal prmsArguments As String) As String()
        Dim lobjStart As New ProcessStartInfo("mono", """" & Path.Combine(TestsFolder, "SetupExample.exe") & """ " & prmsArguments)
        ' Shell execute must be off for both the output redirection and the environment variable
        ' to take effect.
        lobjStart.UseShellExecute = False
        lobjStart.RedirectStandardOutput = True
        lobjStart.EnvironmentVariables("RGAC_CACHE") = prmsCache
        Using lobjProcess As Process = Process.Start(lobjStart)
            ' Reading all output before WaitForExit keeps the child from blocking on a full output
            ' pipe.
            Dim lsOutput As String = lobjProcess.StandardOutput.ReadToEnd()
            lobjProcess.WaitForExit()
            ' RemoveEmptyEntries drops the empty piece after the final line feed.
            Return lsOutput.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    <Fact>
    Public Sub GacInstallAndUninstallGoThroughTheCacheAndMissingDllsStayUnknown()
        ' A fresh cache folder per run keeps earlier installs out of the expected output.
        Dim lsCache As String = Path.Combine(Path.GetTempPath(), "rengine-tests", Guid.NewGuid().ToString("N"))
        ' The copy is expected under name, then version with a "__null" suffix, then the DLL file
        ' name.
        Dim lsCopy As String = Path.Combine(lsCache, "REnginePermitManager", "1.0.0.0__null", "REnginePermitManager.dll")
        Assert.Equal({"REnginePermitManager: Installed", "REngineMissingLibrary: Unknown"}, RunSetupExample(lsCache, "install SampleApp"))
        Assert.True(File.Exists(lsCopy))
        ' The same cache is passed so the uninstall sees the copy the install made.
        Assert.Equal({"REnginePermitManager: Uninstalled", "REngineMissingLibrary: Unknown"}, RunSetupExample(lsCache, "uninstall SampleApp"))
        Assert.False(File.Exists(lsCopy))
    End Sub

    <Fact>
    Public Sub ServerSettingsAreReadValidatedSavedAndCompleted()
        Dim lsFile As String = Path.GetTempFileName()
        ' The fixture is copied so saving never changes it.
        File.Copy(Path.Combine(TestsFolder, "ServerSettings.xml"), lsFile, True)
        Dim lobjSettings As New ServerSettings
        lobjSettings.ServerXml = lsFile
        Assert.True(lobjSettings.ParseServerXML())
        Assert.Equal("127.0.0.1", lobjSettings.IPAddress)
        Assert.False(lobjSettings.IsRemote)
        ' The rejected cases are an octet above 255, a zero first octet and only three parts.
        Assert.False(lobjSettings.ValidateIPAddress("256.0.0.1"))
        Assert.False(lobjSettings.ValidateIPAddress("0.0.0.1"))
        Assert.False(lobjSettings.ValidateIPAddress("127.0.0"))
        Assert.True(lobjSettings.ValidateIPAddress("127.0.0.2"))
        lobjSettings.IPAddress = "127.0.0.2"
        Assert.True(lobjSettings.SaveServerXml())
        ' A second instance proves the saved value comes from the file.
        Dim lobjRead As New ServerSettings
        lobjRead.ServerXml = lsFile
        Assert.True(lobjRead.ParseServerXML())
        Assert.Equal("127.0.0.2", lobjRead.IPAddress)

        ' A settings file without the remote flag is not read, until saving adds the node.
        Dim lobjXml As New XmlDocument
        lobjXml.Load(lsFile)
        lobjXml.DocumentElement.RemoveChild(lobjXml.SelectSingleNode("/ServerSettings/RemoteServer"))
        lobjXml.Save(lsFile)
        ' The instance keeps the IsRemote value it read, so saving writes the node back.
        Assert.False(lobjRead.ParseServerXML())
        lobjRead.IsRemote = True
        Assert.True(lobjRead.SaveServerXml())
        Assert.True(lobjRead.ParseServerXML())
        Assert.True(lobjRead.IsRemote)
    End Sub
End Class
