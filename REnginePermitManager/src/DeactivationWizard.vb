' Runs a borderless wizard form that takes the user through deactivating license packs. Frame
' navigation is handed to a DeactivationWizardHandler created on Load, and the Back and Next
' enabled states are read back from it after each move. The constructor sets the icon, the title
' and the corporate-mode flag from the shared License object, and Load applies resource colours
' and wires F1 help. Every exit path (Exit button, Escape, close picture, window close) ends in
' the Closing handler. Outside corporate mode, that handler asks for confirmation before the
' Finish frame, clears a pending "Deactivation" request if the user leaves from the
' request/response frame, and reloads the license data. Title-bar dragging uses three mouse
' handlers that share offset fields, and Back and Next draw their own captions and are recoloured
' when their enabled state changes.
Imports REnginePermitManager.REnginePermitManager

Public Class DeactivationWizard


    Private Const CLASSNAME As String = "DeactivationWizard"
    ''' <summary>
    ''' Help topic opened inside the help file by both the F1 key handler and btnHelp_Click.
    ''' </summary>
    Private Const HELP_PAGE As String = "Deactivation.htm"
    ''' <summary>
    ''' Created only in DeactivationWizard_Load, so it is Nothing until Load has run; the Closing
    ''' handler checks for that, while the button handlers assume it is set.
    ''' </summary>
    Private gFormController As DeactivationWizardHandler
    ''' <summary>
    ''' Set to True once leaving has been confirmed or the Finish frame reached, so that the Closing
    ''' handler does not ask a second time when btnExit2_Click calls Close.
    ''' </summary>
    Private lbExitButton As Boolean
    ''' <summary>
    ''' Shared license state taken from LicenseUtils when the form is constructed; this form reads
    ''' it, resets its RequestCode and ActionPending, and reloads it on exit.
    ''' </summary>
    Private _licenseObj As License = LicenseUtils.LicenceObj

    Private Declare Auto Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Shared, so the value set by the most recently constructed instance applies to every
    ''' instance; it decides whether exiting asks for confirmation at all.
    ''' </summary>
    Private Shared gbIsCorporateEdition As Boolean = False

#Region "Mouse drag Variables"
    ''' <summary>
    ''' Drag state: the offsets are the distance from the form's top-left corner to the cursor,
    ''' captured on MouseDown and kept constant while moving.
    ''' </summary>
    Private _mouseDown As Boolean = False
    Private _xDifference As Integer
    Private _yDifference As Integer
#End Region

    ''' <summary>
    ''' All setup sits in one Try, so a failure part way through (for example a missing icon file)
    ''' is logged and the remaining steps are skipped, including the title text and the corporate
    ''' check.
    ''' </summary>
    Sub New()
        Try
            Me.InitializeComponent()
            '' Assign texts to the controls at beginning of wizard
            Me.AssignTextToControls()
            Dim strPath As String = _licenseObj.INIManager.ApplicationInstallPath
            Dim strIconName As String = _licenseObj.INIManager.ApplicationName & ".ico"
            ' The icon file is "<ApplicationName>.ico" in the install folder; with ApplicationName
            ' "App" and install path "C:\Prog" it loads C:\Prog\App.ico.
            Me.Icon = New System.Drawing.Icon(System.IO.Path.Combine(strPath, strIconName))
            ' The skin manager is given the Trial skin folder and the Deactivation.xml path under
            ' the install folder; the local reference is released straight afterwards.
            Dim skinsObj As New REngineSkinsManager.SkinManager(_licenseObj.INIManager.ApplicationName)
            skinsObj.SkinFolder = _licenseObj.INIManager.ApplicationInstallPath & "\skins\Trial\"
            skinsObj.SkinXmlPath = _licenseObj.INIManager.ApplicationInstallPath & "\skins\Trial\Deactivation.xml"
            skinsObj = Nothing
            Me.lblTitle.Text = _licenseObj.INIManager.ApplicationName & " Deactivation Wizard"

            '' To check for corporate license ''
            gbIsCorporateEdition = _licenseObj.CheckLicenseMode(License.Licensetype.CORPORATE)
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.New")
        End Try
    End Sub

    Private Sub DeactivationWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' These colour lookups sit outside the Try, so a resource value that ColorTranslator
        ' cannot parse escapes Load without being logged.
        Dim clrFormBackColor As Color = ColorTranslator.FromHtml(My.Resources.FormBackColor)
        Dim clrFormButtonBackColor As Color = ColorTranslator.FromHtml(My.Resources.FormButtonColor)
        Dim clrFormButtonBackColorDisabled As Color = ColorTranslator.FromHtml(My.Resources.FormButtonColorDisable)
        Dim clrFormButtonMouseOverColor As Color
        Dim clrFormtTitleColor As Color = ColorTranslator.FromHtml(My.Resources.FormTitleColor)
        clrFormButtonMouseOverColor = ColorTranslator.FromHtml(My.Resources.FormButtonMouseOverColor)


        Try
            ''Initializing the colors
            Me.BackColor = clrFormBackColor
            pnlTitlebg.BackColor = clrFormtTitleColor
            pnlTitlebg.BackgroundImage = My.Resources.publish_screen_topbar

            btnHelp.BackColor = clrFormButtonBackColor
            btnHelp.BackgroundImage = My.Resources.Final_Button_gradient
            btnHelp.FlatAppearance.MouseDownBackColor = clrFormButtonMouseOverColor
            btnHelp.FlatAppearance.MouseOverBackColor = clrFormButtonMouseOverColor

            btnViewLog.BackColor = clrFormButtonBackColor
            btnViewLog.BackgroundImage = My.Resources.Final_Button_gradient
            btnViewLog.FlatAppearance.MouseDownBackColor = clrFormButtonMouseOverColor
            btnViewLog.FlatAppearance.MouseOverBackColor = clrFormButtonMouseOverColor

            ' Back starts in the disabled colour; after that, btnBack2_EnabledChanged sets its
            ' colour whenever navigation changes its enabled state.
            btnBack2.BackColor = clrFormButtonBackColorDisabled
            btnBack2.BackgroundImage = My.Resources.Final_Button_gradient
            btnBack2.FlatAppearance.MouseDownBackColor = clrFormButtonMouseOverColor
            btnBack2.FlatAppearance.MouseOverBackColor = clrFormButtonMouseOverColor

            btnNext2.BackColor = clrFormButtonBackColor
            btnNext2.BackgroundImage = My.Resources.Final_Button_gradient
            btnNext2.FlatAppearance.MouseDownBackColor = clrFormButtonMouseOverColor
            btnNext2.FlatAppearance.MouseOverBackColor = clrFormButtonMouseOverColor

            btnExit2.BackColor = clrFormButtonBackColor
            btnExit2.BackgroundImage = My.Resources.Final_Button_gradient
            btnExit2.FlatAppearance.MouseDownBackColor = clrFormButtonMouseOverColor
            btnExit2.FlatAppearance.MouseOverBackColor = clrFormButtonMouseOverColor


            ' The link shows the same offline deactivation address that linkDeactivate_LinkClicked
            ' opens when clicked.
            Dim strDeactivationUrl As String = _licenseObj.INIManager.OfflineDeactivationUrl
            Me.linkDeactivate.Text = strDeactivationUrl
            ' Initialise globals
            Me.gFormController = New DeactivationWizardHandler(Me)
            ' Attached here rather than by Handles, so F1 help only works once Load has reached
            ' this line. DeactivationWizard_KeyDown receives the same key events first and marks
            ' Escape handled; KeyPreview lets the form see keys from child controls.
            AddHandler Me.KeyDown, AddressOf DeactivationWizard_HelpKeyDown
            ' The first pack is selected only when the list has items, because setting
            ' SelectedIndex to 0 on an empty list throws.
            If clbPackList.Items.Count <> 0 Then
                clbPackList.SelectedIndex = 0
            End If
            ' The path is joined by plain concatenation, so the folder returned must already end
            ' with a separator for the help file to be found.
            Me.hlpEditor.HelpNamespace = LicenseUtils.GetRaptivityPath & Utils.GetString("Help_File")
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.DeactivationWizard_Load")
        End Try


    End Sub

    ''' <summary>
    ''' Navigation comes first and the two enabled states are read afterwards, because the handler
    ''' derives them from the new frame; btnBack2_Click and txtSerialkey_KeyUp repeat the same
    ''' sequence.
    ''' </summary>
    Private Sub btnNext2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext2.Click
        Try
            Me.gFormController.NavigateToNextFrame()
            Me.btnNext2.Enabled = gFormController.IsNextButtonEnabled()
            Me.btnBack2.Enabled = gFormController.IsPreviousButtonEnabled()
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnNext2_Click")
        End Try
    End Sub
    Private Sub btnBack2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack2.Click
        Try
            Me.gFormController.NavigateToPreviousFrame()
            Me.btnNext2.Enabled = gFormController.IsNextButtonEnabled()
            Me.btnBack2.Enabled = gFormController.IsPreviousButtonEnabled()
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnBack2_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Also reached from the Escape key through both key handlers, which forward their own sender
    ''' and event arguments.
    ''' </summary>
    Private Sub btnExit2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit2.Click
        Try
            ' In corporate mode the form closes directly, and DeactivationWizard_Closing then
            ' resets a pending "Deactivation" action.
            If gbIsCorporateEdition Then
                Me.Close()
            Else
                ' Reset first so that if the user declines the prompt, the Closing handler still
                ' guards the next close attempt.
                Me.lbExitButton = False
                ' Reaching the Finish frame means deactivation completed, so the form closes
                ' without a prompt.
                If (Me.gFormController.CurrentFrame = DeactivationWizardHandler.Frame.Finish) Then
                    Me.lbExitButton = True
                    Me._licenseObj.ReloadLicenceData()
                    HideHelp()
                    Me.Close()

                Else
                    '' Else, user had not registered. Give a warning, If it
                    '' was warranted
                    If MsgBox(Utils.GetString("NO_DEACTIVATION_COMPLETED"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Utils.GetString(1026)) = MsgBoxResult.Yes Then
                        ' The pending request is cleared only when the user leaves from the
                        ' request/response frame and the pending action is "Deactivation"; both
                        ' fields go back to "NA", so no half-finished request stays recorded.
                        If Me.gFormController.CurrentFrame = DeactivationWizardHandler.Frame.ReqResponseHandler Then
                            If _licenseObj.ActionPending = "Deactivation" Then
                                _licenseObj.RequestCode = "NA"
                                _licenseObj.ActionPending = "NA"
                            End If
                        End If
                        ' Setting the flag before Close makes the Closing handler skip its prompt,
                        ' but that handler still calls ReloadLicenceData, so the data is reloaded
                        ' twice on this path.
                        Me.lbExitButton = True
                        Me._licenseObj.ReloadLicenceData()
                        HideHelp()
                        Me.Close()
                    Else
                        ' Declining clears DialogResult so the form stays open on the current
                        ' frame.
                        Me.DialogResult = Windows.Forms.DialogResult.None
                    End If
                End If
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnExit2_Click")
            ' Help is closed even when the exit logic fails, so the help window does not outlive a
            ' failed exit.
            HideHelp()
        End Try

    End Sub
    ''' <summary>
    ''' Opens the offline deactivation address with the shell's default handler, as
    ''' linkDeactivate_LinkClicked does; failures are only logged.
    ''' </summary>
    Private Sub linkActivate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try


            Dim oflnDctvURL As String = _licenseObj.INIManager.OfflineDeactivationUrl
            System.Diagnostics.Process.Start(oflnDctvURL)
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.linkActivate_LinkClicked")
        End Try
    End Sub

    ''' <summary>
    ''' Each of these three handlers opens a fixed web page in the default browser, and any failure
    ''' to start it is only logged.
    ''' </summary>
    Private Sub linksamples_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start("http://www.learningtool.example/Demo%20Courses/Interactivity%20Builder%20Sample%20Course/Content/All.htm")
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.linksamples_LinkClicked_1")
        End Try
    End Sub

    Private Sub linkNewsLetter_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start("http://learningtool.example/News%20And%20Events/news.htm")
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.linkNewsLetter_LinkClicked_1")
        End Try
    End Sub

    Private Sub linkWebinar_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start("http://learningtool.example/Webinar/webinar_registration.htm")
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.linkWebinar_LinkClicked_1")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a mailto request whose body uses %0A as URL-encoded line breaks and carries the
    ''' serial key, the version of the pack at GetEssentialPackIndex, each pack's name, version and
    ''' activation state, the OS name and the processor architecture.
    ''' </summary>
    Private Sub linkSupport_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkSupport.LinkClicked
        Try
            Dim intActivatedPackIndex As Integer = _licenseObj.GetEssentialPackIndex
            Dim strBodymsg As String = String.Empty
            Dim strSubjectText As String = "A Query to Belrivo Support"
            Dim strMailTo As String = "support@learningtool.example"
            Dim strWebAdd As String = String.Empty
            Dim strProgramFilesx86 As String = String.Empty
            Dim intCount As Integer


            strBodymsg = "Hello Support,%0A%0AI have a query/issue with Belrivo as mentioned below:" & "%0A%0A"
            strBodymsg &= "................................................................................" & "%0A%0A%0A"
            strBodymsg &= ".................PLEASE DO NOT DELETE THIS INFORMATION. WE WILL BE USING IT TO SERVE YOU BETTER.........................."
            strBodymsg &= "%0A%0ASerial Key: " & _licenseObj.SerialKey
            ' If GetEssentialPackIndex is outside PackList, this throws to the outer Catch and no
            ' mail is opened.
            strBodymsg &= "%0ABelrivo version : " & _licenseObj.PackList(intActivatedPackIndex).PackVersion
            strBodymsg &= "%0A%0APacks Installed: "
            ' Packs are numbered from 1: with two packs the body lists "1. …" and "2. …".
            For intCount = 0 To _licenseObj.PackList.Count - 1
                strBodymsg = strBodymsg & "%0A" & (intCount + 1) & ". " & _licenseObj.PackList(intCount).PackName & "  V: " & _licenseObj.PackList(intCount).PackVersion & "  Activated:  " & _licenseObj.PackList(intCount).Activated
            Next
            strBodymsg &= "%0A%0AOperating System : "
            strBodymsg &= "%0AOS FullName: " & My.Computer.Info.OSFullName
            Try
                ' The architecture text depends only on whether processor 0's Identifier contains
                ' "x86". The inner Try swallows any failure here, so the mail still opens without
                ' the architecture line.
                Using nRegistryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Hardware\Description\System\CentralProcessor\0")
                    If nRegistryKey.GetValue("Identifier").ToString().Contains("x86") = True Then
                        strBodymsg &= "%0AOS Architecture: 32 bit Machine%0A%0A"
                    Else
                        strBodymsg &= "%0AOS Architecture: 64 bit Machine%0A%0A"
                    End If
                End Using

            Catch ex As Exception
            End Try
            Try
                ' If no mail handler can be started, the fallback launches Internet Explorer from
                ' the PROGRAMFILES folder with the contact page; a failure there reaches the outer
                ' Catch and is logged.
                System.Diagnostics.Process.Start("mailto:" & strMailTo & "?subject=" & strSubjectText & "&body=" & strBodymsg)
            Catch exMain As Exception
                strWebAdd = "http://www.learningtool.example/contact"
                strProgramFilesx86 = Environ("PROGRAMFILES")
                Shell("" & strProgramFilesx86 & "\Internet Explorer\iexplore.exe " & strWebAdd, AppWinStyle.NormalFocus)
            End Try
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.linkSupport_LinkClicked")
        End Try
    End Sub
    ''' <summary>
    ''' DeactivationWizard_Load also assigns HelpNamespace, so a value set through this method
    ''' before Load is overwritten.
    ''' </summary>
    Public Sub SetHelpFileNamespace(ByVal filename As String)
        hlpEditor.HelpNamespace = filename
    End Sub

    ''' <summary>
    ''' F1 shows the same help topic as btnHelp_Click.
    ''' </summary>
    Private Sub DeactivationWizard_HelpKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyValue = Keys.F1 Then
                Me.hlpEditor.SetShowHelp(Me, True)
                Me.hlpEditor.SetHelpKeyword(Me, HELP_PAGE)
                Help.ShowHelp(Me, Me.hlpEditor.HelpNamespace, HelpNavigator.Topic, HELP_PAGE)
            End If
            ' The Handled check keeps a single Escape press from running the exit logic, and its
            ' prompt, twice.
            If e.KeyCode = Keys.Escape AndAlso Not e.Handled Then
                btnExit2_Click(sender, e)
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.DeactivationWizard_HelpKeyDown")
        End Try

    End Sub

    Private Sub btnViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLog.Click
        Try
            ' Opens License_ViewLog.txt under CommonApplicationData\<AppName> with its associated
            ' program; a missing file raises an exception, which is only logged.
            System.Diagnostics.Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\" + Me._licenseObj.AppName + "\License_ViewLog.txt")
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnViewLog_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Enter advances the wizard the same way as the Next button, whatever the button's current
    ''' enabled state; KeyUp means it fires when the key is released.
    ''' </summary>
    Private Sub txtSerialkey_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSerialkey.KeyUp
        Try
            If e.KeyValue = Keys.Enter Then
                Me.gFormController.NavigateToNextFrame()
                Me.btnNext2.Enabled = gFormController.IsNextButtonEnabled()
                Me.btnBack2.Enabled = gFormController.IsPreviousButtonEnabled()
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.txtSerialkey_KeyUp")
        End Try
    End Sub

    ''' <summary>
    ''' Runs for every way the form closes, so it is the single place where leaving is confirmed or
    ''' cancelled.
    ''' </summary>
    Private Sub DeactivationWizard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' In corporate mode only ActionPending is reset; RequestCode is left as it is and
            ' there is no prompt.
            If gbIsCorporateEdition Then
                If _licenseObj.ActionPending = "Deactivation" Then
                    _licenseObj.ActionPending = "NA"
                End If

            Else
                '' User hasn't deactivated any pack. Give Warning
                If Me.gFormController IsNot Nothing AndAlso Not Me.lbExitButton Then
                    If Me.gFormController.CurrentFrame = DeactivationWizardHandler.Frame.Finish Then
                        Me.lbExitButton = True
                        e.Cancel = False
                    Else
                        If MsgBox(Utils.GetString("NO_PACK_DEACTIVATED"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Utils.GetString(1026)) = MsgBoxResult.Yes Then
                            If Me.gFormController.CurrentFrame = DeactivationWizardHandler.Frame.ReqResponseHandler Then
                                If _licenseObj.ActionPending = "Deactivation" Then
                                    _licenseObj.RequestCode = "NA"
                                    _licenseObj.ActionPending = "NA"
                                End If
                            End If
                            Me.lbExitButton = True
                            e.Cancel = False
                        Else
                            Me.DialogResult = Windows.Forms.DialogResult.None
                            ' Cancelling the close keeps the form open, and the flag stays False
                            ' so the next attempt asks again.
                            e.Cancel = True
                        End If
                    End If

                End If
                ' Outside corporate mode the license data is reloaded on every pass through here,
                ' including when the close was just cancelled.
                Me._licenseObj.ReloadLicenceData()
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.DeactivationWizard_Closing")
        End Try
    End Sub
    Private Sub linkDeactivate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkDeactivate.LinkClicked
        Try
            Dim oflnDctvURL As String = _licenseObj.INIManager.OfflineDeactivationUrl

            System.Diagnostics.Process.Start(oflnDctvURL)

        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.linkDeactivate_LinkClicked")
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Me.hlpEditor.SetShowHelp(Me, True)
            Me.hlpEditor.SetHelpKeyword(Me, HELP_PAGE)
            Help.ShowHelp(Me, Me.hlpEditor.HelpNamespace, HelpNavigator.Topic, HELP_PAGE)
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnHelp_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Selects the whole request text on click so it can be copied in one step.
    ''' </summary>
    Private Sub tbRequest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRequest.Click
        tbRequest.SelectAll()
    End Sub

    ''' <summary>
    ''' Called from the constructor; _licenseObj is already set by its field initializer, so AppName
    ''' is available for the completion message.
    ''' </summary>
    Private Sub AssignTextToControls()
        Me.lblWelcome.Text = "Select the pack(s) that you wish to deactivate:"
        Me.Label8.Text = "Congratulations! You have successfully deactivated your copy of " & _licenseObj.AppName & " and selected components."
        Me.Label4.Text = "Pack(s) Deactivation"
        Me.linkSupport.Text = Utils.GetString("support_email_id")
    End Sub

    Private Sub HideHelp()
        Try
            ' If no window titled "Help" exists, FindWindow returns a zero handle and the close
            ' message reaches no window.
            Dim myWndHelpHandle As New IntPtr(0)
            Dim ZeroPtr As New IntPtr(0)
            ' FindWindow with no class name matches the first top-level window whose title is
            ' exactly "Help", whichever process owns it. &H10 is WM_CLOSE.
            myWndHelpHandle = FindWindow(Nothing, "Help")
            SendMessage(myWndHelpHandle, &H10, ZeroPtr, ZeroPtr) ' WM_CLOSE
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.showHideHelp")
        End Try
    End Sub

