<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DLSQLAuthDialog
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblServerType = New System.Windows.Forms.Label
        Me.cboServerType = New System.Windows.Forms.ComboBox
        Me.lblServerName = New System.Windows.Forms.Label
        Me.cboServerName = New System.Windows.Forms.ComboBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.numPort = New System.Windows.Forms.NumericUpDown
        Me.lblPortDefault = New System.Windows.Forms.Label
        Me.lblAuthentication = New System.Windows.Forms.Label
        Me.cboAuthentication = New System.Windows.Forms.ComboBox
        Me.lblUsername = New System.Windows.Forms.Label
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblDatabase = New System.Windows.Forms.Label
        Me.cboDatabase = New System.Windows.Forms.ComboBox
        Me.btnTestConnection = New UCRepositoryWrapper.DLAlphaButton
        Me.lblTestConnectionResult = New System.Windows.Forms.Label
        CType(Me.numPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblServerType
        '
        Me.lblServerType.AutoSize = True
        Me.lblServerType.Location = New System.Drawing.Point(8, 11)
        Me.lblServerType.Name = "lblServerType"
        Me.lblServerType.Size = New System.Drawing.Size(70, 13)
        Me.lblServerType.TabIndex = 0
        Me.lblServerType.Text = "Server Type:"
        '
        'cboServerType
        '
        Me.cboServerType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboServerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServerType.FormattingEnabled = True
        Me.cboServerType.Items.AddRange(New Object() {"MS SQL Server", "MySQL", "PostgreSQL"})
        Me.cboServerType.Location = New System.Drawing.Point(120, 8)
        Me.cboServerType.Name = "cboServerType"
        Me.cboServerType.Size = New System.Drawing.Size(430, 21)
        Me.cboServerType.TabIndex = 1
        '
        'lblServerName
        '
        Me.lblServerName.AutoSize = True
        Me.lblServerName.Location = New System.Drawing.Point(8, 39)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(90, 13)
        Me.lblServerName.TabIndex = 2
        Me.lblServerName.Text = "Server Address:"
        '
        'cboServerName
        '
        Me.cboServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboServerName.FormattingEnabled = True
        Me.cboServerName.Location = New System.Drawing.Point(120, 36)
        Me.cboServerName.Name = "cboServerName"
        Me.cboServerName.Size = New System.Drawing.Size(430, 21)
        Me.cboServerName.TabIndex = 3
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(8, 67)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(30, 13)
        Me.lblPort.TabIndex = 4
        Me.lblPort.Text = "Port:"
        '
        'numPort
        '
        Me.numPort.Location = New System.Drawing.Point(120, 64)
        Me.numPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.numPort.Name = "numPort"
        Me.numPort.Size = New System.Drawing.Size(80, 20)
        Me.numPort.TabIndex = 5
        '
        'lblPortDefault
        '
        Me.lblPortDefault.AutoSize = True
        Me.lblPortDefault.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblPortDefault.Location = New System.Drawing.Point(206, 67)
        Me.lblPortDefault.Name = "lblPortDefault"
        Me.lblPortDefault.Size = New System.Drawing.Size(120, 13)
        Me.lblPortDefault.TabIndex = 6
        Me.lblPortDefault.Text = "(0 = the server type's default)"
        '
        'lblAuthentication
        '
        Me.lblAuthentication.AutoSize = True
        Me.lblAuthentication.Location = New System.Drawing.Point(8, 95)
        Me.lblAuthentication.Name = "lblAuthentication"
        Me.lblAuthentication.Size = New System.Drawing.Size(85, 13)
        Me.lblAuthentication.TabIndex = 7
        Me.lblAuthentication.Text = "Authentication:"
        '
        'cboAuthentication
        '
        Me.cboAuthentication.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuthentication.FormattingEnabled = True
        Me.cboAuthentication.Items.AddRange(New Object() {"Windows Authentication (Trusted)", "SQL Authentication"})
        Me.cboAuthentication.Location = New System.Drawing.Point(120, 92)
        Me.cboAuthentication.Name = "cboAuthentication"
        Me.cboAuthentication.Size = New System.Drawing.Size(430, 21)
        Me.cboAuthentication.TabIndex = 8
        '
        'lblUsername
        '
        Me.lblUsername.AutoSize = True
        Me.lblUsername.Location = New System.Drawing.Point(8, 123)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(61, 13)
        Me.lblUsername.TabIndex = 9
        Me.lblUsername.Text = "Username:"
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.Location = New System.Drawing.Point(120, 120)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(430, 20)
        Me.txtUsername.TabIndex = 10
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(8, 151)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(57, 13)
        Me.lblPassword.TabIndex = 11
        Me.lblPassword.Text = "Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(120, 148)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(430, 20)
        Me.txtPassword.TabIndex = 12
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(8, 179)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(56, 13)
        Me.lblDatabase.TabIndex = 13
        Me.lblDatabase.Text = "Database:"
        '
        'cboDatabase
        '
        Me.cboDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDatabase.FormattingEnabled = True
        Me.cboDatabase.Location = New System.Drawing.Point(120, 176)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(430, 21)
        Me.cboDatabase.TabIndex = 14
        '
        'btnTestConnection
        '
        Me.btnTestConnection.AlphaMax = CType(255, Byte)
        Me.btnTestConnection.AlphaMin = CType(200, Byte)
        Me.btnTestConnection.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnTestConnection.ButtonBorder = New Ascend.Border(1)
        Me.btnTestConnection.ButtonForeColor = System.Drawing.Color.Black
        Me.btnTestConnection.Caption = "Test Connection"
        Me.btnTestConnection.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnTestConnection.GradientHighColor = System.Drawing.Color.White
        Me.btnTestConnection.GradientLowColor = System.Drawing.Color.Silver
        Me.btnTestConnection.Location = New System.Drawing.Point(120, 204)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(120, 26)
        Me.btnTestConnection.TabIndex = 15
        '
        'lblTestConnectionResult
        '
        Me.lblTestConnectionResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTestConnectionResult.Location = New System.Drawing.Point(246, 204)
        Me.lblTestConnectionResult.Name = "lblTestConnectionResult"
        Me.lblTestConnectionResult.Size = New System.Drawing.Size(304, 26)
        Me.lblTestConnectionResult.TabIndex = 16
        Me.lblTestConnectionResult.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DLSQLAuthDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblServerType)
        Me.Controls.Add(Me.cboServerType)
        Me.Controls.Add(Me.lblServerName)
        Me.Controls.Add(Me.cboServerName)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.numPort)
        Me.Controls.Add(Me.lblPortDefault)
        Me.Controls.Add(Me.lblAuthentication)
        Me.Controls.Add(Me.cboAuthentication)
        Me.Controls.Add(Me.lblUsername)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblDatabase)
        Me.Controls.Add(Me.cboDatabase)
        Me.Controls.Add(Me.btnTestConnection)
        Me.Controls.Add(Me.lblTestConnectionResult)
        Me.Name = "DLSQLAuthDialog"
        Me.Size = New System.Drawing.Size(562, 238)
        CType(Me.numPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblServerType As System.Windows.Forms.Label
    Friend WithEvents cboServerType As System.Windows.Forms.ComboBox
    Friend WithEvents lblServerName As System.Windows.Forms.Label
    Friend WithEvents cboServerName As System.Windows.Forms.ComboBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents numPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPortDefault As System.Windows.Forms.Label
    Friend WithEvents lblAuthentication As System.Windows.Forms.Label
    Friend WithEvents cboAuthentication As System.Windows.Forms.ComboBox
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents btnTestConnection As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents lblTestConnectionResult As System.Windows.Forms.Label

End Class
