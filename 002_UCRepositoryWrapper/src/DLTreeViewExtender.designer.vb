Partial Class DLTreeViewExtender
    Inherits System.Windows.Forms.TreeView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DLTreeViewExtender
        '
        Me.ResumeLayout(False)

    End Sub


End Class
