Imports REnginePermitManager.REnginePermitManager
Imports System.IO
Imports System.Windows.Forms
Imports System.Net

''' <summary>
''' Drives an activation wizard form through five panels. It builds the pack bit string and the
''' pack-version string that make up an activation request, sends or shows that request, and applies
''' the server's answer to the shared license object. The form must be an ActivationWizard because
''' its named controls are reached directly. Most methods catch and log exceptions, so a failure
''' usually shows up as a default return value (False, 0 or Nothing) rather than as an error.
''' </summary>
Public Class ActivationWizardHandler
    Private Const CLASSNAME As String = "ActivationWizardHandler"

#Region "enum for maintaining frames in wizard"
    ''' <summary>
    ''' Set in the constructor before the first ShowFrame call. Every panel and control lookup goes
    ''' through it, so if it is Nothing each UI method throws and logs.
    ''' </summary>
    Private _ActivationForm As ActivationWizard

    ''' <summary>
    ''' Compared only in IsPreviousButtonEnabled and IsNextButtonEnabled; the navigation methods use
    ''' the Frame values directly.
    ''' </summary>
    Private _StartFrame As Frame = Frame.PackSelection
    Private _EndFrame As Frame = Frame.Finish
    Private _CurrentFrame As Frame
    Private _NotActivatedPacks As ArrayList
    ''' <summary>
    ''' Pack names loaded by UpdatePackIndexes. Position p here matches character p of _PackBinary
    ''' and position p + 1 of the pack bitmaps decoded during validation.
    ''' </summary>
    Private _PackInfoArr() As String
    ''' <summary>
    ''' Request bit string with one character per pack slot. UpdatePackIndexes resets it to 23 zeros
    ''' and AppendPackInfo sets a "1" for each selected pack; request generation does not clear it,
    ''' so bits build up until the next reset.
    ''' </summary>
    Private _PackBinary As String
    ''' <summary>
    ''' A 48-character pack version string. ReadPacksVersion overwrites single characters with
    ''' version letters and returns the whole string, so letters written for earlier packs stay in
    ''' later requests from the same handler.
    ''' </summary>
    Private _PacksVersion As String = "000000000000000000000000000000000000000000000000" 'size 48
    Private _Utils As New Utils
    ''' <summary>
    ''' Created fresh for each encryption and set back to Nothing in the Finally blocks.
    ''' </summary>
    Private _objEncrtptDecrypt As FusionCryptoLayer.FusionCryptography = Nothing
    ''' <summary>
    ''' Holds gsVersionNo from request generation, and the request and response fields that
    ''' RequestResponseValidate compares after its format checks.
    ''' </summary>
    Private _ValidateObj As New Validate
    ''' <summary>
    ''' Comma-separated names of packs that were requested but not granted in the last validation;
    ''' Viewlog writes them as "Not Activated".
    ''' </summary>
    Private _InvalidRequest As String
    ''' <summary>
    ''' Comma-separated names of packs granted by validation. Unlike _InvalidRequest it is never
    ''' reset, so it gathers names from every validation run by this instance.
    ''' </summary>
    Private _ValidRequest As String
    ''' <summary>
    ''' Five random characters made for the first request and reused for every later request from
    ''' this instance, so a regenerated request keeps the same random segment.
    ''' </summary>
    Private _RandomStr As String = ""
    ''' <summary>
    ''' Cached result of the last IsRequestGenerated call; ShowFrame fills in the stored request
    ''' code only when it is True.
    ''' </summary>
    Private _bRequestGenerated As Boolean
    Private _VersonNo As String
    ''' <summary>
    ''' Frame values double as step numbers: ShowFrame shows "Step " plus value + 1, so SerialKey
    ''' (2) appears as Step 3.
    ''' </summary>
    Public Enum Frame
        PackSelection = 0
        UnavailablePacks = 1
        SerialKey = 2
        ReqResponseHandler = 3
        Finish = 4
    End Enum
    ''' <summary>
    ''' Taken once from LicenseUtils.LicenceObj when the handler is created; all reads and writes of
    ''' license state go through this shared object.
    ''' </summary>
    Private _licenseObj As REnginePermitManager.License = REnginePermitManager.LicenseUtils.LicenceObj
    ''' <summary>
    ''' Known pack version numbers. ReadPacksVersion encodes a match at position i as the character
    ''' with code 64 + i.
    ''' </summary>
    Private _PackVersionArr() As Double

