' Reads a list of assemblies from GacFileList.xml in the application's startup folder and installs
' or uninstalls each matching DLL from that folder through GACHelper, recording a status on each
' entry. Install and UnInstall each reload the list first, so GACLIST always reflects the most
' recent call and is Nothing before either runs. Failures are logged through ErrorLogger and never
' rethrown to the caller. If the list cannot be loaded, iterating over Nothing throws, and the
' outer Catch logs it.
Imports System.Xml
Imports System.Windows.Forms
Imports RGACHelper
Imports RGACManager.System.GACManagedAccess
Public Class GacManager
    Const CLASSNAME = "GACManager"

#Region "Variables"
    Dim _gacFileList As List(Of GACFile) = Nothing
    Dim _appName As String
    Dim _appVersion As String
#End Region

#Region "Properties"
    Public ReadOnly Property GACLIST() As List(Of GACFile)
        Get
            Return _gacFileList
        End Get
    End Property

    Public Property AppName() As String
        Get
            Return _appName
        End Get
        Set(ByVal value As String)
            _appName = value
        End Set
    End Property

    Public Property AppVersion() As String
        Get
            Return _appVersion
        End Get
        Set(ByVal value As String)
            _appVersion = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns Nothing on any failure, including a missing file, so callers get no partial list.
    ''' Only GacFile elements directly under a root GACFILES element are picked up.
    ''' </summary>
    Private Function GetGACFileList() As List(Of GACFile)
        Dim lObjxmlDoc As XmlDocument = Nothing
        Dim lXmlNodes As XmlElement
        Dim lXmlNodeList As XmlNodeList = Nothing
        Dim lsXpath As String
        Dim lXmlNode As XmlNode = Nothing
        Dim lsGACFileList As String = ""
        Dim lsGACFileXml As String

        lsGACFileXml = IO.Path.Combine(Application.StartupPath, "GacFileList.xml")

        Dim lObjGACFile As GACFile = Nothing
        Dim lObjGACFileList As List(Of GACFile) = Nothing

        Dim forceInstall As Boolean = False
        Dim parseResult As Boolean = False

        Try
            lObjGACFileList = Nothing
            If IO.File.Exists(lsGACFileXml) Then
                lObjxmlDoc = New XmlDocument()
                ' With no resolver, external DTDs and entities referenced by the list file are not
                ' fetched while loading.
                lObjxmlDoc.XmlResolver = Nothing
                lObjxmlDoc.Load(lsGACFileXml)
                lsGACFileList = String.Concat("/GACFILES", "/GacFile")
                lXmlNodeList = lObjxmlDoc.SelectNodes(lsGACFileList)
                lObjGACFileList = New List(Of GACFile)
                For Each lXmlNode In lXmlNodeList
                    lObjGACFile = New GACFile()
                    lXmlNodes = CType(lXmlNode, XmlElement)
                    lObjGACFile.Assembly = getAttributeValue(lXmlNodes, "AssemblyName")
                    lObjGACFile.Version = getAttributeValue(lXmlNodes, "Version")
                    lObjGACFile.Locale = getAttributeValue(lXmlNodes, "Locale")
                    lObjGACFile.Publickeytoken = getAttributeValue(lXmlNodes, "PublicKeyToken")
                    lObjGACFile.Architecture = getAttributeValue(lXmlNodes, "ProcessorArchitecture")
                    ' TryParse sets the out value to False whenever parsing fails, so a missing
                    ' attribute ("NA") or text such as "yes" yields False. "True" or "true" yields
                    ' True, and no value carries over from the previous entry.
                    parseResult = Boolean.TryParse(getAttributeValue(lXmlNodes, "ForceInstall"), forceInstall)
                    lObjGACFile.ForceInstall = forceInstall
                    lObjGACFile.GACStatus = InstallStatus.Unknown
                    lObjGACFileList.Add(lObjGACFile)
                Next
                Return lObjGACFileList
            Else
                ' Caught by this method's own Catch, which logs it and returns Nothing.
                Throw New IO.IOException("GAC file list not found")
            End If
        Catch ex As Exception
            ErrorLogger.LogException(ex, "GACManager.GetGACFileList")
            Return Nothing
        End Try
    End Function

    Public Sub Install()
        Dim lObjGACFile As GACFile
        Dim lbGACInstallResult As Boolean = False
        Dim lsAssemblyPath As String = Nothing
        Dim lsAppName As String = Nothing
        Try
            _gacFileList = GetGACFileList()
            lsAppName = _appName
            For Each lObjGACFile In _gacFileList
                ' An entry without an AssemblyName becomes "NA.dll". Entries with no DLL beside
                ' the executable are skipped and keep the Unknown status.
                lsAssemblyPath = IO.Path.Combine(Application.StartupPath, lObjGACFile.Assembly + ".dll")
                If IO.File.Exists(lsAssemblyPath) Then
                    Try
                        ' The application name is passed for both of the two identifying
                        ' arguments, and the entry's ForceInstall flag is passed through.
                        lbGACInstallResult = GACHelper.InstallAssembly(lsAssemblyPath, "OPAQUE", lsAppName, lsAppName, lObjGACFile.ForceInstall)
                        If lbGACInstallResult Then
                            lObjGACFile.GACStatus = InstallStatus.Installed
                        Else
                            lObjGACFile.GACStatus = InstallStatus.FailedInstall
                        End If
                    Catch ex As Exception
                        ' A failure on one assembly is logged and the loop moves on; that entry's
                        ' status stays Unknown.
                        ErrorLogger.LogException(ex, "GACManager.Install")
                    End Try
                End If
            Next
        Catch ex As Exception
            ErrorLogger.LogException(ex, "GACManager.Install")
        End Try
    End Sub

    Public Sub UnInstall()
        Dim lObjGACFile As GACFile
        Dim lsAssemblyPath As String = Nothing
        Dim lsAppName As String = Nothing
        Dim lbGACUnInstallResult As Boolean = False
        Dim lGACUnInstallDisposition As AssemblyCacheUninstallDisposition = Nothing
        Try
            Dim lsAssemblyDetail As System.Text.StringBuilder
            _gacFileList = Nothing
            _gacFileList = GetGACFileList()
            lsAppName = _appName

            For Each lObjGACFile In _gacFileList
                lsAssemblyPath = IO.Path.Combine(Application.StartupPath, lObjGACFile.Assembly + ".dll")
                If IO.File.Exists(lsAssemblyPath) Then
                    Try
                        lsAssemblyDetail = New System.Text.StringBuilder
                        lsAssemblyDetail.Append(Reflection.Assembly.ReflectionOnlyLoadFrom(lsAssemblyPath).FullName)
                        lsAssemblyDetail.Append(",ProcessorArchitecture=" + lObjGACFile.Architecture)
                        lbGACUnInstallResult = GACHelper.UninstallAssembly(lsAssemblyDetail.ToString(), "OPAQUE", lsAppName, lsAppName, lGACUnInstallDisposition)

                        ' The status follows the disposition out-parameter. Any disposition other
                        ' than Uninstalled, including one left at its initial zero value, is
                        ' recorded as Unknown.
                        If lGACUnInstallDisposition = AssemblyCacheUninstallDisposition.Uninstalled Then
                            lObjGACFile.GACStatus = InstallStatus.Uninstalled
                        Else
                            lObjGACFile.GACStatus = InstallStatus.Unknown
                        End If

                    Catch ex As Exception
                        ErrorLogger.LogException(ex, "GACManager.UnInstall")
                    End Try
                End If
            Next
        Catch ex As Exception
            ErrorLogger.LogException(ex, "GACManager.UnInstall")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Declared without a return type, so it returns Object, which the String properties convert on
    ''' assignment. A present but empty attribute returns "". A Nothing element or an absent
    ''' attribute returns "NA".
    ''' </summary>
    Private Shared Function getAttributeValue(ByRef prmXmlElement As XmlElement, ByRef prmsAttribName As String)
        Try
            If (Not (prmXmlElement Is Nothing)) AndAlso prmXmlElement.HasAttribute(prmsAttribName) Then
                Return prmXmlElement.GetAttribute(prmsAttribName)
            End If

        Catch ex As Exception
            ErrorLogger.LogException(ex, "GACManager.LicenseUtils.getAttributeValue")
            ' This only sets the function's return value. Execution then continues to the final
            ' Return "NA", which gives the same result.
            getAttributeValue = "NA"
        End Try

        Return "NA"

    End Function
End Class
