' Runs a borderless Windows Forms wizard that walks the user through activating license packs,
' working on the shared license object held in _licenseObj. The constructor takes the icon and
' skin paths from that object's INI settings. Load paints the controls from resource colors and
' creates ActivationWizardHandler, which owns the frames and the Next/Back state; Next, Back and
' Enter call into it and then re-read which buttons to enable. The exit button, Escape, the close
' picture and a system close all end in ActivationWizard_Closing, and lbExitButton tells Closing
' that the exit button has already confirmed or allowed the close.
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports REngineSkinsManager

Public Class ActivationWizard
    Inherits System.Windows.Forms.Form

#Region "Variable section"
    
    Private Const CLASSNAME As String = "ActivationWizard"
    ''' <summary>
    ''' Help topic passed both as the keyword and as the topic when F1 or the Help button opens
    ''' help.
    ''' </summary>
    Private Const HELP_PAGE As String = "Activation.htm"
    Private _Utils As Utils
    ''' <summary>
    ''' Created in ActivationWizard_Load, not in the constructor, so it stays Nothing if Load fails
    ''' before that point; ActivationWizard_Closing checks for that.
    ''' </summary>
    Private gFormController As ActivationWizardHandler
    ''' <summary>
    ''' Set True by btnExit2_Click before it calls Me.Close, so the Closing handler that Me.Close
    ''' raises skips its own prompt.
    ''' </summary>
    Private lbExitButton As Boolean
    ''' <summary>
    ''' Taken from LicenseUtils.LicenceObj when the form is built, so every handler here reads and
    ''' changes that same object, including RequestCode, ActionPending and the reload on close.
    ''' </summary>
    Private _licenseObj As REnginePermitManager.License = REnginePermitManager.LicenseUtils.LicenceObj
