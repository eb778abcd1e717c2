Partial Class HelpLabel
    Inherits System.Windows.Forms.UserControl

    Private WithEvents nameLabel As System.Windows.Forms.Label
    Private WithEvents descriptionLabel As System.Windows.Forms.TextBox

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HelpLabel))
        Me.nameLabel = New System.Windows.Forms.Label
        Me.descriptionLabel = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'nameLabel
        '
        Me.nameLabel.AutoEllipsis = True
        resources.ApplyResources(Me.nameLabel, "nameLabel")
        Me.nameLabel.Name = "nameLabel"
        '
        'descriptionLabel
        '
        Me.descriptionLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.descriptionLabel, "descriptionLabel")
        Me.descriptionLabel.Name = "descriptionLabel"
        Me.descriptionLabel.ReadOnly = True
        '
        'HelpLabel
        '
        Me.Controls.Add(Me.descriptionLabel)
        Me.Controls.Add(Me.nameLabel)
        Me.Name = "HelpLabel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
