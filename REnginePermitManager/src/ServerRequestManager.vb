Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting
Imports System.Security.Principal
Imports System.Net.Sockets
Imports System.Net
Imports CustomPermitInterface
Imports IRemoteLib
Imports System.IO
Imports FusionExceptionHandler.FusionExHandler.Util
Imports FusionCryptoLayer

''' <summary>
''' Connects a client to a remote permit server over .NET Remoting TCP and tracks whether this
''' machine may run. IsServerRunning stores the server address and remote flag, then calls Init.
''' Init registers the named channel if it is not registered yet, using properties that SetChannel
''' builds; for a remote server SetChannel first fetches and decrypts credentials over HTTP. Init
''' then probes port 6725 and binds the shared server proxy. IsRaptivityEssentialAvailable asks the
''' server to start an instance and sets PermittedToExecute, the pack methods and
''' PingServerForPresence call the proxy with the cached local IP, and CloseRaptivityInstance ends
''' the instance and unregisters the channel. The proxy and the local IP are Shared, so every
''' instance works with the same ones.
''' </summary>
Public Class ServerRequestManager
    Private Const CLASSNAME As String = "ServerRequestManager"
    ''' <summary>
    ''' Set only by IsRaptivityEssentialAvailable and cleared by PingServerForPresence after a
    ''' second missed ping; CloseRaptivityInstance ends the remote instance only while it is True.
    ''' </summary>
    Private _PermittedToExecute As Boolean = False
    Private serverProv As BinaryServerFormatterSinkProvider
    Private clientProv As BinaryClientFormatterSinkProvider
    Private Channel As TcpChannel
    ''' <summary>
    ''' Channel properties filled by SetChannel and passed to the TcpChannel constructor in Init;
    ''' the table lives as long as the instance, so keys set during a remote setup stay in it.
    ''' </summary>
    Private props As IDictionary = New Hashtable()
    Private _ServerIPAddress As String
    ''' <summary>
    ''' Records one missed ping so that PingServerForPresence revokes permission only on the second
    ''' consecutive miss.
    ''' </summary>
    Private _IsWarned As Boolean
    Private _IsRemoteServer As Boolean
    ''' <summary>
    ''' Username at index 0 and password at index 1, as split by SetChannel;
    ''' IsRaptivityEssentialAvailable reuses them to fill empty credentials on the proxy sink.
    ''' </summary>
    Private gObjCredentials As String()
    Private _licenseObj As REnginePermitManager.License = REnginePermitManager.LicenseUtils.LicenceObj
    ''' <summary>
    ''' Used both to register the channel and to look for an existing one in ChannelServices; set in
    ''' the constructor.
    ''' </summary>
    Private RaptivityFusionChannelName As String = String.Empty
    Private _objEncryptDecrypt As FusionCryptography = Nothing
    ''' <summary>
    ''' Cleared when the credential page request fails with a WebException; Init reads it to choose
    ''' between the web connection message and the server error message.
    ''' </summary>
    Private _isCredentialManagerPresent As Boolean = True
    ''' <summary>
    ''' Shared, so the address resolved by the latest constructor is reused by every instance and
    ''' sent to the server to identify this client.
    ''' </summary>
    Private Shared _LocalMachineIP As String = String.Empty
    Public Property ServerIPAddress() As String
        Get
            Return _ServerIPAddress
        End Get
        Set(ByVal value As String)
            _ServerIPAddress = value
        End Set
    End Property
    Public Property IsRemoteServer() As Boolean
        Get
            Return _IsRemoteServer
        End Get
        Set(ByVal value As Boolean)
            _IsRemoteServer = value
        End Set
    End Property
    Public ReadOnly Property PermittedToExecute() As Boolean
        Get
            Return _PermittedToExecute
        End Get
    End Property
    ''' <summary>
    ''' Returns True only when a channel is registered, a TCP connection to port 6725 succeeds and a
    ''' proxy is obtained. The parameter is used only for the socket probe, while the proxy URL is
    ''' built from _ServerIPAddress; IsServerRunning sets both to the same value. Exceptions not
    ''' caught by name are logged, and the function then ends with its default value False.
    ''' </summary>
    Private Function Init(ByRef prmsIPAddress As String) As Boolean
        Dim client As TcpClient = New TcpClient()
        ' This runs before the Try, so a malformed address throws out of Init; IsServerRunning
        ' logs it and returns False.
        Dim serverAddress As IPAddress = IPAddress.Parse(prmsIPAddress)
        Dim strErr As String
        Dim strResult As String
        Try
            ' Check for initialization
            If ChannelServices.GetChannel(RaptivityFusionChannelName) Is Nothing Then
                ' Initialize client and server. 
                SetChannel()
                Channel = New TcpChannel(props, clientProv, serverProv)
                ' The True argument asks the channel to enforce security.
                ChannelServices.RegisterChannel(Channel, True)
            End If

            ' Check to see if the remote server is present
            client.Connect(serverAddress, 6725)

            server = DirectCast(Activator.GetObject( _
                GetType(IRemoteLib.IRemoteLib), _
                    "tcp://" + _ServerIPAddress + ":6725/RaptivityFusionServer"), _
                        IRemoteLib.IRemoteLib)
            If server Is Nothing Then
                strErr = "InitError"
                MsgBox(GetString(strErr), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, GetString(1026))
                Return False
            End If
            Return True
        Catch ex As SocketException
            ' When the credential page could not be reached, the failure is reported as a web
            ' connection problem; otherwise it is reported as a server problem.
            If Not _isCredentialManagerPresent Then
                strResult = "Web_Connection_Error"
                MsgBox(GetString(strResult), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, GetString(1026))
            Else
                strResult = "ServerError"
                MsgBox(GetString(strResult), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, GetString(1026))
            End If
            Return False
        Catch ex As RemotingException
            strResult = "RemotingError"
            MsgBox(GetString(strResult), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, GetString(1026))
            Return False
        Catch ex As IndexOutOfRangeException
            If Not _isCredentialManagerPresent Then
                strResult = "Web_Connection_Error"
                MsgBox(GetString(strResult), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, GetString(1026))
            Else
                strResult = "ServerError"
                MsgBox(GetString(strResult), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, GetString(1026))
            End If
            Return False
        Catch ex As Exception
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Takes the first address that DNS lists for this machine's name, with no filter on address
    ''' family. On an empty list or an error it returns a readable message instead of an address,
    ''' and callers then pass that text to the server.
    ''' </summary>
    Function GetMyIP() As String
        Dim strClientIP As String = String.Empty
        Dim strIP As String = String.Empty
        Try
            Dim horsE As IPHostEntry = Dns.GetHostEntry(System.Environment.MachineName)
            Dim AddrServer() As IPAddress = horsE.AddressList
            If (AddrServer.Length > 0) Then
                strIP = AddrServer(0).ToString()
            Else
                strIP = "Unrecognized IP Address"
            End If
        Catch ex As Exception
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            strIP = "Error resolving IP Address"
        End Try

        Return strIP
    End Function


    ''' <summary>
    ''' Builds fresh formatter providers and the property table before Init creates the TcpChannel.
    ''' For a remote server it fetches the encrypted credential line, decrypts it and configures a
    ''' secure impersonating channel with those credentials. Otherwise it only sets the server
    ''' provider's deserialization filter to Low. Both paths use port 6726 and the application's
    ''' channel name.
    ''' </summary>
    Private Sub SetChannel()
        serverProv = New BinaryServerFormatterSinkProvider()
        clientProv = New BinaryClientFormatterSinkProvider()

        If IsRemoteServer Then
            ' decrypt credentials
            Dim credentialDecrypt As String = GetImpersonationDetails()
            Dim decryptedCredentials As String
            If Not String.IsNullOrEmpty(credentialDecrypt) Then
                _objEncryptDecrypt = New FusionCryptography()
                decryptedCredentials = _objEncryptDecrypt.FusionDecryptRequestCode(Trim(credentialDecrypt))
                _objEncryptDecrypt = Nothing
                ' split into username and password
                gObjCredentials = decryptedCredentials.Split("$$||$$".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                props("secure") = "True"
                props("typeFilterLevel") = "Low"
                props("tokenImpersonationLevel") = TokenImpersonationLevel.Impersonation
                props("useDefaultCredentials") = "False"
                props("username") = CStr(gObjCredentials(0).Trim)
                props("password") = CStr(gObjCredentials(1).Trim)
                props("priority") = "2"
            Else
                ' Init catches this and shows the server message or the web connection message,
                ' depending on _isCredentialManagerPresent.
                Throw New IndexOutOfRangeException("Server request for client credentials failed")
            End If
        Else
            serverProv.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Low
        End If
        ' Prevent port conflicts by changing the default port.
        props("port") = "6726"
        props("name") = RaptivityFusionChannelName
    End Sub

    ''' <summary>
    ''' Reads the first line of the server's credential page over HTTP. A WebException marks the
    ''' credential manager as absent. Any failure returns Nothing, which makes SetChannel throw an
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Function GetImpersonationDetails() As String
        Dim credentialStream As Stream
        Dim credentialSiteUrl As String
        Dim credentialsignOn As WebRequest
        Dim credentialResponse As WebResponse
        Dim webSessionStreamReader As StreamReader
        ' Reset at each attempt so that an earlier failure does not persist.
        _isCredentialManagerPresent = True
        Try
            credentialSiteUrl = "http://" & _ServerIPAddress & "/RaptivityServer/tcpCheck.aspx?qp=''"
            credentialsignOn = WebRequest.Create(credentialSiteUrl)
            credentialResponse = credentialsignOn.GetResponse
            credentialStream = credentialResponse.GetResponseStream
            webSessionStreamReader = New StreamReader(credentialStream)
            _isCredentialManagerPresent = True
            Return webSessionStreamReader.ReadLine
        Catch ex As System.Net.WebException
            _isCredentialManagerPresent = False
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Catch ex As Exception
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks the server to start an instance for this machine's IP, records the answer in
    ''' PermittedToExecute and shows a message when refused. It needs Init to have set the shared
    ''' proxy first; without it the call fails in the general Catch and the result stays False.
    ''' </summary>
    Function IsRaptivityEssentialAvailable() As Boolean
        Dim str As String
        Dim strUserName As String = String.Empty
        Dim strUserProfileName As String = String.Empty
        Dim MessageTooth As String
        Try
            ' Copies the stored credentials onto the proxy's sink properties only where they are
            ' still empty, so calls through the proxy carry the account obtained in SetChannel.
            If IsRemoteServer AndAlso Not IsNothing(gObjCredentials) Then
                If (String.IsNullOrEmpty(ChannelServices.GetChannelSinkProperties(server)("username")) And _
                    (Not String.IsNullOrEmpty(gObjCredentials(0)))) Then
                    ChannelServices.GetChannelSinkProperties(server)("username") = gObjCredentials(0).Trim
                End If
                If (String.IsNullOrEmpty(ChannelServices.GetChannelSinkProperties(server)("password")) And _
                    (Not String.IsNullOrEmpty(gObjCredentials(1)))) Then
                    ChannelServices.GetChannelSinkProperties(server)("password") = "" & gObjCredentials(1).Trim
                End If
            End If

            ' Check if Rap is available
            If Not server.StartRaptivity(_LocalMachineIP) Then
                _PermittedToExecute = False
                str = "PermittedCopies"
                MessageTooth = "RaptInstance"
                MsgBox(GetString(str) & vbCrLf & GetString(MessageTooth), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, GetString(1026))
                Return False
            Else
                _PermittedToExecute = True
                IsRaptivityEssentialAvailable = True
                server.GetAdminInfo(strUserName, strUserProfileName)
            End If
        Catch ex As SocketException
            MessageTooth = "ConnError"
            MsgBox(GetString(MessageTooth), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, GetString(1026))
            IsRaptivityEssentialAvailable = False
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Catch ex As Exception
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            MsgBox(GetString("ConnError2") & Environment.NewLine & _
                "Error was : " & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, GetString(1026))
        End Try
    End Function

    ''' <summary>
    ''' Stores the address and the remote flag before calling Init, because SetChannel and the proxy
    ''' URL read those properties; then returns Init's result. Exceptions that escape Init, such as
    ''' a bad address format, end here as False.
    ''' </summary>
    Public Function IsServerRunning(ByVal prmsServerIPAddress As String, ByVal prmbIsRemoteServer As Boolean) As Boolean
        Try
            ServerIPAddress = prmsServerIPAddress
            Me.IsRemoteServer = prmbIsRemoteServer
            Return Init(prmsServerIPAddress)
        Catch ex As SocketException
            Dim str As String = "ConnError"
            MsgBox(GetString(str), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, GetString(1026))
            Return False
        Catch ex As Exception
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ends the remote instance only if one was granted. Finally always unregisters the channel and
    ''' drops the providers, so the next Init registers a new channel; the shared proxy stays set.
    ''' </summary>
    Public Function CloseRaptivityInstance() As Boolean
        Try
            If Not IsNothing(server) AndAlso _PermittedToExecute Then
                server.EndRaptivity(_LocalMachineIP)
            End If
        Catch ex As Exception
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
            ChannelServices.UnregisterChannel(Channel)
            serverProv = Nothing
            clientProv = Nothing
            Channel = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resolves the local IP first if the shared value is still empty, then sends the pack request
    ''' and returns the server's XML. On any failure it logs the error and returns an empty string.
    ''' </summary>
    Public Function ValidatePackRequest(ByVal prmsPackInfo As String) As String
        'Returns XML
        Try
            If String.IsNullOrEmpty(_LocalMachineIP) Then _LocalMachineIP = GetMyIP()
            Return server.ActivatePacks(prmsPackInfo, _LocalMachineIP)
        Catch ex As Exception
            LogException(ex, CLASSNAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same flow as ValidatePackRequest, applied to deactivation.
    ''' </summary>
    Public Function DeactivateRequestedPacks(ByVal prmsPackInfo As String) As String
        'Returns XML
        Try
            If String.IsNullOrEmpty(_LocalMachineIP) Then _LocalMachineIP = GetMyIP()
            Return server.DeactivatePacks(prmsPackInfo, _LocalMachineIP)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Heartbeat in which a False reply or any exception counts as a miss. For example, a success
    ''' resets _IsWarned and returns True. A first miss returns False and only sets _IsWarned. A
    ''' second consecutive miss clears PermittedToExecute and sets prmbExitApplication.
    ''' </summary>
    Public Function PingServerForPresence(ByRef prmbExitApplication As Boolean) As Boolean
        Dim blnResponse, blnResult As Boolean
        Try
            If String.IsNullOrEmpty(_LocalMachineIP) Then _LocalMachineIP = GetMyIP()
            server.ConfirmPresence(blnResponse, _LocalMachineIP)
            ' Throwing here sends a negative reply through the same miss handling as a lost
            ' connection.
            If blnResponse = False Then Throw New Exception()
            _IsWarned = False
            blnResult = True
        Catch ex As Exception
            If _IsWarned Then
                _PermittedToExecute = False
                prmbExitApplication = True
            Else : _IsWarned = True
            End If
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Resolves the local IP on every construction and overwrites the shared value. The channel
    ''' name comes from the license's application name, or is a single space when no license object
    ''' is loaded.
    ''' </summary>
    Public Sub New()
        _LocalMachineIP = GetMyIP()
        If Not _licenseObj Is Nothing Then
            RaptivityFusionChannelName = _licenseObj.INIManager.ApplicationName
        Else
            RaptivityFusionChannelName = " "
        End If
    End Sub

    ''' <summary>
    ''' Shared proxy assigned by Init and used by every instance; it stays Nothing until Init gets
    ''' as far as GetObject.
    ''' </summary>
    Public Shared server As IRemoteLib.IRemoteLib
End Class
