<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeactivationWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlMainDActive As System.Windows.Forms.Panel
    Friend WithEvents pic_close As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlTitlebg As System.Windows.Forms.Panel
    Friend WithEvents btnNext2 As System.Windows.Forms.Button
    Friend WithEvents btnExit2 As System.Windows.Forms.Button
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents btnBack2 As System.Windows.Forms.Button
    Friend WithEvents grpPackSelect As System.Windows.Forms.Panel
    Friend WithEvents grpReqResHandler As System.Windows.Forms.Panel
    Friend WithEvents grpSerialKey As System.Windows.Forms.Panel
    Friend WithEvents grpFinishPage As System.Windows.Forms.Panel
    Friend WithEvents clbPackList As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tbResponse As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tbRequest As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents linkSupport As System.Windows.Forms.LinkLabel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents lblStepInfo As System.Windows.Forms.Label
    Friend WithEvents txtSerialkey As System.Windows.Forms.TextBox
    Friend WithEvents LblPacksInfo As System.Windows.Forms.Label
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnViewLog As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbOnline As System.Windows.Forms.RadioButton
    Friend WithEvents rbOffline As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents linkDeactivate As System.Windows.Forms.LinkLabel
    Friend WithEvents hlpEditor As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeactivationWizard))
        Me.btnNext2 = New System.Windows.Forms.Button
        Me.btnExit2 = New System.Windows.Forms.Button
        Me.lblWelcome = New System.Windows.Forms.Label
        Me.btnBack2 = New System.Windows.Forms.Button
        Me.grpPackSelect = New System.Windows.Forms.Panel
        Me.clbPackList = New System.Windows.Forms.CheckedListBox
        Me.grpFinishPage = New System.Windows.Forms.Panel
        Me.LblPacksInfo = New System.Windows.Forms.Label
        Me.linkSupport = New System.Windows.Forms.LinkLabel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.grpReqResHandler = New System.Windows.Forms.Panel
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.linkDeactivate = New System.Windows.Forms.LinkLabel
        Me.tbResponse = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.tbRequest = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.grpSerialKey = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.rbOnline = New System.Windows.Forms.RadioButton
        Me.rbOffline = New System.Windows.Forms.RadioButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSerialkey = New System.Windows.Forms.TextBox
        Me.lblStepInfo = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnViewLog = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.hlpEditor = New System.Windows.Forms.HelpProvider
        Me.pnlMainDActive = New System.Windows.Forms.Panel
        Me.pic_close = New System.Windows.Forms.PictureBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.pnlTitlebg = New System.Windows.Forms.Panel
        Me.grpPackSelect.SuspendLayout()
        Me.grpFinishPage.SuspendLayout()
        Me.grpReqResHandler.SuspendLayout()
        Me.grpSerialKey.SuspendLayout()
        Me.pnlMainDActive.SuspendLayout()
        CType(Me.pic_close, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitlebg.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnNext2
        '
        Me.btnNext2.BackColor = System.Drawing.Color.White
        Me.btnNext2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnNext2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNext2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext2.ForeColor = System.Drawing.Color.White
        Me.btnNext2.Location = New System.Drawing.Point(329, 416)
        Me.btnNext2.Name = "btnNext2"
        Me.btnNext2.Size = New System.Drawing.Size(72, 30)
        Me.btnNext2.TabIndex = 0
        Me.btnNext2.Text = "&Next"
        Me.btnNext2.UseVisualStyleBackColor = False
        '
        'btnExit2
        '
        Me.btnExit2.BackColor = System.Drawing.Color.White
        Me.btnExit2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnExit2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExit2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit2.ForeColor = System.Drawing.Color.White
        Me.btnExit2.Location = New System.Drawing.Point(411, 416)
        Me.btnExit2.Name = "btnExit2"
        Me.btnExit2.Size = New System.Drawing.Size(72, 30)
        Me.btnExit2.TabIndex = 10
        Me.btnExit2.Text = "E&xit"
        Me.btnExit2.UseVisualStyleBackColor = False
        '
        'lblWelcome
        '
        Me.lblWelcome.BackColor = System.Drawing.Color.Transparent
        Me.lblWelcome.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.ForeColor = System.Drawing.Color.Black
        Me.lblWelcome.Location = New System.Drawing.Point(15, 33)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(469, 40)
        Me.lblWelcome.TabIndex = 13
        '
        'btnBack2
        '
        Me.btnBack2.BackColor = System.Drawing.Color.White
        Me.btnBack2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnBack2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBack2.Enabled = False
        Me.btnBack2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack2.ForeColor = System.Drawing.Color.White
        Me.btnBack2.Location = New System.Drawing.Point(247, 416)
        Me.btnBack2.Name = "btnBack2"
        Me.btnBack2.Size = New System.Drawing.Size(72, 30)
        Me.btnBack2.TabIndex = 15
        Me.btnBack2.Text = "&Back"
        Me.btnBack2.UseVisualStyleBackColor = False
        '
        'grpPackSelect
        '
        Me.grpPackSelect.BackColor = System.Drawing.Color.Transparent
        Me.grpPackSelect.Controls.Add(Me.clbPackList)
        Me.grpPackSelect.Location = New System.Drawing.Point(0, 79)
        Me.grpPackSelect.Name = "grpPackSelect"
        Me.grpPackSelect.Size = New System.Drawing.Size(495, 328)
        Me.grpPackSelect.TabIndex = 21
        '
        'clbPackList
        '
        Me.clbPackList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.clbPackList.CheckOnClick = True
        Me.clbPackList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clbPackList.Location = New System.Drawing.Point(17, 0)
        Me.clbPackList.Name = "clbPackList"
        Me.clbPackList.Size = New System.Drawing.Size(469, 325)
        Me.clbPackList.TabIndex = 14
        '
        'grpFinishPage
        '
        Me.grpFinishPage.BackColor = System.Drawing.Color.Transparent
        Me.grpFinishPage.Controls.Add(Me.LblPacksInfo)
        Me.grpFinishPage.Controls.Add(Me.linkSupport)
        Me.grpFinishPage.Controls.Add(Me.Label8)
        Me.grpFinishPage.Controls.Add(Me.Label9)
        Me.grpFinishPage.Controls.Add(Me.Label10)
        Me.grpFinishPage.Location = New System.Drawing.Point(8, 79)
        Me.grpFinishPage.Name = "grpFinishPage"
        Me.grpFinishPage.Size = New System.Drawing.Size(495, 324)
        Me.grpFinishPage.TabIndex = 24
        '
        'LblPacksInfo
        '
        Me.LblPacksInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPacksInfo.Location = New System.Drawing.Point(18, 119)
        Me.LblPacksInfo.Name = "LblPacksInfo"
        Me.LblPacksInfo.Size = New System.Drawing.Size(424, 16)
        Me.LblPacksInfo.TabIndex = 7
        '
        'linkSupport
        '
        Me.linkSupport.BackColor = System.Drawing.Color.Transparent
        Me.linkSupport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkSupport.Location = New System.Drawing.Point(17, 95)
        Me.linkSupport.Name = "linkSupport"
        Me.linkSupport.Size = New System.Drawing.Size(142, 24)
        Me.linkSupport.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.linkSupport, "email here")
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(448, 32)
        Me.Label8.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(16, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(352, 16)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "If you have any queries or comments, email us at:"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 45)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(456, 24)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "To view the summary of your deactivation, click the 'View Log' button below. "
        '
        'grpReqResHandler
        '
        Me.grpReqResHandler.BackColor = System.Drawing.Color.Transparent
        Me.grpReqResHandler.Controls.Add(Me.Label14)
        Me.grpReqResHandler.Controls.Add(Me.Label16)
        Me.grpReqResHandler.Controls.Add(Me.Label11)
        Me.grpReqResHandler.Controls.Add(Me.Label15)
        Me.grpReqResHandler.Controls.Add(Me.Label17)
        Me.grpReqResHandler.Controls.Add(Me.linkDeactivate)
        Me.grpReqResHandler.Controls.Add(Me.tbResponse)
        Me.grpReqResHandler.Controls.Add(Me.Label12)
        Me.grpReqResHandler.Controls.Add(Me.tbRequest)
        Me.grpReqResHandler.Controls.Add(Me.Label13)
        Me.grpReqResHandler.Location = New System.Drawing.Point(0, 79)
        Me.grpReqResHandler.Name = "grpReqResHandler"
        Me.grpReqResHandler.Size = New System.Drawing.Size(495, 324)
        Me.grpReqResHandler.TabIndex = 22
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(29, 110)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(452, 16)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Key and enter it in the box below."
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(13, 90)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(496, 16)
        Me.Label16.TabIndex = 27
        Me.Label16.Text = "4. Next, use a CD-ROM or USB Flash drive to copy the Deactivation Response"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(13, 69)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(472, 16)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "3. The web page will guide you on how to get your Deactivation Response Key."
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(13, 25)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(464, 18)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "2. Next, use a computer with an Internet connection and launch"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(13, 4)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(296, 16)
        Me.Label17.TabIndex = 24
        Me.Label17.Text = "1. Copy and store the Deactivation Request Key "
        '
        'linkDeactivate
        '
        Me.linkDeactivate.BackColor = System.Drawing.Color.Transparent
        Me.linkDeactivate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkDeactivate.Location = New System.Drawing.Point(29, 46)
        Me.linkDeactivate.Name = "linkDeactivate"
        Me.linkDeactivate.Size = New System.Drawing.Size(456, 15)
        Me.linkDeactivate.TabIndex = 23
        Me.linkDeactivate.TabStop = True
        Me.linkDeactivate.Text = "DEACT URL"
        Me.ToolTip1.SetToolTip(Me.linkDeactivate, "Get your response key here")
        '
        'tbResponse
        '
        Me.tbResponse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbResponse.Location = New System.Drawing.Point(9, 265)
        Me.tbResponse.Multiline = True
        Me.tbResponse.Name = "tbResponse"
        Me.tbResponse.Size = New System.Drawing.Size(468, 55)
        Me.tbResponse.TabIndex = 15
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(13, 247)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(176, 20)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Deactivation Response Key:"
        '
        'tbRequest
        '
        Me.tbRequest.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbRequest.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRequest.Location = New System.Drawing.Point(11, 163)
        Me.tbRequest.Multiline = True
        Me.tbRequest.Name = "tbRequest"
        Me.tbRequest.ReadOnly = True
        Me.tbRequest.Size = New System.Drawing.Size(468, 70)
        Me.tbRequest.TabIndex = 13
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(13, 143)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(176, 20)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Deactivation Request Key :"
        '
        'grpSerialKey
        '
        Me.grpSerialKey.BackColor = System.Drawing.Color.Transparent
        Me.grpSerialKey.Controls.Add(Me.Label6)
        Me.grpSerialKey.Controls.Add(Me.Label1)
        Me.grpSerialKey.Controls.Add(Me.rbOnline)
        Me.grpSerialKey.Controls.Add(Me.rbOffline)
        Me.grpSerialKey.Controls.Add(Me.Label7)
        Me.grpSerialKey.Controls.Add(Me.Label2)
        Me.grpSerialKey.Controls.Add(Me.txtSerialkey)
        Me.grpSerialKey.Cursor = System.Windows.Forms.Cursors.Default
        Me.grpSerialKey.Location = New System.Drawing.Point(8, 79)
        Me.grpSerialKey.Name = "grpSerialKey"
        Me.grpSerialKey.Size = New System.Drawing.Size(495, 324)
        Me.grpSerialKey.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(32, 159)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(418, 32)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "(Select this option if you do not have direct internet access or if your firewall" & _
            " blocks access to our server)"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(336, 24)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "(Select this option if you have direct internet access)"
        '
        'rbOnline
        '
        Me.rbOnline.BackColor = System.Drawing.Color.Transparent
        Me.rbOnline.Checked = True
        Me.rbOnline.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbOnline.Location = New System.Drawing.Point(16, 96)
        Me.rbOnline.Name = "rbOnline"
        Me.rbOnline.Size = New System.Drawing.Size(304, 24)
        Me.rbOnline.TabIndex = 33
        Me.rbOnline.TabStop = True
        Me.rbOnline.Text = "Online Deactivation (Recommended)"
        Me.rbOnline.UseVisualStyleBackColor = False
        '
        'rbOffline
        '
        Me.rbOffline.BackColor = System.Drawing.Color.Transparent
        Me.rbOffline.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbOffline.Location = New System.Drawing.Point(16, 138)
        Me.rbOffline.Name = "rbOffline"
        Me.rbOffline.Size = New System.Drawing.Size(304, 24)
        Me.rbOffline.TabIndex = 34
        Me.rbOffline.Text = "Offline Deactivation"
        Me.rbOffline.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(14, 78)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(420, 16)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Select an deactivation method:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(14, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(476, 19)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Enter the Serial Key you have received:"
        '
        'txtSerialkey
        '
        Me.txtSerialkey.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSerialkey.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerialkey.Location = New System.Drawing.Point(17, 43)
        Me.txtSerialkey.MaxLength = 19
        Me.txtSerialkey.Name = "txtSerialkey"
        Me.txtSerialkey.Size = New System.Drawing.Size(437, 22)
        Me.txtSerialkey.TabIndex = 23
        '
        'lblStepInfo
        '
        Me.lblStepInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblStepInfo.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblStepInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepInfo.ForeColor = System.Drawing.Color.Black
        Me.lblStepInfo.Location = New System.Drawing.Point(441, 77)
        Me.lblStepInfo.Name = "lblStepInfo"
        Me.lblStepInfo.Size = New System.Drawing.Size(64, 16)
        Me.lblStepInfo.TabIndex = 18
        Me.lblStepInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.Color.White
        Me.btnHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.ForeColor = System.Drawing.Color.White
        Me.btnHelp.Location = New System.Drawing.Point(16, 416)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(72, 30)
        Me.btnHelp.TabIndex = 28
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(504, 345)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(17, 80)
        Me.VScrollBar1.TabIndex = 45
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(16, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(226, 15)
        Me.Label4.TabIndex = 46
        '
        'btnViewLog
        '
        Me.btnViewLog.BackColor = System.Drawing.Color.White
        Me.btnViewLog.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnViewLog.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnViewLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnViewLog.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnViewLog.ForeColor = System.Drawing.Color.White
        Me.btnViewLog.Location = New System.Drawing.Point(98, 416)
        Me.btnViewLog.Name = "btnViewLog"
        Me.btnViewLog.Size = New System.Drawing.Size(82, 30)
        Me.btnViewLog.TabIndex = 48
        Me.btnViewLog.Text = "&View Log"
        Me.btnViewLog.UseVisualStyleBackColor = False
        Me.btnViewLog.Visible = False
        '
        'hlpEditor
        '
        '
        'pnlMainDActive
        '
        Me.pnlMainDActive.BackColor = System.Drawing.Color.White
        Me.pnlMainDActive.Controls.Add(Me.grpSerialKey)
        Me.pnlMainDActive.Controls.Add(Me.btnViewLog)
        Me.pnlMainDActive.Controls.Add(Me.Label4)
        Me.pnlMainDActive.Controls.Add(Me.VScrollBar1)
        Me.pnlMainDActive.Controls.Add(Me.btnHelp)
        Me.pnlMainDActive.Controls.Add(Me.btnBack2)
        Me.pnlMainDActive.Controls.Add(Me.lblWelcome)
        Me.pnlMainDActive.Controls.Add(Me.btnExit2)
        Me.pnlMainDActive.Controls.Add(Me.btnNext2)
        Me.pnlMainDActive.Controls.Add(Me.grpPackSelect)
        Me.pnlMainDActive.Controls.Add(Me.grpReqResHandler)
        Me.pnlMainDActive.Controls.Add(Me.grpFinishPage)
        Me.pnlMainDActive.Location = New System.Drawing.Point(7, 37)
        Me.pnlMainDActive.Name = "pnlMainDActive"
        Me.pnlMainDActive.Size = New System.Drawing.Size(503, 454)
        Me.pnlMainDActive.TabIndex = 49
        '
        'pic_close
        '
        Me.pic_close.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pic_close.Image = Global.REnginePermitManager.My.Resources.Resources.closebtn_2ndlevel
        Me.pic_close.Location = New System.Drawing.Point(499, 9)
        Me.pic_close.Name = "pic_close"
        Me.pic_close.Size = New System.Drawing.Size(11, 12)
        Me.pic_close.TabIndex = 20
        Me.pic_close.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(4, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(0, 16)
        Me.lblTitle.TabIndex = 21
        '
        'pnlTitlebg
        '
        Me.pnlTitlebg.BackColor = System.Drawing.Color.White
        Me.pnlTitlebg.Controls.Add(Me.lblTitle)
        Me.pnlTitlebg.Controls.Add(Me.pic_close)
        Me.pnlTitlebg.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitlebg.Name = "pnlTitlebg"
        Me.pnlTitlebg.Size = New System.Drawing.Size(517, 30)
        Me.pnlTitlebg.TabIndex = 56
        '
        'DeactivationWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CancelButton = Me.btnExit2
        Me.ClientSize = New System.Drawing.Size(517, 498)
        Me.Controls.Add(Me.pnlTitlebg)
        Me.Controls.Add(Me.pnlMainDActive)
        Me.Controls.Add(Me.lblStepInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = CLASSNAME
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.grpPackSelect.ResumeLayout(False)
        Me.grpFinishPage.ResumeLayout(False)
        Me.grpReqResHandler.ResumeLayout(False)
        Me.grpReqResHandler.PerformLayout()
        Me.grpSerialKey.ResumeLayout(False)
        Me.grpSerialKey.PerformLayout()
        Me.pnlMainDActive.ResumeLayout(False)
        CType(Me.pic_close, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTitlebg.ResumeLayout(False)
        Me.pnlTitlebg.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


End Class
