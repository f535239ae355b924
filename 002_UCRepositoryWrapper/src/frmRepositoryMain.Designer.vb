<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRepositoryMain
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
        Me.UcRepository1 = New UCRepositoryWrapper.UCRepository
        Me.SuspendLayout()
        '
        'UcRepository1
        '
        Me.UcRepository1.AnchorInParentWindow = True
        Me.UcRepository1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcRepository1.Location = New System.Drawing.Point(0, 0)
        Me.UcRepository1.Moveable = True
        Me.UcRepository1.Name = "UcRepository1"
        Me.UcRepository1.showLowerStats = True
        Me.UcRepository1.Size = New System.Drawing.Size(380, 560)
        Me.UcRepository1.TabIndex = 0
        '
        'frmRepositoryMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 560)
        Me.Controls.Add(Me.UcRepository1)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmRepositoryMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Server Repository"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcRepository1 As UCRepositoryWrapper.UCRepository

End Class
