' Stand-in for the corporate licence server that ServerRequestManager reaches by .NET Remoting. It
' is a licence server, so it refuses everything: no seat is free, no pack is activated or
' deactivated ("0" sets no pack bit), presence is never confirmed, and there is no administrator.
Public Class RefusingLicenceServer
    Inherits MarshalByRefObject
    Implements IRemoteLib.IRemoteLib

    Public Function StartRaptivity(ByVal prmsClientIP As String) As Boolean Implements IRemoteLib.IRemoteLib.StartRaptivity
        Return False
    End Function

    Public Sub EndRaptivity(ByVal prmsClientIP As String) Implements IRemoteLib.IRemoteLib.EndRaptivity
    End Sub

    Public Sub GetAdminInfo(ByRef prmsUserName As String, ByRef prmsUserProfileName As String) Implements IRemoteLib.IRemoteLib.GetAdminInfo
        prmsUserName = ""
        prmsUserProfileName = ""
    End Sub

    Public Function ActivatePacks(ByVal prmsPackInfo As String, ByVal prmsClientIP As String) As String Implements IRemoteLib.IRemoteLib.ActivatePacks
        Return "0"
    End Function

    Public Function DeactivatePacks(ByVal prmsPackInfo As String, ByVal prmsClientIP As String) As String Implements IRemoteLib.IRemoteLib.DeactivatePacks
        Return "0"
    End Function

    Public Sub ConfirmPresence(ByRef prmbResponse As Boolean, ByVal prmsClientIP As String) Implements IRemoteLib.IRemoteLib.ConfirmPresence
        prmbResponse = False
    End Sub
End Class
