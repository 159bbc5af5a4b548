' Shared helpers decide whether the licensed product may run, using the shared License object
' (LicenceObj), registry values under HKLM and encrypted XML files that FusionCryptography
' decrypts. CheckProductId ties the license to the machine: it compares the license MagicNo with
' the Windows ProductId, falling back to an external ProductIDGenerator.exe, and only on a match
' calls VerifySessionID to compare the license SessionID with the one stored in the encrypted
' system file. IsValidInstallation and IsValidInstallationCount judge the installation from the
' pack void flag and from registry author-key values that are looked up through ThumbPrints.xml.
' LicenceObj must be assigned before most members are called, because they dereference it without
' checking for Nothing. Failures are written to License_ErrorLog.txt through LogException, and the
' methods then return False, "NA", Nothing, 0 or the default date instead of throwing.
Imports REnginePathManager.REnginePathManager
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.DateTime
Imports System.Reflection
Imports System.Xml
Imports System.Security
Imports System.Diagnostics
Imports System.Resources
Imports FusionCryptoLayer
Imports FusionExceptionHandler.ExceptionHandler


Namespace REnginePermitManager
''' <summary>
''' The instance members depend on the per-instance invalidDate and _ThumbList fields. The shared
''' fields hold process-wide state that every instance sees.
''' </summary>
Friend Class LicenseUtils
#Region "Declarations"
    Private encBytes As Byte()

    Private Const CLASSNAME As String = "LicenseUtils"
    ''' <summary>
    ''' Caches the string ResourceManager. GetString creates it on its first call, and a failed load
    ''' leaves it Nothing so that the next call tries again.
    ''' </summary>
    Private Shared myManager As ResourceManager = Nothing
    Public Shared mgMainInvokeType As TrialOptions
    Public Shared gsEssentialPackName As String
    ''' <summary>
    ''' Backing field of LicenceObj. Some methods read this field directly and others go through the
    ''' property, but both reach the same object.
    ''' </summary>
    Private Shared gbLicenseObj As License
    Public Shared gsApplicationPath As String
    Public Shared gsSessionFilePath As String
    Public Shared gsLicenseFilePath As String
    Private Shared _gbSys32Obj As Sys32FileManager
    ''' <summary>
    ''' Evaluated once, when the class is first initialised.
    ''' </summary>
    Public Shared AllUsersApplicationDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    Public Shared gbLicenceDataChanged As Boolean = False
    ''' <summary>
    ''' The constructor sets this to New DateTime(), which equals DateTime.MinValue. parseDateString
    ''' returns it as its failure value.
    ''' </summary>
    Private invalidDate As DateTime
    ''' <summary>
    ''' getAuthorKeyForPack replaces this list on every call by parsing ThumbPrints.xml again.
    ''' </summary>
    Private _ThumbList As List(Of ThumbPrint) = Nothing
    Public Shared IsAllowedToInsert As Boolean = True
    Public Shared ExceptionLogger As New FusionExceptionHandler.ExceptionHandler

#End Region

#Region "Properties"
    Public Shared Property LicenceObj() As License
        Get
            Return gbLicenseObj
        End Get
        Set(ByVal value As License)
            gbLicenseObj = value
        End Set
    End Property

    Public Shared Property ApplicationPath() As String
        Get
            Return gsApplicationPath
        End Get
        Set(ByVal value As String)
            gsApplicationPath = value
        End Set
    End Property

    Public Shared Property SessionFilePath() As String
        Get
            Return gsSessionFilePath
        End Get
        Set(ByVal value As String)
            gsSessionFilePath = value
        End Set
    End Property

    Public Shared Property LicenseFilePath() As String
        Get
            Return gsLicenseFilePath
        End Get
        Set(ByVal value As String)
            gsLicenseFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Every error from this class goes to License_ErrorLog.txt through the one shared
    ''' ExceptionLogger, and pstrErrorSource names the method that failed.
    ''' </summary>
    Public Shared Sub LogException(ByRef pObjException As Exception, ByVal pstrErrorSource As String)
        ExceptionLogger.LogException(pObjException, "License_ErrorLog.txt", pstrErrorSource, "")
    End Sub

    Public Shared Property Sys32Object() As Sys32FileManager
        Get
            Return _gbSys32Obj
        End Get
        Set(ByVal value As Sys32FileManager)
            _gbSys32Obj = value
        End Set
    End Property
#End Region

