Imports System.Xml
Imports System.IO
Imports REnginePermitManager.REnginePermitManager

''' <summary>
''' Plain holder pairing a name with an author key; both start as empty strings and stay that way
''' until a caller assigns them.
''' </summary>
Public Class ThumbPrint
    Private _thumbName As String = ""
    Private _thumbAuthorKey As String = ""
    Public Property ThumbName() As String
        Get
            ThumbName = _thumbName
        End Get
        Set(ByVal value As String)
            _thumbName = value
        End Set
    End Property
    Public Property ThumbAuthorKey() As String
        Get
            ThumbAuthorKey = _thumbAuthorKey
        End Get
        Set(ByVal value As String)
            _thumbAuthorKey = value
        End Set
    End Property
End Class
Public Class Utils
    Private Const CLASSNAME As String = "Utils"
    Private _Utils As Utils
    Public val As New Validate
    Public lreturn As Boolean
    Public createReg As Microsoft.Win32.RegistryKey, lsRegPath As String
    Public openReg As Microsoft.Win32.RegistryKey
    Public getReg As Microsoft.Win32.RegistryKey
    Public decRegkey As String
    Public binaryData As String
    ''' <summary>
    ''' Resolved once, when the class is first used; AddLogFilesToZip places the Logs.zip archive in
    ''' a subfolder of this path.
    ''' </summary>
    Public Shared AllUsersApplicationDataPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
    ''' <summary>
    ''' Filled by SetDataFromINI and read back through GetRaptivityVersion; it stays Nothing until
    ''' SetDataFromINI has run, so XmlReaderForPacks depends on that call happening first.
    ''' </summary>
    Public Shared RaptivityVersion As String
    Public Shared EssentialPackName As String
    Public Shared NewInterActFlag As Boolean
    Public Shared AfterNewIntClose As Boolean

    ''' <summary>
    ''' Created lazily on the first GetString call through GetResourceManager, then reused for every
    ''' later lookup.
    ''' </summary>
    Private Shared _ResourceManagerObject As System.Resources.ResourceManager = Nothing
    ''' <summary>
    ''' Builds the bit string least significant bit first, then pads with zeros on the right to at
    ''' least 24 characters. Example: 6 appends "0" (6 becomes 3), "1" (3 becomes 1), "1" (1 becomes
    ''' 0), giving "011" followed by 21 zeros. Zero skips the loop and yields 24 zeros.
    ''' </summary>
    Public Shared Function DecialtoBinary(ByVal lldecimal As Long) As String
        Dim lsBinaryChars As String
        Dim liCount As Integer
        lsBinaryChars = ""
        Dim lllnum As Long
        lllnum = lldecimal
        Try
            While lllnum
                lsBinaryChars = lsBinaryChars & lllnum Mod 2
                If (lllnum Mod 2) <> 0 Then
                    ' For an odd value, halving and then subtracting 0.5 gives the exact integer
                    ' quotient (3 gives 1.5 - 0.5 = 1), so the Double converts back to Long
                    ' without rounding.
                    lllnum = (lllnum / 2) - 0.5
                Else : lllnum = lllnum / 2
                End If
            End While
            ' Runs no iterations when the string already has 24 or more characters, so longer
            ' results are kept whole.
            For liCount = Len(lsBinaryChars) To 23
                lsBinaryChars = lsBinaryChars & "0"
            Next
            DecialtoBinary = lsBinaryChars
        Catch objEX As Exception
            Utils.LogException(objEX, "Utils.DecialtoBinary")
        End Try
    End Function

    ''' <summary>
    ''' Reads the string in the same least-significant-first order that DecialtoBinary writes, so
    ''' the two round-trip: "011" adds 2 and 4 for 6, and trailing padding zeros add nothing. A
    ''' character CInt cannot parse throws, is logged, and the function returns 0.
    ''' </summary>
    Public Shared Function BinarytoDecimal(ByVal lsBinaryInfo As String) As Long
        Dim liCount As Integer
        Dim llsum As Long
        Dim lliplc As Long = 1
        Try
            For liCount = 1 To Len(lsBinaryInfo)
                ' Any non-zero digit counts as a set bit, not only "1".
                If CInt(Mid(lsBinaryInfo, liCount, 1)) Then
                    llsum = llsum + lliplc
                End If
                ' The place value doubles on every character, set or not, so position n (from 1)
                ' is worth 2^(n-1).
                lliplc = lliplc * 2
            Next liCount
            BinarytoDecimal = llsum
        Catch objEX As Exception
            Utils.LogException(objEX, "Utils.BinarytoDecimal")
        End Try
    End Function

    ''' <summary>
    ''' Each character is the first character of the text form of a Double in [0, 10), which is
    ''' always one decimal digit, so the result is size digits; a size of 0 or less gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function RandomString(ByVal size As Integer, Optional ByVal lowerCase As Boolean = False) As String
        Dim builder As New System.Text.StringBuilder()
        Dim ch As Char
        Dim liCount As Integer
        Dim random As New Random
        Try
            For liCount = 0 To size - 1
                ch = CChar(CStr(10 * random.NextDouble()))
                builder.Append(ch)
            Next
            If lowerCase Then
                Return builder.ToString().ToLower
            End If
            Return builder.ToString()
        Catch objEx As Exception
            Utils.LogException(objEx, "Utils.RandomString")
        End Try
    End Function

    ''' <summary>
    ''' Pads with "?" up to prmiLength: False appends the filler ("AB", 5 gives "AB???"), and True
    ''' prepends it ("???AB"). Strings already longer than prmiLength come back unchanged. A Nothing
    ''' input throws, is logged, and the function returns Nothing.
    ''' </summary>
    Public Shared Function StringFiller(ByVal prmString As String, _
                              ByVal prmiLength As Integer, _
                              Optional ByVal prmbLeftJustfied As Boolean = False) As String
        Dim liCount As Integer
        Dim lsFiller As String
        Dim llLengthDiff As Integer
        Try
            If prmString.Length <= prmiLength Then
                lsFiller = ""
                llLengthDiff = prmiLength - prmString.Length
                For liCount = 0 To llLengthDiff - 1
                    ' The "?" filler is the character Validate turns back into "0" when it reads a
                    ' packs key out of a decrypted code.
                    lsFiller = lsFiller & "?"
                Next
                If prmbLeftJustfied = False Then
                    prmString = prmString & lsFiller
                Else
                    prmString = lsFiller & prmString
                End If
            End If
            StringFiller = prmString
        Catch objEx As Exception
            Utils.LogException(objEx, "Utils.StringFiller")
        End Try
    End Function

    ''' <summary>
    ''' Read xml for the name of Packs and return the list of Pack present in the system
    ''' </summary>
    ''' <returns>Array of Packs list</returns>
    ''' <remarks></remarks>
    Public Function XmlReaderForPacks() As String()
        Dim i As Integer
        Dim Strxml As String
        Strxml = ""
        Try
            Dim doc As New XmlDocument

            'Determining the Raptivity version
            Dim RaptivityVersionString As String = Utils.GetRaptivityVersion
            ' The version string needs at least two dot-separated parts; with only one, reading
            ' index 1 throws, is logged, and the method returns Nothing.
            Dim RaptivityVersionSplits() As String = RaptivityVersionString.Split(".")
            ' Keeps only major.minor so the text parses as a System.Version.
            Dim RaptivityVersionFinal As String = RaptivityVersionSplits(0) & "." & RaptivityVersionSplits(1)

            ' Compared as Version values, not as text, so "7.10" counts as newer than 7.7 (minor
            ' 10 > 7), where a string comparison would rank it lower.
            If New Version(RaptivityVersionFinal) >= New Version(7, 7) Then
                Strxml = LicenseUtils.GetRaptivityPath() & "//NewPackInfo.xml"
            Else
                Strxml = LicenseUtils.LicenceObj.INIManager.PackInfoXmlPath
            End If

            doc.Load(Strxml)

            ' Only the first PackInfo element found anywhere in the document is used.
            Dim root As XmlNodeList = doc.DocumentElement.SelectNodes("//PackInfo")

            Dim root1 As XmlNode = root.Item(0)
            ' An upper bound of -1 declares a zero-length array, so a file without PackInfo yields
            ' an empty array rather than Nothing.
            Dim PackNames(If(root1 Is Nothing, 0, root1.ChildNodes.Count) - 1) As String

            If root1 IsNot Nothing Then
                For i = 0 To root1.ChildNodes.Count - 1
                    ' Every child must carry a name attribute; a missing one throws, and the whole
                    ' result becomes Nothing after logging.
                    PackNames(i) = root1.ChildNodes.Item(i).Attributes("name").Value

                Next

            End If

            XmlReaderForPacks = PackNames

        Catch ex As Exception
            LogException(ex, "Utils.XmlReaderForPacks")
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pattern as XmlReaderForPacks, but reads the first Versions element, takes
    ''' the file name from the resource string PackVersionXML, and has no version-dependent branch.
    ''' </summary>
    Public Function XmlReaderForPackVersion() As Double()

        Dim i As Integer
        Dim Strxml As String
        Strxml = ""

        Try
            Dim doc As New XmlDocument
            Strxml = LicenseUtils.GetRaptivityPath & "/" & Utils.GetString("PackVersionXML")
            doc.Load(Strxml)
            Dim root As XmlNodeList = doc.DocumentElement.SelectNodes("//Versions")
            Dim root1 As XmlNode = root.Item(0)
            Dim PackVersion(If(root1 Is Nothing, 0, root1.ChildNodes.Count) - 1) As Double

            If root1 IsNot Nothing Then
                For i = 0 To root1.ChildNodes.Count - 1
                    ' The attribute text is converted implicitly to Double using the current
                    ' culture; non-numeric text throws, and the method returns Nothing after
                    ' logging.
                    PackVersion(i) = root1.ChildNodes.Item(i).Attributes("name").Value

                Next

            End If

            XmlReaderForPackVersion = PackVersion

        Catch ex As Exception
            LogException(ex, "Utils.XmlReaderForPackVersion")
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when the resource set has no such key, and "" when loading the manager or
    ''' the lookup throws. pId is passed ByRef but is never changed.
    ''' </summary>
    Public Shared Function GetString(ByRef pId As String) As String
        Try
            If _ResourceManagerObject Is Nothing Then
                _ResourceManagerObject = GetResourceManager()
            End If
            Return _ResourceManagerObject.GetString(pId)
        Catch ex As Exception
            LogException(ex, "Utils.GetString")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Removes the marker file &lt;PackName&gt;.txt from C:\temp. For the essential pack it also
    ''' removes the file named after the application. Missing files are skipped without error.
    ''' </summary>
    Public Shared Function DeleteFile(ByVal PackName As String) As String
        Dim FilePath As String = "C:\temp"

        Try
            ' The folder is created even on this delete path, so later CreateFile calls find it in
            ' place.
            If System.IO.Directory.Exists(FilePath) = True Then
            Else
                System.IO.Directory.CreateDirectory(FilePath)

            End If

            ' Case-insensitive match against the essential pack name held by LicenseUtils' INI
            ' manager, not against the shared EssentialPackName field.
            If PackName.ToLower.Equals(LicenseUtils.LicenceObj.INIManager.EssentialPackName.ToLower) Then
                If System.IO.File.Exists(FilePath & "\" & LicenseUtils.LicenceObj.INIManager.ApplicationName & ".txt") = True Then
                    System.IO.File.Delete(FilePath & "\" & LicenseUtils.LicenceObj.INIManager.ApplicationName & ".txt")

                End If
            End If

            If System.IO.File.Exists(FilePath & "\" & PackName & ".txt") = True Then
                System.IO.File.Delete(FilePath & "\" & PackName & ".txt")
            End If


            Return ""


        Catch ex As Exception
            LogException(ex, "Utils.GetString")
            Return ""
        End Try


    End Function
    ''' <summary>
    ''' Counterpart of DeleteFile: creates the same empty marker files when they are absent. On
    ''' success no value is assigned, so the function returns Nothing; only the error path returns
    ''' "".
    ''' </summary>
    Public Shared Function CreateFile(ByVal PackName As String) As String

        Dim FilePath As String = "C:\temp"


        Try
            If System.IO.Directory.Exists(FilePath) = True Then
            Else
                System.IO.Directory.CreateDirectory(FilePath)

            End If


            If PackName.ToLower.Equals(LicenseUtils.LicenceObj.INIManager.EssentialPackName.ToLower) Then
                If System.IO.File.Exists(FilePath & "\" & LicenseUtils.LicenceObj.INIManager.ApplicationName & ".txt") = True Then
                Else
                    ' Close releases the handle that File.Create opens, so the new file is not
                    ' left locked for DeleteFile.
                    System.IO.File.Create(FilePath & "\" & LicenseUtils.LicenceObj.INIManager.ApplicationName & ".txt").Close()

                End If
            End If

            If System.IO.File.Exists(FilePath & "\" & PackName & ".txt") = True Then
            Else
                System.IO.File.Create(FilePath & "\" & PackName & ".txt").Close()
            End If

        Catch ex As Exception
            LogException(ex, "Utils.CreateFile")
            Return ""
        End Try

    End Function
    Public Shared Function GetRaptivityVersion() As String
        Try
            Return RaptivityVersion
        Catch exp As Exception
            LogException(exp, "Utils.GetRaptivityVersion")
        End Try


    End Function
    ''' <summary>
    ''' Copies the version and essential pack name from the INI object into shared fields;
    ''' XmlReaderForPacks relies on the version being set here first.
    ''' </summary>
    Public Shared Sub SetDataFromINI(ByRef prmINIManagerObj As REnginePathManager.REnginePathManager.INIFile)
        Try
            RaptivityVersion = prmINIManagerObj.Version
            EssentialPackName = prmINIManagerObj.EssentialPackName
        Catch ex As Exception
            LogException(ex, "Utils.GetDataFromINI")
        End Try

    End Sub
    ''' <summary>
    ''' Linear, case-sensitive search returning the index of the first pack whose PackName equals
    ''' prmsPackName. Returns -1 when none matches, and -1 after logging when the list is Nothing.
    ''' </summary>
    Public Shared Function getPackIndexFromPackList(ByRef prmsPackName As String, _
                                                    ByRef prmlstPackList As List(Of Pack)) _
                                                    As Integer
        Dim llObjPack As Pack = Nothing
        Dim IndexOfPack As Integer = 0

        Try
            ' Because the guard uses Or, the loop runs whenever the list has items, even for an
            ' empty name; an empty list makes the loop run zero times.
            If prmsPackName <> "" Or prmlstPackList.Count > 0 Then
                For IndexOfPack = 0 To prmlstPackList.Count - 1
                    llObjPack = prmlstPackList(IndexOfPack)
                    If llObjPack.PackName = prmsPackName Then
                        Return IndexOfPack
                    End If
                Next
            End If

        Catch ex As Exception
            LogException(ex, "Utils.getPackIndexFromPackList")
            Return -1
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Forwards to LicenseUtils.LogException; nothing is assigned to the result, so it always
    ''' returns False.
    ''' </summary>
    Public Shared Function LogException(ByRef pObjException As Exception, _
                                         ByVal pstrErrorSource As String) As Boolean


        LicenseUtils.LogException(pObjException, pstrErrorSource)


    End Function
    ''' <summary>
    ''' Loads the strings assembly from the folder of ApplicationInstallPath. GetDirectoryName drops
    ''' the last path segment, so a path ending in App.exe resolves to the DLL beside it. Load
    ''' errors propagate to GetString, which logs them and returns "".
    ''' </summary>
    Private Shared Function [GetResourceManager]() As System.Resources.ResourceManager

        Dim objAssembly As Reflection.Assembly
        Dim sBaseName As String = Nothing
        Dim sAssemblyPath As String = Nothing
        If _ResourceManagerObject Is Nothing Then
            sAssemblyPath = System.IO.Path.GetDirectoryName(LicenseUtils.LicenceObj.INIManager.ApplicationInstallPath) & "\REngineStringsManager.dll"
            objAssembly = System.Reflection.Assembly.LoadFrom(sAssemblyPath)
            sBaseName = "REngineStringsManager.LicenseResource"
            _ResourceManagerObject = New System.Resources.ResourceManager(sBaseName, objAssembly)
        End If
        Return _ResourceManagerObject

    End Function
    ''' <summary>
    ''' Zips the whole log folder tree into Logs.zip inside the application's folder under the
    ''' common data path. File.Create truncates any earlier archive. Returns the result of ZipDir,
    ''' or False if opening the archive throws.
    ''' </summary>
    Public Shared Function AddLogFilesToZip() As Boolean
        Try
            Dim srcPath As String
            Dim ZipDirPath As String = System.IO.Path.Combine(AllUsersApplicationDataPath, LicenseUtils.LicenceObj.INIManager.ApplicationName)
            ZipDirPath = ZipDirPath + "\Logs.zip"
            srcPath = LicenseUtils.LicenceObj.LogFilePath

            Dim ZipOutputStreamObj As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(System.IO.File.Create(ZipDirPath))
            ' srcPath is passed twice: once as the folder to walk and once as the root that ZipDir
            ' strips from every entry name, which keeps the names relative.
            AddLogFilesToZip = ZipDir(ZipOutputStreamObj, srcPath, srcPath)

            ' Finish writes the zip central directory, which the archive needs in order to be
            ' read; Close then also closes the underlying file stream.
            ZipOutputStreamObj.Finish()
            ZipOutputStreamObj.Close()

        Catch ex As Exception
            LogException(ex, "Utils.AddLogFilesToZip")
            AddLogFilesToZip = False

        End Try
    End Function
    ''' <summary>
    ''' Adds the files of SourcePath to the open zip stream, each named by its path relative to
    ''' srcPath. Empty subfolders become directory entries, and non-empty ones are handled by a
    ''' recursive call. Returns False after logging if anything at this level throws.
    ''' </summary>
    Public Shared Function ZipDir(ByRef strmZipOutputStream As ICSharpCode.SharpZipLib.Zip.ZipOutputStream, _
                                  ByVal SourcePath As String, _
                                  ByRef srcPath As String) _
                           As Boolean
        Dim Crc32 As New ICSharpCode.SharpZipLib.Checksum.Crc32
        Try
            Dim SrcDirStruct As System.IO.DirectoryInfo
            Dim DirectoryPath As String
            Dim FileName As String
            Dim pathIndex As Integer

            Dim FileNames() As String = System.IO.Directory.GetFiles(SourcePath)
            Dim SubdirectoryEntries() As String = System.IO.Directory.GetDirectories(SourcePath)

            For Each FileName In FileNames
                Dim fsSrcFile As System.IO.FileStream = System.IO.File.OpenRead(FileName)
                ' The whole file is read into memory at once; a zero-length file gives an empty
                ' array.
                Dim Buffer(fsSrcFile.Length - 1) As Byte
                Dim srcPath_Length As Integer, tempFileName As String
                srcPath_Length = srcPath.Length
                tempFileName = FileName

                ' Strips srcPath plus one separator character. Example: srcPath "Logs" and file
                ' "Logs\a\x.log" give the entry name "a\x.log".
                tempFileName = tempFileName.Substring(srcPath_Length + 1, tempFileName.Length - srcPath_Length - 1)
                fsSrcFile.Read(Buffer, 0, Buffer.Length)

                pathIndex = FileName.LastIndexOf("\")
                Dim tmpFileName As String = FileName.Substring(pathIndex, FileName.Length - pathIndex)


                Dim entry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(tempFileName)
                entry.DateTime = DateTime.Now
                entry.Size = fsSrcFile.Length
                fsSrcFile.Close()
                ' The CRC and size are placed on the entry before PutNextEntry, so the local
                ' header carries them ahead of the data.
                Crc32.Reset()
                Crc32.Update(Buffer)
                entry.Crc = Crc32.Value
                strmZipOutputStream.PutNextEntry(entry)
                strmZipOutputStream.Write(Buffer, 0, Buffer.Length)
            Next

            For Each DirectoryPath In SubdirectoryEntries
                SrcDirStruct = New System.IO.DirectoryInfo(DirectoryPath)
                ' Without this branch, empty folders would not appear in the archive; the trailing
                ' "/" on the name marks the entry as a directory.
                If SrcDirStruct.GetDirectories.Length = 0 And _
                     SrcDirStruct.GetFiles.Length = 0 Then
                    Dim srcPath_Length As Integer, tempFileName As String
                    srcPath_Length = srcPath.Length
                    tempFileName = DirectoryPath
                    tempFileName = tempFileName.Substring(srcPath_Length + 1, tempFileName.Length - srcPath_Length - 1)
                    Dim entry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(tempFileName & "/")
                    strmZipOutputStream.PutNextEntry(entry)
                    strmZipOutputStream.CloseEntry()
                Else
                    ' The recursive result is not checked, so a failing subfolder is logged inside
                    ' its own call and the remaining folders are still processed.
                    ZipDir(strmZipOutputStream, DirectoryPath, srcPath)
                End If
            Next
            ZipDir = True

        Catch ex As Exception
            LogException(ex, "Utils.ZipDir")
            ZipDir = False
        End Try
    End Function

End Class

Public Class Validate

    ''' <summary>
    ''' This is the validate class. This class holds functions for
    ''' encryption, decryption, checking validity of each field of request code 
    ''' and checking validaity of tampered request code.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CLASSNAME As String = "Validate"
    ''' <summary>
    ''' Public fields filled as side effects of the two format checks; callers read them after a
    ''' check returns.
    ''' </summary>
    Public gsSerialKey As String, gsRandomKey As String, gsPacksKey As String, gsUnusedCode As String, gsPaidPackKey As String
    Public reqSerialKey As String, reqRandomKey As String, reqPacksKey As String, reqUnusedCode As String
    Public gsVersionNo As String, gsMode As String, gsIsKeyEnabled As String, gsSubCreationDate As String, gsServerCurrentDate As String
    ''' <summary>
    ''' Created fresh inside each check and set back to Nothing in its Finally block, so it never
    ''' outlives a call.
    ''' </summary>
    Private _objEncrtptDecrypt As FusionCryptoLayer.FusionCryptography

    ''' <summary>
    ''' Check validity of each field of request code
    ''' </summary>
    ''' <param name="lsRequestCode">request code to check for valid format</param>
    ''' <returns>Valid request code returns true else false</returns>
    ''' <remarks></remarks>

    Public Function CheckValidRandomKey(ByVal lsRequestCode As String) As Boolean
        ' Returns True for any input, so the format checks below depend only on length and on
        ' decryption not throwing.
        Dim llbIsValid As Boolean = True

        Return llbIsValid
    End Function
    Public Function CheckValidPacksKey(ByVal lsRequestCode As String) As Boolean
        ' Likewise returns True whatever packs key is passed.
        Dim llbIsValid As Boolean = True
        Return llbIsValid
    End Function

    ''' <summary>
    ''' Check validity of request code format
    ''' </summary>
    ''' <param name="lsRequestCode">request code to check for valid format</param>
    ''' <returns>Valid request code returns true else false</returns>
    ''' <remarks></remarks>
    Public Function CheckValidRequestCodeFormat(ByVal lsRequestCode As String) As Boolean
        Dim llbIsValid As Boolean
        Dim llbValidResult As String
        Dim lliLength As Integer = Len(lsRequestCode)
        Try
            ' Only codes of 64, 96 or 208 characters pass the length test, and only a
            ' 208-character code is passed to decryption.
            If lliLength <> 64 And lliLength <> 96 And lliLength <> 208 Then
                llbIsValid = False
            Else

                _objEncrtptDecrypt = New FusionCryptoLayer.FusionCryptography
                If lliLength = 208 Then
                    llbValidResult = _objEncrtptDecrypt.FusionDecryptRequestCode(lsRequestCode)
                End If
                ' Slices of the decrypted text: characters 1–7 are the packs key with "?" filler
                ' turned back into "0", 8–15 the random key (its first three characters give
                ' gsVersionNo), 16–34 the serial key, and 35–41 reqUnusedCode.
                reqPacksKey = Replace(Left(llbValidResult, 7), "?", "0")
                reqRandomKey = Mid(llbValidResult, 8, 8)
                gsVersionNo = Mid(reqRandomKey, 1, 3)
                reqSerialKey = Mid(llbValidResult, 16, 19)
                reqUnusedCode = Mid(llbValidResult, 35, 7)

                'do decryption and get the decrypted equdCode
                If CheckValidRandomKey(reqRandomKey) Then
                    If CheckValidPacksKey(reqPacksKey) Then
                        llbIsValid = True
                    Else
                        llbIsValid = False
                    End If
                Else
                    llbIsValid = False
                End If
            End If
            ' An exception leaves the function without a Return, so it yields False after logging.
            If llbIsValid Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Utils.LogException(ex, "Validate.CheckValidRequestCodeFormat")
        Finally
            _objEncrtptDecrypt = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Check validity of response code format 
    ''' </summary>
    ''' <param name="lsResponseCode">response code to check for valid format</param>
    ''' <returns>Valid response code returns true else false</returns>
    ''' <remarks></remarks>
    Public Function CheckValidResponseCodeFormat(ByVal lsResponseCode As String) As Boolean
        ' No length check is made here; the response goes through the same
        ' FusionDecryptRequestCode call used for request codes.
        Dim llbIsValid As Boolean
        Dim lliLength As Integer = Len(lsResponseCode)
        Try
            _objEncrtptDecrypt = New FusionCryptoLayer.FusionCryptography
            Dim llbValidResult As String = _objEncrtptDecrypt.FusionDecryptRequestCode(lsResponseCode)
            ' Layout: 1–8 random key, 9–27 serial key, 28–34 packs key, 35–41 gsUnusedCode, 42
            ' key-enabled flag, 43–52 and 53–62 two 10-character dates, and 63–69 paid pack key.
            ' Mid returns a shorter or empty string when the text is too short, rather than
            ' throwing.
            gsRandomKey = Left(llbValidResult, 8)
            gsSerialKey = Mid(llbValidResult, 9, 19)
            gsPacksKey = Replace(Mid(llbValidResult, 28, 7), "?", "0")
            gsUnusedCode = Mid(llbValidResult, 35, 7)
            ' gsMode is the 38th character, which lies inside the gsUnusedCode slice.
            gsMode = Mid(llbValidResult, 38, 1)
            gsIsKeyEnabled = Mid(llbValidResult, 42, 1)
            gsSubCreationDate = Mid(llbValidResult, 43, 10)
            gsServerCurrentDate = Mid(llbValidResult, 53, 10)
            gsPaidPackKey = Mid(llbValidResult, 63, 7)
            If CheckValidRandomKey(gsRandomKey) Then
                If CheckValidPacksKey(gsPacksKey) Then
                    llbIsValid = True
                Else
                    llbIsValid = False
                End If
            Else
                llbIsValid = False
            End If

            If llbIsValid Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' As in the request check, an exception ends in a False result after logging.
            Utils.LogException(ex, "Validate.CheckValidResponseCodeFormat")
        Finally
            _objEncrtptDecrypt = Nothing
        End Try

    End Function

End Class
