Partial Class ActivationWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblStepInfo As System.Windows.Forms.Label
    Friend WithEvents LblPacksInfo As System.Windows.Forms.Label
    Friend WithEvents grpFinishPage As System.Windows.Forms.Panel
    Friend WithEvents txtSerialkey As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents grpSerialKey As System.Windows.Forms.Panel
    Friend WithEvents linkActivate As System.Windows.Forms.LinkLabel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tbResponse As System.Windows.Forms.TextBox
    Friend WithEvents tbRequest As System.Windows.Forms.TextBox
    Friend WithEvents grpReqResHandler As System.Windows.Forms.Panel
    Friend WithEvents clbPackList As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpPackSelect As System.Windows.Forms.Panel
    Friend WithEvents btnBack2 As System.Windows.Forms.Button
    Friend WithEvents btnExit2 As System.Windows.Forms.Button
    Friend WithEvents btnNext2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents linkSupport As System.Windows.Forms.LinkLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnViewLog As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbOnline As System.Windows.Forms.RadioButton
    Friend WithEvents rbOffline As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents hlpEditor As System.Windows.Forms.HelpProvider
    Friend WithEvents grpUnavailablePacks As System.Windows.Forms.Panel
    Friend WithEvents lnkAdminName As System.Windows.Forms.LinkLabel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents clbUnavlPacks As System.Windows.Forms.CheckedListBox
    Friend WithEvents mainPanel As System.Windows.Forms.Panel
    Friend WithEvents pnlTitlebg As System.Windows.Forms.Panel
    Friend WithEvents pic_close As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActivationWizard))
        Me.lblStepInfo = New System.Windows.Forms.Label()
        Me.LblPacksInfo = New System.Windows.Forms.Label()
        Me.grpFinishPage = New System.Windows.Forms.Panel()
        Me.linkSupport = New System.Windows.Forms.LinkLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtSerialkey = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.grpSerialKey = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbOnline = New System.Windows.Forms.RadioButton()
        Me.rbOffline = New System.Windows.Forms.RadioButton()
        Me.linkActivate = New System.Windows.Forms.LinkLabel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbResponse = New System.Windows.Forms.TextBox()
        Me.tbRequest = New System.Windows.Forms.TextBox()
        Me.grpReqResHandler = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.clbPackList = New System.Windows.Forms.CheckedListBox()
        Me.grpPackSelect = New System.Windows.Forms.Panel()
        Me.btnBack2 = New System.Windows.Forms.Button()
        Me.btnExit2 = New System.Windows.Forms.Button()
        Me.btnNext2 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.btnViewLog = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.hlpEditor = New System.Windows.Forms.HelpProvider()
        Me.grpUnavailablePacks = New System.Windows.Forms.Panel()
        Me.clbUnavlPacks = New System.Windows.Forms.CheckedListBox()
        Me.lnkAdminName = New System.Windows.Forms.LinkLabel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.pnlTitlebg = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pic_close = New System.Windows.Forms.PictureBox()
        Me.grpFinishPage.SuspendLayout
        Me.grpSerialKey.SuspendLayout
        Me.grpReqResHandler.SuspendLayout
        Me.grpPackSelect.SuspendLayout
        Me.grpUnavailablePacks.SuspendLayout
        Me.mainPanel.SuspendLayout
        Me.pnlTitlebg.SuspendLayout
        CType(Me.pic_close,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'lblStepInfo
        '
        Me.lblStepInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblStepInfo.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblStepInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblStepInfo.ForeColor = System.Drawing.Color.Black
        Me.lblStepInfo.Location = New System.Drawing.Point(430, 32)
        Me.lblStepInfo.Name = "lblStepInfo"
        Me.lblStepInfo.Size = New System.Drawing.Size(61, 16)
        Me.lblStepInfo.TabIndex = 18
        Me.lblStepInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblStepInfo.Visible = false
        '
        'LblPacksInfo
        '
        Me.LblPacksInfo.BackColor = System.Drawing.Color.Transparent
        Me.LblPacksInfo.Location = New System.Drawing.Point(24, 135)
        Me.LblPacksInfo.Name = "LblPacksInfo"
        Me.LblPacksInfo.Size = New System.Drawing.Size(288, 72)
        Me.LblPacksInfo.TabIndex = 7
        '
        'grpFinishPage
        '
        Me.grpFinishPage.BackColor = System.Drawing.Color.Transparent
        Me.grpFinishPage.Controls.Add(Me.linkSupport)
        Me.grpFinishPage.Controls.Add(Me.Label8)
        Me.grpFinishPage.Controls.Add(Me.Label9)
        Me.grpFinishPage.Controls.Add(Me.Label10)
        Me.grpFinishPage.Controls.Add(Me.LblPacksInfo)
        Me.grpFinishPage.Location = New System.Drawing.Point(0, 79)
        Me.grpFinishPage.Name = "grpFinishPage"
        Me.grpFinishPage.Size = New System.Drawing.Size(496, 324)
        Me.grpFinishPage.TabIndex = 24
        '
        'linkSupport
        '
        Me.linkSupport.BackColor = System.Drawing.Color.Transparent
        Me.linkSupport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.linkSupport.Location = New System.Drawing.Point(17, 99)
        Me.linkSupport.Name = "linkSupport"
        Me.linkSupport.Size = New System.Drawing.Size(142, 24)
        Me.linkSupport.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.linkSupport, "email here")
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(456, 32)
        Me.Label8.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label9.Location = New System.Drawing.Point(16, 76)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(352, 16)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "If you have any queries or comments, email us at:"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 45)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(464, 24)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "To view the summary of your activation, click the 'View Log' button below. "
        '
        'txtSerialkey
        '
        Me.txtSerialkey.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSerialkey.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txtSerialkey.Location = New System.Drawing.Point(17, 44)
        Me.txtSerialkey.MaxLength = 19
        Me.txtSerialkey.Name = "txtSerialkey"
        Me.txtSerialkey.Size = New System.Drawing.Size(437, 22)
        Me.txtSerialkey.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label2.Location = New System.Drawing.Point(14, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(468, 19)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Enter the Serial Key you have received:"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label7.Location = New System.Drawing.Point(14, 83)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(421, 21)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Select an activation method:"
        '
        'grpSerialKey
        '
        Me.grpSerialKey.BackColor = System.Drawing.Color.Transparent
        Me.grpSerialKey.Controls.Add(Me.Label6)
        Me.grpSerialKey.Controls.Add(Me.Label1)
        Me.grpSerialKey.Controls.Add(Me.rbOnline)
        Me.grpSerialKey.Controls.Add(Me.rbOffline)
        Me.grpSerialKey.Controls.Add(Me.Label2)
        Me.grpSerialKey.Controls.Add(Me.Label7)
        Me.grpSerialKey.Controls.Add(Me.txtSerialkey)
        Me.grpSerialKey.Location = New System.Drawing.Point(-1, 80)
        Me.grpSerialKey.Name = "grpSerialKey"
        Me.grpSerialKey.Size = New System.Drawing.Size(495, 323)
        Me.grpSerialKey.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label6.Location = New System.Drawing.Point(33, 173)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(444, 32)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "(Select this option if you do not have direct internet access or if your firewall"& _ 
    " blocks access to our server)"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 125)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(336, 13)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "(Select this option if you have direct internet access)"
        '
        'rbOnline
        '
        Me.rbOnline.BackColor = System.Drawing.Color.Transparent
        Me.rbOnline.Checked = true
        Me.rbOnline.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.rbOnline.Location = New System.Drawing.Point(16, 103)
        Me.rbOnline.Name = "rbOnline"
        Me.rbOnline.Size = New System.Drawing.Size(304, 24)
        Me.rbOnline.TabIndex = 35
        Me.rbOnline.TabStop = true
        Me.rbOnline.Text = "Online Activation (Recommended)"
        Me.rbOnline.UseVisualStyleBackColor = false
        '
        'rbOffline
        '
        Me.rbOffline.BackColor = System.Drawing.Color.Transparent
        Me.rbOffline.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.rbOffline.Location = New System.Drawing.Point(16, 150)
        Me.rbOffline.Name = "rbOffline"
        Me.rbOffline.Size = New System.Drawing.Size(304, 24)
        Me.rbOffline.TabIndex = 36
        Me.rbOffline.Text = "Offline Activation"
        Me.rbOffline.UseVisualStyleBackColor = false
        '
        'linkActivate
        '
        Me.linkActivate.BackColor = System.Drawing.Color.Transparent
        Me.linkActivate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.linkActivate.Location = New System.Drawing.Point(30, 42)
        Me.linkActivate.Name = "linkActivate"
        Me.linkActivate.Size = New System.Drawing.Size(450, 16)
        Me.linkActivate.TabIndex = 10
        Me.linkActivate.TabStop = True
        Me.linkActivate.Text = "ACTN URL"
        Me.ToolTip1.SetToolTip(Me.linkActivate, "Get your response key here")
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label13.Location = New System.Drawing.Point(16, 142)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(176, 15)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Activation Request Key :"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label12.Location = New System.Drawing.Point(16, 247)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(176, 14)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Activation Response Key:"
        '
        'tbResponse
        '
        Me.tbResponse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.tbResponse.Location = New System.Drawing.Point(16, 265)
        Me.tbResponse.Multiline = true
        Me.tbResponse.Name = "tbResponse"
        Me.tbResponse.Size = New System.Drawing.Size(465, 55)
        Me.tbResponse.TabIndex = 15
        '
        'tbRequest
        '
        Me.tbRequest.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbRequest.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.tbRequest.Location = New System.Drawing.Point(16, 162)
        Me.tbRequest.Multiline = true
        Me.tbRequest.Name = "tbRequest"
        Me.tbRequest.ReadOnly = true
        Me.tbRequest.Size = New System.Drawing.Size(468, 70)
        Me.tbRequest.TabIndex = 13
        '
        'grpReqResHandler
        '
        Me.grpReqResHandler.BackColor = System.Drawing.Color.Transparent
        Me.grpReqResHandler.Controls.Add(Me.Label14)
        Me.grpReqResHandler.Controls.Add(Me.Label16)
        Me.grpReqResHandler.Controls.Add(Me.Label11)
        Me.grpReqResHandler.Controls.Add(Me.Label5)
        Me.grpReqResHandler.Controls.Add(Me.Label15)
        Me.grpReqResHandler.Controls.Add(Me.tbResponse)
        Me.grpReqResHandler.Controls.Add(Me.Label12)
        Me.grpReqResHandler.Controls.Add(Me.tbRequest)
        Me.grpReqResHandler.Controls.Add(Me.Label13)
        Me.grpReqResHandler.Controls.Add(Me.linkActivate)
        Me.grpReqResHandler.Location = New System.Drawing.Point(-1, 80)
        Me.grpReqResHandler.Name = "grpReqResHandler"
        Me.grpReqResHandler.Size = New System.Drawing.Size(495, 323)
        Me.grpReqResHandler.TabIndex = 22
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label14.Location = New System.Drawing.Point(30, 108)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(459, 16)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "Key and enter it in the box below."
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label16.Location = New System.Drawing.Point(16, 89)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(476, 16)
        Me.Label16.TabIndex = 21
        Me.Label16.Text = "4. Next, use a CD-ROM or USB Flash drive to copy the Activation Response"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label11.Location = New System.Drawing.Point(16, 68)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(466, 16)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "3. The web page will guide you on how to get your Activation Response Key."
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(464, 18)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "2. Next, use a computer with an Internet connection and launch"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label15.Location = New System.Drawing.Point(16, 3)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(290, 16)
        Me.Label15.TabIndex = 17
        Me.Label15.Text = "1. Copy and store the Activation Request Key "
        '
        'clbPackList
        '
        Me.clbPackList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.clbPackList.CheckOnClick = true
        Me.clbPackList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.clbPackList.Location = New System.Drawing.Point(16, 3)
        Me.clbPackList.Name = "clbPackList"
        Me.clbPackList.Size = New System.Drawing.Size(465, 325)
        Me.clbPackList.TabIndex = 14
        '
        'grpPackSelect
        '
        Me.grpPackSelect.BackColor = System.Drawing.Color.Transparent
        Me.grpPackSelect.Controls.Add(Me.clbPackList)
        Me.grpPackSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.grpPackSelect.Location = New System.Drawing.Point(0, 73)
        Me.grpPackSelect.Name = "grpPackSelect"
        Me.grpPackSelect.Size = New System.Drawing.Size(496, 330)
        Me.grpPackSelect.TabIndex = 21
        '
        'btnBack2
        '
        Me.btnBack2.BackColor = System.Drawing.Color.White
        Me.btnBack2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnBack2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBack2.Enabled = false
        Me.btnBack2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack2.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnBack2.ForeColor = System.Drawing.Color.White
        Me.btnBack2.Location = New System.Drawing.Point(254, 414)
        Me.btnBack2.Name = "btnBack2"
        Me.btnBack2.Size = New System.Drawing.Size(72, 30)
        Me.btnBack2.TabIndex = 15
        Me.btnBack2.Text = "&Back"
        Me.btnBack2.UseVisualStyleBackColor = false
        '
        'btnExit2
        '
        Me.btnExit2.BackColor = System.Drawing.Color.White
        Me.btnExit2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnExit2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExit2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit2.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnExit2.ForeColor = System.Drawing.Color.White
        Me.btnExit2.Location = New System.Drawing.Point(408, 414)
        Me.btnExit2.Name = "btnExit2"
        Me.btnExit2.Size = New System.Drawing.Size(72, 30)
        Me.btnExit2.TabIndex = 10
        Me.btnExit2.Text = "E&xit"
        Me.btnExit2.UseVisualStyleBackColor = false
        '
        'btnNext2
        '
        Me.btnNext2.BackColor = System.Drawing.Color.White
        Me.btnNext2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnNext2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNext2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext2.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnNext2.ForeColor = System.Drawing.Color.White
        Me.btnNext2.Location = New System.Drawing.Point(331, 414)
        Me.btnNext2.Name = "btnNext2"
        Me.btnNext2.Size = New System.Drawing.Size(72, 30)
        Me.btnNext2.TabIndex = 0
        Me.btnNext2.Text = "&Next"
        Me.btnNext2.UseVisualStyleBackColor = false
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(14, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(265, 16)
        Me.Label4.TabIndex = 49
        '
        'lblWelcome
        '
        Me.lblWelcome.BackColor = System.Drawing.Color.Transparent
        Me.lblWelcome.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblWelcome.ForeColor = System.Drawing.Color.Black
        Me.lblWelcome.Location = New System.Drawing.Point(14, 34)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(463, 38)
        Me.lblWelcome.TabIndex = 47
        '
        'btnViewLog
        '
        Me.btnViewLog.BackColor = System.Drawing.Color.White
        Me.btnViewLog.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnViewLog.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnViewLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnViewLog.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnViewLog.ForeColor = System.Drawing.Color.White
        Me.btnViewLog.Location = New System.Drawing.Point(96, 414)
        Me.btnViewLog.Name = "btnViewLog"
        Me.btnViewLog.Size = New System.Drawing.Size(82, 30)
        Me.btnViewLog.TabIndex = 51
        Me.btnViewLog.Text = "&View Log"
        Me.btnViewLog.UseVisualStyleBackColor = false
        Me.btnViewLog.Visible = false
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.Color.White
        Me.btnHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnHelp.ForeColor = System.Drawing.Color.White
        Me.btnHelp.Location = New System.Drawing.Point(16, 414)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(72, 30)
        Me.btnHelp.TabIndex = 50
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = false
        '
        'VScrollBar1
        '
        Me.VScrollBar1.BackColor = System.Drawing.Color.Silver
        Me.VScrollBar1.Location = New System.Drawing.Point(497, 335)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(17, 80)
        Me.VScrollBar1.TabIndex = 45
        '
        'hlpEditor
        '
        '
        'grpUnavailablePacks
        '
        Me.grpUnavailablePacks.BackColor = System.Drawing.Color.Transparent
        Me.grpUnavailablePacks.Controls.Add(Me.clbUnavlPacks)
        Me.grpUnavailablePacks.Controls.Add(Me.lnkAdminName)
        Me.grpUnavailablePacks.Controls.Add(Me.Label17)
        Me.grpUnavailablePacks.Controls.Add(Me.Label18)
        Me.grpUnavailablePacks.Location = New System.Drawing.Point(0, 81)
        Me.grpUnavailablePacks.Name = "grpUnavailablePacks"
        Me.grpUnavailablePacks.Size = New System.Drawing.Size(496, 304)
        Me.grpUnavailablePacks.TabIndex = 53
        '
        'clbUnavlPacks
        '
        Me.clbUnavlPacks.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.clbUnavlPacks.CheckOnClick = true
        Me.clbUnavlPacks.Enabled = false
        Me.clbUnavlPacks.Font = New System.Drawing.Font("Arial", 10!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.clbUnavlPacks.Location = New System.Drawing.Point(16, 29)
        Me.clbUnavlPacks.Name = "clbUnavlPacks"
        Me.clbUnavlPacks.Size = New System.Drawing.Size(465, 200)
        Me.clbUnavlPacks.TabIndex = 14
        '
        'lnkAdminName
        '
        Me.lnkAdminName.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lnkAdminName.Location = New System.Drawing.Point(112, 272)
        Me.lnkAdminName.Name = "lnkAdminName"
        Me.lnkAdminName.Size = New System.Drawing.Size(128, 23)
        Me.lnkAdminName.TabIndex = 19
        Me.lnkAdminName.Visible = false
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label17.Location = New System.Drawing.Point(16, 239)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(479, 44)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "In case if you wish to use these packs please contact to your Systems Administrat"& _ 
    "or."
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label18.Location = New System.Drawing.Point(16, 3)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(454, 36)
        Me.Label18.TabIndex = 17
        Me.Label18.Text = "The Raptivity Server could not validate your request for the following packs."
        '
        'mainPanel
        '
        Me.mainPanel.BackColor = System.Drawing.Color.White
        Me.mainPanel.Controls.Add(Me.grpSerialKey)
        Me.mainPanel.Controls.Add(Me.lblWelcome)
        Me.mainPanel.Controls.Add(Me.lblStepInfo)
        Me.mainPanel.Controls.Add(Me.btnViewLog)
        Me.mainPanel.Controls.Add(Me.btnHelp)
        Me.mainPanel.Controls.Add(Me.Label4)
        Me.mainPanel.Controls.Add(Me.VScrollBar1)
        Me.mainPanel.Controls.Add(Me.btnBack2)
        Me.mainPanel.Controls.Add(Me.btnExit2)
        Me.mainPanel.Controls.Add(Me.btnNext2)
        Me.mainPanel.Controls.Add(Me.grpPackSelect)
        Me.mainPanel.Controls.Add(Me.grpUnavailablePacks)
        Me.mainPanel.Controls.Add(Me.grpFinishPage)
        Me.mainPanel.Controls.Add(Me.grpReqResHandler)
        Me.mainPanel.Location = New System.Drawing.Point(8, 37)
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Size = New System.Drawing.Size(496, 453)
        Me.mainPanel.TabIndex = 54
        '
        'pnlTitlebg
        '
        Me.pnlTitlebg.BackColor = System.Drawing.Color.White
        Me.pnlTitlebg.Controls.Add(Me.lblTitle)
        Me.pnlTitlebg.Controls.Add(Me.pic_close)
        Me.pnlTitlebg.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitlebg.Name = "pnlTitlebg"
        Me.pnlTitlebg.Size = New System.Drawing.Size(512, 30)
        Me.pnlTitlebg.TabIndex = 55
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = true
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(4, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(0, 16)
        Me.lblTitle.TabIndex = 21
        '
        'pic_close
        '
        Me.pic_close.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pic_close.Image = My.Resources.Resources.closebtn_2ndlevel
        Me.pic_close.Location = New System.Drawing.Point(492, 9)
        Me.pic_close.Name = "pic_close"
        Me.pic_close.Size = New System.Drawing.Size(11, 12)
        Me.pic_close.TabIndex = 20
        Me.pic_close.TabStop = false
        '
        'ActivationWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(512, 498)
        Me.Controls.Add(Me.pnlTitlebg)
        Me.Controls.Add(Me.mainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.KeyPreview = true
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "ActivationWizard"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.grpFinishPage.ResumeLayout(false)
        Me.grpSerialKey.ResumeLayout(false)
        Me.grpSerialKey.PerformLayout
        Me.grpReqResHandler.ResumeLayout(false)
        Me.grpReqResHandler.PerformLayout
        Me.grpPackSelect.ResumeLayout(false)
        Me.grpUnavailablePacks.ResumeLayout(false)
        Me.mainPanel.ResumeLayout(false)
        Me.pnlTitlebg.ResumeLayout(false)
        Me.pnlTitlebg.PerformLayout
        CType(Me.pic_close,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

End Class
