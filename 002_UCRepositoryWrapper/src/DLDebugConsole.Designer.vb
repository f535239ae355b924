<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DLDebugConsole
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                Me.LoggerObject = Nothing
            End If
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
        Me.pTop = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lnkClear = New System.Windows.Forms.LinkLabel
        Me.lnkHide = New System.Windows.Forms.LinkLabel
        Me.lstLog = New System.Windows.Forms.ListBox
        Me.pTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pTop
        '
        Me.pTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pTop.Controls.Add(Me.lblTitle)
        Me.pTop.Controls.Add(Me.lnkClear)
        Me.pTop.Controls.Add(Me.lnkHide)
        Me.pTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pTop.Location = New System.Drawing.Point(0, 0)
        Me.pTop.Name = "pTop"
        Me.pTop.Size = New System.Drawing.Size(400, 22)
        Me.pTop.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(4, 4)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(80, 13)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Debug Console"
        '
        'lnkClear
        '
        Me.lnkClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkClear.AutoSize = True
        Me.lnkClear.LinkColor = System.Drawing.Color.LightSkyBlue
        Me.lnkClear.Location = New System.Drawing.Point(318, 4)
        Me.lnkClear.Name = "lnkClear"
        Me.lnkClear.Size = New System.Drawing.Size(31, 13)
        Me.lnkClear.TabIndex = 1
        Me.lnkClear.TabStop = True
        Me.lnkClear.Text = "Clear"
        '
        'lnkHide
        '
        Me.lnkHide.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkHide.AutoSize = True
        Me.lnkHide.LinkColor = System.Drawing.Color.LightSkyBlue
        Me.lnkHide.Location = New System.Drawing.Point(362, 4)
        Me.lnkHide.Name = "lnkHide"
        Me.lnkHide.Size = New System.Drawing.Size(29, 13)
        Me.lnkHide.TabIndex = 2
        Me.lnkHide.TabStop = True
        Me.lnkHide.Text = "Hide"
        '
        'lstLog
        '
        Me.lstLog.BackColor = System.Drawing.Color.Black
        Me.lstLog.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLog.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLog.ForeColor = System.Drawing.Color.LightGreen
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.HorizontalScrollbar = True
        Me.lstLog.IntegralHeight = False
        Me.lstLog.Location = New System.Drawing.Point(0, 22)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(400, 178)
        Me.lstLog.TabIndex = 1
        '
        'DLDebugConsole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.pTop)
        Me.Name = "DLDebugConsole"
        Me.Size = New System.Drawing.Size(400, 200)
        Me.pTop.ResumeLayout(False)
        Me.pTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lnkClear As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkHide As System.Windows.Forms.LinkLabel
    Friend WithEvents lstLog As System.Windows.Forms.ListBox

End Class
