' Shows the notice that appears when the evaluation has expired, and lets the user close it or
' open the purchase link. On load it reads the shared license object from LicenseUtils and picks
' message texts from the key and essential-pack state. It then sets the window icon and applies
' skin colours from resources. The three mouse handlers share two offset fields and a flag so the
' user can drag the form by its body.
#Region " Imports "

Imports REnginePathManager

#End Region

Public Class frmLicenseNotification

#Region " Class Variables "

    ''' <summary>
    ''' License object
    ''' </summary>
    ''' <remarks></remarks>
    Private _licenseObj As REnginePermitManager.License


#End Region

#Region " Constants "

    ''' <summary>
    ''' Prefixed to the method name in every logged exception location.
    ''' </summary>
    Private Const CLASSNAME As String = "frmLicenseNotification.vb"

#End Region

#Region " Form Events "

#Region " On Form Load "

    ''' <summary>
    ''' All setup runs inside one Try, so a failure at any step skips every later step and is only
    ''' logged. For example, a missing icon file leaves the skin colours at their designer defaults.
    ''' </summary>
    Private Sub frmLicenseNotification_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim index As Integer = 0
        Try
            _licenseObj = REnginePermitManager.LicenseUtils.LicenceObj
            lblClick.Text = REnginePermitManager.LicenseUtils.GetString("Click")
            lblTitle.Text = REnginePermitManager.LicenseUtils.GetString("EVALUATION_EXPIRED")
            ' Position of the essential pack in PackList; both tests in the ElseIf read that
            ' entry.
            index = _licenseObj.GetEssentialPackIndex
            ' A blocked key is checked first and wins over any pack state. Integer.Parse on
            ' ExtendedDays throws on non-numeric text, which jumps to the Catch.
            If Not _licenseObj.IsKeyEnabled Then
                lblMessage.Text = REnginePermitManager.LicenseUtils.GetString("KEY_BLOCKED")
                lblAfterLinkLabel.Text = REnginePermitManager.LicenseUtils.GetString("ToKnowMore")
                ' Moves the message to 130 pixels from the left edge only in the blocked-key case.
                lblMessage.Left = 130
            ElseIf (Integer.Parse(_licenseObj.PackList(index).ExtendedDays) <= 0 _
                     And _licenseObj.PackList(index).ExtendedMode) Then

                lblMessage.Text = REnginePermitManager.LicenseUtils.GetString("Extended_over")
                lblAfterLinkLabel.Text = REnginePermitManager.LicenseUtils.GetString("ToRenew")

            Else

                lblMessage.Text = REnginePermitManager.LicenseUtils.GetString("Extended_over")
                lblAfterLinkLabel.Text = REnginePermitManager.LicenseUtils.GetString("ToRenew")

            End If

            ' The icon file is named after the application and looked up in its install folder, so
            ' install path X and name Y give X\Y.ico.
            Dim iconPath As String = _licenseObj.INIManager.ApplicationInstallPath
            Dim iconName As String = _licenseObj.INIManager.ApplicationName & ".ico"
            Me.Icon = New Icon(System.IO.Path.Combine(iconPath, iconName))

            ' Resource colours are stored as HTML colour strings and converted with
            ' ColorTranslator.FromHtml.
            MyBase.BackColor = Drawing.ColorTranslator.FromHtml(My.Resources.FormBackColor)

            pnlMain.BackColor = Color.White
            picTitle.Image = My.Resources.publish_screen_topbar
            '--------Apply Skins--------
            Dim buttonColor As Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonColor)
            ' The border uses the same colour as the button so it does not stand out, and hover
            ' and press share one highlight colour.
            Dim mouseOverColor As Color = Drawing.ColorTranslator.FromHtml(My.Resources.FormButtonMouseOverColor)

            cmdClose.BackColor = buttonColor
            cmdClose.FlatAppearance.BorderColor = buttonColor
            cmdClose.FlatAppearance.MouseDownBackColor = mouseOverColor
            cmdClose.FlatAppearance.MouseOverBackColor = mouseOverColor
            cmdClose.BackgroundImage = My.Resources.Final_Button_gradient
            cmdClose.BackgroundImageLayout = ImageLayout.Stretch

            CmdVisit.BackColor = buttonColor
            CmdVisit.FlatAppearance.BorderColor = buttonColor
            CmdVisit.FlatAppearance.MouseDownBackColor = mouseOverColor
            CmdVisit.FlatAppearance.MouseOverBackColor = mouseOverColor
            CmdVisit.BackgroundImage = My.Resources.Final_Button_gradient
            CmdVisit.BackgroundImageLayout = ImageLayout.Stretch

        Catch ex As Exception
            Utils.LogException(ex, CLASSNAME & ".frmLicenseNotification_Load")
        End Try
    End Sub

#End Region

#Region " On Form Close "

    ''' <summary>
    ''' Also wired to the picClose image, so both controls close the form.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click, picClose.Click
        Me.Close()
    End Sub

#End Region

#Region " On Buy Now Click "

    Private Sub CmdVisit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdVisit.Click
        Try
            ' The link text comes from Utils.GetString, not LicenseUtils. Process.Start hands it
            ' to the system's default handler.
            System.Diagnostics.Process.Start(Utils.GetString("Buy_link"))
        Catch ex As Exception
            Utils.LogException(ex, CLASSNAME & ".CmdVisit_Click")
        End Try
    End Sub

    Private Sub lnlRapSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnlRapSite.Click
        Try
            ' Opens the same link as CmdVisit, but any failure here is swallowed without logging.
            System.Diagnostics.Process.Start(Utils.GetString("Buy_link"))
        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Screen-coordinate offset between the cursor and the form's top-left corner, captured when
    ''' the button is pressed.
    ''' </summary>
    Dim _xDifference, _yDifference As Integer
    Private _mouseDown As Boolean = False
    Private Sub frmLicenseNotification_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Cursor at 500,300 with the form at 450,250 gives offsets 50,50. Moving the cursor to
        ' 600,400 then places the form at 550,350.
        _xDifference = Windows.Forms.Control.MousePosition.X - Me.Location.X
        _yDifference = Windows.Forms.Control.MousePosition.Y - Me.Location.Y
        _mouseDown = True

    End Sub

    Private Sub frmLicenseNotification_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' The form follows the cursor only while the button is held.
        If _mouseDown Then
            Me.Location = New Point(Windows.Forms.Control.MousePosition.X - _xDifference, _
                Windows.Forms.Control.MousePosition.Y - _yDifference)
        End If
    End Sub

    Private Sub frmLicenseNotification_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        ' Clearing the flag stops later mouse moves from repositioning the form.
        _mouseDown = False
    End Sub
End Class
