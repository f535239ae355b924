<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRepositoryConfigHost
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
        Me.lblServerAddress = New System.Windows.Forms.Label
        Me.txtServerAddress = New System.Windows.Forms.TextBox
        Me.lblAuthentication = New System.Windows.Forms.Label
        Me.cboAuthentication = New System.Windows.Forms.ComboBox
        Me.lblUsername = New System.Windows.Forms.Label
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.chkInstantGroups = New System.Windows.Forms.CheckBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnTestConnection = New UCRepositoryWrapper.DLAlphaButton
        Me.btnCreateRepository = New UCRepositoryWrapper.DLAlphaButton
        Me.btnSave = New UCRepositoryWrapper.DLAlphaButton
        Me.btnCancel = New UCRepositoryWrapper.DLAlphaButton
        Me.SuspendLayout()
        '
        'lblServerAddress
        '
        Me.lblServerAddress.AutoSize = True
        Me.lblServerAddress.Location = New System.Drawing.Point(12, 15)
        Me.lblServerAddress.Name = "lblServerAddress"
        Me.lblServerAddress.Size = New System.Drawing.Size(90, 14)
        Me.lblServerAddress.TabIndex = 0
        Me.lblServerAddress.Text = "SQL Server:"
        '
        'txtServerAddress
        '
        Me.txtServerAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerAddress.Location = New System.Drawing.Point(120, 12)
        Me.txtServerAddress.Name = "txtServerAddress"
        Me.txtServerAddress.Size = New System.Drawing.Size(290, 22)
        Me.txtServerAddress.TabIndex = 1
        '
        'lblAuthentication
        '
        Me.lblAuthentication.AutoSize = True
        Me.lblAuthentication.Location = New System.Drawing.Point(12, 43)
        Me.lblAuthentication.Name = "lblAuthentication"
        Me.lblAuthentication.Size = New System.Drawing.Size(90, 14)
        Me.lblAuthentication.TabIndex = 2
        Me.lblAuthentication.Text = "Authentication:"
        '
        'cboAuthentication
        '
        Me.cboAuthentication.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAuthentication.Location = New System.Drawing.Point(120, 40)
        Me.cboAuthentication.Name = "cboAuthentication"
        Me.cboAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuthentication.Items.AddRange(New Object() {"Windows Authentication (Trusted)", "SQL Authentication"})
        Me.cboAuthentication.Size = New System.Drawing.Size(290, 22)
        Me.cboAuthentication.TabIndex = 3
        '
        'lblUsername
        '
        Me.lblUsername.AutoSize = True
        Me.lblUsername.Location = New System.Drawing.Point(12, 71)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(90, 14)
        Me.lblUsername.TabIndex = 4
        Me.lblUsername.Text = "Username:"
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.Location = New System.Drawing.Point(120, 68)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(290, 22)
        Me.txtUsername.TabIndex = 5
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(12, 99)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(90, 14)
        Me.lblPassword.TabIndex = 6
        Me.lblPassword.Text = "Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(120, 96)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(290, 22)
        Me.txtPassword.TabIndex = 7
        '
        'chkInstantGroups
        '
        Me.chkInstantGroups.AutoSize = True
        Me.chkInstantGroups.Location = New System.Drawing.Point(120, 126)
        Me.chkInstantGroups.Name = "chkInstantGroups"
        Me.chkInstantGroups.Size = New System.Drawing.Size(250, 18)
        Me.chkInstantGroups.TabIndex = 8
        Me.chkInstantGroups.Text = "Show instant groups (by status and by version)"
        Me.chkInstantGroups.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(12, 152)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(398, 18)
        Me.lblStatus.TabIndex = 9
        '
        'btnTestConnection
        '
        Me.btnTestConnection.AlphaMax = CType(255, Byte)
        Me.btnTestConnection.AlphaMin = CType(200, Byte)
        Me.btnTestConnection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTestConnection.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnTestConnection.ButtonBorder = New Ascend.Border(1)
        Me.btnTestConnection.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTestConnection.ButtonForeColor = System.Drawing.Color.Black
        Me.btnTestConnection.Caption = "&Test Connection"
        Me.btnTestConnection.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnTestConnection.GradientHighColor = System.Drawing.Color.White
        Me.btnTestConnection.GradientLowColor = System.Drawing.Color.Silver
        Me.btnTestConnection.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnTestConnection.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnTestConnection.Location = New System.Drawing.Point(12, 180)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(110, 28)
        Me.btnTestConnection.TabIndex = 10
        '
        'btnCreateRepository
        '
        Me.btnCreateRepository.AlphaMax = CType(255, Byte)
        Me.btnCreateRepository.AlphaMin = CType(200, Byte)
        Me.btnCreateRepository.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreateRepository.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnCreateRepository.ButtonBorder = New Ascend.Border(1)
        Me.btnCreateRepository.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateRepository.ButtonForeColor = System.Drawing.Color.Black
        Me.btnCreateRepository.Caption = "Create &Repository"
        Me.btnCreateRepository.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnCreateRepository.GradientHighColor = System.Drawing.Color.White
        Me.btnCreateRepository.GradientLowColor = System.Drawing.Color.Silver
        Me.btnCreateRepository.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnCreateRepository.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnCreateRepository.Location = New System.Drawing.Point(126, 180)
        Me.btnCreateRepository.Name = "btnCreateRepository"
        Me.btnCreateRepository.Size = New System.Drawing.Size(110, 28)
        Me.btnCreateRepository.TabIndex = 11
        '
        'btnSave
        '
        Me.btnSave.AlphaMax = CType(255, Byte)
        Me.btnSave.AlphaMin = CType(200, Byte)
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnSave.ButtonBorder = New Ascend.Border(1)
        Me.btnSave.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ButtonForeColor = System.Drawing.Color.Black
        Me.btnSave.Caption = "&Save && Reload"
        Me.btnSave.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnSave.GradientHighColor = System.Drawing.Color.White
        Me.btnSave.GradientLowColor = System.Drawing.Color.Silver
        Me.btnSave.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnSave.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnSave.Location = New System.Drawing.Point(240, 180)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(96, 28)
        Me.btnSave.TabIndex = 12
        '
        'btnCancel
        '
        Me.btnCancel.AlphaMax = CType(255, Byte)
        Me.btnCancel.AlphaMin = CType(200, Byte)
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnCancel.ButtonBorder = New Ascend.Border(1)
        Me.btnCancel.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ButtonForeColor = System.Drawing.Color.Black
        Me.btnCancel.Caption = "&Close"
        Me.btnCancel.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnCancel.GradientHighColor = System.Drawing.Color.White
        Me.btnCancel.GradientLowColor = System.Drawing.Color.Silver
        Me.btnCancel.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnCancel.HighlightGradientLowColor = System.Drawing.Color.OrangeRed
        Me.btnCancel.Location = New System.Drawing.Point(340, 180)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 28)
        Me.btnCancel.TabIndex = 13
        '
        'frmRepositoryConfigHost
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 220)
        Me.Controls.Add(Me.lblServerAddress)
        Me.Controls.Add(Me.txtServerAddress)
        Me.Controls.Add(Me.lblAuthentication)
        Me.Controls.Add(Me.cboAuthentication)
        Me.Controls.Add(Me.lblUsername)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.chkInstantGroups)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnTestConnection)
        Me.Controls.Add(Me.btnCreateRepository)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRepositoryConfigHost"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Repository Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblServerAddress As System.Windows.Forms.Label
    Friend WithEvents txtServerAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblAuthentication As System.Windows.Forms.Label
    Friend WithEvents cboAuthentication As System.Windows.Forms.ComboBox
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkInstantGroups As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnTestConnection As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnCreateRepository As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnSave As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnCancel As UCRepositoryWrapper.DLAlphaButton

End Class
