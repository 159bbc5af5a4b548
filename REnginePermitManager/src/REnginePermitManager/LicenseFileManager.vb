Imports System.Xml

Namespace REnginePermitManager
    ''' <summary>
    ''' Holds one License object and copies its fields to and from a decrypted XML license document.
    ''' parseLicenseFile fills it. isValidTrialPeriod, CheckDateStatus and GetExtendedDays recount
    ''' its day fields. saveLicenseFile writes the changed attributes back into the encrypted file.
    ''' Cross-call state lives in shared LicenseUtils members such as gbLicenceDataChanged and
    ''' IsAllowedToInsert.
    ''' </summary>
    Friend Class LicenseFileManager

        ''' <summary>
        ''' The single License instance that every parse, check and save method here reads and
        ''' writes; the constructor and the LicenseObject setter replace it.
        ''' </summary>
        Private _licenceInfo As License
        ''' <summary>
        ''' Used only for parseDateString; the other helpers are called as shared members on
        ''' LicenseUtils.
        ''' </summary>
        Private _licUtils As LicenseUtils = New LicenseUtils
        Private Const CLASSNAME As String = "LicenseFileManager"

        '-- Properties
        Public Property LicenseObject() As License
            Get
                Return _licenceInfo
            End Get
            Set(ByVal Value As License)
                _licenceInfo = Value
            End Set
        End Property

        Public Sub New(ByRef _licInfo As License)
            MyBase.New()
            _licenceInfo = _licInfo
        End Sub


        ''' <summary>
        ''' Takes XML that is already decrypted and fills the root attributes, the SerialKey and
        ''' RequestCode child text, and the pack list. It returns True as soon as the XML loads,
        ''' even if a sub-parser logged an error. It returns False, with the exception logged rather
        ''' than thrown, when the input is empty or the XML is malformed.
        ''' </summary>
        Public Function parseLicenseFile(ByVal strDecrypteddata As String) As Boolean
            Dim ror_objXmlDocument As XmlDocument = Nothing
            Dim lsXPathToNode As String
            Dim lbretValue As Boolean = False

            Try
                lbretValue = False

                ' VB compares a String to Nothing as if Nothing were "", so both a Nothing
                ' argument and an empty string take the Else branch.
                If Not strDecrypteddata = Nothing Then
                    ror_objXmlDocument = New XmlDocument
                    ' LoadXml throws XmlException on malformed text; the Catch below turns that
                    ' into a logged False.
                    ror_objXmlDocument.LoadXml(strDecrypteddata)

                    If Not ror_objXmlDocument Is Nothing Then

                        lsXPathToNode = "//LINFO"
                        ' The Boolean from parseRootNodeInfo is ignored, so a missing LINFO node
                        ' leaves the root fields as they were and parsing continues.
                        parseRootNodeInfo(ror_objXmlDocument, lsXPathToNode)
                        _licenceInfo.SerialKey = LicenseUtils.parseNode(ror_objXmlDocument, lsXPathToNode, "SerialKey")
                        _licenceInfo.RequestCode = LicenseUtils.parseNode(ror_objXmlDocument, lsXPathToNode, "RequestCode")

                        lsXPathToNode = "//LINFO/Licenses"
                        ' parsePackInfo returns Nothing when any pack fails to parse, so PackList
                        ' can become Nothing. Later methods that index PackList then fail inside
                        ' their own Try blocks and take their error results.
                        _licenceInfo.PackList = parsePackInfo(ror_objXmlDocument, lsXPathToNode)

                    End If
                    lbretValue = True
                Else
                    lbretValue = False
                    ' Thrown only to be caught a few lines below, so the caller sees a logged
                    ' False rather than an exception.
                    Throw New System.IO.IOException("No License File Specified ")
                End If
            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.parseLicenseFile")
                lbretValue = False
            Finally
                If Not ror_objXmlDocument Is Nothing Then
                    ror_objXmlDocument = Nothing
                End If
            End Try

            Return lbretValue
        End Function


        ''' <summary>
        ''' Copies eleven LINFO attributes into the License as strings, then reads two Boolean flags
        ''' with fallback defaults. It returns True when the node at prmsXpath exists and False when
        ''' the node is missing or anything throws.
        ''' </summary>
        Private Function parseRootNodeInfo(ByRef prmsXmlDoc As XmlDocument, ByRef prmsXpath As String) As Boolean

            Dim xmlElmnt As XmlElement
            Dim xmlNode As XmlNode
            Dim tempObject As Object
            Dim currDate As Date = New Date
            Dim lastAccessDate As Date = New Date

            Try
                ' A path starting with "//" searches the whole document even though the search
                ' starts from DocumentElement, so "//LINFO" also matches the root element itself.
                xmlNode = prmsXmlDoc.DocumentElement.SelectSingleNode(prmsXpath)

                If Not xmlNode Is Nothing Then

                    xmlElmnt = CType(xmlNode, System.Xml.XmlElement)

                    _licenceInfo.AppName = LicenseUtils.getAttributeValue(xmlElmnt, "applicationname")
                    _licenceInfo.DateOfCreation = LicenseUtils.getAttributeValue(xmlElmnt, "dateofCreation")
                    _licenceInfo.MagicNo = LicenseUtils.getAttributeValue(xmlElmnt, "magicNo")
                    _licenceInfo.SessionID = LicenseUtils.getAttributeValue(xmlElmnt, "sessionID")
                    _licenceInfo.ActionPending = LicenseUtils.getAttributeValue(xmlElmnt, "actionPending")
                    _licenceInfo.Mode = LicenseUtils.getAttributeValue(xmlElmnt, "mode")
                    _licenceInfo.NumInserts = LicenseUtils.getAttributeValue(xmlElmnt, "noofInserts")
                    _licenceInfo.CurrentDate = LicenseUtils.getAttributeValue(xmlElmnt, "currentdate")
                    _licenceInfo.LastAccessDate = LicenseUtils.getAttributeValue(xmlElmnt, "lastAccessDate")
                    _licenceInfo.RemainingDays = LicenseUtils.getAttributeValue(xmlElmnt, "remainingDays")
                    _licenceInfo.PermittedInserts = LicenseUtils.getAttributeValue(xmlElmnt, "permittedInserts")

                    Try
                        ' "NA", an empty value, or any text Boolean.Parse rejects all give True.
                        ' For example "false" gives False, but "0" throws FormatException and the
                        ' Catch sets True. ToString runs before the Is Nothing test and Or does
                        ' not short-circuit, so a Nothing value also lands in the Catch.
                        tempObject = LicenseUtils.getAttributeValue(xmlElmnt, "IsKeyEnabled")
                        If tempObject.ToString = "NA" Or tempObject Is Nothing Or tempObject.ToString = String.Empty Then
                            _licenceInfo.IsKeyEnabled = True
                        Else
                            _licenceInfo.IsKeyEnabled = Boolean.Parse(tempObject.ToString)
                        End If
                    Catch ex As Exception
                        _licenceInfo.IsKeyEnabled = True
                    End Try

                    Try
                        ' Same pattern as IsKeyEnabled, but every fallback (NA, empty, unparsable,
                        ' Nothing) gives False instead of True.
                        tempObject = LicenseUtils.getAttributeValue(xmlElmnt, "IsAnnualSubscription")
                        If tempObject.ToString = "NA" Or tempObject Is Nothing Or tempObject.ToString = String.Empty Then
                            _licenceInfo.IsAnnualSubscription = False
                        Else
                            _licenceInfo.IsAnnualSubscription = Boolean.Parse(tempObject.ToString)
                        End If
                    Catch ex As Exception
                        _licenceInfo.IsAnnualSubscription = False
                    End Try

                    ' This Return is the only way to get True; reaching the assignments after the
                    ' Try means the node was missing or an exception was logged.
                    Return True
                End If
            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.parseRootNodeInfo")
                parseRootNodeInfo = False
            End Try
            parseRootNodeInfo = False
        End Function

        ''' <summary>
        ''' Turns each child of the Licenses node into a Pack, in document order. It returns an
        ''' empty list when the node is absent. It returns Nothing, not a partial list, when
        ''' anything throws. That includes a non-element child failing the CType cast, and a missing
        ''' or non-Boolean activated, extendedMode, void or isStarterPack value failing
        ''' Boolean.Parse.
        ''' </summary>
        Private Function parsePackInfo(ByRef prmsXmlDoc As XmlDocument, ByRef prmsXpath As String) As List(Of Pack)
            Dim lstPack As New List(Of Pack)
            Dim crytPack As Pack

            Dim xmlElmnt As XmlElement
            Dim xmlNode As XmlNode
            Dim xmlNodeList As XmlNodeList

            Try
                xmlNode = prmsXmlDoc.DocumentElement.SelectSingleNode(prmsXpath)

                If Not xmlNode Is Nothing Then
                    xmlNodeList = xmlNode.ChildNodes
                    ' xmlNodeList was captured on the line above, so reusing xmlNode as the loop
                    ' variable does not change what is iterated.
                    For Each xmlNode In xmlNodeList
                        xmlElmnt = CType(xmlNode, System.Xml.XmlElement)
                        crytPack = New Pack
                        crytPack.ID = LicenseUtils.getAttributeValue(xmlElmnt, "id")
                        crytPack.PackName = LicenseUtils.getAttributeValue(xmlElmnt, "name")
                        ' Boolean.Parse accepts only "True"/"False" in any letter case, which
                        ' matches what UpdatePackNodes writes back for these attributes.
                        crytPack.Activated = Boolean.Parse(LicenseUtils.getAttributeValue(xmlElmnt, "activated"))
                        crytPack.DateOfActivation = LicenseUtils.getAttributeValue(xmlElmnt, "dateofActivation")
                        crytPack.DateOfInstall = LicenseUtils.getAttributeValue(xmlElmnt, "dateofInstallation")
                        crytPack.ExtendedDays = LicenseUtils.getAttributeValue(xmlElmnt, "extendedDays")
                        crytPack.ExtendedMode = Boolean.Parse(LicenseUtils.getAttributeValue(xmlElmnt, "extendedMode"))
                        crytPack.IsVoid = Boolean.Parse(LicenseUtils.getAttributeValue(xmlElmnt, "void"))
                        crytPack.NumInserts = LicenseUtils.getAttributeValue(xmlElmnt, "noofInserts")
                        crytPack.IsEssential = LicenseUtils.getAttributeValue(xmlElmnt, "isEssential")
                        crytPack.ExtendedDate = LicenseUtils.getAttributeValue(xmlElmnt, "extendedDate")
                        crytPack.PackVersion = LicenseUtils.getAttributeValue(xmlElmnt, "version")
                        crytPack.IsStarterPack = Boolean.Parse(LicenseUtils.getAttributeValue(xmlElmnt, "isStarterPack"))
                        lstPack.Add(crytPack)
                    Next xmlNode
                End If
            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.parsePackInfo")
                Return Nothing
            End Try
            Return lstPack
        End Function

        ''' <summary>
        ''' Fails at once when RemainingDays is negative; otherwise it defers to CheckDateStatus,
        ''' which also rewrites RemainingDays and LastAccessDate. With RemainingDays "0" and no day
        ''' elapsed, CheckDateStatus leaves "0" and this returns True. A non-numeric RemainingDays
        ''' throws, and the method returns a logged False. The en-US culture set here stays on the
        ''' current thread after return.
        ''' </summary>
        Public Function isValidTrialPeriod(ByRef IsNewInteractivity As Boolean) As Boolean
            Dim lbretValue As Boolean = False              '  Returns boolean value indicating whether valid trial period or not
            Dim liRemainingDays As Integer = 0             '  Keeps count of number of days remaining
            Try

                'Selected culture  
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                'Get the Remaining days from file
                liRemainingDays = Int32.Parse(_licenceInfo.RemainingDays)

                'Check if remaining days are below 0
                If liRemainingDays < 0 Then
                    lbretValue = False
                ElseIf isAllowedToInsertIM(IsNewInteractivity) = True Then
                    '  Return boolean value indicating whether the date status has been checked properly or not
                    If CheckDateStatus() Then
                        lbretValue = True
                    Else
                        lbretValue = False
                    End If
                End If

            Catch ex As Exception
                ' Log entries from this method carry the tag StartTrialEngine, not the method's
                ' own name.
                LicenseUtils.LogException(ex, "LicenseFileManager.StartTrialEngine")
                lbretValue = False
            End Try

            Return lbretValue
        End Function

        ''' <summary>
        ''' Returns True for both values of IsNewInteractivity, so in isValidTrialPeriod the outcome
        ''' rests on the RemainingDays sign and CheckDateStatus.
        ''' </summary>
        Public Function isAllowedToInsertIM(ByRef IsNewInteractivity As Boolean) As Boolean
            Dim lbretValue As Boolean
            If IsNewInteractivity Then
                lbretValue = True
            Else
                lbretValue = True
            End If
            Return lbretValue
        End Function

        ''' <summary>
        ''' Compares the parsed NumInserts with PermittedInserts; there is no Try, so non-numeric
        ''' values throw to the caller. Below the limit, the result follows the shared
        ''' LicenseUtils.IsAllowedToInsert flag: 3 of 5 with the flag False gives False. Above the
        ''' limit the result is False and the flag is untouched.
        ''' </summary>
        Public Function isAllowedToInsertIM_new() As Boolean
            Dim lnNumInserts As Integer
            Dim lnPermittedInserts As Integer
            Dim lbretValue As Boolean

            lnNumInserts = Int32.Parse(_licenceInfo.NumInserts)
            lnPermittedInserts = Int32.Parse(_licenceInfo.PermittedInserts)                  ' no of permitted inserts
            If lnNumInserts <= lnPermittedInserts Then
                lbretValue = True

                Dim lbAllowed As Boolean = LicenseUtils.IsAllowedToInsert
                If lbAllowed = False Then
                    lbretValue = False
                End If

                ' At exactly the limit the result ends up True whatever the flag held, and the
                ' flag is then cleared. For example, 5 of 5 with the flag True returns True and
                ' leaves it False; a second call at 5 of 5 still returns True.
                If lnNumInserts = lnPermittedInserts Then
                    Dim lbAllowedAtLimit As Boolean = LicenseUtils.IsAllowedToInsert
                    If lbAllowedAtLimit = False Then
                        lbretValue = True
                    End If

                    LicenseUtils.IsAllowedToInsert = False
                End If
            Else
                lbretValue = False
            End If

            Return lbretValue
        End Function

        ''' <summary>
        ''' Returns True only when the stored MagicNo and SessionID both equal those held by
        ''' LicenseUtils.Sys32Object. Every other path, including a logged exception, ends without a
        ''' Return and yields the Boolean default False.
        ''' </summary>
        Public Function validateMagicNoAndSessionId() As Boolean
            Dim mySys32FileMngr As Sys32FileManager = Nothing
            Try

                mySys32FileMngr = LicenseUtils.Sys32Object
                Dim liEssentialPackIndex As Integer = _licenceInfo.GetEssentialPackIndex
                ' AndAlso binds tighter than Or, so this reads (activated AndAlso MagicNo <> "")
                ' Or (MagicNo <> "NA" AndAlso SessionID <> "NA"). A pack that is not activated
                ' still passes when MagicNo and SessionID are both something other than "NA".
                If _licenceInfo.PackList(liEssentialPackIndex).Activated AndAlso _licenceInfo.MagicNo <> "" Or _licenceInfo.MagicNo <> "NA" AndAlso _licenceInfo.SessionID <> "NA" Then
                    ' And does not short-circuit, so both Equals calls run; a Nothing MagicNo or
                    ' SessionID on the Sys32 object throws and gives False through the Catch.
                    If mySys32FileMngr.MagicNo.Equals(_licenceInfo.MagicNo) And mySys32FileMngr.SessionID.Equals(_licenceInfo.SessionID) Then
                        Return True
                    End If
                End If
                mySys32FileMngr = Nothing
            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.validateMagicNoAndSessionId")
            End Try
        End Function

        ''' <summary>
        ''' Charges the days elapsed since LastAccessDate against RemainingDays. This happens only
        ''' when today is on or after the essential pack's install date, the last access is on or
        ''' after install, and today is on or after the last access. Any other case, or an
        ''' exception, sets RemainingDays to "-1" and returns False. Those failure paths leave
        ''' LastAccessDate and gbLicenceDataChanged untouched.
        ''' </summary>
        Public Function CheckDateStatus() As Boolean
            Dim lnRemDays, lnUsedDays As Integer
            lnUsedDays = 0
            Dim j As Integer
            Dim strCurr As System.Globalization.DateTimeFormatInfo = New System.Globalization.DateTimeFormatInfo
            Try
                strCurr.DateSeparator = "/"
                'Selected culture  
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                ' Replacing the DateTimeFormat with a fresh "/" separator format affects every
                ' later date formatting and parsing on this thread, not only this method.
                System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat = strCurr
                j = _licenceInfo.GetEssentialPackIndex
                Dim dtInstallDate As Date = _licUtils.parseDateString(_licenceInfo.PackList(j).DateOfInstall)
                ' Formatting today as MM/dd/yyyy drops the time of day and puts it in the same
                ' shape that this method stores in LastAccessDate.
                Dim dtCurrentDate As Date = _licUtils.parseDateString(DateTime.Now.ToString("MM/dd/yyyy"))
                Dim dtLastAccessDate As Date = _licUtils.parseDateString(_licenceInfo.LastAccessDate)

                If compareDates(dtCurrentDate, dtInstallDate) Then
                    If compareDates(dtLastAccessDate, dtInstallDate) Then
                        If dtCurrentDate >= dtLastAccessDate Then
                            ' Example: RemainingDays "10" and a last access three days ago gives 3
                            ' used days; RemainingDays becomes "7" and the result is True.
                            Dim dtDifference As TimeSpan = dtCurrentDate.Subtract(dtLastAccessDate)
                            lnRemDays = Int32.Parse(_licenceInfo.RemainingDays)
                            lnUsedDays = dtDifference.Days
                            ' The test is strictly greater, so using exactly the remaining days
                            ' (10 of 10) leaves "0" and returns True; 11 of 10 stores "-1" and
                            ' returns False.
                            If lnUsedDays > lnRemDays Then
                                _licenceInfo.RemainingDays = "-1"
                                _licenceInfo.LastAccessDate = dtCurrentDate.ToString("MM/dd/yyyy")
                                LicenseUtils.gbLicenceDataChanged = True
                                Return False
                            Else
                                ' Concatenating with "" turns the Integer difference into the
                                ' string form RemainingDays holds.
                                _licenceInfo.RemainingDays = "" & (lnRemDays - lnUsedDays)
                                _licenceInfo.LastAccessDate = dtCurrentDate.ToString("MM/dd/yyyy")
                                LicenseUtils.gbLicenceDataChanged = True
                                Return True
                            End If
                        Else
                            _licenceInfo.RemainingDays = "-1"
                            Return False
                        End If
                    Else
                        _licenceInfo.RemainingDays = "-1"
                        Return False
                    End If
                Else
                    _licenceInfo.RemainingDays = "-1"
                    Return False
                End If
            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.CheckDateStatus")
                _licenceInfo.RemainingDays = "-1"
                Return False
            Finally
                ' Finally runs after the Return value is fixed, so ReloadLicenceData is called on
                ' every exit path, failures included.
                _licenceInfo.ReloadLicenceData()
            End Try
        End Function

        ''' <summary>
        ''' True when the first date is on or after the second; the ByRef arguments are never
        ''' reassigned.
        ''' </summary>
        Private Function compareDates(ByRef prmdDatetoCompare As Date, ByRef prmdDatetoCompareWith As Date) As Boolean
            Try
                'Compare installation and current date
                If prmdDatetoCompare >= prmdDatetoCompareWith Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.compareDates")
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Returns the essential pack's remaining extended days, first trying an online lookup by
        ''' SerialKey and otherwise counting down from stored values. -2 means the pack is not in
        ''' extended mode. 0 covers no days left, an empty online reply, or any logged error.
        ''' </summary>
        Public Function GetExtendedDays() As Integer
            Dim lnrtval As Integer
            Dim de_courcingSysObj As FusionCryptoLayer.FusionCryptography
            Dim strUserInfoLocationOnNet As String
            Dim sResponse As String = ""
            Dim reqPassed As String = String.Empty
            Dim isError As Boolean = False
            Dim i, lnExtendedDays, lnPackIndex As Integer
            Dim dtEndDate As Date
            Dim dtExtendedDate As Date
            Dim dtToday As Date
            Dim stRrequestCodeFromInfoLoc As String
            Try
                'Get Index of essential pack
                lnPackIndex = _licenceInfo.GetEssentialPackIndex()
                'Get the extended date from the license file object
                If _licenceInfo.PackList(lnPackIndex).ExtendedMode = True AndAlso _licenceInfo.PackList(lnPackIndex).ExtendedDate <> "NA" Or _licenceInfo.PackList(lnPackIndex).ExtendedDate <> "" Then
                    dtExtendedDate = _licUtils.parseDateString(_licenceInfo.PackList(lnPackIndex).ExtendedDate)
                End If
                Try
                    Dim objStreamReader As System.IO.StreamReader
                    ' Send request to the request code service
                    strUserInfoLocationOnNet = _licenceInfo.INIManager.UserInfoLocationonUrl
                    Dim objStream As System.IO.Stream
                    ' Any failure from here through decryption, including the 5000 ms timeout, is
                    ' caught below and sets isError, which selects the offline countdown.
                    Dim objWebReq As System.Net.WebRequest = System.Net.WebRequest.Create(strUserInfoLocationOnNet & "?SerialKey=" & _licenceInfo.SerialKey)
                    objWebReq.Timeout = 5000
                    Dim sr As System.Net.WebResponse
                    sr = objWebReq.GetResponse()
                    objStream = sr.GetResponseStream
                    objStreamReader = New System.IO.StreamReader(objStream)

                    ' Only one Read call is made and it asks for at most 100 characters, so a
                    ' longer reply is cut at whatever that call returned.
                    Dim rcv(100) As Char


                    Dim retv As Integer
                    retv = objStreamReader.Read(rcv, 0, 100)
                    Dim rcvstr As String = New String(rcv, 0, retv)
                    ' An empty reply, or an empty decrypted code, leaves isError False and lnrtval
                    ' 0, so the method returns 0 without using the offline path.
                    If retv > 0 Then 'response string length > 0
                        'decrypt the request code
                        de_courcingSysObj = New FusionCryptoLayer.FusionCryptography
                        stRrequestCodeFromInfoLoc = de_courcingSysObj.FusionDecryptRequestCode(rcvstr)
                        If stRrequestCodeFromInfoLoc <> "" Then
                            Dim strKeyEnb As String
                            Dim strStartDate, strEndDate, strnoofdays, strIsAnnSubs As String
                            ' The decoded code is read by position: character 1 is the key flag,
                            ' 2–11 a start date, 12–21 an end date, 22–24 a day count, and 25 the
                            ' annual-subscription flag.
                            strKeyEnb = Mid(stRrequestCodeFromInfoLoc, 1, 1)
                            If strKeyEnb = "1" Then 'If key enabling bit is 1
                                _licenceInfo.IsKeyEnabled = True
                            Else
                                _licenceInfo.IsKeyEnabled = False
                            End If
                            strStartDate = Mid(stRrequestCodeFromInfoLoc, 2, 10)
                            strEndDate = Mid(stRrequestCodeFromInfoLoc, 12, 10)
                            strnoofdays = Mid(stRrequestCodeFromInfoLoc, 22, 3)
                            ' Example: a day count of "030" with start and end ten days apart
                            ' gives 30 − 10 = 20 extended days.
                            lnExtendedDays = Convert.ToInt32(strnoofdays) - Convert.ToInt32(DateDiff(DateInterval.Day, _licUtils.parseDateString(strStartDate), _licUtils.parseDateString(strEndDate)))
                            strIsAnnSubs = Mid(stRrequestCodeFromInfoLoc, 25, 1)
                            If strIsAnnSubs = "1" Then ' If annual Subscription bit is 1
                                _licenceInfo.IsAnnualSubscription = True
                            Else
                                _licenceInfo.IsAnnualSubscription = False
                            End If

                            ' The end date string is stored unchanged in both LastAccessDate and
                            ' ExtendedDate; the offline branch uses them as its starting point on
                            ' later calls.
                            _licenceInfo.LastAccessDate = strEndDate
                            _licenceInfo.PackList(lnPackIndex).ExtendedDays = lnExtendedDays.ToString
                            _licenceInfo.PackList(lnPackIndex).ExtendedDate = strEndDate
                            lnrtval = lnExtendedDays
                        End If
                    End If
                    isError = False
                Catch ex As Exception
                    isError = True
                End Try

                ' This check comes after the online attempt, so a pack not in extended mode
                ' returns -2 even when the reply above was applied.
                If _licenceInfo.PackList(lnPackIndex).ExtendedMode = False Then
                    Return -2
                ElseIf isError Then
                    dtEndDate = _licUtils.parseDateString(_licenceInfo.LastAccessDate)
                    dtToday = Date.Today
                    lnExtendedDays = CInt(_licenceInfo.PackList(lnPackIndex).ExtendedDays)
                    If _licenceInfo.PackList(lnPackIndex).ExtendedMode = True Then
                        If lnExtendedDays <> -2 AndAlso lnExtendedDays > 0 Then
                            ' The right side is a date string that VB converts back to a Date with
                            ' the current culture, so this compares the stored end date against
                            ' today at midnight.
                            If dtEndDate <= Now.ToShortDateString Then

                                _licenceInfo.LastAccessDate = DateTime.Now.ToShortDateString
                                LicenseUtils.gbLicenceDataChanged = True
                                If DateTime.Now.ToShortDateString > dtExtendedDate Then
                                    i = 0
                                    ' Each day that today is past dtExtendedDate uses up one
                                    ' extended day and moves dtExtendedDate forward one day, until
                                    ' it reaches today. Example: 5 days stored and ExtendedDate
                                    ' three days back gives three passes, 2 days left, and
                                    ' ExtendedDate set to today.
                                    Do While DateTime.Now.ToShortDateString > dtExtendedDate
                                        i += 1
                                        lnExtendedDays = lnExtendedDays - 1
                                        dtExtendedDate = dtExtendedDate.AddDays(1)
                                    Loop
                                    ' Example: 2 days stored and four days elapsed leaves -2 after
                                    ' the loop; the stored count is clamped to "0" and 0 is
                                    ' returned.
                                    If lnExtendedDays <= 0 Then
                                        lnrtval = 0
                                        _licenceInfo.PackList(lnPackIndex).ExtendedDate = dtExtendedDate.ToString("MM/dd/yyyy")
                                        _licenceInfo.PackList(lnPackIndex).ExtendedDays = "0"
                                        LicenseUtils.gbLicenceDataChanged = True
                                    Else

                                        lnrtval = lnExtendedDays
                                        _licenceInfo.PackList(lnPackIndex).ExtendedDate = dtExtendedDate.ToString("MM/dd/yyyy")
                                        _licenceInfo.PackList(lnPackIndex).ExtendedDays = lnExtendedDays
                                        LicenseUtils.gbLicenceDataChanged = True
                                    End If
                                Else
                                    ' Not past the extended date: returns the stored count only
                                    ' when that date is today, and 0 when it is still in the
                                    ' future.
                                    If DateTime.Now.ToShortDateString = dtExtendedDate Then
                                        lnrtval = lnExtendedDays
                                    Else
                                        lnrtval = 0
                                    End If
                                End If
                            Else
                                ' Reached when the stored last-access date is later than today; no
                                ' extended days are granted.
                                lnrtval = 0
                            End If
                        End If
                    ElseIf lnExtendedDays = "-2" Then
                        lnrtval = lnExtendedDays
                    End If
                End If
            Catch ex As Exception
                ' Log entries from this method carry the tag CheckIfInExtendedMode.
                LicenseUtils.LogException(ex, "LicenseFileManager.CheckIfInExtendedMode")
                lnrtval = 0
            End Try
            Return lnrtval
        End Function


        ''' <summary>
        ''' Decrypts the existing file at LicenseFilePath, overwrites the listed root attributes,
        ''' SerialKey/RequestCode text and per-pack attributes from the in-memory License, and
        ''' encrypts the result back to the same path. Attributes not listed, such as
        ''' applicationname, dateofCreation and permittedInserts, keep their file values.
        ''' </summary>
        Public Function saveLicenseFile() As Boolean
            ' instantiate xml class object and encrypt the machine specific info
            Dim de_courcingSysObj As FusionCryptoLayer.FusionCryptography = Nothing

            Dim lsXPathToNode As String = "", sXmlString As String = ""

            '----- License Info Node ---------------------------
            Dim xmlElmnt As XmlElement                                           'INFO ELement

            Dim xmlDoc As XmlDocument
            Try
                'Check whether license file exists or not
                If Not String.IsNullOrEmpty(_licenceInfo.LicenseFilePath) And IO.File.Exists(_licenceInfo.LicenseFilePath) Then

                    de_courcingSysObj = New FusionCryptoLayer.FusionCryptography()
                    sXmlString = de_courcingSysObj.DecryptLicense(_licenceInfo.LicenseFilePath)

                    If Not String.IsNullOrEmpty(sXmlString) Then
                        xmlDoc = New XmlDocument
                        xmlDoc.LoadXml(sXmlString)

                        ' Without a leading "//", this matches only a root element named LINFO;
                        ' any other root gives Nothing, and the SetAttribute below throws into the
                        ' Catch.
                        xmlElmnt = CType(xmlDoc.SelectSingleNode("LINFO"), XmlElement)

                        xmlElmnt.SetAttribute("magicNo", _licenceInfo.MagicNo)
                        xmlElmnt.SetAttribute("actionPending", _licenceInfo.ActionPending)
                        xmlElmnt.SetAttribute("sessionID", _licenceInfo.SessionID)
                        xmlElmnt.SetAttribute("mode", _licenceInfo.Mode)
                        xmlElmnt.SetAttribute("noofInserts", _licenceInfo.NumInserts)
                        xmlElmnt.SetAttribute("currentdate", _licenceInfo.CurrentDate)
                        xmlElmnt.SetAttribute("lastAccessDate", _licenceInfo.LastAccessDate)
                        xmlElmnt.SetAttribute("remainingDays", _licenceInfo.RemainingDays)
                        xmlElmnt.SetAttribute("IsKeyEnabled", _licenceInfo.IsKeyEnabled.ToString)
                        xmlElmnt.SetAttribute("IsAnnualSubscription", _licenceInfo.IsAnnualSubscription.ToString)

                        xmlDoc.AppendChild(xmlElmnt)

                        lsXPathToNode = "//LINFO"
                        ' UpdateDocumentNode only changes existing elements; if SerialKey or
                        ' RequestCode is absent, its Boolean result is ignored and nothing is
                        ' added.
                        UpdateDocumentNode(xmlDoc, lsXPathToNode, "SerialKey", _licenceInfo.SerialKey)
                        UpdateDocumentNode(xmlDoc, lsXPathToNode, "RequestCode", _licenceInfo.RequestCode)

                        lsXPathToNode = "//LINFO/Licenses"
                        UpdatePackNodes(xmlDoc, lsXPathToNode, _licenceInfo)

                        'encrypt modified license data
                        de_courcingSysObj.EncryptLicense(xmlDoc.OuterXml, _licenceInfo.LicenseFilePath)

                        de_courcingSysObj = Nothing
                        xmlDoc = Nothing
                        saveLicenseFile = True

                    Else
                        'Check if Silent mode ON then throw exception
                        If LicenseUtils.LicenceObj.IsSilent.ToString = "false" Then
                            Throw New System.IO.IOException("Failed to read License file properly")
                        End If
                        saveLicenseFile = False
                    End If
                Else
                    'Check if Silent mode ON then throw exception
                    If LicenseUtils.LicenceObj.IsSilent.ToString = "false" Then
                        Throw New System.IO.IOException("License File not found")
                    End If
                    saveLicenseFile = False
                End If
            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.saveLicenseFile")
                ' The Catch deletes the file at LicenseFilePath, so any exception in this method,
                ' including the two thrown deliberately above, removes the license file before
                ' returning False.
                IO.File.Delete(_licenceInfo.LicenseFilePath)
                saveLicenseFile = False
            End Try

        End Function

        ''' <summary>
        ''' For every pack in the License, finds the Pack element whose name attribute equals
        ''' PackName and writes seven attributes from it. The first pack without a matching element
        ''' throws a NullReferenceException, so the method returns a logged False and the remaining
        ''' packs are not written.
        ''' </summary>
        Public Function UpdatePackNodes(ByRef prmXmlDoc As XmlDocument, ByRef prmsXPath As String, ByRef prmLicenseObject As License) As Boolean
            Dim xmlElmnt As XmlElement
            Dim xmlNode As XmlNode
            Dim lls_Packlist As List(Of Pack)
            Dim lo_crytPack As Pack

            Try
                xmlNode = prmXmlDoc.DocumentElement.SelectSingleNode(prmsXPath)

                lls_Packlist = prmLicenseObject.PackList

                For Each lo_crytPack In lls_Packlist

                    ' The "//Pack" path searches the whole document rather than only below the
                    ' Licenses node. PackName is placed inside single quotes, so a name containing
                    ' an apostrophe makes the expression invalid.
                    xmlElmnt = CType(xmlNode.SelectSingleNode("//Pack[@name='" & lo_crytPack.PackName & "']"), System.Xml.XmlElement)

                    xmlElmnt.SetAttribute("dateofActivation", lo_crytPack.DateOfActivation)
                    ' Boolean values become "True"/"False" when passed as attribute strings, which
                    ' parsePackInfo's Boolean.Parse reads back.
                    xmlElmnt.SetAttribute("activated", lo_crytPack.Activated)
                    xmlElmnt.SetAttribute("extendedMode", lo_crytPack.ExtendedMode)
                    xmlElmnt.SetAttribute("extendedDays", lo_crytPack.ExtendedDays)
                    xmlElmnt.SetAttribute("noofInserts", lo_crytPack.NumInserts)
                    xmlElmnt.SetAttribute("void", lo_crytPack.IsVoid)
                    xmlElmnt.SetAttribute("extendedDate", lo_crytPack.ExtendedDate)
                Next
                Return True

            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.createPackNodes")
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Joins the path and element name, for example "//LINFO" and "SerialKey" into
        ''' "//LINFO/SerialKey", and replaces that element's text. It returns False without creating
        ''' anything when no such element exists. Errors are logged under the tag
        ''' createDocumentNode.
        ''' </summary>
        Public Shared Function UpdateDocumentNode(ByRef prmXmlDoc As XmlDocument, ByRef prmsXpath As String, ByRef prmsAttribute As String, ByRef prmsValue As String) As Boolean
            Dim xmlNode As XmlNode

            Try

                xmlNode = prmXmlDoc.DocumentElement.SelectSingleNode(prmsXpath & "/" & prmsAttribute)

                If Not xmlNode Is Nothing Then
                    xmlNode.InnerText = prmsValue
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                LicenseUtils.LogException(ex, "LicenseFileManager.createDocumentNode")
                Return False
            End Try

        End Function

    End Class
End Namespace
