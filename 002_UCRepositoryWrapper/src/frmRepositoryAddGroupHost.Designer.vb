<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRepositoryAddGroupHost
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
        Me.UcRepositoryAddGroup1 = New UCRepositoryWrapper.ucRepositoryAddGroup
        Me.SuspendLayout()
        '
        'UcRepositoryAddGroup1
        '
        Me.UcRepositoryAddGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcRepositoryAddGroup1.Location = New System.Drawing.Point(0, 0)
        Me.UcRepositoryAddGroup1.Name = "UcRepositoryAddGroup1"
        Me.UcRepositoryAddGroup1.Size = New System.Drawing.Size(350, 84)
        Me.UcRepositoryAddGroup1.TabIndex = 0
        '
        'frmRepositoryAddGroupHost
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 84)
        Me.Controls.Add(Me.UcRepositoryAddGroup1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRepositoryAddGroupHost"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Group"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcRepositoryAddGroup1 As UCRepositoryWrapper.ucRepositoryAddGroup

End Class
