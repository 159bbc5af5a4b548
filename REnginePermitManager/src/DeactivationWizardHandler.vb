' Runs a four-page deactivation wizard for licensed packs, either through a corporate server call
' or through an encrypted request code answered online or by a pasted response. The constructor
' picks the first page, and ShowFrame, GetFrame and the navigation methods switch panels while
' _CurrentFrame records the one shown. Chosen packs become '1' characters in _PackBinary, whose
' positions index the names in _PackInfoArr; the request built from it is stored on the shared
' licence object with ActionPending "Deactivation" and later compared bit by bit with the
' response. Accepted and refused pack names collect in two lists that Viewlog writes to a log
' file.
Imports FusionCryptoLayer.FusionCryptography
Imports System.IO
Imports System.Net
Imports REnginePermitManager.REnginePermitManager

Public Class DeactivationWizardHandler

#Region "Variables"
    'Constants
    Private Const CLASSNAME As String = "DeactivationWizardHandler"

    ''' <summary>
    ''' Wizard form whose panels, pack list, text boxes and buttons this handler reads and changes
    ''' directly; every constructor branch sets it before ShowFrame runs.
    ''' </summary>
    Private _ActivationForm As DeactivationWizard


    ''' <summary>
    ''' The numeric order of these members matters: ShowFrame shows the step number as the member
    ''' value plus one, so PackSelection is step 1 and ReqResponseHandler is step 3.
    ''' </summary>
    Public Enum Frame
        PackSelection
        SerialKey
        ReqResponseHandler
        Finish
    End Enum

    ''' <summary>
    ''' _StartFrame and _EndFrame are read by IsNextButtonEnabled and IsPreviousButtonEnabled to
    ''' disable buttons at either end of the wizard.
    ''' </summary>
    Private _StartFrame As Frame = Frame.PackSelection
    Private _EndFrame As Frame = Frame.Finish
    ''' <summary>
    ''' Page currently shown; ShowFrame sets it after filling the page, and both navigation methods
    ''' switch on it.
    ''' </summary>
    Private _CurrentFrame As Frame
    Private _NotActivatedPacks As ArrayList
    ''' <summary>
    ''' Pack names in bit order: the name at index i belongs to character i of _PackBinary and to
    ''' position i + 1 in the binary strings compared by the response checks; UpdatePackIndexes
    ''' reloads it.
    ''' </summary>
    Private _PackInfoArr() As String
    ''' <summary>
    ''' String of '0' and '1' characters, one per pack slot; AppendPackInfo turns a slot to '1' and
    ''' only UpdatePackIndexes resets it, so bits set by an earlier request build remain until that
    ''' reset.
    ''' </summary>
    Private _PackBinary As String
    Private _Utils As New Utils
    ''' <summary>
    ''' Created just before each encryption and set back to Nothing in the Finally blocks of the
    ''' request builders.
    ''' </summary>
    Private _objEncrtptDecrypt As FusionCryptoLayer.FusionCryptography = Nothing
    ''' <summary>
    ''' GenerateRequestCode and DeactivatePackInSimplification write gsVersionNo here, and
    ''' RequestResponseValidate reads the request parts from its req* fields and the response parts
    ''' from its gs* fields; Viewlog prints its gsSerialKey.
    ''' </summary>
    Private _ValidateObj As New Validate
    ''' <summary>
    ''' _InvalidRequest and _ValidRequest are comma-separated pack names that a response refused or
    ''' accepted; _ValidRequest only grows during the life of the handler, while _InvalidRequest is
    ''' cleared when a response passes its checks.
    ''' </summary>
    Private _InvalidRequest As String
    Private _ValidRequest As String
    ''' <summary>
    ''' Five-character random part made by the first request build and reused by every later build
    ''' of this handler, so repeated requests from one wizard session share it.
    ''' </summary>
    Private _RandomStr As String = ""
    ''' <summary>
    ''' Result of the last IsRequestGenerated call; ShowFrame copies the stored request code into
    ''' the request box only when it is True.
    ''' </summary>
    Private _bRequestGenerated As Boolean
    ''' <summary>
    ''' Receives a different ordering of the request parts in both request builders; it is not part
    ''' of the encrypted text.
    ''' </summary>
    Private temp As String

