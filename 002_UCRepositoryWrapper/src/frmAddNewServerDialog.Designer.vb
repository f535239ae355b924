<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddNewServerDialog
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddNewServerDialog))
        Me.UcRepositoryAddServer1 = New UCRepositoryAddServer()
        Me.SuspendLayout()
        '
        'UcRepositoryAddServer1
        '
        Me.UcRepositoryAddServer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UcRepositoryAddServer1.BackColor = System.Drawing.SystemColors.Control
        Me.UcRepositoryAddServer1.EditExistingServerAddress = Nothing
        Me.UcRepositoryAddServer1.EditExistingServerName = Nothing
        Me.UcRepositoryAddServer1.enforceInsert = False
        Me.UcRepositoryAddServer1.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcRepositoryAddServer1.Location = New System.Drawing.Point(0, 0)
        Me.UcRepositoryAddServer1.Name = "UcRepositoryAddServer1"
        Me.UcRepositoryAddServer1.RepositoryCollection = Nothing
        Me.UcRepositoryAddServer1.serverGuid = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.UcRepositoryAddServer1.Size = New System.Drawing.Size(582, 446)
        Me.UcRepositoryAddServer1.TabIndex = 0
        '
        'frmAddNewServerDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.ClientSize = New System.Drawing.Size(577, 446)
        Me.ControlBox = False
        Me.Controls.Add(Me.UcRepositoryAddServer1)
        Me.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(47, 34)
        Me.Name = "frmAddNewServerDialog"
        Me.TransparencyKey = System.Drawing.Color.Lime
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcRepositoryAddServer1 As UCRepositoryAddServer
End Class
