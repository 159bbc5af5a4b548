Imports System.IO
Imports System.Reflection

' Stand-in for the maker's RGACHelper assembly (not in this repository, served by no registry), a
' wrapper of the Windows global assembly cache, which this machine lacks. The cache here is a
' folder: the RGAC_CACHE environment variable names it, else RGACCache under the temp folder. An
' assembly is kept as <cache>/<name>/<version>__<public key token>/<file>.
Namespace RGACHelper
    Public Class GACHelper
        Public Shared ReadOnly Property CacheFolder As String
            Get
                Dim lsFolder As String = Environment.GetEnvironmentVariable("RGAC_CACHE")
                If String.IsNullOrEmpty(lsFolder) Then lsFolder = Path.Combine(Path.GetTempPath(), "RGACCache")
                Return lsFolder
            End Get
        End Property

        ''' <summary>
        ''' Copies the assembly into the cache. A copy already there is replaced only when forced.
        ''' </summary>
        Public Shared Function InstallAssembly(ByVal prmsAssemblyPath As String, ByVal prmsScheme As String, ByVal prmsId As String, ByVal prmsDescription As String, ByVal prmbForce As Boolean) As Boolean
            Dim lobjName As AssemblyName = AssemblyName.GetAssemblyName(prmsAssemblyPath)
            Dim lbytToken As Byte() = lobjName.GetPublicKeyToken()
            Dim lsToken As String = "null"
            If lbytToken IsNot Nothing AndAlso lbytToken.Length > 0 Then lsToken = BitConverter.ToString(lbytToken).Replace("-", "").ToLower()
            Dim lsFolder As String = Path.Combine(CacheFolder, lobjName.Name, lobjName.Version.ToString() & "__" & lsToken)
            Dim lsTarget As String = Path.Combine(lsFolder, Path.GetFileName(prmsAssemblyPath))
            If File.Exists(lsTarget) AndAlso Not prmbForce Then Return True
            Directory.CreateDirectory(lsFolder)
            File.Copy(prmsAssemblyPath, lsTarget, True)
            Return True
        End Function

        ''' <summary>
        ''' Removes the assembly that the full name (Name, Version=, Culture=, PublicKeyToken=, ...)
        ''' names. Reports Uninstalled, or AlreadyUninstalled when nothing was there.
        ''' </summary>
        Public Shared Function UninstallAssembly(ByVal prmsFullName As String, ByVal prmsScheme As String, ByVal prmsId As String, ByVal prmsDescription As String, ByRef prmDisposition As Global.RGACManager.System.GACManagedAccess.AssemblyCacheUninstallDisposition) As Boolean
            Dim lsParts As String() = prmsFullName.Split(","c)
            Dim lsVersion As String = ""
            Dim lsToken As String = ""
            For Each lsPart As String In lsParts
                Dim lsPair As String() = lsPart.Trim().Split("="c)
                If lsPair(0) = "Version" Then lsVersion = lsPair(1)
                If lsPair(0) = "PublicKeyToken" Then lsToken = lsPair(1).ToLower()
            Next
            Dim lsFolder As String = Path.Combine(CacheFolder, lsParts(0).Trim(), lsVersion & "__" & lsToken)
            If Directory.Exists(lsFolder) Then
                Directory.Delete(lsFolder, True)
                prmDisposition = Global.RGACManager.System.GACManagedAccess.AssemblyCacheUninstallDisposition.Uninstalled
                Return True
            End If
            prmDisposition = Global.RGACManager.System.GACManagedAccess.AssemblyCacheUninstallDisposition.AlreadyUninstalled
            Return False
        End Function
    End Class
End Namespace

Namespace RGACManager.System.GACManagedAccess
    Public Enum AssemblyCacheUninstallDisposition
        Uninstalled = 1
        AlreadyUninstalled = 3
    End Enum
End Namespace