#Region "Functions"
    ''' <summary>
    ''' Only the date part of a string in the form "mm/dd/yyyy hh:mm:ss" is kept. The string is
    ''' split on the space and then on "/", and parts 2, 0 and 1 become year, month and day, so any
    ''' time of day is dropped.
    ''' </summary>
    Public Function parseDateString(ByRef strDate As String) As DateTime

        Try
            ' VB's Or evaluates both sides. For Nothing, strDate.Length therefore throws, and the
            ' catch returns invalidDate. For an empty string both tests are False and invalidDate
            ' is returned without an exception.
            If Not strDate = "" Or Not strDate.Length = 0 Then
                Dim arr() As String
                Dim arr1() As String
                Dim ldtDateOfInstall As DateTime
                'The format of the date stored is mm/dd/yyyy hh:mm:ss 
                arr = strDate.Split(" ")
                'arr[0]- mm/dd/yyyy'
                arr1 = arr(0).Split("/")
                ' Fewer than three slash parts, non-numeric parts or an out-of-range month or day
                ' all throw, and the catch below turns every such case into invalidDate.
                ldtDateOfInstall = New DateTime(CInt(arr1(2)), CInt(arr1(0)), CInt(arr1(1)))
                Return ldtDateOfInstall
            End If

            Return invalidDate
        Catch ex As Exception
            LogException(ex, "LicenseUtils.parseDateString")
            Return invalidDate
        End Try
    End Function

    Public Function IsValidInstallation() As Boolean
        Dim lbIsValid As Boolean
        Dim lsAuthorKeyValue As String
        Dim lnPackIndex As Integer = 0
        Try
            ' The index from the license goes straight into PackList. An out-of-range index
            ' throws, and the method returns False from its catch.
            lnPackIndex = LicenceObj.GetEssentialPackIndex

            'Updated code for managing DaysExpired(and making license Void) scenario during runtime
            'Code to restrict the user from running the tool even after activation expires
            lbIsValid = True
            If LicenceObj.PackList(lnPackIndex).IsVoid = True Then
                lbIsValid = False
                Return lbIsValid
            End If
            Dim instman As INIFile = LicenceObj.INIManager
            ' The author key is opened read-only under HKLM. There are four outcomes: if the key
            ' is missing, lbIsValid stays True; if the value is missing, it becomes False; the
            ' value "-1" gives False; any other value gives True.
            Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(instman.AuthorKeyPath, False)
            If Not IsNothing(objKey) Then
                lsAuthorKeyValue = objKey.GetValue(instman.AuthorKeyValue)
                If Not IsNothing(lsAuthorKeyValue) Then
                    If lsAuthorKeyValue = "-1" Then
                        lbIsValid = False
                    End If
                Else
                    lbIsValid = False
                End If
            End If
            Return lbIsValid
        Catch ex As Exception
            LogException(ex, "LicenseUtils.IsValidInstallation")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Shows a critical message box and returns False when the license file path in the license
    ''' object does not exist on disk.
    ''' </summary>
    Public Shared Function CheckLicenseFileExists() As Boolean
        Try
            CheckLicenseFileExists = True
            'Check whether the license file exists. If not, Pack cannot run and should exit
            If File.Exists(gbLicenseObj.LicenseFilePath) = False Then
                ' This is a modal dialog whose text is resource string RAPTIVITY and whose title
                ' is resource string INVALID_LIC, both fetched through GetString.
                MsgBox(GetString("RAPTIVITY"), MsgBoxStyle.Critical, GetString("INVALID_LIC"))
                CheckLicenseFileExists = False
            End If
        Catch ex As Exception
            LogException(ex, "LicenseUtils.CheckLicenseFileExists")
        End Try
    End Function

    ''' <summary>
    ''' Binds the license to this machine: the product id check must pass, and only then does the
    ''' session id check run. Both must succeed for True.
    ''' </summary>
    Public Function CheckProductId() As Boolean
        Dim productKeyRootName As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
        Dim productIdentityKey As String = "ProductId"
        Try
            ' Read the productID from the registry.
            Dim objRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(productKeyRootName, False)
            Dim result As Boolean = False
            Dim regProductId As String
            If Not IsNothing(objRegKey) Then

                regProductId = objRegKey.GetValue(productIdentityKey)

                ' An empty registry value makes the method ask ProductIDGenerator.exe for the same
                ' key path and value name. That call is not guarded inside
                ' GetProductIdFromAssembly, so its exceptions end in this method's catch.
                If String.IsNullOrEmpty(regProductId) Then
                    regProductId = GetProductIdFromAssembly(productKeyRootName, productIdentityKey)
                End If

                ' "NA" marks a license that has not yet been bound. The current machine's id is
                ' copied into the license object in memory, so the comparison below succeeds on
                ' this run. Persisting it is left to whoever saves the license.
                If gbLicenseObj.MagicNo = "NA" Then 'New license file
                    gbLicenseObj.MagicNo = regProductId
                End If
                'Check if the productID matches the value in the license file.
                If StrComp(gbLicenseObj.MagicNo, regProductId, CompareMethod.Text) = 0 Then
                    result = True
                End If

            End If
            ' If the Windows registry key could not be opened or the ids differ, result stays
            ' False and VerifySessionID is never called.
            If result = True Then
                'Verify the Session Id
                If Me.VerifySessionID() = True Then
                    result = True
                Else
                    result = False
                End If

            End If

            Return result

        Catch ex As Exception
            LogException(ex, "LicenseUtils.CheckProductId")
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Looks up a localised string by id through the lazily loaded ResourceManager. A
    ''' FileNotFoundException is logged and returns the function's unset value, Nothing. Any other
    ''' error, including a NullReferenceException when the manager failed to load, returns "".
    ''' </summary>
    Public Shared Function GetString(ByRef pId As String) As String
        Try
            If myManager Is Nothing Then
                myManager = GetResourceManager()
            End If
            GetString = myManager.GetString(pId)
        Catch x As FileNotFoundException
            LogException(x, "LicenseUtils.GetString")
        Catch ex As Exception
            LogException(ex, "LicenseUtils.GetString")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Compares the license SessionID, ignoring case, with the SessionInfo/SessionID text stored in
    ''' the encrypted system file.
    ''' </summary>
    Public Function VerifySessionID() As Boolean
        Dim pSys32FilePath As String
        Dim lobjXmlDoc As XmlDocument = Nothing
        Dim lsStoredSessionId As String = "NA"
        Dim lobjCryptography As FusionCryptography = Nothing
        Dim lnXmlNode As XmlNode
        Dim result As Boolean = False
        Dim lsDecryptedSys32XmlStr As String
        Dim strXpath As String
        Dim RemoveIORootDir As String = String.Empty
        Dim relativePath As String = String.Empty

        Try
            pSys32FilePath = gbLicenseObj.System32FilePath
            If Not File.Exists(pSys32FilePath) Then
                relativePath = Path.Combine(Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.System)), "SysWOW64")
                RemoveIORootDir = Path.GetFileName(pSys32FilePath)
                pSys32FilePath = Path.Combine(relativePath, RemoveIORootDir)
            End If
            If File.Exists(pSys32FilePath) Then
                result = False
                lobjXmlDoc = New XmlDocument
                lobjCryptography = New FusionCryptography
                lsDecryptedSys32XmlStr = lobjCryptography.DecryptLicense(pSys32FilePath)
                lobjCryptography = Nothing
                lobjXmlDoc.LoadXml(lsDecryptedSys32XmlStr)
                If Not lobjXmlDoc Is Nothing Then
                    strXpath = "//SessionInfo"
                    ' "//SessionInfo" is evaluated from the document root, so it finds the root
                    ' SessionInfo element that saveSystemFile writes and then its SessionID child.
                    lnXmlNode = lobjXmlDoc.DocumentElement.SelectSingleNode(strXpath + "/SessionID")
                    If Not lnXmlNode Is Nothing Then
                        ' An empty SessionID element has no FirstChild, so this throws and the
                        ' catch returns False.
                        lsStoredSessionId = lnXmlNode.FirstChild.Value
                    End If
                End If
            Else
                ' This only sets the return value; execution continues. With lsStoredSessionId
                ' still "NA", the comparison below returns True only when the license SessionID is
                ' also "NA".
                VerifySessionID = False
            End If

            If StrComp(gbLicenseObj.SessionID, lsStoredSessionId, CompareMethod.Text) = 0 Then 'Checking whether the entered SessionId is matching with the Session ID in the Xml file
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            LogException(ex, "LicenseUtils.VerifySessionID")
            Return False
        Finally
        End Try
    End Function

    Public Shared Function GetPackName() As Boolean
        'Set the pack Name
        Try
            ' Copies the essential pack name from Utils into the shared field gsEssentialPackName.
            gsEssentialPackName = Utils.EssentialPackName
        Catch ex As Exception
            LogException(ex, "LicenseUtils.GetPackName")
        End Try
    End Function

    ''' <summary>
    ''' Returns the install path read through the INI manager. When that path is empty, it returns
    ''' the executable's startup folder instead. After an exception it logs through Utils and
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function GetRaptivityPath() As String
        Dim installationPath As String = ""
        Dim startupPath As String = ""
        Try
            installationPath = LicenceObj.INIManager().ApplicationInstallPath

            If installationPath = "" Then
                Return System.Windows.Forms.Application.StartupPath
            Else
                Return installationPath
            End If
        Catch ex As Exception
            Utils.LogException(ex, "LicenseUtils.GetRaptivityPath")
        End Try
    End Function

    ''' <summary>
    ''' Searches PackList from the start and stops at the first pack whose name matches, ignoring
    ''' case. It returns 0, the Double default, when nothing matches or an exception is logged, for
    ''' example a Nothing name or non-numeric version text.
    ''' </summary>
    Public Shared Function GetPackVersionFromLicenseFile(ByRef prmsPackName As String) As Double
        Try
            For Each Pack As Pack In LicenceObj.PackList
                If Pack.PackName.ToLower().Equals(prmsPackName.ToLower()) Then
                    ' PackVersion is a String, so this assignment converts it implicitly, turning
                    ' "2.5" into 2.5.
                    Dim version As Double = Pack.PackVersion
                    Return version
                End If
            Next
        Catch ex As Exception
            LogException(ex, "LicenseUtils.GetEssentialPackIndex")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Reads the text of the element at prmsXpath/prmsAttribute, for example "/SessionInfo" plus
    ''' "MagicNo" gives "/SessionInfo/MagicNo". It returns "NA" when the node is missing, has no
    ''' child or the lookup fails.
    ''' </summary>
    Public Shared Function parseNode(ByRef prmsXmlDoc As XmlDocument, ByRef prmsXpath As String, ByRef prmsAttribute As String) As Object
        Dim lobjXmlNode As XmlNode
        Try
            lobjXmlNode = prmsXmlDoc.DocumentElement.SelectSingleNode(prmsXpath + "/" + prmsAttribute)
            If Not lobjXmlNode Is Nothing Then
                If Not lobjXmlNode.FirstChild Is Nothing Then
                    Return lobjXmlNode.FirstChild.Value
                End If
                Return "NA"
            Else
                Return "NA"
            End If
        Catch ex As Exception
            LogException(ex, "LicenseUtils.parseNode")
            Return "NA"
        End Try

    End Function

    ''' <summary>
    ''' Returns "NA" when the element is Nothing, the attribute is absent or an error occurs. An
    ''' attribute that is present but empty returns "".
    ''' </summary>
    Public Shared Function getAttributeValue(ByRef prmXmlElement As XmlElement, ByRef prmsAttribName As String) As Object
        Try
            If Not prmXmlElement Is Nothing Then
                If prmXmlElement.HasAttribute(prmsAttribName) Then
                    Return prmXmlElement.GetAttribute(prmsAttribName)
                End If
            End If
        Catch ex As Exception
            LogException(ex, "LicenseUtils.LicenseUtils.getAttributeValue")
            Return "NA"
        End Try
        Return "NA"
    End Function

    ''' <summary>
    ''' Appends &lt;prmsAttribute&gt;prmsValue&lt;/prmsAttribute&gt; as the last child of the root
    ''' element. The document must already have a root element; otherwise this throws and the method
    ''' returns False.
    ''' </summary>
    Public Shared Function createDocumentNode(ByRef prmXmlDoc As XmlDocument, ByRef prmsAttribute As String, ByRef prmsValue As String) As Boolean
        Try
            Dim node As XmlNode
            node = prmXmlDoc.CreateNode(XmlNodeType.Element, "", prmsAttribute, "")
            node.AppendChild(prmXmlDoc.CreateTextNode(prmsValue))
            prmXmlDoc.DocumentElement.AppendChild(node)
            Return True
        Catch ex As Exception
            LogException(ex, "LicenseUtils.createDocumentNode")
            Return False
        End Try
    End Function

    Private Shared Function GetResourceManager() As ResourceManager
        Dim strInstalledPath As String
        Dim rm As ResourceManager
        Dim p_objectType As System.Type
        Dim assem As System.Reflection.Assembly

        Dim objectType As String = Nothing
        Dim mplugInPath As String = Nothing
        Try

            If myManager Is Nothing Then
                ' Path.GetDirectoryName keeps the folder itself when the path ends in a backslash
                ' but returns the parent when it does not. "C:\P\App\" gives "C:\P\App", while
                ' "C:\P\App" gives "C:\P".
                strInstalledPath = Path.GetDirectoryName(LicenceObj.INIManager.ApplicationInstallPath)
                ' GetDirectoryName returns Nothing for a root path such as "C:\", and the raw
                ' install path is then used instead.
                strInstalledPath = CStr(IIf(strInstalledPath Is Nothing, LicenceObj.INIManager.ApplicationInstallPath, strInstalledPath))
                mplugInPath = strInstalledPath & "\REngineStringsManager.dll"
                ' The strings live in the LicenseResource resources of REngineStringsManager.dll,
                ' loaded from that folder. If loading fails, myManager stays Nothing and Nothing
                ' is returned.
                assem = System.Reflection.Assembly.LoadFrom(mplugInPath)
                objectType = "REngineStringsManager.LicenseResource"
                ' Create the resource manager from the plug-in assembly.
                myManager = New ResourceManager(objectType, assem)
            End If

        Catch ex As Exception
            LogException(ex, "LicenseUtils.GetResourceManager")
        End Try
        Return myManager
    End Function

    ''' <summary>
    ''' Probes write access to the system file. File.Open with FileMode.Open asks for read/write
    ''' access, so a missing file or missing write permission throws and the method returns False.
    ''' The file's contents are not changed.
    ''' </summary>
    Public Shared Function CheckSecuritySettings() As Boolean

        Dim sw As StreamWriter = Nothing

        Try
            sw = New StreamWriter(File.Open(LicenceObj.System32FilePath, FileMode.Open))
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
                Return True
            End If
        Catch ex As Exception
            LogException(ex, "LicenseUtils.CheckSecuritySettings")
            Return False
        Finally
            If Not (sw Is Nothing) Then
                sw.Close()
                sw = Nothing
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Decrypts ThumbPrints.xml in the install folder and collects the name and authorKeyName
    ''' attributes of each /thumbprints/thumbprint element. It encrypts the same document back to
    ''' the file before returning. A missing file raises an IOException, which is logged, and the
    ''' method returns Nothing.
    ''' </summary>
    Private Function ParseThumbPrints() As List(Of ThumbPrint)
        Dim lobjThumbPrint As ThumbPrint
        Dim lsXmlStr As String
        Dim lobjThumbList As List(Of ThumbPrint)
        Dim lbIOErrorFlag As Boolean
        Dim lbXmlParserFlag As Boolean
        Dim lobjXmlDoc As XmlDocument = Nothing
        Dim lobjXmlElement As XmlElement
        Dim pXpath As String
        Dim lxmlNodeList As XmlNodeList

        Dim lobjXmlNode As XmlNode = Nothing
        Dim lbNodeFetchError As Boolean = False
        Dim lsErrString As String = ""
        Dim llXmlList As XmlNodeList = Nothing
        Dim pXmlFilePath As String = Nothing
        Dim lobjFileCryptographer As FusionCryptography = Nothing
        Dim lsDecryptedXmlStr As String = ""
        Dim lnEnumerator As IEnumerator = Nothing
        Dim lnXmlNode As XmlNode

        pXmlFilePath = Path.Combine(LicenceObj.ApplicationInstalledPath, "ThumbPrints.xml")
        lobjThumbList = Nothing
        lbIOErrorFlag = False
        lbXmlParserFlag = False
        lobjFileCryptographer = Nothing

        Try
            lobjThumbList = Nothing
            If File.Exists(pXmlFilePath) Then
                lobjXmlDoc = New XmlDocument
                lobjFileCryptographer = New FusionCryptography
                lsDecryptedXmlStr = lobjFileCryptographer.DecryptLicense(pXmlFilePath) 'decrypting it
                lobjXmlDoc.LoadXml(lsDecryptedXmlStr)

                pXpath = "/thumbprints/thumbprint"
                lxmlNodeList = lobjXmlDoc.SelectNodes(pXpath)

                lobjThumbList = New List(Of ThumbPrint)

                Try
                    lnEnumerator = lxmlNodeList.GetEnumerator
                    ' This enumerator loop works like a For Each: the Finally below disposes the
                    ' enumerator if it supports IDisposable.
                    While lnEnumerator.MoveNext
                        lnXmlNode = CType(lnEnumerator.Current, XmlNode)
                        lobjThumbPrint = New ThumbPrint
                        lobjXmlElement = CType(lnXmlNode, XmlElement)
                        ' A missing attribute becomes "NA" through getAttributeValue.
                        lobjThumbPrint.ThumbName = getAttributeValue(lobjXmlElement, "name")
                        lobjThumbPrint.ThumbAuthorKey = getAttributeValue(lobjXmlElement, "authorKeyName")
                        lobjThumbList.Add(lobjThumbPrint)
                    End While
                Finally
                    If TypeOf lnEnumerator Is IDisposable Then
                        TryCast(lnEnumerator, IDisposable).Dispose()
                    End If
                End Try


                ' The document is written back re-encrypted to the same path even though nothing
                ' in it was changed above.
                lobjFileCryptographer.EncryptLicense(lobjXmlDoc.OuterXml, pXmlFilePath) 'encrypting the xml again
                lobjFileCryptographer = Nothing

                Return lobjThumbList
            Else
                Throw New IOException("ThumbPrints data not found")
            End If


        Catch ex As Exception
            LogException(ex, "LicenseUtils.ParseThumbPrints")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds the first thumbprint whose name matches the pack, ignoring case, and returns the value
    ''' under HKLM\software named by its ThumbAuthorKey, converted to Integer. It returns 0 when
    ''' nothing matches, when the list is Nothing (the For Each throws) or when the value is not
    ''' numeric.
    ''' </summary>
    Private Function getAuthorKeyForPack(ByRef prmsPackName As String) As Integer
        Dim sAuthorKey As String = ""

        Try
            _ThumbList = ParseThumbPrints()
            For Each thumbprint As ThumbPrint In _ThumbList
                If thumbprint.ThumbName.ToLower.Equals(prmsPackName.ToLower) Then
                    Dim objAuthorKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("software", False)

                    ' If the software key cannot be opened, the loop goes on to later thumbprint
                    ' entries instead of returning.
                    If Not IsNothing(objAuthorKey) Then
                        sAuthorKey = objAuthorKey.GetValue(thumbprint.ThumbAuthorKey)
                        Return CType(sAuthorKey, Integer)
                    End If
                End If
            Next

            Return 0
        Catch ex As Exception
            LogException(ex, "LicenseUtils.getAuthorKeyForPack")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Any non-zero author-key value counts as valid, so a stored "-1" becomes -1 and returns True.
    ''' Zero, no match or an error returns False.
    ''' </summary>
    Public Function IsValidInstallationCount(ByRef prmsPackName As String) As Boolean
        Dim licCount As Integer = 0

        Try
            licCount = getAuthorKeyForPack(prmsPackName)

            If licCount = 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            LogException(ex, "LicenseUtils.IsValidInstallationCount")
            Return False
        End Try
    End Function
#End Region

    Public Sub New()
        ' Equal to DateTime.MinValue. parseDateString returns this as its failure value.
        invalidDate = New DateTime()
    End Sub


    ''' <summary>
    ''' Runs ProductIDGenerator.exe from the install folder with both arguments in quotes and
    ''' returns its trimmed standard output. If the executable is not there, it returns "". There is
    ''' no Try here, so errors reach the caller.
    ''' </summary>
    Public Function GetProductIdFromAssembly(prmsRegKeyPath As String, prmsValueToRead As String) As String

        Dim strProductId As String = String.Empty
        Dim sProcessCompInfo As ProcessStartInfo
        Dim pProcessComp As Process
        Dim strPath As String = IO.Path.Combine(gbLicenseObj.INIManager.ApplicationInstallPath, "ProductIDGenerator.exe")

        If File.Exists(strPath) Then
            pProcessComp = New Process
            sProcessCompInfo = New ProcessStartInfo
            sProcessCompInfo.FileName = strPath
            sProcessCompInfo.Arguments = """" + prmsRegKeyPath + """ """ + prmsValueToRead + """"
            sProcessCompInfo.RedirectStandardOutput = True
            sProcessCompInfo.UseShellExecute = False
            sProcessCompInfo.CreateNoWindow = True

            pProcessComp.StartInfo = sProcessCompInfo
            pProcessComp.Start()
            ' All standard output is read before WaitForExit, so the child process cannot block on
            ' a full output pipe while this thread waits for it to exit.
            strProductId = pProcessComp.StandardOutput.ReadToEnd()

            pProcessComp.WaitForExit()
        End If

        Return strProductId.Trim
    End Function

    ''' <summary>
    ''' One of these values is kept in the shared field mgMainInvokeType.
    ''' </summary>
    Public Enum TrialOptions As Integer
        enumTrialAll = 0
        enumTrialDays = 1
        enumTrialCount = 2
    End Enum
End Class

End Namespace
