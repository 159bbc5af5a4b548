<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseNotification
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lblClick = New System.Windows.Forms.Label
        Me.lnlRapSite = New System.Windows.Forms.LinkLabel
        Me.lblAfterLinkLabel = New System.Windows.Forms.Label
        Me.CmdVisit = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.picTitle = New System.Windows.Forms.PictureBox
        Me.picClose = New System.Windows.Forms.PictureBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.pnlMain = New System.Windows.Forms.Panel
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picTitle.SuspendLayout()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblMessage.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(95, 47)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(56, 18)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Label1"
        '
        'lblClick
        '
        Me.lblClick.AutoSize = True
        Me.lblClick.BackColor = System.Drawing.Color.Transparent
        Me.lblClick.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClick.Location = New System.Drawing.Point(162, 83)
        Me.lblClick.Name = "lblClick"
        Me.lblClick.Size = New System.Drawing.Size(44, 17)
        Me.lblClick.TabIndex = 1
        Me.lblClick.Text = "Click "
        '
        'lnlRapSite
        '
        Me.lnlRapSite.AutoSize = True
        Me.lnlRapSite.BackColor = System.Drawing.Color.Transparent
        Me.lnlRapSite.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnlRapSite.Location = New System.Drawing.Point(200, 82)
        Me.lnlRapSite.Name = "lnlRapSite"
        Me.lnlRapSite.Size = New System.Drawing.Size(37, 17)
        Me.lnlRapSite.TabIndex = 2
        Me.lnlRapSite.TabStop = True
        Me.lnlRapSite.Text = "here"
        '
        'lblAfterLinkLabel
        '
        Me.lblAfterLinkLabel.AutoSize = True
        Me.lblAfterLinkLabel.BackColor = System.Drawing.Color.Transparent
        Me.lblAfterLinkLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAfterLinkLabel.Location = New System.Drawing.Point(232, 83)
        Me.lblAfterLinkLabel.Name = "lblAfterLinkLabel"
        Me.lblAfterLinkLabel.Size = New System.Drawing.Size(67, 17)
        Me.lblAfterLinkLabel.TabIndex = 3
        Me.lblAfterLinkLabel.Text = "to renew."
        '
        'CmdVisit
        '
        Me.CmdVisit.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdVisit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdVisit.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdVisit.ForeColor = System.Drawing.Color.White
        Me.CmdVisit.Location = New System.Drawing.Point(245, 131)
        Me.CmdVisit.Name = "CmdVisit"
        Me.CmdVisit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdVisit.Size = New System.Drawing.Size(75, 26)
        Me.CmdVisit.TabIndex = 8
        Me.CmdVisit.Text = "&Buy Now!"
        Me.CmdVisit.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.Color.White
        Me.cmdClose.Location = New System.Drawing.Point(150, 131)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(80, 26)
        Me.cmdClose.TabIndex = 9
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'picTitle
        '
        Me.picTitle.Controls.Add(Me.picClose)
        Me.picTitle.Controls.Add(Me.lblTitle)
        Me.picTitle.Location = New System.Drawing.Point(-1, 1)
        Me.picTitle.Name = "picTitle"
        Me.picTitle.Size = New System.Drawing.Size(491, 30)
        Me.picTitle.TabIndex = 10
        Me.picTitle.TabStop = False
        '
        'picClose
        '
        Me.picClose.Image = My.Resources.closebtn_2ndlevel
        Me.picClose.Location = New System.Drawing.Point(468, 9)
        Me.picClose.Name = "picClose"
        Me.picClose.Size = New System.Drawing.Size(12, 12)
        Me.picClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picClose.TabIndex = 11
        Me.picClose.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(5, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(55, 18)
        Me.lblTitle.TabIndex = 12
        Me.lblTitle.Text = "Label1"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.cmdClose)
        Me.pnlMain.Controls.Add(Me.CmdVisit)
        Me.pnlMain.Controls.Add(Me.lblAfterLinkLabel)
        Me.pnlMain.Controls.Add(Me.lnlRapSite)
        Me.pnlMain.Controls.Add(Me.lblClick)
        Me.pnlMain.Controls.Add(Me.lblMessage)
        Me.pnlMain.Location = New System.Drawing.Point(5, 35)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(480, 175)
        Me.pnlMain.TabIndex = 11
        '
        'frmLicenseNotification
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(490, 214)
        Me.Controls.Add(Me.picTitle)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicenseNotification"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLicenseNotification"
        Me.TopMost = True
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picTitle.ResumeLayout(False)
        Me.picTitle.PerformLayout()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblClick As System.Windows.Forms.Label
    Friend WithEvents lnlRapSite As System.Windows.Forms.LinkLabel
    Friend WithEvents lblAfterLinkLabel As System.Windows.Forms.Label
    Public WithEvents CmdVisit As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents picTitle As System.Windows.Forms.PictureBox
    Friend WithEvents picClose As System.Windows.Forms.PictureBox
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
End Class