#Region "For second level pop up"
    ''' <summary>
    ''' Close still goes through DeactivationWizard_Closing, so this path gets the same confirmation
    ''' as the Exit button.
    ''' </summary>
    Private Sub pic_close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_close.Click
        Try
            Me.Close()
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.pic_close_Click")
        End Try
    End Sub
#End Region
    Private Sub btnBack2_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack2.EnabledChanged
        Try

            ' Colours are read from resources again on every change; the text stays white in both
            ' states, and only the background differs.
            Dim myBackDisable As Color = ColorTranslator.FromHtml(My.Resources.FormButtonColorDisable)
            Dim myBackEnable As Color = ColorTranslator.FromHtml(My.Resources.FormButtonColor)
            ' sender is read through late binding; it is btnBack2 itself, because only that
            ' button's event is handled here.
            If sender.enabled = False Then
                Me.btnBack2.ForeColor = Color.White
                Me.btnBack2.BackColor = myBackDisable
            Else
                Me.btnBack2.ForeColor = Color.White
                Me.btnBack2.BackColor = myBackEnable
            End If

        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnBack2_EnabledChanged")
        End Try
    End Sub


    Private Sub btnBack2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles btnBack2.Paint

        Try
            ' The button's Text is blanked so that only the centred "Back" drawn here appears. The
            ' brush and string format are created on each paint, so they are disposed at the end.
            Dim senderButton As Button = CType(sender, Button)
            Dim senderButtonBrush As New SolidBrush(senderButton.ForeColor)
            Dim senderButtonStringFormat As New StringFormat()
            senderButtonStringFormat.Alignment = StringAlignment.Center
            senderButtonStringFormat.LineAlignment = StringAlignment.Center
            Me.btnBack2.Text = String.Empty
            e.Graphics.DrawString("Back", senderButton.Font, senderButtonBrush, senderButton.ClientRectangle, senderButtonStringFormat)
            senderButtonBrush.Dispose()
            senderButtonStringFormat.Dispose()
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnBack2_Paint")
        End Try
    End Sub

    ''' <summary>
    ''' Same recolouring as btnBack2_EnabledChanged, applied to the Next button.
    ''' </summary>
    Private Sub btnNext2_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext2.EnabledChanged

        Try
            Dim clrFormButtonEnable As Color = ColorTranslator.FromHtml(My.Resources.FormButtonColor)
            Dim clrFormButtonDisable As Color = ColorTranslator.FromHtml(My.Resources.FormButtonColorDisable)
            If sender.enabled = False Then
                Me.btnNext2.ForeColor = Color.White
                Me.btnNext2.BackColor = clrFormButtonDisable
            Else
                Me.btnNext2.ForeColor = Color.White
                Me.btnNext2.BackColor = clrFormButtonEnable
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnBack2_EnabledChanged")
        End Try

    End Sub


    Private Sub btnNext2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles btnNext2.Paint
        Try
            ' Draws the fixed caption "Next" centred in the button's ForeColor, after blanking
            ' Text so that only this caption shows.
            Dim senderButton As Button = CType(sender, Button)
            Dim senderButtonBrush As New SolidBrush(senderButton.ForeColor)
            Dim senderButtonStringFormat As New StringFormat()
            senderButtonStringFormat.Alignment = StringAlignment.Center
            senderButtonStringFormat.LineAlignment = StringAlignment.Center
            Me.btnNext2.Text = String.Empty
            e.Graphics.DrawString("Next", senderButton.Font, senderButtonBrush, senderButton.ClientRectangle, senderButtonStringFormat)
            senderButtonBrush.Dispose()
            senderButtonStringFormat.Dispose()
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.btnBack2_Paint")
        End Try
    End Sub
    Private Sub DeactivationWizard_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, lblTitle.MouseDown, pnlTitlebg.MouseDown
        ' Offset between the cursor and the form's top-left corner, in screen coordinates: a
        ' cursor at (500,300) over a form at (450,280) stores (50,20).
        _xDifference = MousePosition.X - Me.Location.X
        _yDifference = MousePosition.Y - Me.Location.Y
        _mouseDown = True
    End Sub

    Private Sub DeactivationWizard_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, lblTitle.MouseMove, pnlTitlebg.MouseMove
        If _mouseDown Then
            ' Keeps the stored offset: moving the cursor to (520,310) places the form at
            ' (470,290).
            Me.Location = New Point(MousePosition.X - _xDifference, MousePosition.Y - _yDifference)
        End If
    End Sub

    Private Sub DeactivationWizard_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp, lblTitle.MouseUp, pnlTitlebg.MouseUp
        ' Ends the drag, so later mouse moves no longer move the form.
        _mouseDown = False
    End Sub

#Region "Handle Esc key in Form of First level pop up"
    Private Sub DeactivationWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape runs the same exit logic as the Exit button, prompt included, and is then
            ' marked handled.
            If e.KeyCode = Keys.Escape Then
                btnExit2_Click(sender, e)
                e.Handled = True
            End If
        Catch ex As Exception
            Utils.LogException(ex, "DeactivationWizard.DeactivationWizard_KeyDown")
        End Try
    End Sub
#End Region

End Class
