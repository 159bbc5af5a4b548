' Holds the session record kept in an encrypted XML file whose path is Sys32FilePath. That record
' is a root SessionInfo element with applicationname and dateofCreation attributes and MagicNo and
' SessionID child elements. parseSystemFile decrypts the file and fills the fields, saveSystemFile
' builds the same layout from the fields, and UpdateSystem32FileEntry rewrites only the SessionID
' text in the encrypted file. Sys32FilePath must be set before parsing or updating. The XML
' helpers and logging come from LicenseUtils.
Imports REnginePathManager.REnginePathManager
Imports System.Xml
Imports System.IO
Imports Microsoft.Win32
Imports FusionCryptoLayer
Namespace REnginePermitManager
    Public Class Sys32FileManager
#Region "Declarations"
        ''' <summary>
        ''' These fields mirror the file: _sessionID and _magicNo hold the element text, and
        ''' _applicationName and _dateOfCreation hold the root attributes.
        ''' </summary>
        Private _sessionID As String
        Private _magicNo As String
        Private _applicationName As String
        Private _dateOfCreation As String
        Private _sys32FilePath As String
        Private Const CLASSNAME As String = "Sys32FileManager"
        Private _licUtils As LicenseUtils
#End Region

#Region "properties"
        Public Property SessionID() As String
            Get
                Return _sessionID
            End Get
            Set(ByVal value As String)
                _sessionID = value
            End Set
        End Property
        Public Property MagicNo() As String
            Get
                Return _magicNo
            End Get
            Set(ByVal value As String)
                _magicNo = value
            End Set
        End Property

        Public Property ApplicationName() As String
            Get
                Return _applicationName
            End Get
            Set(ByVal value As String)
                _applicationName = value
            End Set
        End Property
        Public Property DateOfCreation() As String
            Get
                Return _dateOfCreation
            End Get
            Set(ByVal value As String)
                _dateOfCreation = value
            End Set
        End Property

        Public Property Sys32FilePath() As String
            Get
                Return _sys32FilePath
            End Get
            Set(ByVal value As String)
                _sys32FilePath = value
            End Set
        End Property

#End Region

