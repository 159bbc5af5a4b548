Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp

' Publishes the refusing stand-in of the corporate licence server by .NET Remoting over TCP, at the
' port and object URI that ServerRequestManager.Init connects to, on the server address of the
' settings file given as argument (read by part 002's ServerSettings). It runs until it is stopped.
Module Program
    Sub Main(ByVal args As String())
        Dim lobjSettings As New REngineSetupManager.ServerSettings
        lobjSettings.ServerXml = args(0)
        lobjSettings.ParseServerXML()
        Dim lobjProperties As New Hashtable
        lobjProperties("port") = 6725
        lobjProperties("bindTo") = lobjSettings.IPAddress
        ChannelServices.RegisterChannel(New TcpChannel(lobjProperties, Nothing, Nothing), False)
        RemotingConfiguration.RegisterWellKnownServiceType(GetType(RefusingLicenceServer), "RaptivityFusionServer", WellKnownObjectMode.Singleton)
        Console.WriteLine("Licence server stand-in listening on tcp://" & lobjSettings.IPAddress & ":6725/RaptivityFusionServer")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
