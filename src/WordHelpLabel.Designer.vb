Partial Class WordHelpLabel
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Unhooks the selection handler from the Word application, which can outlive the label.
        If disposing Then application = Nothing
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'WordHelpLabel
        '
        Me.Name = "WordHelpLabel"
    End Sub
End Class