#Region "Functions"

        Public Function parseSystemFile() As Boolean

            Dim xmlDoc As XmlDocument = Nothing
            Dim lbParseSuccess As Boolean = False
            Dim lnXmlNode As XmlNode
            Dim pXmlElement As XmlElement
            Dim strXpath As String
            Dim pSys32FilePath As String
            Dim lobjCryptography As FusionCryptography = Nothing
            Dim lbAllowWrite As Boolean
            Dim lsDecryptedLfXmlStr As String
            Dim relativePath As String = ""
            Dim RemoveIORootDir As String = String.Empty
            Dim relativePath1 As String = String.Empty

            Try
                pSys32FilePath = _sys32FilePath
                If Directory.Exists(Path.Combine(Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.System)), "SysWOW64")) Then
                    relativePath1 = Path.Combine(Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.System)), "SysWOW64")
                    RemoveIORootDir = Path.GetFileName(pSys32FilePath)
                    pSys32FilePath = Path.Combine(relativePath1, RemoveIORootDir)
                End If

                lbParseSuccess = False
                If File.Exists(pSys32FilePath) Then  'If the file exists
                    xmlDoc = New XmlDocument
                    lobjCryptography = New FusionCryptography
                    lsDecryptedLfXmlStr = lobjCryptography.DecryptLicense(pSys32FilePath) 'decrypting it
                    lobjCryptography = Nothing
                    xmlDoc.LoadXml(lsDecryptedLfXmlStr)
                    If Not xmlDoc Is Nothing Then
                        strXpath = "/SessionInfo"

                        ' If the root is not SessionInfo, the two attribute fields keep their
                        ' earlier values, and parseNode below sets MagicNo and SessionID to "NA".
                        lnXmlNode = xmlDoc.DocumentElement.SelectSingleNode(strXpath)
                        If Not lnXmlNode Is Nothing Then
                            pXmlElement = CType(lnXmlNode, XmlElement)
                            _applicationName = LicenseUtils.getAttributeValue(pXmlElement, "applicationname")
                            _dateOfCreation = LicenseUtils.getAttributeValue(pXmlElement, "dateofCreation")
                        End If
                        _magicNo = LicenseUtils.parseNode(xmlDoc, strXpath, "MagicNo")
                        _sessionID = LicenseUtils.parseNode(xmlDoc, strXpath, "SessionID")
                    End If


                    ' The parse is reported as successful as soon as the file was decrypted and
                    ' loaded, even when some values came back as "NA".
                    lbParseSuccess = True

                Else 'If the file does not exist
                    lbParseSuccess = False
                    ' The throw goes straight to the catch below, which logs it, so a missing file
                    ' returns False.
                    Throw New IOException("No License File Found")
                End If


            Catch ex As Exception
                LicenseUtils.LogException(ex, "Sys32FileManager.parseSystemFile")
                lbParseSuccess = False
            Finally
                If Not xmlDoc Is Nothing Then
                    xmlDoc = Nothing
                End If
            End Try
            Return lbParseSuccess

        End Function

        ''' <summary>
        ''' Builds the SessionInfo layout from the current field values and writes it unencrypted to
        ''' tempRandom.xml, two folders above the current working directory, not to Sys32FilePath.
        ''' </summary>
        Public Function saveSystemFile() As Boolean
            Dim xmlDoc As XmlDocument
            Dim n As XmlElement
            Try


                xmlDoc = New XmlDocument
                Dim lonXmlDeclaration As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
                xmlDoc.AppendChild(lonXmlDeclaration)
                n = xmlDoc.CreateElement("SessionInfo")
                ' The attributes are set before the element becomes the root. The root must be
                ' appended before createDocumentNode runs, because that helper appends to
                ' DocumentElement.
                createRootNode(n)
                xmlDoc.AppendChild(n)
                LicenseUtils.createDocumentNode(xmlDoc, "MagicNo", _magicNo)
                LicenseUtils.createDocumentNode(xmlDoc, "SessionID", _sessionID)
                xmlDoc.Save("..\..\tempRandom.xml")

                xmlDoc = Nothing

            Catch ex As Exception
                LicenseUtils.LogException(ex, "Sys32FileManager.saveLicenseFile")
            End Try
        End Function

        ''' <summary>
        ''' Writes _applicationName and _dateOfCreation as the applicationname and dateofCreation
        ''' attributes on the given element, which parseSystemFile reads back.
        ''' </summary>
        Public Function createRootNode(ByRef prmXmlElement As XmlElement) As Boolean
            Try
                prmXmlElement.SetAttribute("applicationname", _applicationName)
                prmXmlElement.SetAttribute("dateofCreation", _dateOfCreation)
                Return True
            Catch ex As Exception
                LicenseUtils.LogException(ex, "Sys32FileManager.createRootNode")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Decrypts the file at _sys32FilePath as it stands, without the SysWOW64 fallback. It
        ''' replaces the SessionID text and re-encrypts the whole document to the same path. A
        ''' missing file returns False.
        ''' </summary>
        Public Function UpdateSystem32FileEntry(ByRef prmsSessionId As String) As Boolean
            Dim strDecryptedXmlString As String = ""
            Dim xmlDoc As New XmlDocument
            Dim xmlNode As XmlNode
            Dim strOutput As String = ""
            Dim Iscrypt As FusionCryptography = Nothing
            Try
                If IO.File.Exists(_sys32FilePath) Then
                    Iscrypt = New FusionCryptography
                    strDecryptedXmlString = Iscrypt.DecryptLicense(_sys32FilePath) 'decrypting it
                    xmlDoc.LoadXml(strDecryptedXmlString)


                    xmlNode = xmlDoc.SelectSingleNode("//SessionInfo/SessionID")
                    ' If the file has no SessionInfo/SessionID element, xmlNode is Nothing, this
                    ' throws and the method returns False.
                    xmlNode.InnerText = prmsSessionId
                    Iscrypt.EncryptLicense(xmlDoc.OuterXml, _sys32FilePath)
                    Iscrypt = Nothing
                    Return True
                End If

                Return False
            Catch ex As Exception
                LicenseUtils.LogException(ex, "Sys32FileManager.UpdateSystem32FileEntry")
                Return False
            End Try

        End Function

#End Region
        Public Sub New()
            ' Each instance creates its own LicenseUtils, so that instance gets its own
            ' invalidDate and thumbprint list.
            _licUtils = New LicenseUtils()


        End Sub
    End Class
End Namespace
