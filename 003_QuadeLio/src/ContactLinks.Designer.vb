<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContactLinks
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContactLinks))
        Me.SendUsFeedbackThoughToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContactUsThroughToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.EmailToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TwitterToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContactUsThroughToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnGooglePlus = New UCRepositoryWrapper.DLAlphaButton()
        Me.btnEmail = New UCRepositoryWrapper.DLAlphaButton()
        Me.btnTwitter = New UCRepositoryWrapper.DLAlphaButton()
        Me.btnWWW = New UCRepositoryWrapper.DLAlphaButton()
        Me.EmailToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TwitterToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TwitterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SendUsFeedbackThoughToolStripMenuItem
        '
        Me.SendUsFeedbackThoughToolStripMenuItem.BackColor = System.Drawing.Color.Gainsboro
        Me.SendUsFeedbackThoughToolStripMenuItem.Enabled = False
        Me.SendUsFeedbackThoughToolStripMenuItem.Name = "SendUsFeedbackThoughToolStripMenuItem"
        Me.SendUsFeedbackThoughToolStripMenuItem.Size = New System.Drawing.Size(319, 34)
        Me.SendUsFeedbackThoughToolStripMenuItem.Text = "Send us Feedback though:"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(210, 6)
        '
        'ContactUsThroughToolStripMenuItem
        '
        Me.ContactUsThroughToolStripMenuItem.Name = "ContactUsThroughToolStripMenuItem"
        Me.ContactUsThroughToolStripMenuItem.Size = New System.Drawing.Size(264, 34)
        Me.ContactUsThroughToolStripMenuItem.Text = "Contact us Through:"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(261, 6)
        '
        'EmailToolStripMenuItem1
        '
        Me.EmailToolStripMenuItem1.Name = "EmailToolStripMenuItem1"
        Me.EmailToolStripMenuItem1.Size = New System.Drawing.Size(264, 34)
        Me.EmailToolStripMenuItem1.Text = "Email"
        '
        'TwitterToolStripMenuItem1
        '
        Me.TwitterToolStripMenuItem1.Name = "TwitterToolStripMenuItem1"
        Me.TwitterToolStripMenuItem1.Size = New System.Drawing.Size(264, 34)
        Me.TwitterToolStripMenuItem1.Text = "Twitter"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Segoe UI Light", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContactUsThroughToolStripMenuItem1, Me.ToolStripMenuItem3, Me.EmailToolStripMenuItem2, Me.TwitterToolStripMenuItem2})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(329, 136)
        '
        'ContactUsThroughToolStripMenuItem1
        '
        Me.ContactUsThroughToolStripMenuItem1.BackColor = System.Drawing.Color.LightGray
        Me.ContactUsThroughToolStripMenuItem1.Enabled = False
        Me.ContactUsThroughToolStripMenuItem1.Font = New System.Drawing.Font("Segoe UI Light", 20.75!)
        Me.ContactUsThroughToolStripMenuItem1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ContactUsThroughToolStripMenuItem1.Name = "ContactUsThroughToolStripMenuItem1"
        Me.ContactUsThroughToolStripMenuItem1.Size = New System.Drawing.Size(328, 42)
        Me.ContactUsThroughToolStripMenuItem1.Text = "Contact us Through:"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(325, 6)
        '
        'btnGooglePlus
        '
        Me.btnGooglePlus.ActiveGradientHighColor = System.Drawing.Color.White
        Me.btnGooglePlus.ActiveGradientLowColor = System.Drawing.Color.Silver
        Me.btnGooglePlus.ActiveOnClick = False
        Me.btnGooglePlus.AlphaMax = 255
        Me.btnGooglePlus.AlphaMin = 190
        Me.btnGooglePlus.AlphaToolTip = "Follow us on Google+"
        Me.btnGooglePlus.BackColor = System.Drawing.Color.Transparent
        Me.btnGooglePlus.BorderColor = New Ascend.BorderColor(CType(System.Drawing.SystemColors.ActiveCaption, System.Drawing.Color))
        Me.btnGooglePlus.ButtonBorder = New Ascend.Border(CType(1, Short))
        Me.btnGooglePlus.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGooglePlus.ButtonForeColor = System.Drawing.Color.Black
        Me.btnGooglePlus.ButtonForeColorHigh = System.Drawing.Color.Black
        Me.btnGooglePlus.Caption = ""
        Me.btnGooglePlus.CornerRadius = New Ascend.CornerRadius(0)
        Me.btnGooglePlus.debugReset = True
        Me.btnGooglePlus.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnGooglePlus.dynamicFontSize = False
        Me.btnGooglePlus.EnterActsLikeLeftClick = True
        Me.btnGooglePlus.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGooglePlus.GradientHighColor = System.Drawing.Color.White
        Me.btnGooglePlus.GradientLowColor = System.Drawing.Color.Silver
        Me.btnGooglePlus.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnGooglePlus.HighColorLumiance = 1.4!
        Me.btnGooglePlus.HighlightBorder = False
        Me.btnGooglePlus.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnGooglePlus.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnGooglePlus.Image = My.Resources.Resources._1353941891_google_plus
        Me.btnGooglePlus.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnGooglePlus.ImageHighlight = Nothing
        Me.btnGooglePlus.ImageMakeHighlightBright = False
        Me.btnGooglePlus.IsDynamicAnimationStep = True
        Me.btnGooglePlus.Location = New System.Drawing.Point(114, 0)
        Me.btnGooglePlus.LowColorLuminance = 1.3!
        Me.btnGooglePlus.Margin = New System.Windows.Forms.Padding(0)
        Me.btnGooglePlus.Name = "btnGooglePlus"
        Me.btnGooglePlus.RenderMode = CType(2, Ascend.Windows.Forms.RenderMode)
        Me.btnGooglePlus.ShowBorderOnHighlight = False
        Me.btnGooglePlus.Size = New System.Drawing.Size(57, 52)
        Me.btnGooglePlus.TabIndex = 2
        Me.btnGooglePlus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnEmail
        '
        Me.btnEmail.ActiveGradientHighColor = System.Drawing.Color.White
        Me.btnEmail.ActiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnEmail.ActiveOnClick = False
        Me.btnEmail.AlphaMax = 255
        Me.btnEmail.AlphaMin = 190
        Me.btnEmail.AlphaToolTip = "Send us Feedback!"
        Me.btnEmail.BackColor = System.Drawing.Color.Transparent
        Me.btnEmail.BorderColor = New Ascend.BorderColor(CType(System.Drawing.SystemColors.ActiveCaption, System.Drawing.Color))
        Me.btnEmail.ButtonBorder = New Ascend.Border(CType(1, Short))
        Me.btnEmail.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEmail.ButtonForeColor = System.Drawing.Color.Black
        Me.btnEmail.ButtonForeColorHigh = System.Drawing.Color.Black
        Me.btnEmail.Caption = ""
        Me.btnEmail.CornerRadius = New Ascend.CornerRadius(0, 10, 0, 10)
        Me.btnEmail.debugReset = True
        Me.btnEmail.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnEmail.dynamicFontSize = False
        Me.btnEmail.EnterActsLikeLeftClick = True
        Me.btnEmail.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEmail.GradientHighColor = System.Drawing.Color.White
        Me.btnEmail.GradientLowColor = System.Drawing.Color.LightSteelBlue
        Me.btnEmail.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnEmail.HighColorLumiance = 1.4!
        Me.btnEmail.HighlightBorder = False
        Me.btnEmail.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnEmail.HighlightGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnEmail.Image = CType(resources.GetObject("btnEmail.Image"), System.Drawing.Image)
        Me.btnEmail.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnEmail.ImageHighlight = Nothing
        Me.btnEmail.ImageMakeHighlightBright = False
        Me.btnEmail.IsDynamicAnimationStep = True
        Me.btnEmail.Location = New System.Drawing.Point(170, 0)
        Me.btnEmail.LowColorLuminance = 1.3!
        Me.btnEmail.Margin = New System.Windows.Forms.Padding(0)
        Me.btnEmail.Name = "btnEmail"
        Me.btnEmail.RenderMode = CType(2, Ascend.Windows.Forms.RenderMode)
        Me.btnEmail.ShowBorderOnHighlight = False
        Me.btnEmail.Size = New System.Drawing.Size(57, 52)
        Me.btnEmail.TabIndex = 3
        Me.btnEmail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnTwitter
        '
        Me.btnTwitter.ActiveGradientHighColor = System.Drawing.Color.White
        Me.btnTwitter.ActiveGradientLowColor = System.Drawing.Color.Silver
        Me.btnTwitter.ActiveOnClick = False
        Me.btnTwitter.AlphaMax = 255
        Me.btnTwitter.AlphaMin = 190
        Me.btnTwitter.AlphaToolTip = "Follow us on Twitter"
        Me.btnTwitter.BackColor = System.Drawing.Color.Transparent
        Me.btnTwitter.BorderColor = New Ascend.BorderColor(CType(System.Drawing.SystemColors.ActiveCaption, System.Drawing.Color))
        Me.btnTwitter.ButtonBorder = New Ascend.Border(CType(1, Short))
        Me.btnTwitter.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTwitter.ButtonForeColor = System.Drawing.Color.Black
        Me.btnTwitter.ButtonForeColorHigh = System.Drawing.Color.Black
        Me.btnTwitter.Caption = ""
        Me.btnTwitter.CornerRadius = New Ascend.CornerRadius(0)
        Me.btnTwitter.debugReset = True
        Me.btnTwitter.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnTwitter.dynamicFontSize = False
        Me.btnTwitter.EnterActsLikeLeftClick = True
        Me.btnTwitter.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTwitter.GradientHighColor = System.Drawing.Color.White
        Me.btnTwitter.GradientLowColor = System.Drawing.Color.Silver
        Me.btnTwitter.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnTwitter.HighColorLumiance = 1.4!
        Me.btnTwitter.HighlightBorder = False
        Me.btnTwitter.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnTwitter.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnTwitter.Image = My.Resources.Resources._1353942106_twitter
        Me.btnTwitter.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTwitter.ImageHighlight = Nothing
        Me.btnTwitter.ImageMakeHighlightBright = False
        Me.btnTwitter.IsDynamicAnimationStep = True
        Me.btnTwitter.Location = New System.Drawing.Point(57, 0)
        Me.btnTwitter.LowColorLuminance = 1.3!
        Me.btnTwitter.Margin = New System.Windows.Forms.Padding(0)
        Me.btnTwitter.Name = "btnTwitter"
        Me.btnTwitter.RenderMode = CType(2, Ascend.Windows.Forms.RenderMode)
        Me.btnTwitter.ShowBorderOnHighlight = False
        Me.btnTwitter.Size = New System.Drawing.Size(57, 52)
        Me.btnTwitter.TabIndex = 1
        Me.btnTwitter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnWWW
        '
        Me.btnWWW.ActiveGradientHighColor = System.Drawing.Color.White
        Me.btnWWW.ActiveGradientLowColor = System.Drawing.Color.Silver
        Me.btnWWW.ActiveOnClick = False
        Me.btnWWW.AlphaMax = 255
        Me.btnWWW.AlphaMin = 190
        Me.btnWWW.AlphaToolTip = Nothing
        Me.btnWWW.BackColor = System.Drawing.Color.Transparent
        Me.btnWWW.BorderColor = New Ascend.BorderColor(CType(System.Drawing.SystemColors.ActiveCaption, System.Drawing.Color))
        Me.btnWWW.ButtonBorder = New Ascend.Border(CType(1, Short))
        Me.btnWWW.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWWW.ButtonForeColor = System.Drawing.Color.Black
        Me.btnWWW.ButtonForeColorHigh = System.Drawing.Color.Black
        Me.btnWWW.Caption = ""
        Me.btnWWW.CornerRadius = New Ascend.CornerRadius(10, 0, 10, 0)
        Me.btnWWW.debugReset = True
        Me.btnWWW.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnWWW.dynamicFontSize = False
        Me.btnWWW.EnterActsLikeLeftClick = True
        Me.btnWWW.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWWW.GradientHighColor = System.Drawing.Color.White
        Me.btnWWW.GradientLowColor = System.Drawing.Color.Silver
        Me.btnWWW.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnWWW.HighColorLumiance = 1.4!
        Me.btnWWW.HighlightBorder = False
        Me.btnWWW.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnWWW.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnWWW.Image = My.Resources.Resources._1353942259_www_page
        Me.btnWWW.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnWWW.ImageHighlight = Nothing
        Me.btnWWW.ImageMakeHighlightBright = False
        Me.btnWWW.IsDynamicAnimationStep = True
        Me.btnWWW.Location = New System.Drawing.Point(0, 0)
        Me.btnWWW.LowColorLuminance = 1.3!
        Me.btnWWW.Margin = New System.Windows.Forms.Padding(0)
        Me.btnWWW.Name = "btnWWW"
        Me.btnWWW.RenderMode = CType(2, Ascend.Windows.Forms.RenderMode)
        Me.btnWWW.ShowBorderOnHighlight = False
        Me.btnWWW.Size = New System.Drawing.Size(57, 52)
        Me.btnWWW.TabIndex = 0
        Me.btnWWW.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EmailToolStripMenuItem2
        '
        Me.EmailToolStripMenuItem2.Image = My.Resources.Resources._1353933050_mail
        Me.EmailToolStripMenuItem2.Name = "EmailToolStripMenuItem2"
        Me.EmailToolStripMenuItem2.Size = New System.Drawing.Size(328, 42)
        Me.EmailToolStripMenuItem2.Text = "Email"
        '
        'TwitterToolStripMenuItem2
        '
        Me.TwitterToolStripMenuItem2.Image = My.Resources.Resources._1330951801_twitter
        Me.TwitterToolStripMenuItem2.Name = "TwitterToolStripMenuItem2"
        Me.TwitterToolStripMenuItem2.Size = New System.Drawing.Size(328, 42)
        Me.TwitterToolStripMenuItem2.Text = "Twitter"
        '
        'EmailToolStripMenuItem
        '
        Me.EmailToolStripMenuItem.Image = CType(resources.GetObject("EmailToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EmailToolStripMenuItem.Name = "EmailToolStripMenuItem"
        Me.EmailToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EmailToolStripMenuItem.Text = "Email"
        '
        'TwitterToolStripMenuItem
        '
        Me.TwitterToolStripMenuItem.Image = CType(resources.GetObject("TwitterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TwitterToolStripMenuItem.Name = "TwitterToolStripMenuItem"
        Me.TwitterToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.TwitterToolStripMenuItem.Text = "Twitter"
        '
        'ContactLinks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnGooglePlus)
        Me.Controls.Add(Me.btnEmail)
        Me.Controls.Add(Me.btnTwitter)
        Me.Controls.Add(Me.btnWWW)
        Me.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ContactLinks"
        Me.Size = New System.Drawing.Size(233, 52)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnWWW As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnTwitter As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnEmail As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnGooglePlus As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents SendUsFeedbackThoughToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EmailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwitterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactUsThroughToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EmailToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwitterToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContactUsThroughToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EmailToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwitterToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem

End Class