#End Region


    Public Sub New()
        MyBase.New()
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Runs after InitializeComponent because it sets the text of labels the designer
            ' creates.
            AssignTextToControls()

            Dim absoluteFile As String
            Dim aDirectory As String 'W/o last seperator
            Dim aFileName As String 'only the filename w/o path

            ' ApplicationInstallPath is kept without a trailing separator, so Path.Combine adds
            ' one: an install folder D:\Inst and application name Foo give D:\Inst\Foo.ico.
            aDirectory = _licenseObj.INIManager.ApplicationInstallPath
            aFileName = _licenseObj.INIManager.ApplicationName & ".ico"
            absoluteFile = System.IO.Path.Combine(aDirectory, aFileName)

            ' If the icon file is missing the Icon constructor throws, the skin and title steps
            ' below are skipped, and the exception is only logged.
            Me.Icon = New System.Drawing.Icon(absoluteFile)

            With New SkinManager(_licenseObj.INIManager.ApplicationName)
                ' Unlike the icon path, these paths are joined by plain concatenation, which
                ' relies on the install path having no trailing separator.
                .SkinFolder = _licenseObj.INIManager.ApplicationInstallPath + "\skins\Trial\"
                .SkinXmlPath = _licenseObj.INIManager.ApplicationInstallPath + "\skins\Trial\Activation.xml"
            End With

            lblTitle.Text = _licenseObj.INIManager.ApplicationName + " Activation Wizard"
        Catch ex As Exception
            LogException(ex, "ActivationWizard.New")
        End Try

    End Sub

    Private Sub ActivationWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Colors are stored in resources as HTML color strings and turned into Color values with
        ' ColorTranslator.FromHtml.
        Dim bkColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormBackColor)
        Dim btnBGColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonColor)
        Dim btnDisableBGColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonColorDisable)
        Dim btnMouseOverColor As Drawing.Color
        Dim titleBGColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormTitleColor)
        btnMouseOverColor = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonMouseOverColor)

        Dim onlineActivationUrl As String
        Try
            'Set form background and foor colors 
            Me.BackColor = bkColor
            pnlTitlebg.BackColor = titleBGColor
            pnlTitlebg.BackgroundImage = My.Resources.publish_screen_topbar
            'Set Help button image and colors
            btnHelp.BackColor = btnBGColor
            btnHelp.BackgroundImage = My.Resources.Final_Button_gradient
            btnHelp.FlatAppearance.MouseDownBackColor = btnMouseOverColor
            btnHelp.FlatAppearance.MouseOverBackColor = btnMouseOverColor

            'Set ViewLog button image and colors
            btnViewLog.BackColor = btnBGColor
            btnViewLog.BackgroundImage = My.Resources.Final_Button_gradient
            btnViewLog.FlatAppearance.MouseDownBackColor = btnMouseOverColor
            btnViewLog.FlatAppearance.MouseOverBackColor = btnMouseOverColor

            'Set back button image and colors
            btnBack2.BackColor = btnDisableBGColor
            btnBack2.BackgroundImage = My.Resources.Final_Button_gradient
            btnBack2.FlatAppearance.MouseDownBackColor = btnMouseOverColor
            btnBack2.FlatAppearance.MouseOverBackColor = btnMouseOverColor

            'Set Next button image and colors
            btnNext2.BackColor = btnBGColor
            btnNext2.BackgroundImage = My.Resources.Final_Button_gradient
            btnNext2.FlatAppearance.MouseDownBackColor = btnMouseOverColor
            btnNext2.FlatAppearance.MouseOverBackColor = btnMouseOverColor

            'Set Exit button image and colors
            btnExit2.BackColor = btnBGColor
            btnExit2.BackgroundImage = My.Resources.Final_Button_gradient
            btnExit2.FlatAppearance.MouseDownBackColor = btnMouseOverColor
            btnExit2.FlatAppearance.MouseOverBackColor = btnMouseOverColor

            ' The link label shows the OfflineActivationUrl setting; linkActivate_LinkClicked
            ' reads that setting again when clicked and does not use the label text.
            onlineActivationUrl = _licenseObj.INIManager.OfflineActivationUrl
            linkActivate.Text = onlineActivationUrl

            ' All frame navigation and the Next/Back enabled state live in the handler, which
            ' receives this form.
            gFormController = New ActivationWizardHandler(Me)

            AddHandler KeyDown, AddressOf ActivationWizard_KeyDown

            ' Selecting the first item raises clbPackList_SelectedIndexChanged, which keeps the
            ' essential pack checked; an empty list is skipped because index 0 would be out of
            ' range.
            If Not clbPackList.Items.Count = 0 Then
                clbPackList.SelectedIndex = 0
            End If
            ' Help file path is the folder returned by LicenseUtils followed by the Help_File
            ' string. SetHelpFileNamespace can replace it later.
            hlpEditor.HelpNamespace = REnginePermitManager.LicenseUtils.GetRaptivityPath() & GetString("Help_File")
        Catch ex As Exception
            LogException(ex, "ActivationWizard.ActivationWizard_Load")
        End Try
    End Sub

    Private Sub btnNext2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext2.Click
        Try
            ' Navigation comes first, and then both buttons are re-read from the handler;
            ' txtSerialkey_KeyUp repeats the same three steps for Enter.
            gFormController.NavigateToNextFrame()
            btnNext2.Enabled = gFormController.IsNextButtonEnabled()
            btnBack2.Enabled = gFormController.IsPreviousButtonEnabled()
        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnNext2_Click")
        End Try
    End Sub

    Private Sub btnBack2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack2.Click
        Try
            gFormController.NavigateToPreviousFrame()

            ' Going back re-selects the first pack so the essential pack rule in
            ' clbPackList_SelectedIndexChanged is applied again.
            If Not clbPackList.Items.Count = 0 Then
                clbPackList.SelectedIndex = 0
            End If

            btnNext2.Enabled = gFormController.IsNextButtonEnabled()
            btnBack2.Enabled = gFormController.IsPreviousButtonEnabled()
        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnBack2_Click")
        End Try
    End Sub

    Private Sub btnExit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit2.Click
        Dim ret As Boolean = False
        Try
            ' With a corporate license the form closes without a prompt, and the Closing handler
            ' also returns early, so no ReloadLicenceData runs on this path.
            ret = _licenseObj.CheckLicenseMode(REnginePermitManager.License.Licensetype.CORPORATE)

            If ret = True Then

                Me.Close()

            Else
                lbExitButton = False
                ' On the Finish frame no confirmation is needed: the close is marked as confirmed,
                ' license data is reloaded, any help window is closed, then the form closes.
                If gFormController.CurrentFrame = ActivationWizardHandler.Frame.Finish Then
                    lbExitButton = True
                    _licenseObj.ReloadLicenceData()
                    HideHelp()
                    Me.Close()
                Else
                    If MsgBox(GetString("NO_ACTIVATION_COMPLETED"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, GetString(1026)) = MsgBoxResult.Yes Then
                        ' Leaving from the SerialKey frame while an Activation action is pending
                        ' sets both RequestCode and ActionPending to "NA", which clears the
                        ' pending activation request.
                        If (gFormController.CurrentFrame() = ActivationWizardHandler.Frame.SerialKey) AndAlso (_licenseObj.ActionPending = "Activation") Then
                            _licenseObj.RequestCode = "NA"
                            _licenseObj.ActionPending = "NA"
                        End If
                        lbExitButton = True
                        _licenseObj.ReloadLicenceData()
                        HideHelp()
                        Me.Close()
                    Else
                        ' Setting DialogResult back to None keeps the form open if the button's
                        ' click had assigned a result to a modally shown form.
                        Me.DialogResult = Windows.Forms.DialogResult.None
                    End If
                End If
            End If

        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnExit2_Click")
            ' Help is closed on failure too, so a help window does not outlive a failed exit.
            HideHelp()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the help path set in Load; a call made before Load runs is overwritten by Load.
    ''' </summary>
    Public Sub SetHelpFileNamespace(ByVal filename As String)
        hlpEditor.HelpNamespace = filename
    End Sub

    Private Sub linkActivate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkActivate.LinkClicked
        Dim onlineActivationLink As String
        Try
            ' The URL is read from settings at click time and opened with the default handler for
            ' that URL.
            onlineActivationLink = _licenseObj.INIManager.OfflineActivationUrl
            System.Diagnostics.Process.Start(onlineActivationLink)
        Catch ex As Exception
            LogException(ex, "ActivationWizard.linkActivate_LinkClicked")
        End Try
    End Sub

    Private Sub linkSupport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start("mailto:support@vendor.example")
        Catch ex As Exception
            LogException(ex, "ActivationWizard.linkSupport_LinkClicked")
        End Try
    End Sub

    Private Sub linksamples_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/Demo%20Courses/Interactivity%20Builder%20Sample%20Course/Content/All.htm")
        Catch ex As Exception
            LogException(ex, "ActivationWizard.linksamples_LinkClicked")
        End Try
    End Sub

    Private Sub linkWebinar_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/Webinar/webinar_registration.htm")
        Catch ex As Exception
            LogException(ex, "ActivationWizard.linkWebinar_LinkClicked")
        End Try
    End Sub

    Private Sub linkNewsLetter_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/News%20And%20Events/news.htm")
        Catch ex As Exception
            LogException(ex, "ActivationWizard.linkNewsLetter_LinkClicked")
        End Try
    End Sub

    ''' <summary>
    ''' F1 opens the same topic as the Help button. Escape goes through btnExit2_Click, so it gets
    ''' the same corporate, Finish and confirmation rules as the exit button.
    ''' </summary>
    Private Sub ActivationWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.F1 Then
            hlpEditor.SetShowHelp(Me, True)
            hlpEditor.SetHelpKeyword(Me, HELP_PAGE)
            Help.ShowHelp(Me, hlpEditor.HelpNamespace, HelpNavigator.Topic, HELP_PAGE)
        End If
        If e.KeyCode = Keys.Escape Then
            btnExit2_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Builds a mailto request in which each %0A is an encoded line break. The body lists the
    ''' serial key, the version of the pack at GetEssentialPackIndex, and each pack numbered from 1
    ''' with its name, version and Activated flag; two packs give lines "1. ..." and "2. ...".
    ''' </summary>
    Private Sub linkSupport_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkSupport.LinkClicked
        Try
            Dim EssentialPackIndex As Integer = _licenseObj.GetEssentialPackIndex()
            Dim strBody As String = String.Empty
            Dim strsubject As String = String.Empty
            Dim strMailTo As String = "support@vendor.example"
            Dim strContactUrl As String = String.Empty
            Dim strProgramFiles As String = String.Empty
            strsubject = "A Query to Raptivity Support"


            strBody = "Hello Support," + "%0A" + "%0A" + "I have a query/issue with Raptivity as mentioned below:" + "%0A" + "%0A"
            strBody += "................................................................................" + "%0A" + "%0A" + "%0A"
            strBody += ".................PLEASE DO NOT DELETE THIS INFORMATION. WE WILL BE USING IT TO SERVE YOU BETTER.........................."

            strBody += "%0A" + "%0A" + "Serial Key: " + _licenseObj.SerialKey
            strBody += "%0A" + "Raptivity version : " + _licenseObj.PackList(EssentialPackIndex).PackVersion
            strBody += "%0A" + "%0A" + "Packs Installed: "
            For i As Integer = 0 To _licenseObj.PackList.Count - 1
                strBody += "%0A" + CStr(i + 1) + ". " + _licenseObj.PackList(i).PackName + "  " + "V: " + _licenseObj.PackList(i).PackVersion + "  Activated:  " + CStr(_licenseObj.PackList(i).Activated)
            Next
            strBody += "%0A" + "%0A" + "Operating System : "
            strBody += "%0A" + "OS FullName: " + My.Computer.Info.OSFullName
            Try
                ' Architecture is judged from processor 0's Identifier text: containing "x86"
                ' reports 32 bit, anything else 64 bit. If the key is missing, OpenSubKey returns
                ' Nothing, the call on it throws, and the empty Catch leaves the architecture line
                ' out of the body.
                Using processorKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Hardware\Description\System\CentralProcessor\0")
                    If processorKey.GetValue("Identifier").ToString.Contains("x86") Then
                        strBody += "%0AOS Architecture: 32 bit Machine" + "%0A" + "%0A"
                    Else
                        strBody += "%0AOS Architecture: 64 bit Machine" + "%0A" + "%0A"
                    End If
                End Using
            Catch ex As Exception
            End Try
            Try

                ' If starting the mailto request throws, for example because no mail handler is
                ' registered, the fallback launches iexplore.exe from the PROGRAMFILES folder with
                ' the contact page, maximized.
                System.Diagnostics.Process.Start("mailto:" + strMailTo + "?subject=" + strsubject + "&body=" + strBody)
            Catch mailEx As Exception
                strContactUrl = "http://www.vendor.example/contact"
                strProgramFiles = Environ("PROGRAMFILES")
                Shell("" & strProgramFiles & "\Internet Explorer\iexplore.exe " & strContactUrl, AppWinStyle.MaximizedFocus)
            End Try
        Catch ex As Exception
            LogException(ex, "ActivationWizard.linkSupport_LinkClicked")
        End Try

    End Sub
    Private Sub btnViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLog.Click
        Try
            ' Log path is CommonApplicationData\AppName\License_ViewLog.txt, opened with whatever
            ' program the shell associates with .txt files.
            System.Diagnostics.Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\" + _licenseObj.AppName + "\License_ViewLog.txt")
        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnViewLog_Click")
        End Try
    End Sub
    Private Sub txtSerialkey_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSerialkey.KeyUp
        ' Enter in the serial key box acts like the Next button.
        If e.KeyValue = Keys.Enter Then
            gFormController.NavigateToNextFrame()
            btnNext2.Enabled = gFormController.IsNextButtonEnabled()
            btnBack2.Enabled = gFormController.IsPreviousButtonEnabled()
        End If
    End Sub
    ''' <summary>
    ''' Raised for every close path: Me.Close from the exit button or close picture, and system
    ''' closes. When the exit button already confirmed, lbExitButton is True, the prompt is skipped,
    ''' and only the reload below runs.
    ''' </summary>
    Private Sub ActivationWizard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ret As Boolean = False
        Try
            ret = _licenseObj.CheckLicenseMode(REnginePermitManager.License.Licensetype.CORPORATE)

            If ret = True Then

                Exit Sub

            End If

            ' If gFormController is Nothing, no prompt is shown and the close goes ahead.
            If ((gFormController IsNot Nothing) AndAlso (Not lbExitButton)) Then
                If gFormController.CurrentFrame = ActivationWizardHandler.Frame.Finish Then
                    lbExitButton = True
                    e.Cancel = False
                Else
                    ' Answering No sets e.Cancel, which cancels the close; answering Yes applies
                    ' the same SerialKey/Activation reset as the exit button.
                    If MsgBox(GetString("NO_PACK_ACTIVATED"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, GetString(1026)) = MsgBoxResult.Yes Then
                        If (gFormController.CurrentFrame() = ActivationWizardHandler.Frame.SerialKey) AndAlso (_licenseObj.ActionPending = "Activation") Then
                            _licenseObj.RequestCode = "NA"
                            _licenseObj.ActionPending = "NA"
                        End If
                        lbExitButton = True
                        e.Cancel = False
                    Else
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        e.Cancel = True
                    End If
                End If
            End If
            ' Reloads for every non-corporate close attempt, including one the user just
            ' cancelled; after the exit button path this is a second reload.
            _licenseObj.ReloadLicenceData()
        Catch ex As Exception
            LogException(ex, "ActivationWizard.ActivationWizard_Closing")
        End Try
    End Sub
    ''' <summary>
    ''' Only the essential pack, matched by its name in LicenseUtils.gsEssentialPackName, is handled
    ''' here: selecting it forces its check mark on, or enables Next if it is already checked. With
    ''' no selection, Items(-1) throws and the exception is only logged.
    ''' </summary>
    Private Sub clbPackList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbPackList.SelectedIndexChanged
        Dim sEssentialPackName As String

        Try
            sEssentialPackName = ""

            sEssentialPackName = REnginePermitManager.LicenseUtils.gsEssentialPackName

            ' StrComp returns 0 when the item text equals the pack name.
            If StrComp(clbPackList.Items(clbPackList.SelectedIndex), sEssentialPackName) = 0 Then
                If clbPackList.GetItemChecked(clbPackList.SelectedIndex) = False Then
                    clbPackList.SetItemChecked(clbPackList.SelectedIndex, True)
                Else
                    btnNext2.Enabled = True
                End If
            End If
        Catch ex As Exception
            LogException(ex, "ActivationWizard.clbPackList_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            hlpEditor.SetShowHelp(Me, True)
            hlpEditor.SetHelpKeyword(Me, HELP_PAGE)

            Help.ShowHelp(Me, hlpEditor.HelpNamespace, HelpNavigator.Topic, HELP_PAGE)
        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnHelp_Click")
        End Try
    End Sub

    Private Sub clbPackList_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbPackList.LostFocus
        Dim iCorePackIndex As Integer
        Dim sCorepackName As String
        Try
            ' The same index is used for PackList and for clbPackList items, so the list items are
            ' expected to be in PackList order.
            iCorePackIndex = REnginePermitManager.LicenseUtils.LicenceObj.GetEssentialPackIndex
            sCorepackName = REnginePermitManager.LicenseUtils.LicenceObj.PackList(iCorePackIndex).PackName
            If StrComp(clbPackList.Items(iCorePackIndex), sCorepackName) = 0 Then
                ' If focus leaves while the essential pack is unchecked, the user is told it is
                ' needed and it is checked again; otherwise Next is enabled.
                If clbPackList.GetItemChecked(iCorePackIndex) = False Then
                    MsgBox(GetString("YouNeedToSelect") + " " + sCorepackName + GetString("ForActivation"), vbInformation, REnginePermitManager.LicenseUtils.LicenceObj.AppName)
                    clbPackList.SetItemChecked(iCorePackIndex, True)
                Else
                    btnNext2.Enabled = True
                End If
            End If

        Catch ex As Exception
            LogException(ex, "ActivationWizard.clbPackList_LostFocus")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first item matching either of two fixed captions; the second
    ''' caption also sets prmIsMiniPack through ByRef. When no item matches, the function returns
    ''' the default 0, the same value as a match at index 0.
    ''' </summary>
    Private Function GetCorePackIndex(Optional ByRef prmIsMiniPack As Boolean = False) As Integer

        Dim i As Integer
        Try

            For i = 0 To clbPackList.Items.Count - 1
                If clbPackList.Items(i) = "Raptivity Software (Required) with included Essential Pack" Then
                    GetCorePackIndex = i
                    Exit For
                End If
                If clbPackList.Items(i) = "Raptivity Zest Software" Then
                    prmIsMiniPack = True
                    GetCorePackIndex = i
                    Exit For
                End If
            Next i

        Catch ex As Exception
            LogException(ex, "ActivationWizard.GetCorePackIndex")
        End Try

    End Function

    Private Sub tbRequest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRequest.Click
        ' Clicking the request box selects all of its text.
        tbRequest.SelectAll()
    End Sub

    Private Sub AssignTextToControls()
        Try

            ' Fixed English captions; only the support link text comes from GetString.
            lblWelcome.Text = "Select the pack(s) that you wish to activate:"
            Label8.Text = "Congratulations! You have successfully activated your copy of " + _licenseObj.AppName + " and selected components."
            Label4.Text = "Pack(s) Activation"

            linkSupport.Text = GetString("support_email_id")


        Catch ex As Exception
            LogException(ex, "ActivationWizard.AssignTextToControls")
        End Try
    End Sub

    Private Sub HideHelp()
        Try
            'find help window
            Dim HelpHandle As New IntPtr(0)
            ' The window is found by title alone, so whichever top-level window is titled exactly
            ' "Help" is the one sent the close message.
            HelpHandle = FindWindow(vbNullString, "Help")
            SendMessage(HelpHandle, &H10, IntPtr.Zero, IntPtr.Zero) 'close help (WM_CLOSE)
        Catch ex As Exception
            LogException(ex, "ActivationWizard.showHideHelp")
        End Try
    End Sub

    Private Sub pic_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_close.Click
        Try
            ' Confirmation is left to ActivationWizard_Closing, which Me.Close raises.
            Me.Close()
        Catch ex As Exception
            LogException(ex, "ActivationWizard.pic_close_Click")
        End Try
    End Sub

    Private Sub btnBack2_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack2.EnabledChanged
        Try
            ' Colors are read from resources again on each change. The text stays white in both
            ' states because btnBack2_Paint draws the caption in ForeColor.
            Dim btnBGColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonColor)
            Dim btnDisableBGColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonColorDisable)
            If sender.enabled = False Then
                btnBack2.ForeColor = Drawing.Color.White
                btnBack2.BackColor = btnDisableBGColor
            Else
                btnBack2.ForeColor = Drawing.Color.White
                btnBack2.BackColor = btnBGColor
            End If
        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnBack2_EnabledChanged")
        End Try
    End Sub

    Private Sub btnBack2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles btnBack2.Paint

        Try
            ' Text is emptied so the button's own painting shows no caption; "Back" is then drawn
            ' centered in ForeColor over the client area, which keeps it white even when the
            ' button is disabled.
            Dim btn As System.Windows.Forms.Button = sender
            Dim br = New System.Drawing.SolidBrush(btn.ForeColor)
            Dim sf = New System.Drawing.StringFormat
            sf.Alignment = System.Drawing.StringAlignment.Center
            sf.LineAlignment = System.Drawing.StringAlignment.Center
            btnBack2.Text = String.Empty
            e.Graphics.DrawString("Back", btn.Font, br, btn.ClientRectangle, sf)
            br.Dispose()
            sf.Dispose()
        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnBack2_Paint")
        End Try

    End Sub

    Private Sub btnNext2_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext2.EnabledChanged
        Try
            ' Same recoloring as btnBack2_EnabledChanged, applied to Next.
            Dim btnBGColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonColor)
            Dim btnDisableBGColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonColorDisable)
            If sender.enabled = False Then
                btnNext2.ForeColor = Drawing.Color.White
                btnNext2.BackColor = btnDisableBGColor
            Else
                btnNext2.ForeColor = Drawing.Color.White
                btnNext2.BackColor = btnBGColor
            End If
        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnBack2_EnabledChanged")
        End Try
    End Sub

    Private Sub btnNext2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles btnNext2.Paint

        Try
            ' Same caption drawing as btnBack2_Paint, with "Next".
            Dim btn As System.Windows.Forms.Button = sender
            Dim br = New System.Drawing.SolidBrush(btn.ForeColor)
            Dim sf = New System.Drawing.StringFormat
            sf.Alignment = System.Drawing.StringAlignment.Center
            sf.LineAlignment = System.Drawing.StringAlignment.Center
            btnNext2.Text = String.Empty
            e.Graphics.DrawString("Next", btn.Font, br, btn.ClientRectangle, sf)
            br.Dispose()
            sf.Dispose()
        Catch ex As Exception
            LogException(ex, "ActivationWizard.btnBack2_Paint")
        End Try

    End Sub


    ''' <summary>
    ''' Drag state for moving the borderless form by its background, title panel or title label.
    ''' </summary>
    Private _mouseDown As Boolean = False
    Private _xDifference As Integer
    Private _yDifference As Integer

    Private Sub ActivationWizard_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown, pnlTitlebg.MouseDown, lblTitle.MouseDown
        ' Stores the cursor's offset from the form's corner: form at (100,100) and cursor pressed
        ' at (150,110) give an offset of (50,10).
        _xDifference = MousePosition.X - Me.Location.X
        _yDifference = MousePosition.Y - Me.Location.Y
        _mouseDown = True
    End Sub

    Private Sub ActivationWizard_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove, pnlTitlebg.MouseMove, lblTitle.MouseMove
        If _mouseDown = True Then
            ' Keeps that offset while dragging: with the cursor at (200,140) the form moves to
            ' (150,130).
            Me.Location = ((New Point(MousePosition.X - _xDifference, MousePosition.Y - _yDifference)))
        End If
    End Sub

    Private Sub ActivationWizard_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp, pnlTitlebg.MouseUp, lblTitle.MouseUp
        _mouseDown = False
    End Sub


    ''' <summary>
    ''' Win32 imports used by HideHelp; Auto picks the string character set for the platform.
    ''' </summary>
    Private Declare Auto Function FindWindow Lib "user32.dll" _
    (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

    Private Declare Auto Function SendMessage Lib "user32.dll" _
    (ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

End Class