#Region "Updated to Corporate Version"
    ''' <summary>
    ''' Licence state taken from LicenseUtils.LicenceObj when the handler is built; request codes,
    ''' the pending action, pack flags and the serial key are all written back to it.
    ''' </summary>
    Private _licenseObj As License = LicenseUtils.LicenceObj
    ''' <summary>
    ''' Appended unchanged at the end of every non-corporate request before encryption.
    ''' </summary>
    Private _deactivationRequestExtendedRawBits As String = "000000000000000000000000000000000000000000000000"
#End Region
#End Region

#Region "Constructors"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new instance of ActivationObject
    ''' </summary>
    ''' <param name="prmObjFrm">thisform of activation wizard</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------

    Public Sub New(ByRef prmObjFrm As Form)
#Region "Updated to Corporate Version"

        ' Corporate licences always start at pack selection. Otherwise a stored deactivation
        ' request resumes at the request/response page so its answer can be fetched or pasted;
        ' failing that, InInstallshieldFlag opens the serial key page, and else pack selection is
        ' shown. UpdatePackIndexes runs last, after the first page is shown, so bit positions are
        ' ready before the first Next click.
        If _licenseObj.CheckLicenseMode(REnginePermitManager.License.Licensetype.CORPORATE) Then
            _CurrentFrame = Frame.PackSelection
            _ActivationForm = prmObjFrm


            ShowFrame(Frame.PackSelection)
        Else
            If Me.IsRequestGenerated Then
                _CurrentFrame = Frame.ReqResponseHandler
                _ActivationForm = prmObjFrm
                ShowFrame(Frame.ReqResponseHandler)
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
            ' In non-corporate mode the log button starts hidden; ShowFrame makes it visible again
            ' only on the Finish page.
            _ActivationForm.btnViewLog.Visible = False

        End If
#End Region
        UpdatePackIndexes()
    End Sub

#End Region

#Region "Get/Set Properties"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Represents the reference to wizard form
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Property Wizard() As Form
        Get
            Return _ActivationForm
        End Get
        Set(ByVal Value As Form)
            _ActivationForm = Value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Represents the currenly visible frame
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Property CurrentFrame() As Frame
        Get
            Return _CurrentFrame
        End Get
        Set(ByVal Value As Frame)
            _CurrentFrame = Value
        End Set
    End Property

#End Region

#Region "Public Functions"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if Activation Code is generated.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function IsRequestGenerated() As Boolean

        Try
            ' A stored request counts as generated only when the pending action is "Deactivation"
            ' and the code is not "NA"; a pending activation returns False. On an exception the
            ' result stays at the default False and _bRequestGenerated keeps its earlier value.
            If _licenseObj.ActionPending = "Deactivation" And Not _licenseObj.RequestCode = "NA" Then
                _bRequestGenerated = True
                IsRequestGenerated = True

                ' Marks the licence data as changed whenever a pending deactivation request is
                ' found.
                LicenseUtils.gbLicenceDataChanged = True
            Else
                _bRequestGenerated = False
                IsRequestGenerated = False
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.IsRequestGenerated")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Shows the frame given in parameter
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ShowFrame(ByVal prmFrameName As Frame)
        Try
            'hide all frames and then make specified visible
            Me.MakeAllFramesVisible(False)
            Select Case prmFrameName

                Case Frame.PackSelection
                    Me.UpdatePacksListBox()
                    
                    ' With no packs left to list, the user is told and the form closed; Exit
                    ' Select skips showing the panel, but _CurrentFrame and the step label below
                    ' are still updated.
                    If _ActivationForm.clbPackList.Items.Count = 0 Then
                        MsgBox(Utils.GetString("ALL_PACKS_DEACTIVATED"), MsgBoxStyle.Information, Utils.GetString(1026))
                        _ActivationForm.Close()
                        Exit Select
                    End If
                    _ActivationForm.lblWelcome.Visible = True
                    Me.GetFrame(Frame.PackSelection).Visible = True


                Case Frame.Finish
                    _ActivationForm.btnViewLog.Visible = True
                    ' Offline runs write the log here; the response-page path of
                    ' NavigateToNextFrame calls Viewlog itself only when the offline option is
                    ' unchecked, so that path writes one log entry per finish.
                    If _ActivationForm.rbOffline.Checked = True Then
                        Viewlog()
                    End If
                    _ActivationForm.btnExit2.Text = "&" & Utils.GetString("Finish")
                    Me.GetFrame(Frame.Finish).Visible = True
                    _ActivationForm.lblWelcome.Visible = False

                Case Frame.ReqResponseHandler
                    ' The stored request is shown only when IsRequestGenerated last found a
                    ' pending deactivation; otherwise tbRequest keeps whatever a request builder
                    ' put there.
                    If _bRequestGenerated = True Then
                        If _licenseObj.ActionPending = "Deactivation" Then
                            _ActivationForm.tbRequest.Text = _licenseObj.RequestCode
                        End If
                    End If
                    Me.GetFrame(Frame.ReqResponseHandler).Visible = True
                Case Frame.SerialKey
                    ' When the licence already has a serial key it is filled in and locked, and
                    ' with InInstallshieldFlag set the label is replaced by an install or upgrade
                    ' message from Utils.GetString followed by a name.
                    If _licenseObj.SerialKey IsNot Nothing Then
                        _ActivationForm.lblWelcome.Visible = False
                        _ActivationForm.txtSerialkey.Text = _licenseObj.SerialKey
                        _ActivationForm.txtSerialkey.Enabled = False
                        If _licenseObj.InInstallshieldFlag Then
                            If _licenseObj.UpgradeMode Then
                                _ActivationForm.Label2.Top = 3
                                _ActivationForm.Label2.Height = 38
                                _ActivationForm.Label2.Text = Utils.GetString("SmoothUninstallDeactivationMessage") + "Raptivity Evolve"
                            Else
                                _ActivationForm.Label2.Width = 38
                                _ActivationForm.Label2.Top = 3
                                _ActivationForm.Label2.Text = Utils.GetString("SmoothInstallDeactivationMessage") & _licenseObj.PackName
                            End If
                        End If

                    End If
                    Me.GetFrame(Frame.SerialKey).Visible = True
            End Select
            _CurrentFrame = prmFrameName
            ' With InInstallshieldFlag set the step label becomes a single quote character;
            ' otherwise it shows the enum value plus one, for example Finish (3) shows "Step 4".
            If _licenseObj.InInstallshieldFlag Then
                _ActivationForm.lblStepInfo.Text = "'"
            Else
                _ActivationForm.lblStepInfo.Text = "Step " + CType(_CurrentFrame + 1, String)
            End If

        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.ShowFrame")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Updates the Pack List as per the corresponding packs - all activated packs
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function UpdatePacksListBox() As Boolean
        Dim lvar_str As String
        Dim isCorpMode As Boolean = False
        Dim counter As Integer
        Dim strEssentialPack As String = String.Empty
        Try

            _Utils.XmlReaderForPacks()
            _ActivationForm.clbPackList.Items.Clear()


            ' ActivatedPacks is sorted in place with the default comparer, so the licence's own
            ' list order changes as well as the order shown.
            _licenseObj.ActivatedPacks.Sort()

            ' In corporate mode the essential pack, matched ignoring case, is left out so it
            ' cannot be chosen; in other modes every activated pack is listed. Nothing entries are
            ' skipped in both modes.
            isCorpMode = _licenseObj.CheckLicenseMode(REnginePermitManager.License.Licensetype.CORPORATE)
            strEssentialPack = _licenseObj.GetEssentialPackName
            For counter = 0 To _licenseObj.ActivatedPacks.Count - 1
                lvar_str = CType(_licenseObj.ActivatedPacks(counter), String)
                If Not lvar_str Is Nothing Then
                    If isCorpMode Then
                        If String.Compare(lvar_str, strEssentialPack, True) <> 0 Then
                            FillListBox(lvar_str)
                        End If
                    Else
                        FillListBox(lvar_str)
                    End If

                End If
            Next

        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.UpdatePacksListBox")
        End Try
    End Function

    Public Function FillListBox(ByVal NonDeActivated As String)
        Dim lvar_packName As String = ""
        Dim strEssentialPack As String = ""
        Try
            strEssentialPack = LicenseUtils.gsEssentialPackName
            ' A name equal to gsEssentialPackName ignoring case is added with the stored spelling,
            ' so later lookups see one form; every item is added already checked.
            If StrComp(NonDeActivated, strEssentialPack, vbTextCompare) = 0 Then
                _ActivationForm.clbPackList.Items.Add(strEssentialPack, True)
            Else
                _ActivationForm.clbPackList.Items.Add(NonDeActivated, True)
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.FillListBox")
        End Try
    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the frame as per the given name
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetFrame(ByVal prmFrameName As Frame) As Panel
        Dim lvarFrame As Panel
        Try
            ' Maps each page to its panel on the form; ShowFrame and MakeAllFramesVisible reach
            ' the panels only through here, so a new Frame member needs a case here.
            Select Case prmFrameName
                Case Frame.PackSelection
                    lvarFrame = _ActivationForm.grpPackSelect
                Case Frame.Finish
                    lvarFrame = _ActivationForm.grpFinishPage
                Case Frame.ReqResponseHandler
                    lvarFrame = _ActivationForm.grpReqResHandler
                Case Frame.SerialKey
                    lvarFrame = _ActivationForm.grpSerialKey
            End Select
            Return lvarFrame
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.GetFrame")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Makes all the frames which are given in the parameter visible/invisible
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function MakeAllFramesVisible(ByVal prmbVisible As Boolean)
        Try
            ' Each of the four panels is set in turn; a new Frame member also needs a line here or
            ' its panel stays visible under other pages.
            Me.GetFrame(Frame.PackSelection).Visible = prmbVisible
            Me.GetFrame(Frame.Finish).Visible = prmbVisible
            Me.GetFrame(Frame.ReqResponseHandler).Visible = prmbVisible
            Me.GetFrame(Frame.SerialKey).Visible = prmbVisible

        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.MakeAllFramesVisible")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if Next button can be enabled or disabled.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function IsNextButtonEnabled() As Boolean
        Try
            ' Next is offered on every page except Finish.
            If Me._CurrentFrame = Me._EndFrame Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.IsNextButtonEnabled")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if Previous button can be enabled or disabled.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function IsPreviousButtonEnabled() As Boolean
        Try
            ' Previous is offered only on SerialKey: pack selection has nothing before it, and
            ' Finish and the request/response page also disable it, although
            ' NavigateToPreviousFrame still maps both to earlier pages.
            If Me._CurrentFrame = Me._StartFrame Then
                Return False
            End If
            If Me._CurrentFrame = Me._EndFrame Then
                Return False
            End If
            If Me._CurrentFrame = Frame.ReqResponseHandler Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.IsPreviousButtonEnabled")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks which frame to be displayed as next frame base on currently visible frame.It also 
    ''' perform validation before displaying the frame.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function NavigateToNextFrame() As Boolean
        ' Stays True until an item is found that is not Unchecked, so an Indeterminate item counts
        ' as a selection here, while the request builders take only Checked items.
        Dim lvar_bAllPacksNotSelected As Boolean = True
        Dim counter As Integer
        Dim strPackName As String = String.Empty
        Try
            Select Case _CurrentFrame
                Case Frame.PackSelection

                    For counter = 0 To _ActivationForm.clbPackList.Items.Count - 1

                        If _ActivationForm.clbPackList.GetItemCheckState(counter) <> CheckState.Unchecked Then
                            lvar_bAllPacksNotSelected = False
                        End If
                    Next

                    If lvar_bAllPacksNotSelected = True Then
                        MsgBox(Utils.GetString("SELECT_PACKS_TO_DEACTIVATE"), MsgBoxStyle.Information, Utils.GetString(1026))
                        ShowFrame(Frame.PackSelection)
                    Else
                        ' Corporate mode runs the whole exchange at once: the plain decimal
                        ' request is stored, ServerRequestManager.DeactivateRequestedPacks sends
                        ' it and returns the server's code, and the bit comparison marks packs
                        ' before the log, Finish page and licence reload.
                        If _licenseObj.CheckLicenseMode(REnginePermitManager.License.Licensetype.CORPORATE) Then

                            GenerateRequestCode_Corporate()
                            strPackName = _licenseObj.ServerRequestManager.DeactivateRequestedPacks(_licenseObj.RequestCode)
                            RequestResponseValidate_Corporate(strPackName)
                            Viewlog()
                            ShowFrame(Frame.Finish)
                            _licenseObj.ReloadLicenceData()
                        Else
                            ' Other modes continue to the serial key page, where the request is
                            ' built on the next click.
                            ShowFrame(Frame.SerialKey)

                        End If
                    End If
                    ' True means the click was handled, whether or not the page changed.
                    Return True
                Case Frame.Finish
                    Return False


                Case Frame.ReqResponseHandler
                    ' Checks the response the user entered in tbResponse against the stored
                    ' request; on failure the page stays and a warning is shown.
                    If RequestResponseValidate() Then
                        ShowFrame(Frame.Finish)
                        If _ActivationForm.rbOffline.Checked = False Then
                            Viewlog()
                        End If
                        _licenseObj.ReloadLicenceData()
                    Else
                        MsgBox(Utils.GetString("warningRes"), MsgBoxStyle.Information, Utils.GetString(1026))

                    End If
                    Return True
                Case Frame.SerialKey
                    ' An empty key box is refused before any request is built.
                    If _ActivationForm.txtSerialkey.Text.Length < 1 Then
                        MsgBox(Utils.GetString("warningSerial"), MsgBoxStyle.Information, Utils.GetString(1026))
                        ShowFrame(Frame.SerialKey)
                    Else
                        If _ActivationForm.rbOnline.Checked = True Then
                            Dim bPacksAvailable As Boolean = False
                            Dim strSerialKey As String
                            ' A licence serial key of "NA" means no pack remains activated
                            ' (RequestResponseValidate sets it so); in that case the typed key is
                            ' not compared and the request is built straight away.
                            If (_licenseObj.SerialKey <> "NA") Then
                                bPacksAvailable = True
                                strSerialKey = _licenseObj.SerialKey
                            End If
                            If bPacksAvailable = True Then
                                ' The typed key must equal the stored one ignoring case; otherwise
                                ' message 1002 is shown and no request is made.
                                If StrComp(_ActivationForm.txtSerialkey.Text, strSerialKey, vbTextCompare) = 0 Then
                                    ' GenerateRequestCode must run before IsOnlineActivated, which
                                    ' sends whatever text is in tbRequest.
                                    GenerateRequestCode()

                                    If Me.IsOnlineActivated = True Then 'IsOnlineActivated function to proceed with generating the Response Key
                                        _ActivationForm.Cursor = Cursors.WaitCursor
                                        ' IsOnlineActivated has put the server's reply into
                                        ' tbResponse, which RequestResponseValidate reads; a
                                        ' failed check clears that box before the warning.
                                        If RequestResponseValidate() Then
                                            ShowFrame(Frame.Finish)
                                            Viewlog()
                                            _licenseObj.ReloadLicenceData() 'Calling ReloadLicenseData function so that latest list of activated packes gets Loaded INFO
                                        Else
                                            _ActivationForm.tbResponse.Text = ""
                                            MsgBox(Utils.GetString("warningRes"), MsgBoxStyle.Information, Utils.GetString(1026))
                                        End If
                                        _ActivationForm.Cursor = Cursors.Default
                                    End If
                                Else
                                    MsgBox(Utils.GetString(1002), MsgBoxStyle.Information, Utils.GetString(1026))

                                End If
                            Else
                                GenerateRequestCode()
                                If Me.IsOnlineActivated = True Then 'IsOnlineActivated function to proceed with generating the Response Key

                                    _ActivationForm.Cursor = Cursors.WaitCursor

                                    If RequestResponseValidate() Then
                                        ShowFrame(Frame.Finish)
                                        Viewlog()
                                        _licenseObj.ReloadLicenceData()
                                    Else
                                        _ActivationForm.tbResponse.Text = ""
                                        MsgBox(Utils.GetString("warningRes"), MsgBoxStyle.Information, Utils.GetString(1026))
                                    End If
                                    _ActivationForm.Cursor = Cursors.Default
                                End If
                            End If
                        Else
                            ' The offline option builds the same request but only shows it on the
                            ' request/response page, where the user enters the reply by hand and
                            ' the next click runs the check.
                            _ActivationForm.lblWelcome.Visible = True
                            _ActivationForm.lblWelcome.Text = "Please follow the steps below for deactivation:"
                            _ActivationForm.tbResponse.Text = ""
                            Dim bPacksAvailable As Boolean = False
                            Dim strSerialKey As String
                            If (_licenseObj.SerialKey <> "NA") Then
                                bPacksAvailable = True
                                strSerialKey = _licenseObj.SerialKey
                            End If
                            If bPacksAvailable = True Then
                                If StrComp(_ActivationForm.txtSerialkey.Text, strSerialKey, vbTextCompare) = 0 Then
                                    _ActivationForm.tbResponse.Text = ""
                                    GenerateRequestCode()
                                    ShowFrame(Frame.ReqResponseHandler)
                                Else
                                    MsgBox(Utils.GetString(1002), MsgBoxStyle.Information, Utils.GetString(1026))
                                End If
                            Else
                                GenerateRequestCode()
                                ShowFrame(Frame.ReqResponseHandler)
                            End If


                        End If
                    End If

                    Return True

            End Select

        Catch ex As Exception
            ' Any failure resets the cursor so a wait cursor set above does not stay on screen.
            _ActivationForm.Cursor = Cursors.Arrow
            Utils.LogException(ex, "DeactivationWizardHandler.NavigateToNextFrame")
        End Try
    End Function

    '*****************************************************************************************
    '***FUNCTION  	      : IsOnlineActivated()
    '***Description         : Sends the request code to the online activation url
    '***                     read from the INI file and reads the response.
    '***Example             : bResult = IsOnlineActivated
    '*****************************************************************************************
    Public Function IsOnlineActivated() As Boolean
        Dim lvarStream As Stream
        Dim lvarServerUrl As String
        Dim lvarClientRequest As String
        Dim lvarRequest As WebRequest
        Dim lvarResponse As WebResponse
        Dim lvarreader As StreamReader = Nothing
        Dim count As Integer
        Try
            Dim lvarResponseBuffer(256) As Char
            Dim lvarResponseString As String

            ' The configured URL is used as a prefix and the request text is appended to it, so
            ' the request reaches the server inside a single URL.
            lvarServerUrl = _licenseObj.INIManager.OnlineActivationUrl
            lvarClientRequest = _ActivationForm.tbRequest.Text
            lvarRequest = WebRequest.Create(lvarServerUrl + lvarClientRequest)
            lvarResponse = lvarRequest.GetResponse

            lvarStream = lvarResponse.GetResponseStream
            lvarreader = New StreamReader(lvarStream)
            ' One Read call takes at most 256 characters; count is how many came back from that
            ' call, and the reply string is cut to that length.
            count = lvarreader.Read(lvarResponseBuffer, 0, 256)
            lvarResponseString = New String(lvarResponseBuffer, 0, count)


            If count > 0 Then
                _ActivationForm.tbResponse.Text = lvarResponseString
            End If

            ' The reply length picks the outcome: more than 10 characters is taken as a response
            ' code, exactly 4 as a message key for Utils.GetString, and any other length as an
            ' invalid key. For example a 4-character reply is shown as the looked-up message and
            ' then cleared from tbResponse.
            If (count > 10) Then
                IsOnlineActivated = True
            ElseIf count = 4 Then
                MsgBox(Utils.GetString(lvarResponseString), MsgBoxStyle.Information, Utils.GetString(1026))
                _ActivationForm.tbResponse.Text = ""
                ' Only a pending activation is reset; a pending deactivation request stays stored,
                ' so the wizard reopens on the request/response page next time.
                If _licenseObj.ActionPending = "Activation" Then
                    _licenseObj.RequestCode = "NA"
                    _licenseObj.ActionPending = "NA"
                End If
                IsOnlineActivated = False
            Else
                MsgBox(Utils.GetString("INVALID_KEY"), MsgBoxStyle.Information, Utils.GetString(1026))
                _ActivationForm.tbResponse.Text = ""
                If _licenseObj.ActionPending = "Activation" Then
                    _licenseObj.RequestCode = "NA"
                    _licenseObj.ActionPending = "NA"
                End If
                IsOnlineActivated = False
            End If

            ' Set on every path that received a reply, not only on success.
            LicenseUtils.gbLicenceDataChanged = True

        Catch lvar_webex As WebException
            ' A network failure shows a connection message and returns False; the reader is closed
            ' in Finally on every path.
            _ActivationForm.Cursor = Cursors.Default
            Utils.LogException(lvar_webex, "DeactivationWizardHandler.IsOnlineActivated")

            lvar_webex = Nothing
            MsgBox(Utils.GetString("CONN_NOT_AVAIL"), MsgBoxStyle.Exclamation, LicenseUtils.LicenceObj.AppName)
            Return False
        Catch ex As Exception
            _ActivationForm.Cursor = Cursors.Arrow
            Utils.LogException(ex, "DeactivationWizardHandler.IsOnlineActivated")
            Return False
        Finally
            If Not lvarreader Is Nothing Then
                lvarreader.Close()
                lvarreader = Nothing
            End If
        End Try

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks from which frame to be navigated back given the currently displayed frame
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function NavigateToPreviousFrame() As Boolean
        Try
            ' Steps back one page in enum order; PackSelection returns False because nothing
            ' precedes it. These mappings do not depend on the button checks above.
            Select Case Me._CurrentFrame

                Case Frame.PackSelection
                    Return False
                Case Frame.Finish
                    ShowFrame(Frame.ReqResponseHandler)
                    Return True
                Case Frame.ReqResponseHandler
                    ShowFrame(Frame.SerialKey)
                    Return True
                Case Frame.SerialKey
                    ShowFrame(Frame.PackSelection)
                    Return True
            End Select

        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.NavigateToPreviousFrame")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Generates the activation code as per the packs selected for activation by user
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GenerateRequestCode() As Boolean
        Dim counter As Integer
        Dim index As Integer = Nothing
        Dim lvarstrPackData As String
        Dim lvarActivationCodeString As String
        Dim strActivationCode As String
        Dim strVerNum As String()
        Try
            Dim lvarActivationCode As String
            Dim lvarRandom As String
            Dim lvarHDDVolumeSerialNumberAsABinString As String

            'loop the following for every pack 

            Try

                ' Each Checked item's name is turned into its position in _PackInfoArr and that
                ' character of _PackBinary is set to '1'; Indeterminate items are not included.
                For counter = 0 To _ActivationForm.clbPackList.Items.Count - 1
                    If _ActivationForm.clbPackList.GetItemCheckState(counter) = CheckState.Checked Then
                        index = GetPackIndexFromPackRepo(CStr(_ActivationForm.clbPackList.Items(counter)))
                        'put the code into the string by calling the object 
                        AppendPackInfo(index)
                    End If
                Next
                'add pack index of basepack in request code as of now our 2 variables contains basepack index so make it one
                If _licenseObj.InInstallshieldFlag Then
                    AppendPackInfo(_licenseObj.PackIndex)
                End If
                ' The bit string goes through Utils.BinarytoDecimal, and text of 19 characters or
                ' fewer then passes through Utils.StringFiller with 7 and True before use.
                lvarActivationCodeString = CStr(Utils.BinarytoDecimal(_PackBinary))

                If lvarActivationCodeString.Length <= 19 Then
                    lvarActivationCodeString = Utils.StringFiller(lvarActivationCodeString, 7, True)
                End If

                ' The version text is split on dots and its first two parts form the tag, e.g.
                ' "4.7.2" gives "V47"; the response check later turns such a tag back into "4.7".
                strVerNum = Utils.GetRaptivityVersion.Split(".")
                _ValidateObj.gsVersionNo = "V" & strVerNum(0) & strVerNum(1)

                ' Generated only while empty, so every request from this handler carries the same
                ' value.
                If _RandomStr = "" Then
                    _RandomStr = Utils.RandomString(5)

                End If

                ' Holds the serial key typed on the form, passed through StringFiller with 19 when
                ' it is 19 characters or shorter.
                lvarHDDVolumeSerialNumberAsABinString = _ActivationForm.txtSerialkey.Text

                If lvarHDDVolumeSerialNumberAsABinString.Length <= 19 Then
                    lvarHDDVolumeSerialNumberAsABinString = Utils.StringFiller(lvarHDDVolumeSerialNumberAsABinString, 19)
                End If
                'changes for clock detector functionality.
                lvarRandom = Utils.RandomString(7)
                ' Of seven random characters the third is forced to '0', e.g. "AbcDefG" becomes
                ' "Ab0DefG".
                lvarRandom = Left(lvarRandom, 2) + "0" + Right(lvarRandom, 4)
                '1234567 is included for compatibility with previous version, as we expet 20 digit code.
                lvarActivationCode = CStr(lvarActivationCodeString).ToString & _ValidateObj.gsVersionNo & _RandomStr & lvarHDDVolumeSerialNumberAsABinString & lvarRandom & "1234567" & _deactivationRequestExtendedRawBits


                temp = _ValidateObj.gsVersionNo & _RandomStr & lvarHDDVolumeSerialNumberAsABinString & lvarActivationCodeString & lvarRandom

                ' The plain text built above (pack number, version tag, session random, serial
                ' key, seven-character random, fixed digits, extended bits) is encrypted by a
                ' fresh FusionCryptography object.
                _objEncrtptDecrypt = New FusionCryptoLayer.FusionCryptography
                strActivationCode = _objEncrtptDecrypt.FusionEncryptRequestCode(lvarActivationCode)


                ' Shown in a response window which user will send to publisher by mail.
                _ActivationForm.tbRequest.Text = strActivationCode
                ' Storing the code with ActionPending "Deactivation" is what lets
                ' IsRequestGenerated, RequestResponseValidate and a later wizard run find this
                ' request.
                _licenseObj.RequestCode = strActivationCode
                _licenseObj.ActionPending = "Deactivation"

                LicenseUtils.gbLicenceDataChanged = True
            Catch ex As Exception
                Utils.LogException(ex, "DeactivationWizardHandler.GenerateRequestCode")
            End Try
        Finally
            _objEncrtptDecrypt = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Generates the De activation code as per the single pack selected for deactivation
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function DeactivatePackInSimplification() As Boolean
        Dim index As Integer = 0
        Try
            Dim strRequest As String
            Dim strPackData As String
            Dim strRequestcode As String
            Dim strVerNum As String()
            Dim strSerialNumberwithDash As String
            Try
                ' No list is read here: only the base pack bit from InInstallshieldFlag is added,
                ' on top of any bits already in _PackBinary, and the licence's stored SerialKey
                ' takes the place of the typed key.
                If _licenseObj.InInstallshieldFlag Then
                    AppendPackInfo(_licenseObj.PackIndex)
                End If
                strPackData = CStr(Utils.BinarytoDecimal(_PackBinary))

                If strPackData.Length <= 19 Then
                    strPackData = Utils.StringFiller(strPackData, 7, True)
                End If

                strVerNum = Utils.GetRaptivityVersion.Split(".")
                _ValidateObj.gsVersionNo = "V" + strVerNum(0) + strVerNum(1)

                If _RandomStr = "" Then
                    _RandomStr = Utils.RandomString(5)
                End If

                strSerialNumberwithDash = _licenseObj.SerialKey

                If strSerialNumberwithDash.Length <= 19 Then
                    strSerialNumberwithDash = Utils.StringFiller(strSerialNumberwithDash, 19)
                End If
                'changes for clock detector functionality.
                Dim strRandom As String
                strRandom = Utils.RandomString(7)
                strRandom = Left(strRandom, 2) + "0" + Right(strRandom, 4)

                strRequest = CStr(strPackData).ToString & _ValidateObj.gsVersionNo & _RandomStr & strSerialNumberwithDash & strRandom & "1234567" & _deactivationRequestExtendedRawBits
                temp = _ValidateObj.gsVersionNo & _RandomStr & strSerialNumberwithDash & strPackData & strRandom

                _objEncrtptDecrypt = New FusionCryptoLayer.FusionCryptography
                strRequestcode = _objEncrtptDecrypt.FusionEncryptRequestCode(strRequest)
                ' tbRequest is filled before IsOnlineActivated because that call sends the box's
                ' text, not the local variable.
                _ActivationForm.tbRequest.Text = strRequestcode
                _licenseObj.RequestCode = strRequestcode
                _licenseObj.ActionPending = "Deactivation"
                LicenseUtils.gbLicenceDataChanged = True

                ''CALL TO IS-ONLINE-ACTIVATED
                If Me.IsOnlineActivated = True Then 'IsOnlineActivated function to proceed with generating the Response Key
                    ' After a good online reply and a passed response check the Finish page, log
                    ' and reload follow; a failed response check shows nothing further here.
                    _ActivationForm.Cursor = Cursors.WaitCursor

                    If RequestResponseValidate() Then
                        ShowFrame(Frame.Finish)
                        Viewlog()
                        _licenseObj.ReloadLicenceData() 'Calling ReloadLicenseData function so that latest list of activated packes gets Loaded INFO
                    End If
                End If

            Catch ex As Exception
                Utils.LogException(ex, "DeactivationWizardHandler.DeactivatePackInSimplification")
            End Try
        Finally
            _objEncrtptDecrypt = Nothing
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks the authenticity of response entered by user.Also maintain attribute correspoding to pack name.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function RequestResponseValidate() As Boolean
        Dim lvar_Index As Integer
        Dim count As Integer
        Dim packindex As Integer = -1
        Dim ActivationCodeString As String
        Dim binStrRequestCode As String
        Dim ResponseCodeString As String
        Dim binStrResponseCode As String
        Dim strPackIndex As String

        Try
            ' Only a pending deactivation can be checked; the request text comes from the licence,
            ' not from tbRequest, so a code restored on a later run is checked the same way.
            If _licenseObj.ActionPending = "Deactivation" Then
                binStrRequestCode = _licenseObj.RequestCode
            Else
                Return False
            End If

            ' The fields read below from _ValidateObj are compared as request parts (req*) against
            ' response parts (gs*).
            If _ValidateObj.CheckValidRequestCodeFormat(binStrRequestCode) = True Then 'Check for length of activation code entered by user
                ' The request's pack number is turned back into a bit string so its positions line
                ' up with _PackInfoArr.
                ActivationCodeString = Utils.DecialtoBinary(CType(_ValidateObj.reqPacksKey, Long))
                ResponseCodeString = _ActivationForm.tbResponse.Text

                If _ValidateObj.CheckValidResponseCodeFormat(ResponseCodeString) = True Then
                    ' Every test in this chain must pass for a True result: the third character of
                    ' gsUnusedCode is 0, the two serial keys match, the version is at least 4.7
                    ' and characters 4 to 8 of both random keys match; any failure leaves the
                    ' result False and no pack changed.
                    If CInt(Mid(_ValidateObj.gsUnusedCode, 3, 1)) = 0 Then

                        If StrComp(_ValidateObj.gsSerialKey, _ValidateObj.reqSerialKey) = 0 Then
                                'This txtRandomKey is extracted from activation from Request Code
                                _ValidateObj.gsVersionNo = _ValidateObj.gsVersionNo.Remove(0, 1)
                                ' e.g. "V47" loses its first character to give "47" and gets a dot
                                ' after the first digit, giving "4.7".
                                _ValidateObj.gsVersionNo = _ValidateObj.gsVersionNo.Insert(1, ".")

                                ' The comparison is on text, character by character: "4.8" passes,
                                ' while "4.10" compares below "4.7".
                                If _ValidateObj.gsVersionNo >= "4.7" Then
                                    If StrComp(Mid(_ValidateObj.gsRandomKey, 4, 5), Mid(_ValidateObj.reqRandomKey, 4, 5)) = 0 Then
                                        'This we are doing to update package numbers, as in mean time installation time
                                        'package names can be changed and it reflects in their sequence into a file in temp direct.
                                        UpdatePackIndexes()
                                        ' The response's pack number as bits; a '1' at the same
                                        ' position in both strings means the server agreed to
                                        ' deactivate that pack.
                                        binStrResponseCode = Utils.DecialtoBinary(CType(_ValidateObj.gsPacksKey, Long))
                                        _InvalidRequest = ""
                                        RequestResponseValidate = True
                                        LicenseUtils.gbLicenceDataChanged = True
                                        ' A new five-character value is stored both as the pyramid
                                        ' entry and as the licence SessionID.
                                        Dim tempPyramidValue As String = Utils.RandomString(5, True)
                                        _licenseObj.SetPyramidEntry(tempPyramidValue)
                                        _licenseObj.SessionID = tempPyramidValue
                                        ' The pending request is cleared so IsRequestGenerated no
                                        ' longer reopens it.
                                        If _licenseObj.ActionPending = "Deactivation" Then
                                            _licenseObj.RequestCode = "NA"
                                            _licenseObj.ActionPending = "NA"
                                        End If

                                        ' Positions start at 1 and run to one less than the
                                        ' request length, each mapping to _PackInfoArr(position -
                                        ' 1). For example request "0110" with response "0100":
                                        ' position 2 is set in both, so _PackInfoArr(1) is
                                        ' deactivated and added to _ValidRequest, while position 3
                                        ' is set only in the request, so _PackInfoArr(2) goes to
                                        ' _InvalidRequest.
                                        For lvar_Index = 1 To Len(ActivationCodeString) - 1
                                            If Mid(ActivationCodeString, lvar_Index, 1) = 1 Then
                                                If Mid(binStrResponseCode, lvar_Index, 1) = 1 Then
                                                    'Get the current activation string and also update packs indexes
                                                    If lvar_Index = 1 Or lvar_Index = 9 Or lvar_Index = 16 Then

                                                        ' At positions 1, 9 or 16 the licence Mode is also
                                                        ' switched to "trial".
                                                        _licenseObj.Mode = "trial"

                                                    End If

                                                    ' Utils.DeleteFile is given the pack name; then the
                                                    ' PackList entry found by that name loses its
                                                    ' activation date and flag, and any extended period
                                                    ' is reset to "-2" days and an "NA" date.
                                                    Utils.DeleteFile(_PackInfoArr(lvar_Index - 1))

                                                    packindex = -1

                                                    packindex = Utils.getPackIndexFromPackList(_PackInfoArr(lvar_Index - 1), _licenseObj.PackList)
                                                    _licenseObj.PackList(packindex).DateOfActivation = "NA"
                                                    _licenseObj.PackList(packindex).Activated = False
                                                    If _licenseObj.PackList(packindex).ExtendedMode Then
                                                        _licenseObj.PackList(packindex).ExtendedMode = False
                                                        _licenseObj.PackList(packindex).ExtendedDays = "-2"
                                                        _licenseObj.PackList(packindex).ExtendedDate = "NA"
                                                    End If
                                                    If _ValidRequest = Nothing Then
                                                        _ValidRequest = _PackInfoArr(lvar_Index - 1)
                                                    Else
                                                        _ValidRequest = _ValidRequest & "," & _PackInfoArr(lvar_Index - 1)
                                                    End If

                                                Else
                                                    If _InvalidRequest = Nothing Then
                                                        _InvalidRequest = _PackInfoArr(lvar_Index - 1)

                                                    Else
                                                        _InvalidRequest = _InvalidRequest + "," + _PackInfoArr(lvar_Index - 1)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                        End If
                    End If
                End If
            End If

            'code to check is there is any package is activated or not------------------------------------
            Dim bPacksAvailable As Boolean = False
            ' Runs after every check, passed or not: when no pack in PackList is still activated
            ' the serial key becomes "NA", which NavigateToNextFrame reads as no key to compare.
            For Each item As Pack In _licenseObj.PackList
                If item.Activated = True Then
                    bPacksAvailable = True
                End If
            Next
            If bPacksAvailable = False Then
                _licenseObj.SerialKey = "NA"
            End If
            '--------------------------------------------------------------------------------------------
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.RequestResponseValidate")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Delete the file of deactivating pack.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function DeleteFile(ByVal prmsFileName As String)
        Dim lvarCompleteFilename As String
        Dim lvarFileRoot As String


        Try
            lvarFileRoot = "c:\temp\"
            ' Builds c:\temp\<name>.txt and deletes it only if it exists, so a missing file is not
            ' an error.
            lvarCompleteFilename = lvarFileRoot & prmsFileName & ".txt"

            If File.Exists(lvarCompleteFilename) Then
                File.Delete(lvarCompleteFilename)
            End If

        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.DeleteFile")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Updates the basic pack attributes and Pack Indexes
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function UpdatePackIndexes()
        Try
            ' Every slot goes back to '0' and the pack names are reread, so earlier selections are
            ' dropped and bit positions follow the current pack order.
            _PackBinary = "00000000000000000000000"
            _PackInfoArr = _Utils.XmlReaderForPacks()
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.UpdatePackIndexes")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the pack index from pack repository given the Pack Name
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetPackIndexFromPackRepo(ByVal prmsPackName As String) As Integer
        Dim count As Integer
        Dim strEssentialPack As String = ""
        Dim intEssentialPackIndex As Integer
        Try

            ' The name of the pack at GetEssentialPackIndex in PackList replaces a
            ' case-insensitive match, so the essential pack is looked up by its stored spelling.
            intEssentialPackIndex = LicenseUtils.LicenceObj.GetEssentialPackIndex
            strEssentialPack = LicenseUtils.LicenceObj.PackList(intEssentialPackIndex).PackName
            If StrComp(prmsPackName, strEssentialPack, vbTextCompare) = 0 Then
                prmsPackName = strEssentialPack
            End If

            ' Matching trims and lowercases both sides, e.g. " Pack A " matches "pack a". With no
            ' match the loop ends without Return and the function yields Integer's default 0,
            ' which callers then use as position 0.
            For count = 0 To _PackInfoArr.Length - 1

                If Trim(LCase(_PackInfoArr(count))) = Trim(LCase(prmsPackName)) Then

                    Return count

                End If

            Next

        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.GetPackIndexFromPackRepo")
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Places the 1 at the given pack index
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function AppendPackInfo(ByVal prmiPackIndex As Integer)
        Try
            Dim lvar_FirstHalf As String
            Dim lvar_SecondHalf As String

            ' The character at prmiPackIndex becomes '1' while the others stay, e.g. "00000" with
            ' index 2 becomes "00100"; setting a slot twice changes nothing. A negative index or
            ' one at or past the string length throws, and the catch leaves _PackBinary as it was.
            lvar_FirstHalf = _PackBinary.Substring(0, prmiPackIndex)
            lvar_SecondHalf = _PackBinary.Substring(prmiPackIndex + 1)
            _PackBinary = lvar_FirstHalf + "1" + lvar_SecondHalf
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.AppendPackInfo")
        End Try

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Writes the view log file.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function Viewlog() As Boolean
        Dim lvar_NotActivatedPack As String()
        Dim lvar_NotValidatedPack As String()
        Dim count As Integer
        Dim lvarDate As String
        Dim strEssentialPack As String = ""
        ' The log sits in a subfolder named by AppName under the common application data folder;
        ' later runs append, so earlier entries remain. There is no Try here, so a file error
        ' reaches the caller's handler.
        Dim FilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\" + _licenseObj.AppName + "\License_ViewLog.txt"
        Dim objStreamWriter As StreamWriter

        If File.Exists(FilePath) Then
            objStreamWriter = File.AppendText(FilePath)
        Else
            objStreamWriter = File.CreateText(FilePath)
        End If

        ' Day and month are written without leading zeros, followed by the short local time and
        ' the standard time zone name in braces.
        lvarDate = System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " " & System.DateTime.Now.ToShortTimeString
        lvarDate = lvarDate & " {" & System.TimeZone.CurrentTimeZone.StandardName & "}"

        objStreamWriter.WriteLine("====================================================================" & vbCrLf)
        objStreamWriter.WriteLine(_licenseObj.AppName & " Deactivation Log" & vbCrLf)
        objStreamWriter.WriteLine("Log creation occured on: " & lvarDate)
        objStreamWriter.WriteLine("Type: Deactivation")
        ' The key printed is _ValidateObj.gsSerialKey, not the licence's SerialKey.
        objStreamWriter.WriteLine("Your Serial Key is: " & _ValidateObj.gsSerialKey & vbCrLf)
        strEssentialPack = LicenseUtils.gsEssentialPackName
        ' Each accepted name is printed as Deactivated, with the stored essential pack spelling
        ' used for a case-insensitive match; refused names follow below as Not Deactivated.
        If _ValidRequest <> "" Then
            lvar_NotActivatedPack = _ValidRequest.Split(",")
            For count = 0 To lvar_NotActivatedPack.Length - 1
                If (StrComp(strEssentialPack, lvar_NotActivatedPack(count), vbTextCompare) = 0) Then
                    objStreamWriter.WriteLine(strEssentialPack + ": " + "Deactivated ")
                Else
                    objStreamWriter.WriteLine(lvar_NotActivatedPack(count) + ": " + "Deactivated ")
                End If
            Next
        End If

        If _InvalidRequest <> "" Then
            lvar_NotValidatedPack = _InvalidRequest.Split(",")
            For count = 0 To lvar_NotValidatedPack.Length - 1
                If (StrComp(strEssentialPack, lvar_NotValidatedPack(count), vbTextCompare) = 0) Then
                    objStreamWriter.WriteLine(strEssentialPack + ": " + "Not Deactivated ")
                Else
                    objStreamWriter.WriteLine(lvar_NotValidatedPack(count) + ": " + "Not Deactivated ")
                End If
            Next
        End If
        objStreamWriter.Close()
        objStreamWriter = Nothing

    End Function

