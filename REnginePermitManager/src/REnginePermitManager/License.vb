Imports REnginePathManager.REnginePathManager
Imports System.IO
Imports FusionCryptoLayer

Namespace REnginePermitManager
    ''' <summary>
    ''' The licence as the encrypted licence file holds it (root LINFO, packs under Licenses), with
    ''' the INI settings and paths of the install it belongs to. The host program creates it, which
    ''' makes it LicenseUtils.LicenceObj; every dialog and check then reads and changes that object.
    ''' </summary>
    Public Class License
        Private Const CLASSNAME As String = "License"

        Public Enum Licensetype
            CORPORATE
        End Enum

#Region "Licence file fields"
        Public Property AppName As String
        Public Property DateOfCreation As String
        Public Property MagicNo As String
        Public Property SessionID As String
        Public Property ActionPending As String
        Public Property Mode As String
        Public Property NumInserts As String
        Public Property CurrentDate As String
        Public Property LastAccessDate As String
        Public Property RemainingDays As String
        Public Property PermittedInserts As String
        Public Property IsKeyEnabled As Boolean
        Public Property IsAnnualSubscription As Boolean
        Public Property SerialKey As String
        Public Property RequestCode As String
        Public Property PackList As List(Of Pack)
#End Region

#Region "Install"
        Public Property INIManager As INIFile
        Public Property LicenseFilePath As String
        Public Property System32FilePath As String
        ''' <summary>
        ''' CommonApplicationData\ApplicationName\Logs, the folder Utils.AddLogFilesToZip zips.
        ''' </summary>
        Public Property LogFilePath As String
        ''' <summary>
        ''' Names of the packs by their Activated flag, rebuilt whenever the licence file is read.
        ''' </summary>
        Public Property ActivatedPacks As List(Of String)
        Public Property NonActivatedPacks As List(Of String)

        Public ReadOnly Property ApplicationInstalledPath As String
            Get
                Return INIManager.ApplicationInstallPath
            End Get
        End Property
#End Region

#Region "Set by the caller"
        Public Property InInstallshieldFlag As Boolean
        Public Property UpgradeMode As Boolean
        Public Property PackName As String
        Public Property PackIndex As Integer
        ''' <summary>
        ''' Compared as text with "false" by the wizards and LicenseFileManager.
        ''' </summary>
        Public Property IsSilent As String = "false"
        ''' <summary>
        ''' Connected by the host program for a corporate licence.
        ''' </summary>
        Public Property ServerRequestManager As ServerRequestManager
#End Region

        ''' <summary>
        ''' Reads the INI file and the licence file of an install. The session file path is where
        ''' the session file (SessionInfo) of this install lives. A licence file that is missing or
        ''' can't be decrypted throws.
        ''' </summary>
        Public Sub New(ByVal prmsINIFilePath As String, ByVal prmsLicenseFilePath As String, ByVal prmsSystem32FilePath As String)
            INIManager = New INIFile(prmsINIFilePath)
            Utils.SetDataFromINI(INIManager)
            LicenseUtils.GetPackName()
            LicenseFilePath = prmsLicenseFilePath
            System32FilePath = prmsSystem32FilePath
            LogFilePath = LicenseUtils.AllUsersApplicationDataPath & "\" & INIManager.ApplicationName & "\Logs"
            Directory.CreateDirectory(LogFilePath)
            LoadLicenceData()
            LicenseUtils.LicenceObj = Me
            LicenseUtils.Sys32Object = New Sys32FileManager()
            LicenseUtils.Sys32Object.Sys32FilePath = System32FilePath
        End Sub

        Private Sub LoadLicenceData()
            Dim lobjCryptography As New FusionCryptography
            Dim lobjLicenseFileManager As New LicenseFileManager(Me)
            lobjLicenseFileManager.parseLicenseFile(lobjCryptography.DecryptLicense(LicenseFilePath))
            ActivatedPacks = New List(Of String)
            NonActivatedPacks = New List(Of String)
            For Each lobjPack As Pack In PackList
                If lobjPack.Activated Then
                    ActivatedPacks.Add(lobjPack.PackName)
                Else
                    NonActivatedPacks.Add(lobjPack.PackName)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes pending changes (LicenseUtils.gbLicenceDataChanged) to the licence file, then reads
        ''' the file again, so unsaved changes are dropped.
        ''' </summary>
        Public Sub ReloadLicenceData()
            Try
                If LicenseUtils.gbLicenceDataChanged Then
                    Dim lobjLicenseFileManager As New LicenseFileManager(Me)
                    lobjLicenseFileManager.saveLicenseFile()
                    LicenseUtils.gbLicenceDataChanged = False
                End If
                LoadLicenceData()
            Catch ex As Exception
                LicenseUtils.LogException(ex, CLASSNAME & ".ReloadLicenceData")
            End Try
        End Sub

        Public Function CheckLicenseMode(ByVal prmLicenseType As Licensetype) As Boolean
            Return String.Compare(Mode, prmLicenseType.ToString(), True) = 0
        End Function

        ''' <summary>
        ''' Index in PackList of the pack whose isEssential is "true", or -1.
        ''' </summary>
        Public Function GetEssentialPackIndex() As Integer
            Return PackList.FindIndex(Function(lobjPack) String.Compare(lobjPack.IsEssential, "true", True) = 0)
        End Function

        Public Function GetEssentialPackName() As String
            Return PackList(GetEssentialPackIndex()).PackName
        End Function

        ''' <summary>
        ''' Writes the key as the SessionID of the session file.
        ''' </summary>
        Public Function SetPyramidEntry(ByVal prmsKey As String) As Boolean
            Return LicenseUtils.Sys32Object.UpdateSystem32FileEntry(prmsKey)
        End Function
    End Class
End Namespace