#End Region

    Public Sub New(ByRef prmObjFrm As Form)
        Dim bCheckLicense As Boolean
        bCheckLicense = False
        ' Corporate licenses skip pending-request handling and start at pack selection, with the
        ' stored request code set to "NA".
        bCheckLicense = _licenseObj.CheckLicenseMode(License.Licensetype.CORPORATE)
        If bCheckLicense Then
            _licenseObj.RequestCode = "NA"
            _CurrentFrame = Frame.PackSelection
            ' In every branch the form is assigned before ShowFrame, because ShowFrame reads its
            ' controls.
            _ActivationForm = prmObjFrm
            ShowFrame(Frame.PackSelection)
        Else
            ' A pending request exists when ActionPending is "activation" and the stored request
            ' code is not "NA"; see IsRequestGenerated.
            If (IsRequestGenerated()) Then
                ' When InInstallshieldFlag is set, the pending request is dropped without asking
                ' and the wizard opens at serial key entry.
                If (_licenseObj.InInstallshieldFlag) Then
                    _licenseObj.RequestCode = "NA"
                    _licenseObj.ActionPending = "NA"
                    _CurrentFrame = Frame.SerialKey
                    _ActivationForm = prmObjFrm
                    ShowFrame(Frame.SerialKey)
                Else
                    ' The user may continue an earlier request. Yes reopens the request/response
                    ' panel, where ShowFrame fills in the stored code; No clears the pending
                    ' request and restarts at pack selection.
                    If (MsgBox(Utils.GetString("WARNING_ACT"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Utils.GetString(1026)) = MsgBoxResult.Yes) Then
                        _CurrentFrame = Frame.ReqResponseHandler
                        _ActivationForm = prmObjFrm
                        ShowFrame(Frame.ReqResponseHandler)
                    Else

                        _licenseObj.RequestCode = "NA"
                        _licenseObj.ActionPending = "NA"
                        _CurrentFrame = Frame.PackSelection
                        _ActivationForm = prmObjFrm
                        ShowFrame(Frame.PackSelection)
                    End If
                End If
            Else
                If _licenseObj.InInstallshieldFlag Then
                    _CurrentFrame = Frame.SerialKey
                    _ActivationForm = prmObjFrm
                    ShowFrame(Frame.SerialKey)
                Else
                    _CurrentFrame = Frame.PackSelection
                    _ActivationForm = prmObjFrm
                    ShowFrame(Frame.PackSelection)
                End If
            End If
        End If

        ' Runs after the first panel is shown. It resets _PackBinary and reloads the pack name and
        ' version arrays that request generation and validation rely on.
        UpdatePackIndexes()
    End Sub

    Public Property Wizard() As Form
        Get
            Return _ActivationForm
        End Get
        Set(ByVal Value As Form)
            _ActivationForm = Value
        End Set
    End Property
    Public Property CurrentFrame() As Frame
        Get
            Return _CurrentFrame
        End Get

        Set(ByVal Value As Frame)
            _CurrentFrame = Value
        End Set
    End Property
    ''' <summary>
    ''' This check ignores case, while other methods test ActionPending = "Activation" with exact
    ''' case. If either property is Nothing, the exception is logged and the function returns False
    ''' without updating _bRequestGenerated.
    ''' </summary>
    Public Function IsRequestGenerated() As Boolean
        Try
            If (_licenseObj.ActionPending.ToLower.Equals("activation") And (Not _licenseObj.RequestCode.ToUpper.Equals("NA"))) Then
                _bRequestGenerated = True
                Return True
            Else
                _bRequestGenerated = False
                Return False
            End If
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.IsRequestGenerated")
        End Try
    End Function


    ''' <summary>
    ''' Prepares and shows only the requested panel, records it as current and updates the step
    ''' label. It returns no value, and failures are logged.
    ''' </summary>
    Public Function ShowFrame(ByVal prmFrameName As Frame)
        Try
            ' Hiding every panel first means only one stays visible, whichever panel was showing
            ' before.
            Call MakeAllFramesVisible(False)

            Select Case prmFrameName
                Case Frame.PackSelection
                    _ActivationForm.lblWelcome.Visible = True
                    ' Refilling the list here means each return to pack selection reflects the
                    ' license's current non-activated packs. When none are left, the form closes
                    ' instead of showing an empty step.
                    UpdatePacksListBox()
                    If _ActivationForm.clbPackList.Items.Count = 0 Then
                        MsgBox(Utils.GetString("activatedAll"), MsgBoxStyle.Information, Utils.GetString(1026))
                        _ActivationForm.Close()
                    Else
                        GetFrame(Frame.PackSelection).Visible = True
                    End If

                Case Frame.Finish
                    _ActivationForm.btnViewLog.Visible = True
                    _ActivationForm.btnExit2.Text = "&" + Utils.GetString("Finish")
                    GetFrame(Frame.Finish).Visible = True
                    _ActivationForm.lblWelcome.Visible = False

                Case Frame.ReqResponseHandler
                    ' The stored request code is copied into the request box only when
                    ' IsRequestGenerated found a pending activation; otherwise the box keeps
                    ' whatever GenerateRequestCode last wrote.
                    If _bRequestGenerated Then
                        If _licenseObj.ActionPending.ToLower.Equals("activation") Then
                            _ActivationForm.tbRequest.Text = _licenseObj.RequestCode
                        End If
                    End If
                    GetFrame(Frame.ReqResponseHandler).Visible = True

                Case Frame.SerialKey
                    ' A stored serial key other than "NA" is shown and locked, so the user cannot
                    ' type another one; NavigateToNextFrame later compares the box text with this
                    ' stored key.
                    If (Not _licenseObj.SerialKey Is Nothing) Then
                        _ActivationForm.lblWelcome.Visible = False
                        If (Not _licenseObj.SerialKey = "NA") Then
                            _ActivationForm.txtSerialkey.Text = _licenseObj.SerialKey
                            _ActivationForm.txtSerialkey.Enabled = False
                            ' When InInstallshieldFlag is set, Label2 is moved up and enlarged to
                            ' hold a message built around the pack name.
                            If _licenseObj.InInstallshieldFlag Then
                                _ActivationForm.Label2.Top = 3
                                _ActivationForm.Label2.Height = 38
                                _ActivationForm.Label2.Text = Utils.GetString("SmoothActivationMessage") + _licenseObj.PackName + Utils.GetString("SmoothActivationMessage1")
                            End If
                        End If
                    End If
                    GetFrame(Frame.SerialKey).Visible = True

                Case Frame.UnavailablePacks

                    ' _CurrentFrame is set before UpdatePacksListBox because FillListBox_Corporate
                    ' reads it to send names to clbUnavlPacks instead of clbPackList.
                    _CurrentFrame = prmFrameName
                    UpdatePacksListBox()
                    _ActivationForm.btnViewLog.Visible = True

                    ' If there are no unavailable packs, a nested ShowFrame call moves on to the
                    ' finish panel.
                    If (_ActivationForm.clbUnavlPacks.Items.Count = 0) Then
                        GetFrame(Frame.UnavailablePacks).Visible = False
                        ShowFrame(Frame.Finish)
                        _ActivationForm.btnViewLog.Visible = True
                    Else
                        GetFrame(Frame.UnavailablePacks).Visible = True
                    End If

            End Select

            ' Set after the Select, so it always records prmFrameName, even when a nested
            ' ShowFrame call changed it.
            _CurrentFrame = prmFrameName

            If (_licenseObj.InInstallshieldFlag) Then
                _ActivationForm.lblStepInfo.Text = ""
            Else
                ' For example, PackSelection (0) gives "Step 1" and ReqResponseHandler (3) gives
                ' "Step 4". When InInstallshieldFlag is set, the label is blank.
                _ActivationForm.lblStepInfo.Text = "Step " + CStr(_CurrentFrame + 1)
            End If

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.ShowFrame")
        End Try
    End Function
    ''' <summary>
    ''' Reloads the non-activated pack names into the list box, using the corporate filler in
    ''' corporate mode. The result is False on every path, so it cannot signal failure.
    ''' </summary>
    Public Function UpdatePacksListBox() As Boolean
        Dim i As Integer
        Dim bSimplification As Boolean
        Dim prmsPackName As String
        Try
            bSimplification = False
            If _licenseObj.CheckLicenseMode(License.Licensetype.CORPORATE) Then
                bSimplification = True
            End If

            _Utils.XmlReaderForPacks()
            _Utils.XmlReaderForPackVersion()
            _ActivationForm.clbPackList.Items.Clear()
            For i = 0 To _licenseObj.NonActivatedPacks.Count - 1
                prmsPackName = _licenseObj.NonActivatedPacks(i)
                ' Nothing entries in NonActivatedPacks are skipped.
                If Not prmsPackName Is Nothing Then
                    If bSimplification Then
                        FillListBox_Corporate(prmsPackName)
                    Else
                        FillListBox(prmsPackName)
                    End If
                End If
            Next

            Return False
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.UpdatePacksListBox")

        End Try
    End Function

    ''' <summary>
    ''' Adds the name already checked. A name that matches LicenseUtils.gsEssentialPackName apart
    ''' from letter case is added in that spelling, so later lookups and the log use one form.
    ''' </summary>
    Public Function FillListBox(ByVal NonActivated As String)
        Dim packName As String
        Dim EssentialPack As String = ""
        packName = ""
        Try
            EssentialPack = LicenseUtils.gsEssentialPackName
            If StrComp(NonActivated, EssentialPack, CompareMethod.Text) = 0 Then
                _ActivationForm.clbPackList.Items.Add(EssentialPack, True)
            Else
                _ActivationForm.clbPackList.Items.Add(NonActivated, True)
            End If

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.FillListBox")
        End Try
    End Function



    ''' <summary>
    ''' Maps each Frame value to its panel. Any other value leaves objPanel as Nothing, and setting
    ''' Visible on that result throws inside the caller's own Try.
    ''' </summary>
    Public Function GetFrame(ByVal prmFrameName As Frame) As Panel
        Dim objPanel As Panel

        Try
            Select Case prmFrameName
                Case Frame.PackSelection
                    objPanel = _ActivationForm.grpPackSelect
                Case Frame.Finish
                    objPanel = _ActivationForm.grpFinishPage
                Case Frame.ReqResponseHandler
                    objPanel = _ActivationForm.grpReqResHandler
                Case Frame.SerialKey
                    objPanel = _ActivationForm.grpSerialKey
                Case Frame.UnavailablePacks
                    objPanel = _ActivationForm.grpUnavailablePacks
            End Select
            Return objPanel
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.GetFrame")
        End Try
    End Function

    ''' <summary>
    ''' All five panels are set inside one Try, so an exception on one panel skips the panels after
    ''' it.
    ''' </summary>
    Public Function MakeAllFramesVisible(ByVal prmbVisible As Boolean)
        Try
            GetFrame(Frame.PackSelection).Visible = prmbVisible
            GetFrame(Frame.Finish).Visible = prmbVisible
            GetFrame(Frame.ReqResponseHandler).Visible = prmbVisible
            GetFrame(Frame.SerialKey).Visible = prmbVisible
            GetFrame(Frame.UnavailablePacks).Visible = prmbVisible
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.MakeAllFramesVisible")
        End Try
    End Function

    ''' <summary>
    ''' Next is offered on every panel except Finish.
    ''' </summary>
    Public Function IsNextButtonEnabled() As Boolean
        Try
            If (_CurrentFrame = _EndFrame) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.IsNextButtonEnabled")
        End Try

    End Function

    ''' <summary>
    ''' The first two cases compare against the fields _StartFrame and _EndFrame. After the explicit
    ''' cases, only SerialKey reaches Case Else and enables Previous.
    ''' </summary>
    Public Function IsPreviousButtonEnabled() As Boolean
        Try
            Select Case _CurrentFrame
                Case _StartFrame
                    Return False
                Case _EndFrame
                    Return False
                Case Frame.ReqResponseHandler
                    Return False
                Case Frame.UnavailablePacks
                    Return False
                Case Else : Return True
            End Select
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.IsPreviousButtonEnabled")
        End Try
    End Function

    ''' <summary>
    ''' Acts on the current panel and returns True when that panel was handled. Finish, any panel
    ''' without a case and caught exceptions give False. The Finally resets the cursor, so a throw
    ''' during online activation does not leave the wait cursor showing.
    ''' </summary>
    Public Function NavigateToNextFrame() As Boolean
        Dim bIsOnline As Boolean
        Dim i As Integer
        Dim sbSerialKey As String
        Try
            ' Here bIsOnline works as a "nothing selected" flag: it starts True, and any item that
            ' is not Unchecked (Checked or Indeterminate) clears it.
            bIsOnline = True

            Dim serverResponse As String

            Select Case _CurrentFrame
                Case Frame.PackSelection
                    For i = 0 To _ActivationForm.clbPackList.Items.Count - 1
                        If _ActivationForm.clbPackList.GetItemCheckState(i) <> CheckState.Unchecked Then
                            bIsOnline = False
                        End If
                    Next
                    If bIsOnline Then
                        'Case where Installed packs are toggle 
                        'we are not showing Installed packs in listBox 
                        'If exist packs are toogle to Unchecked automatically,
                        'without selecting any NotInstalled packs 
                        MsgBox(Utils.GetString("warningSelect"), MsgBoxStyle.Information, Utils.GetString(1026))
                        ShowFrame(Frame.PackSelection)
                    Else

                        ' In corporate mode the whole activation runs on this click. It builds the
                        ' plain request code, sends it through ServerRequestManager, applies the
                        ' answer, reloads license data, writes the log and shows the packs that
                        ' were not granted. Next is hidden because no later step follows.
                        If (_licenseObj.CheckLicenseMode(License.Licensetype.CORPORATE)) Then

                            _ActivationForm.btnExit2.Text = "&" + Utils.GetString("Finish")
                            _ActivationForm.btnNext2.Visible = False
                            GenerateRequestCode_Corporate()
                            ' ValidatePackRequest receives the unencrypted decimal code stored by
                            ' GenerateRequestCode_Corporate, so that call must come first.
                            serverResponse = _licenseObj.ServerRequestManager.ValidatePackRequest(_licenseObj.RequestCode)
                            Call RequestResponseValidate_Corporate(serverResponse)
                            _licenseObj.ReloadLicenceData()
                            Viewlog()
                            ShowFrame(Frame.UnavailablePacks)

                        Else
                            ' Outside corporate mode, a serial key must be entered before any
                            ' request can be built.
                            ShowFrame(Frame.SerialKey)
                        End If
                    End If
                    Return True

                Case Frame.Finish
                    Return False

                Case Frame.ReqResponseHandler
                    ' The response pasted into tbResponse is checked against the stored request.
                    ' If the check fails, the panel stays open so the user can correct the
                    ' response.
                    If RequestResponseValidate() Then
                        ShowFrame(Frame.Finish)
                        Call Viewlog()
                    Else
                        MsgBox(Utils.GetString("warningRes"), MsgBoxStyle.Information, Utils.GetString(1026))
                    End If
                    Return True

                Case Frame.SerialKey
                    ' An empty key stops here with a warning, and ShowFrame shows the same panel
                    ' again.
                    If (_ActivationForm.txtSerialkey.Text.Length < 1) Then
                        MsgBox(Utils.GetString("warningSerial"), MsgBoxStyle.Information, Utils.GetString(1026))
                        Call ShowFrame(Frame.SerialKey)
                    ElseIf _ActivationForm.rbOnline.Checked Then

                        ''Silent Mode Code
                        Dim bSerialKeyExist As Boolean = False
                        ' Online path. When the license already holds a serial key, the typed key
                        ' must match it, ignoring case; otherwise message 1002 is shown and
                        ' nothing is sent.
                        If Not _licenseObj.SerialKey = "NA" Then
                            bSerialKeyExist = True
                            sbSerialKey = _licenseObj.SerialKey
                        End If

                        If bSerialKeyExist Then
                            If (StrComp(_ActivationForm.txtSerialkey.Text, sbSerialKey, CompareMethod.Text) = 0) Then
                                ' Request generation needs the pack info file. If the file is
                                ' missing, the user is told, and the thrown exception is caught
                                ' and logged by the outer handler, which ends this step.
                                If IO.File.Exists(LicenseUtils.LicenceObj.INIManager.PackInfoXmlPath) Then
                                    GenerateRequestCode()
                                Else
                                    MsgBox(Utils.GetString("PackInfoNotFound"), MsgBoxStyle.Information, _licenseObj.AppName)
                                    Throw New Exception("PackInfo Not Found.")
                                End If
                                ' The wait cursor covers the blocking web call in
                                ' IsOnlineActivated. It is reset below and again in the Finally.
                                _ActivationForm.Cursor = Cursors.WaitCursor
                                ' Order matters: IsOnlineActivated writes the server reply into
                                ' tbResponse, and RequestResponseValidate then reads it from there
                                ' as the response code.
                                If IsOnlineActivated() Then
                                    If RequestResponseValidate() Then
                                        ShowFrame(Frame.Finish)
                                        Call Viewlog()  'View log code
                                        _licenseObj.ReloadLicenceData()
                                    Else
                                        ' A rejected response is cleared from the box before the
                                        ' warning is shown.
                                        _ActivationForm.tbResponse.Text = ""
                                        MsgBox(Utils.GetString("warningRes"), MsgBoxStyle.Information, Utils.GetString(1026))
                                    End If
                                End If
                                _ActivationForm.Cursor = Cursors.Default
                            Else
                                MsgBox(Utils.GetString(1002), MsgBoxStyle.Information, Utils.GetString(1026))
                            End If

                        Else
                            ' With no stored serial key, the typed key goes into the request
                            ' without being compared to anything.
                            If IO.File.Exists(LicenseUtils.LicenceObj.INIManager.PackInfoXmlPath) Then
                                GenerateRequestCode()
                            Else
                                MsgBox(Utils.GetString("PackInfoNotFound"), MsgBoxStyle.Information, _licenseObj.AppName)
                                Throw New Exception("PackInfo Not Found.")
                            End If

                            _ActivationForm.Cursor = Cursors.WaitCursor
                            If IsOnlineActivated() Then
                                If RequestResponseValidate() Then
                                    ShowFrame(Frame.Finish)
                                    Call Viewlog()  'View log code
                                    _licenseObj.ReloadLicenceData()
                                Else
                                    _ActivationForm.tbResponse.Text = ""
                                    MsgBox(Utils.GetString("warningRes"), MsgBoxStyle.Information, Utils.GetString(1026))
                                End If

                            End If

                            _ActivationForm.Cursor = Cursors.Default
                        End If

                    Else

                        ' Offline path. The request is generated locally and the request/response
                        ' panel is shown, so the user can get a response for the code in tbRequest
                        ' and paste it into tbResponse, which is cleared here first.
                        _ActivationForm.lblWelcome.Visible = True
                        _ActivationForm.lblWelcome.Text = "Please follow the steps below for activation:"
                        _ActivationForm.tbResponse.Text = ""

                        ''Silent Mode Code


                        Dim bSerialKeyExist As Boolean = False
                        If Not _licenseObj.SerialKey = "NA" Then
                            bSerialKeyExist = True
                            sbSerialKey = _licenseObj.SerialKey
                        End If
                        ''OFFLINE
                        If bSerialKeyExist Then
                            ' Same serial key check as the online path.
                            If (StrComp(_ActivationForm.txtSerialkey.Text, sbSerialKey, CompareMethod.Text) = 0) Then
                                If IO.File.Exists(LicenseUtils.LicenceObj.INIManager.PackInfoXmlPath) Then
                                    GenerateRequestCode()
                                Else
                                    MsgBox(Utils.GetString("PackInfoNotFound"), MsgBoxStyle.Information, _licenseObj.AppName)
                                    Throw New Exception("PackInfo Not Found.")
                                End If
                                ShowFrame(Frame.ReqResponseHandler)
                            Else
                                MsgBox(Utils.GetString(1002), MsgBoxStyle.Information, Utils.GetString(1026))
                            End If

                        Else
                            If IO.File.Exists(LicenseUtils.LicenceObj.INIManager.PackInfoXmlPath) Then
                                GenerateRequestCode()
                            Else
                                MsgBox(Utils.GetString("PackInfoNotFound"), MsgBoxStyle.Information, _licenseObj.AppName)
                                Throw New Exception("PackInfo Not Found.")
                            End If
                            ' The pending request now sits on the license object, so reopening the
                            ' wizard later offers to resume at this panel through the
                            ' constructor's prompt.
                            ShowFrame(Frame.ReqResponseHandler)
                        End If
                    End If
                    Return True
            End Select

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.NavigateToNextFrame")
        Finally
            _ActivationForm.Cursor = Cursors.Default
        End Try

    End Function


    ''' <summary>
    ''' Sends the code from tbRequest to the online activation address and sorts the reply by its
    ''' length. More than 10 characters counts as an activation response left in tbResponse. Exactly
    ''' 4 characters is treated as a message key for Utils.GetString. Anything else is reported as
    ''' an invalid key. Any outcome other than success clears the pending request, and any exception
    ''' returns False.
    ''' </summary>
    Public Function IsOnlineActivated() As Boolean
        Dim myReader As StreamReader

        Try
            ' Create a web request for an activation server.
            Dim request As WebRequest
            Dim response As WebResponse
            Dim serverRequestCode As String
            Dim serverBaseRequestUrl As String
            Dim dataStream As Stream
            Dim numBytesRead As Integer
            Dim arrayFromServerResponse As Char()
            Dim sStringFromServerResponse As String


            ' The request code is appended straight onto this configured base address, so the
            ' setting must end where the code belongs.
            serverBaseRequestUrl = _licenseObj.INIManager.OnlineActivationUrl()
            serverRequestCode = _ActivationForm.tbRequest.Text

            'Send the activateion code request to the online activation server.
            request = WebRequest.Create(serverBaseRequestUrl + serverRequestCode)

            ' Get the response.
            response = request.GetResponse()

            dataStream = response.GetResponseStream()

            myReader = New StreamReader(dataStream)

            ' New Char(256) makes 257 elements. One Read call takes at most 256 characters, and
            ' only the characters actually read form the string, so a 20-character reply gives a
            ' 20-character string.
            arrayFromServerResponse = New Char(256) {}

            numBytesRead = myReader.Read(arrayFromServerResponse, 0, 256)

            sStringFromServerResponse = New String(arrayFromServerResponse, 0, numBytesRead)

            ' An empty read shows nothing, and its count of 0 falls through to the invalid-key
            ' branch below.
            If (numBytesRead > 0) Then
                _ActivationForm.tbResponse.Text = sStringFromServerResponse
            End If

            'If the number of bytes read are greater than 10, then the response contains the
            'serial activation code from the server.
            If (numBytesRead > 10) Then
                IsOnlineActivated = True
            ElseIf (numBytesRead = 4) Then

                ' A 4-character reply is itself passed to Utils.GetString as a message key. The
                ' response box is then cleared, and when ActionPending is exactly "Activation" the
                ' pending request is dropped, so the next attempt builds a new one.
                If _licenseObj.IsSilent.ToString() = "false" Then
                    MsgBox(Utils.GetString(sStringFromServerResponse), MsgBoxStyle.Information, Utils.GetString(1026))
                End If

                _ActivationForm.tbResponse.Text = ""
                If (_licenseObj.ActionPending = "Activation") Then
                    _licenseObj.RequestCode = "NA"
                    _licenseObj.ActionPending = "NA"
                End If
                IsOnlineActivated = False

            Else
                ' Replies of 1 to 3 or 5 to 10 characters, or an empty reply, end up here.
                If _licenseObj.IsSilent.ToString() = "false" Then
                    MsgBox(Utils.GetString("INVALID_KEY"), MsgBoxStyle.Information, Utils.GetString(1026))
                End If

                _ActivationForm.tbResponse.Text = ""
                If (_licenseObj.ActionPending = "Activation") Then
                    _licenseObj.RequestCode = "NA"
                    _licenseObj.ActionPending = "NA"
                End If
                IsOnlineActivated = False
            End If
            ' Set after every completed read, successful or not, since the pending request may
            ' have been cleared above.
            LicenseUtils.gbLicenceDataChanged = True

        Catch ex As WebException
            ' GetResponse raises WebException both when the server cannot be reached and for HTTP
            ' error statuses. The connection message appears only when IsSilent's text equals
            ' "false".
            Call Utils.LogException(ex, "ActivationWizardHandler.IsOnlineActivated")
            If _licenseObj.IsSilent.ToString() = "false" Then
                MsgBox(Utils.GetString("CONN_NOT_AVAIL"), MsgBoxStyle.Exclamation, LicenseUtils.LicenceObj.AppName)
            End If
            _ActivationForm.Cursor = Cursors.Default

            Return False
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.IsOnlineActivated")
            _ActivationForm.Cursor = Cursors.Default

            Return False
        Finally
            ' Closing the reader also closes the response stream it wraps. myReader is still
            ' Nothing if the exception came before the reader was created.
            If (myReader IsNot Nothing) Then
                myReader.Close()
                myReader = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Moves back one panel. PackSelection and any panel without a case, such as UnavailablePacks,
    ''' return False. IsPreviousButtonEnabled already disables Previous on Finish and
    ''' ReqResponseHandler, so those branches run only if a caller ignores it.
    ''' </summary>
    Public Function NavigateToPreviousFrame() As Boolean
        Try
            Select Case _CurrentFrame
                Case Frame.PackSelection
                    Return False

                Case Frame.Finish
                    Call ShowFrame(Frame.ReqResponseHandler)
                    Return True

                Case Frame.ReqResponseHandler
                    Call ShowFrame(Frame.SerialKey)
                    Return True

                Case Frame.SerialKey
                    Call ShowFrame(Frame.PackSelection)
                    Return True
            End Select

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.NavigateToPreviousFrame")
        End Try
    End Function
    ''' <summary>
    ''' Builds and encrypts a request code from the checked packs, the pack for InInstallshieldFlag,
    ''' the typed serial key and the pack version string. It writes the code to tbRequest and to the
    ''' license object, and marks an activation as pending.
    ''' </summary>
    Public Function GenerateRequestCode() As Boolean
        Dim sRequestCode As String
        Dim i As Integer = 0
        Dim j As Integer
        Dim sFinalRequest As String
        Dim sAllPacknVersionBinary As String
        Dim sEssentialPackIndex As Integer
        Dim sRndPkry As String

        '==============
        Dim intDays As String
        Dim decDaysUsed As String

        Dim arrRaptivityVer() As String
        Try

            ' Each checked pack sets the bit at its position in _PackInfoArr. Bits from earlier
            ' calls stay set, because only UpdatePackIndexes resets _PackBinary.
            For j = 0 To _ActivationForm.clbPackList.Items.Count - 1
                If _ActivationForm.clbPackList.GetItemCheckState(j) = CheckState.Checked Then
                    'better to use pack index stored in activated pack data structure
                    i = GetPackIndexFromPackRepo(CType(_ActivationForm.clbPackList.Items(j), String))
                    AppendPackInfo(i)
                End If
            Next

            If _licenseObj.InInstallshieldFlag Then
                AppendPackInfo(_licenseObj.PackIndex)
            End If

            ' The bit string is turned into decimal digits. A result of 19 characters or fewer is
            ' passed through Utils.StringFiller with width 7 and True.
            sRequestCode = Utils.BinarytoDecimal(_PackBinary)

            If sRequestCode.Length <= 19 Then
                sRequestCode = Utils.StringFiller(sRequestCode, 7, True)
            End If

            ' Only the first two dot-separated parts are used, so major 3 and minor 1 give "V31".
            ' A version with fewer than two parts makes the index fail, and the exception is
            ' logged.
            arrRaptivityVer = Utils.GetRaptivityVersion.Split(".")
            _ValidateObj.gsVersionNo = "V" + arrRaptivityVer(0) + arrRaptivityVer(1)

            'only the first chunck of sRandomKey is assigned to gRandomStr, rest are cocatenations
            If (_RandomStr = "") Then
                'Assigning first chucnk of Request to another global request for later use.
                _RandomStr = Utils.RandomString(5)
            End If


            ' A serial key of 19 characters or fewer goes through Utils.StringFiller with width 19
            ' before joining the request.
            sFinalRequest = _ActivationForm.txtSerialkey.Text
            If sFinalRequest.Length <= 19 Then
                sFinalRequest = Utils.StringFiller(sFinalRequest, 19, False)
            End If


            sRndPkry = Utils.RandomString(7)

            sEssentialPackIndex = _licenseObj.GetEssentialPackIndex

            ' The days field comes from the essential pack. A one-character ExtendedDays value is
            ' zero-padded ("5" becomes "05") and two characters stay as they are. Three
            ' characters, or a pack not in extended mode, become "-2", and "NA" leaves the field
            ' empty.
            If _licenseObj.PackList(sEssentialPackIndex).ExtendedMode Then

                intDays = ""

                If Not _licenseObj.PackList(sEssentialPackIndex).ExtendedDays = "NA" Then
                    intDays = _licenseObj.PackList(sEssentialPackIndex).ExtendedDays


                End If


                If intDays.Length = 1 Then
                    intDays = "0" + intDays
                ElseIf intDays.Length = 3 Then
                    intDays = "-2"
                End If

            Else
                intDays = "-2"

            End If


            ' The seven random characters are cut to their last four and prefixed with the days
            ' field and "1". Days "05" gives "051" plus four random characters, and "-2" gives
            ' "-21" plus four; an empty days field shortens this segment to five characters.
            sRndPkry = intDays + "1" + Right(sRndPkry, 4)

            decDaysUsed = GenerateDaysUsed(_PackBinary)

            sAllPacknVersionBinary = ReadPacksVersion()

            ' Segment order in the plain request: pack code, "V" version, the instance's
            ' 5-character random segment, serial key, days/random segment, a fixed seven-character
            ' literal, then the 48-character pack version string. The whole string is then
            ' encrypted.
            sFinalRequest = sRequestCode & _ValidateObj.gsVersionNo & _RandomStr & sFinalRequest & sRndPkry & "1234567" & sAllPacknVersionBinary

            _objEncrtptDecrypt = New FusionCryptoLayer.FusionCryptography
            sRequestCode = _objEncrtptDecrypt.FusionEncryptRequestCode(sFinalRequest)
            _ActivationForm.tbRequest.Text = sRequestCode
            ' Storing the code with ActionPending "Activation" is what IsRequestGenerated and
            ' RequestResponseValidate look for later. gbLicenceDataChanged marks the license data
            ' as modified.
            _licenseObj.RequestCode = sRequestCode
            _licenseObj.ActionPending = "Activation"
            LicenseUtils.gbLicenceDataChanged = True
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.GenerateRequestCode")
        Finally
            '####################################################################
            'we should not null the encryption or decryption object this way,
            'instead overriding the Finalize() could serve better purpose
            _objEncrtptDecrypt = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Builds the request the same way as GenerateRequestCode but reads neither the pack list box
    ''' nor the serial key box, then goes straight to online activation and validation. Pack bits
    ''' come from PackIndex when InInstallshieldFlag is set, plus any already in _PackBinary; the
    ''' warning follows IsSilent.
    ''' </summary>
    Public Function ActivatePackInSimplification() As Boolean
        Dim sRequestCode As String

        Dim i As Integer = 0

        Dim sFinalRequest As String
        Dim sAllPacknVersionBinary As String
        Dim sEssentialPackIndex As Integer
        Dim sRndPkry As String

        '==============
        Dim intDays As String
        Dim decDaysUsed As String

        Dim arrRaptivityVer() As String
        Try

            If _licenseObj.InInstallshieldFlag Then
                AppendPackInfo(_licenseObj.PackIndex)
            End If

            sRequestCode = Utils.BinarytoDecimal(_PackBinary)

            If sRequestCode.Length <= 19 Then
                sRequestCode = Utils.StringFiller(sRequestCode, 7, True)
            End If

            arrRaptivityVer = Utils.GetRaptivityVersion.Split(".")
            _ValidateObj.gsVersionNo = "V" + arrRaptivityVer(0) + arrRaptivityVer(1)

            'only the first chunck of sRandomKey is assigned to gRandomStr, rest are cocatenations
            If (_RandomStr = "") Then
                'Assigning first chucnk of Request to another global request for later use.
                _RandomStr = Utils.RandomString(5)
            End If


            ' The serial key stored on the license replaces the typed one; when it is "NA", that
            ' text is what goes into the request.
            sFinalRequest = _licenseObj.SerialKey
            If sFinalRequest.Length <= 19 Then
                sFinalRequest = Utils.StringFiller(sFinalRequest, 19, False)
            End If


            sRndPkry = Utils.RandomString(7)

            sEssentialPackIndex = _licenseObj.GetEssentialPackIndex

            If _licenseObj.PackList(sEssentialPackIndex).ExtendedMode Then

                intDays = ""

                If Not _licenseObj.PackList(sEssentialPackIndex).ExtendedDays = "NA" Then
                    intDays = _licenseObj.PackList(sEssentialPackIndex).ExtendedDays


                End If


                If intDays.Length = 1 Then
                    intDays = "0" + intDays
                ElseIf intDays.Length = 3 Then
                    intDays = "-2"
                End If

            Else
                intDays = "-2"

            End If


            sRndPkry = intDays + "1" + Right(sRndPkry, 4)

            decDaysUsed = GenerateDaysUsed(_PackBinary)

            sAllPacknVersionBinary = ReadPacksVersion()

            sFinalRequest = sRequestCode & _ValidateObj.gsVersionNo & _RandomStr & sFinalRequest & sRndPkry & "1234567" & sAllPacknVersionBinary

            _objEncrtptDecrypt = New FusionCryptoLayer.FusionCryptography
            sRequestCode = _objEncrtptDecrypt.FusionEncryptRequestCode(sFinalRequest)
            _ActivationForm.tbRequest.Text = sRequestCode
            _licenseObj.RequestCode = sRequestCode
            _licenseObj.ActionPending = "Activation"
            LicenseUtils.gbLicenceDataChanged = True

            ' Runs only after the request is stored, because IsOnlineActivated sends the text of
            ' tbRequest set just above.
            If IsOnlineActivated() Then
                If RequestResponseValidate() Then
                    ShowFrame(Frame.Finish)
                    Call Viewlog()  'View log code
                    _licenseObj.ReloadLicenceData()
                Else
                    _ActivationForm.tbResponse.Text = ""
                    If _licenseObj.IsSilent.ToString() = "false" Then
                        MsgBox(Utils.GetString("warningRes"), MsgBoxStyle.Information, Utils.GetString(1026))
                    End If
                End If
            End If

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.ActivatePackInSimplification")
        Finally
            _objEncrtptDecrypt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' For each pack being activated, other than the essential pack, finds its license-file version
    ''' in _PackVersionArr and writes one letter into that pack's slot of _PacksVersion. The whole
    ''' 48-character string is returned, or Nothing after a logged exception.
    ''' </summary>
    Public Function ReadPacksVersion() As String
        Dim i As Integer
        Dim j As Integer
        Dim dblPackVer As Double
        Dim sPackName As String
        Dim sBinary As String
        Dim sPreFirst As String
        Dim sPostVersion As String
        Try

            If _licenseObj.InInstallshieldFlag Then
                If (Not _licenseObj.PackName.ToLower.Equals(_licenseObj.INIManager.EssentialPackName.ToLower)) Then
                    dblPackVer = LicenseUtils.GetPackVersionFromLicenseFile(_licenseObj.PackName)

                    'Loop through the pack version array and build a "binary" representation of 
                    'the versions. 
                    i = 0
                    ' If no element matches, the loop leaves i equal to the array length; a match
                    ' stops it at the matching position.
                    For i = 0 To _PackVersionArr.Length - 1
                        'Loop through the pack version array and look for a match.
                        If (_PackVersionArr(i) = dblPackVer) Then
                            Exit For
                        End If
                    Next

                    ' Examples: a match at position 2 gives ChrW(66), "B". Position 1, position 0
                    ' or a version of 0 all give "A". With five known versions and no match, i is
                    ' 5 and the letter is ChrW(69), "E".
                    If (Not dblPackVer = 0 And i > 0) Then
                        'If the pack version is 0 it is because the pack is either the essential pack
                        'or the pack being considered is not in the license file, then send a default
                        '"A", so that the server can force the install of the pack.
                        'IF i is 0 then either the pack is an essential pack and its version should
                        'not be serialized, or that we could not find the version in the server's pack
                        'version structure (a.k.a a probable protocol error, in which case we might
                        'want denounce this activation request.

                        sBinary = ChrW(64 + i)
                    Else    'Force the packs to be installed on the server side
                        sBinary = "A"
                    End If

                    ' The slot is replaced by splitting around it. PackIndex 3 keeps characters 0
                    ' and 1, inserts the letter and keeps everything from index 3 on, so the
                    ' letter lands at 1-based position 3 and the length stays 48. A PackIndex of 0
                    ' makes Substring throw.
                    j = _licenseObj.PackIndex
                    sPreFirst = _PacksVersion.Substring(0, j - 1)
                    sPostVersion = _PacksVersion.Substring(j)
                    _PacksVersion = sPreFirst & sBinary & sPostVersion
                End If

            Else
                ' When InInstallshieldFlag is not set, only the currently checked list items are
                ' used, skipping blank names and the essential pack.
                For i = 0 To _ActivationForm.clbPackList.CheckedItems.Count - 1
                    sPackName = _ActivationForm.clbPackList.CheckedItems(i)
                    If (Not sPackName = "") Then
                        If (Not sPackName.ToLower.Equals(_licenseObj.INIManager.EssentialPackName.ToLower)) Then
                            'Need to get the version number if the particular pack is checked.
                            dblPackVer = LicenseUtils.GetPackVersionFromLicenseFile(sPackName)

                            'Loop through the pack version array and build a "binary" representation of 
                            'the versions. 
                            j = 0
                            For j = 0 To _PackVersionArr.Length - 1
                                'Loop through the pack version array and look for a match.
                                If (_PackVersionArr(j) = dblPackVer) Then
                                    Exit For
                                End If
                            Next

                            If (Not dblPackVer = 0 And j > 0) Then
                                'If the pack version is 0 it is because the pack is either the essential pack
                                'or the pack being considered is not in the license file, then send a default
                                '"A", so that the server can force the install of the pack.
                                'If j is 0 then either the pack is an essential pack and its version should
                                'not be serialized, or that we could not find the version in the server's pack
                                'version structure (a.k.a a probable protocol error, in which case we might
                                'want denounce this activation request.

                                sBinary = ChrW(64 + j)
                            Else    'Force the packs to be installed on the server side
                                sBinary = "A"
                            End If

                            ' j is reused: after serving as the search position it becomes the
                            ' pack's index in _PackInfoArr, and the same 1-based slot replacement
                            ' as above follows.
                            j = GetPackIndexFromPackRepo(_ActivationForm.clbPackList.CheckedItems(i))
                            sPreFirst = _PacksVersion.Substring(0, j - 1)
                            sPostVersion = _PacksVersion.Substring(j)
                            _PacksVersion = sPreFirst & sBinary & sPostVersion
                        End If
                    End If
                Next
            End If

            Return _PacksVersion

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.ReadPacksVersion")
        End Try
    End Function

    ''' <summary>
    ''' Checks the response in tbResponse against the stored request and, once every check passes,
    ''' applies each granted pack to the license object and returns True. A failed check exits with
    ''' False and leaves the pending request in place. The result is True once the checks pass, even
    ''' if no pack is granted.
    ''' </summary>
    Public Function RequestResponseValidate() As Boolean
        Dim objLicUtils As New LicenseUtils
        Dim i As Integer = -1
        Dim sRequestCode As String
        Dim sConvertedBinaryReq As String
        Dim sConvertedBinaryCompare As String
        Dim sResponseCode As String
        Dim membCheck As Integer
        Dim randomKeyFromLicense As String
        Dim daysUsedFromVersion As String
        Dim dateOfInstallServer As DateTime
        Dim dateOfUsageServer As DateTime

        ' Only a pending request whose ActionPending is exactly "Activation" can be validated; its
        ' stored code is the request compared below.
        Try

            'If we are dealing with corporate licenses, the action pending is Activation
            If (_licenseObj.ActionPending = "Activation") Then
                sRequestCode = _licenseObj.RequestCode
            Else
                Return (False)
            End If

            ' After this check, the request side is read from _ValidateObj's req fields and the
            ' response side from its gs fields.
            If _ValidateObj.CheckValidRequestCodeFormat(sRequestCode) Then
                'If Request code length is valid find first 2 UnBind chars 
                sConvertedBinaryReq = Utils.DecialtoBinary(_ValidateObj.reqPacksKey)

                sResponseCode = _ActivationForm.tbResponse.Text

                ' The checks run in a fixed order, and any failure exits with False. The response
                ' format must be valid, the third character of gsUnusedCode must be 1, and the
                ' serial keys must match exactly, including case. The version must reach "4.7",
                ' and characters 4 to 8 of both random keys must match.
                If Not _ValidateObj.CheckValidResponseCodeFormat(sResponseCode) Then Exit Function

                'If Request format is valid check bit 3 of unChanged code for silent Mode
                If Not CInt(Mid(_ValidateObj.gsUnusedCode, 3, 1)) = 1 Then Exit Function

                'Token no verification
                If Not StrComp(_ValidateObj.gsSerialKey, _ValidateObj.reqSerialKey, CompareMethod.Binary) = 0 Then Exit Function


                ' The version text loses its first character and gains a dot after the first
                ' digit, so "V47" becomes "4.7". The comparison with "4.7" compares strings, not
                ' numbers.
                _ValidateObj.gsVersionNo = _ValidateObj.gsVersionNo.Remove(0, 1)
                _ValidateObj.gsVersionNo = _ValidateObj.gsVersionNo.Insert(1, ".")

                If Not _ValidateObj.gsVersionNo >= "4.7" Then Exit Function

                'RandomKey Verification 
                If Not StrComp(Mid(_ValidateObj.gsRandomKey, 4, 5), Mid(_ValidateObj.reqRandomKey, 4, 5), CompareMethod.Binary) = 0 Then Exit Function

                ' Clearing the pending request here makes a second validation of the same response
                ' fail at the first check.
                If _licenseObj.ActionPending = "Activation" Then
                    _licenseObj.RequestCode = "NA"
                    _licenseObj.ActionPending = "NA"

                End If

                'Create a random key thats used to encrypt the license data in the license file.
                randomKeyFromLicense = Utils.RandomString(5, True)

                'fix: set RandomKey variable for later use
                _licenseObj.SetPyramidEntry(randomKeyFromLicense)
                ' The same 5-character random key passed to SetPyramidEntry is also kept as
                ' SessionID.
                _licenseObj.SessionID = randomKeyFromLicense

                ' Resets _PackBinary so the next request starts with no pack bits, and reloads
                ' _PackInfoArr for the name lookups below.
                UpdatePackIndexes()


                ' Three bitmaps drive the loop: requested packs from the request, granted packs
                ' from the response, and paid packs from gsPaidPackKey, held in the reused
                ' sResponseCode variable.
                sConvertedBinaryCompare = Utils.DecialtoBinary(_ValidateObj.gsPacksKey)
                sResponseCode = Utils.DecialtoBinary(_ValidateObj.gsPaidPackKey)
                _InvalidRequest = ""
                RequestResponseValidate = True
                LicenseUtils.gbLicenceDataChanged = True

                ' Positions 1 through Len(sConvertedBinaryReq) - 1 are examined, and position p
                ' refers to _PackInfoArr(p - 1). Packs that were requested and granted are
                ' activated and listed in _ValidRequest; packs requested but not granted go to
                ' _InvalidRequest.
                For membCheck = 1 To Len(sConvertedBinaryReq) - 1
                    ' Earlier when we looping for checking whether a pack is included in Request Code or not 
                    'we are starting from _PackList.Count now we removed if from PackList Count
                    'we are using constant _PackInfoArr
                    If Mid(sConvertedBinaryReq, membCheck, 1) = 1 Then
                        If Mid(sConvertedBinaryCompare, membCheck, 1) = 1 Then
                            ' gsMode 1 sets "NFR" for any granted pack. gsMode 0 sets "Regular"
                            ' only at positions 1, 9 and 16; other modes and positions leave Mode
                            ' as it was.
                            If CInt(_ValidateObj.gsMode) = 1 Then
                                _licenseObj.Mode = "NFR"
                            ElseIf CInt(_ValidateObj.gsMode) = 0 AndAlso (membCheck = 1 Or membCheck = 9 Or membCheck = 16) Then
                                _licenseObj.Mode = "Regular"
                            End If
                            Utils.CreateFile(_PackInfoArr(membCheck - 1))

                            'Following If condition added
                            If membCheck = 9 Or membCheck = 16 Then
                                ' Positions 9 and 16 also create the file for the first pack name,
                                ' _PackInfoArr(0).
                                Utils.CreateFile(_PackInfoArr(membCheck - 1))
                                Utils.CreateFile(_PackInfoArr(0))
                                'If PaidPack1,PaidPack2,PaidPack3 are there in Request code then create only those files 
                                'For EsccentialPack we need to create only EssentialPack and not EssentialPack_u v_m etc
                            Else
                                Utils.CreateFile(_PackInfoArr(membCheck - 1))
                            End If

                            ' The response's serial key is kept only when the license has none
                            ' yet.
                            If (_licenseObj.SerialKey = "NA") Then
                                _licenseObj.SerialKey = _ValidateObj.gsSerialKey
                            End If

                            ' i becomes the pack's index in the license's PackList, found by name,
                            ' and the settings below are written to that entry.
                            i = -1
                            'Changes done for S#30 Corporate License
                            i = Utils.getPackIndexFromPackList(_PackInfoArr(membCheck - 1), _licenseObj.PackList)

                            ' A paid bit of 1 makes the pack permanent: extended mode off, days
                            ' set to "-2" and no extended date.
                            If Mid(sResponseCode, membCheck, 1) = 1 Then
                                _licenseObj.PackList.Item(i).ExtendedMode = False
                                _licenseObj.PackList.Item(i).ExtendedDays = "-2"
                                _licenseObj.PackList.Item(i).ExtendedDate = "NA"
                            Else
                                'For the extended packs
                                _licenseObj.PackList.Item(i).ExtendedMode = True

                                'recalculated Days left for Trial version
                                dateOfUsageServer = objLicUtils.parseDateString(_ValidateObj.gsServerCurrentDate)
                                dateOfInstallServer = objLicUtils.parseDateString(_ValidateObj.gsSubCreationDate)

                                ' Days left is the first three characters of the response random
                                ' key as a number, minus the days from subscription creation to
                                ' the server's current date. For example, "030" with 12 days
                                ' elapsed gives 18; more elapsed days than allowed gives a
                                ' negative value.
                                daysUsedFromVersion = Convert.ToInt64(Left(_ValidateObj.gsRandomKey, 3)) - DateDiff(DateInterval.Day, dateOfInstallServer, dateOfUsageServer)

                                _licenseObj.PackList.Item(i).ExtendedDays = daysUsedFromVersion


                                'We need to set the extended date too!
                                'Otherwise we get an exception in the GetDaysLeft function in the
                                'license class when the extended days field is parsed as a int32
                                _licenseObj.PackList.Item(i).ExtendedDate = DateTime.Now.ToString("MM/dd/yyyy")
                                _licenseObj.PackList.Item(i).DateOfInstall = _ValidateObj.gsSubCreationDate
                            End If

                            ' The activation date uses the local clock, while LastAccessDate below
                            ' takes the server's date.
                            _licenseObj.PackList.Item(i).DateOfActivation = DateTime.Now.ToString("MM/dd/yyyy")

                            'Obviously the last access date will be the server datetime when we recive the response.
                            _licenseObj.LastAccessDate = _ValidateObj.gsServerCurrentDate

                            _licenseObj.IsKeyEnabled = _ValidateObj.gsIsKeyEnabled

                            'Set the activated value for this package to true, so that it shows up as locked (non-enabled) 
                            'in the GUI.
                            _licenseObj.PackList.Item(i).Activated = True

                            ' New Code For Unable To Locate PackInfo File
                            If _ValidRequest = Nothing Then
                                ' A String compared with = Nothing is True for both Nothing and
                                ' "", so the first name is stored without a leading comma in
                                ' either case.
                                _ValidRequest = _PackInfoArr(membCheck - 1)
                            Else
                                _ValidRequest = _ValidRequest + "," + _PackInfoArr(membCheck - 1)
                            End If
                        Else
                            ' The same comparison rule applies. _InvalidRequest was reset to ""
                            ' before the loop, so it holds only this run's rejections.
                            If _InvalidRequest = Nothing Then
                                _InvalidRequest = _PackInfoArr(membCheck - 1)
                            Else
                                _InvalidRequest = _InvalidRequest + "," + _PackInfoArr(membCheck - 1)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.RequestResponseValidate")
        Finally
            _objEncrtptDecrypt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends a "Created on" line with the current day/month/year (no zero padding) and short time
    ''' to c:\temp\&lt;name&gt;.txt, creating the folder and file when missing. Errors are logged,
    ''' not raised.
    ''' </summary>
    Public Function CreateFile(ByVal prmsFileName As String)
        Dim dirName As String
        Dim fileName As String
        Dim debug_1 As System.IO.StreamWriter
        Dim s As String


        Try

            dirName = "c:\temp\"
            fileName = dirName & prmsFileName & ".txt"

            s = Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " " + Date.Now.ToShortTimeString()

            If (IO.Directory.Exists(dirName)) Then
            Else
                IO.Directory.CreateDirectory(dirName)
            End If


            If (IO.File.Exists(fileName)) Then
                debug_1 = IO.File.AppendText(fileName)
            Else
                debug_1 = IO.File.CreateText(fileName)
            End If

            debug_1.WriteLine("Created on : " & s)
            debug_1.Close()
            debug_1 = Nothing

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.CreateFile")
        End Try
    End Function

    ''' <summary>
    ''' Resets the request bit string to 23 zeros and reloads the pack names and versions. After
    ''' this, AppendPackInfo with an index of 23 or more throws, and that bit is not set.
    ''' </summary>
    Public Function UpdatePackIndexes()
        Try

            _PackBinary = "00000000000000000000000"
            _PackInfoArr = _Utils.XmlReaderForPacks()
            _PackVersionArr = _Utils.XmlReaderForPackVersion()

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.UpdatePackIndexes")
        End Try
    End Function


    Public Function GenerateDaysUsed(ByVal prmsBinaryPack As String)
        Try

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.GenerateDaysUsed")
        End Try
    End Function

    ''' <summary>
    ''' Returns the position of a pack name in _PackInfoArr, ignoring case and surrounding spaces. A
    ''' name that matches the license's essential pack name apart from case is first replaced by
    ''' that spelling. With no match, or after an exception, the result is 0, the same as the first
    ''' entry.
    ''' </summary>
    Public Function GetPackIndexFromPackRepo(ByVal prmsPackName As String) As Integer
        Dim i As Integer
        Dim essentialPackName As String = ""
        Dim essentialPackIndex As Integer

        Try
            ''changed method for getting essential Pack 
            essentialPackIndex = LicenseUtils.LicenceObj.GetEssentialPackIndex
            essentialPackName = LicenseUtils.LicenceObj.PackList(essentialPackIndex).PackName

            If StrComp(prmsPackName, essentialPackName, CompareMethod.Text) = 0 Then
                prmsPackName = essentialPackName
            End If

            For i = 0 To _PackInfoArr.Length - 1
                If (Trim(LCase(_PackInfoArr(i))) = Trim(LCase(prmsPackName))) Then
                    Return i
                End If
            Next
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.GetPackIndexFromPackRepo")
        End Try
    End Function

    ''' <summary>
    ''' Sets the character at the 0-based index to "1" and keeps the length, so index 2 turns
    ''' "00000…" into "00100…". An index outside the string throws inside the Try, and the string
    ''' stays unchanged.
    ''' </summary>
    Public Function AppendPackInfo(ByVal prmiPackIndex As Integer)
        Dim preFirstReq As String
        Dim postReq As String

        Try

            preFirstReq = _PackBinary.Substring(0, prmiPackIndex)
            postReq = _PackBinary.Substring(prmiPackIndex + 1)
            _PackBinary = preFirstReq & "1" & postReq

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.AppendPackInfo")
        End Try
    End Function

#Region " SmeFunctions "
    ''' <summary>
    ''' Appends a block to License_ViewLog.txt in a folder named after AppName under the common
    ''' application data folder. The block holds a header, local time with the standard time zone
    ''' name, the serial key from _ValidateObj, and one line for each activated and each rejected
    ''' pack. There is no Try, so file errors reach the caller.
    ''' </summary>
    Public Function Viewlog() As Boolean
        Dim EssentialPack As String = ""
        Dim i As Integer
        Dim eachRowIsActivate() As String
        Dim filename As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & _licenseObj.AppName & "\License_ViewLog.txt"
        Dim xw As StreamWriter
        Dim viewlogstr As String
        Dim InvalidRequestarr() As String

        If (System.IO.File.Exists(filename)) Then
            xw = System.IO.File.AppendText(filename)
        Else
            xw = System.IO.File.CreateText(filename)
        End If


        viewlogstr = Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " " + Date.Now.ToShortTimeString()

        viewlogstr = viewlogstr + " {" + TimeZone.CurrentTimeZone.StandardName + "}"

        xw.WriteLine("====================================================================" & vbCrLf)
        xw.WriteLine(_licenseObj.AppName & " Activation Log" & vbCrLf)
        xw.WriteLine("Log creation occured on: " & viewlogstr)
        xw.WriteLine("Type: Activation")
        xw.WriteLine("Your Serial Key is: " & _ValidateObj.gsSerialKey & vbCrLf)
        EssentialPack = LicenseUtils.gsEssentialPackName
        If Not (_ValidRequest = "") Then
            eachRowIsActivate = _ValidRequest.Split(",")

            For i = 0 To eachRowIsActivate.Length - 1
                ' The essential pack is written in the LicenseUtils.gsEssentialPackName spelling,
                ' and other names as stored.
                If StrComp(EssentialPack, eachRowIsActivate(i), CompareMethod.Text) = 0 Then
                    xw.WriteLine(EssentialPack & ": Activated ")
                Else
                    xw.WriteLine(eachRowIsActivate(i) & ": Activated ")

                End If
            Next
        End If

        If Not (_InvalidRequest = "") Then
            InvalidRequestarr = _InvalidRequest.Split(",")

            For i = 0 To InvalidRequestarr.Length - 1
                If StrComp(EssentialPack, InvalidRequestarr(i), CompareMethod.Text) = 0 Then
                    xw.WriteLine(EssentialPack & " : " & "Not Activated ")
                Else
                    xw.WriteLine(InvalidRequestarr(i) + ": Not Activated ")
                End If
            Next
        End If
        xw.Close()
        xw = Nothing
    End Function
#End Region

    ''' <summary>
    ''' Corporate request building: sets bits for the checked packs and stores the decimal code,
    ''' unencrypted, as the license RequestCode with ActionPending "Activation". No version, random
    ''' or serial segments are added, and _PackBinary is not reset first.
    ''' </summary>
    Public Function GenerateRequestCode_Corporate() As Boolean
        Dim sRequestCode As String
        Dim i As Integer
        Dim j As Integer

        Try

            For j = 0 To _ActivationForm.clbPackList.Items.Count - 1
                If _ActivationForm.clbPackList.GetItemCheckState(j) = CheckState.Checked Then
                    'better to use pack index stored in activated pack data structure
                    i = GetPackIndexFromPackRepo(CType(_ActivationForm.clbPackList.Items(j), String))
                    AppendPackInfo(i)
                End If
            Next

            sRequestCode = Utils.BinarytoDecimal(_PackBinary)

            If sRequestCode.Length <= 19 Then
                sRequestCode = Utils.StringFiller(sRequestCode, 7, True)
            End If

            _licenseObj.RequestCode = sRequestCode
            _licenseObj.ActionPending = "Activation"
            LicenseUtils.gbLicenceDataChanged = True
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.GenerateCorporateRequestCode")

        Finally
            _objEncrtptDecrypt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The target depends on _CurrentFrame. On pack selection the name is added checked to
    ''' clbPackList, on the unavailable-packs panel it is added unchecked to clbUnavlPacks, and on
    ''' other frames nothing is added.
    ''' </summary>
    Public Sub FillListBox_Corporate(ByVal NonActivated As String)
        Try
            'If the current frame is the pack selection, then add the packs to the listbox and enable them.
            If (_CurrentFrame = Frame.PackSelection) Then
                _ActivationForm.clbPackList.Items.Add(NonActivated, True)
            ElseIf (_CurrentFrame = Frame.UnavailablePacks) Then
                _ActivationForm.clbUnavlPacks.Items.Add(NonActivated, False)
            End If

        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.FillListBox_Corporate")
        End Try
    End Sub


    ''' <summary>
    ''' Compares the stored corporate request bitmap with the server's bitmap and marks each pack
    ''' that was requested and granted as activated today. It records granted and refused names for
    ''' Viewlog and does not change the ByRef argument.
    ''' </summary>
    Public Function RequestResponseValidate_Corporate(ByRef prmsServerResponse As String) As Boolean
        Dim i As Integer

        Dim packIndex As Integer = -1
        Dim sRequestCode As String
        Dim sResponseCode As String

        Try
            ' "?" characters are turned into "0" in both codes before they are converted to bits.
            sRequestCode = Replace(_licenseObj.RequestCode, "?", "0")
            sRequestCode = Utils.DecialtoBinary(sRequestCode)
            sResponseCode = Replace(prmsServerResponse, "?", "0")
            sResponseCode = Utils.DecialtoBinary(sResponseCode)

            ' Same position mapping as RequestResponseValidate: position i refers to
            ' _PackInfoArr(i - 1), and the last character of the request bitmap is not examined.
            For i = 1 To Len(sRequestCode) - 1
                If Mid(sRequestCode, i, 1) = 1 Then
                    If Mid(sResponseCode, i, 1) = 1 Then
                        packIndex = -1

                        'Get the index of the pack in the request code in the license file.
                        'use the first pack info from request code to read the pack info from pack repository
                        'use the pack info to get the corresponding pack index of the license file available
                        'at pack index in license file we set the date of activation, can be use during the
                        'pack expiry
                        packIndex = Utils.getPackIndexFromPackList(_PackInfoArr(i - 1), _licenseObj.PackList)

                        _licenseObj.PackList(packIndex).DateOfActivation = DateTime.Now.ToString("MM/dd/yyyy")

                        ' Unlike RequestResponseValidate, the last access date here comes from the
                        ' local clock.
                        _licenseObj.LastAccessDate = DateTime.Now.ToString("MM/dd/yyyy")

                        'Set the activated value for this package to true, so that it shows up as locked (non-enabled)
                        'in the GUI.
                        _licenseObj.PackList(packIndex).Activated = True

                        LicenseUtils.gbLicenceDataChanged = True

                        If _ValidRequest = Nothing Then
                            _ValidRequest = _PackInfoArr(i - 1)
                        Else
                            _ValidRequest = _ValidRequest + "," + _PackInfoArr(i - 1)
                        End If
                    Else
                        If _InvalidRequest = Nothing Then
                            _InvalidRequest = _PackInfoArr(i - 1)
                        Else
                            _InvalidRequest = _InvalidRequest + "," + _PackInfoArr(i - 1)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Call Utils.LogException(ex, "ActivationWizardHandler.RequestResponseValidate_Corporate")
        End Try
    End Function


End Class
