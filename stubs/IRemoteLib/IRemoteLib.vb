' Stand-in for the maker's IRemoteLib assembly (not in this repository, served by no registry): the
' interface of the corporate licence server, with the six members ServerRequestManager calls, in
' the forms of those calls. The refusing server in stubs/LicenceServer implements it.
Public Interface IRemoteLib
    Function StartRaptivity(ByVal prmsClientIP As String) As Boolean
    Sub EndRaptivity(ByVal prmsClientIP As String)
    Sub GetAdminInfo(ByRef prmsUserName As String, ByRef prmsUserProfileName As String)
    Function ActivatePacks(ByVal prmsPackInfo As String, ByVal prmsClientIP As String) As String
    Function DeactivatePacks(ByVal prmsPackInfo As String, ByVal prmsClientIP As String) As String
    Sub ConfirmPresence(ByRef prmbResponse As Boolean, ByVal prmsClientIP As String)
End Interface