#Region "Added to Corporate Version"
    Public Function GenerateRequestCode_Corporate() As Boolean
        Dim counter As Integer
        Dim index As Integer = Nothing
        Dim strActivationCodeString As String


        Try

            Try

                ' Same bit setting as GenerateRequestCode, but the padded decimal number itself
                ' becomes the request code: no version, random part or encryption is added.
                For counter = 0 To _ActivationForm.clbPackList.Items.Count - 1
                    If _ActivationForm.clbPackList.GetItemCheckState(counter) = CheckState.Checked Then
                        index = GetPackIndexFromPackRepo(CStr(_ActivationForm.clbPackList.Items(counter)))
                        'put the code into the string by calling the object 
                        AppendPackInfo(index)
                    End If
                Next

                strActivationCodeString = CStr(Utils.BinarytoDecimal(_PackBinary))

                If strActivationCodeString.Length <= 19 Then
                    strActivationCodeString = Utils.StringFiller(strActivationCodeString, 7, True)
                End If


                ' RequestCode holds the plain number that NavigateToNextFrame sends to the server
                ' and RequestResponseValidate_Corporate decodes again.
                _licenseObj.RequestCode = strActivationCodeString
                _licenseObj.ActionPending = "Deactivation"


                LicenseUtils.gbLicenceDataChanged = True
            Catch ex As Exception
                Utils.LogException(ex, "DeactivationWizardHandler.GenerateRequestCode")
            End Try
        Finally
            _objEncrtptDecrypt = Nothing
        End Try
    End Function

    Public Function RequestResponseValidate_Corporate(ByRef prmsServerResponse As String) As Boolean
        Dim count As Integer
        Dim packindex As Integer = -1
        Dim strClientReqCode As String
        Dim strServerResCode As String

        Try
            ' Any '?' in either code becomes '0' before the text is read as a Long, e.g. "1?2" is
            ' read as 102; a value that cannot be read ends in the catch before any pack is
            ' changed.
            strClientReqCode = Replace(_licenseObj.RequestCode, "?", "0")
            strClientReqCode = Utils.DecialtoBinary(CType(strClientReqCode, Long))
            strServerResCode = Replace(prmsServerResponse, "?", "0")
            strServerResCode = Utils.DecialtoBinary(CType(strServerResCode, Long))
            ' Positions follow the same rule as RequestResponseValidate: a '1' in both codes marks
            ' the pack at _PackInfoArr(position - 1) as not activated and adds it to
            ' _ValidRequest, while a '1' only in the request adds it to _InvalidRequest.
            For count = 1 To Len(strClientReqCode) - 1
                If Mid(strClientReqCode, count, 1) = 1 Then
                    If Mid(strServerResCode, count, 1) = 1 Then
                        packindex = -1
                        packindex = Utils.getPackIndexFromPackList(_PackInfoArr(count - 1), _licenseObj.PackList)
                        ' Here DateOfActivation and LastAccessDate are set to today's date in
                        ' MM/dd/yyyy form rather than "NA", and no pack file is deleted.
                        _licenseObj.PackList(packindex).DateOfActivation = DateTime.Now.ToString("MM/dd/yyyy")
                        _licenseObj.LastAccessDate = DateTime.Now.ToString("MM/dd/yyyy")
                        _licenseObj.PackList(packindex).Activated = False
                        LicenseUtils.gbLicenceDataChanged = True
                        If _ValidRequest = Nothing Then
                            _ValidRequest = _PackInfoArr(count - 1)
                        Else
                            _ValidRequest = _ValidRequest & "," & _PackInfoArr(count - 1)
                        End If
                    Else
                        If _InvalidRequest = Nothing Then
                            _InvalidRequest = _PackInfoArr(count - 1)
                        Else
                            _InvalidRequest = _InvalidRequest + "," + _PackInfoArr(count - 1)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizardHandler.RequestResponseValidate_Corporate")
        End Try
    End Function
#End Region


#End Region

End Class
