Partial Class ExcelHelpLabel
    Inherits HelpLabel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Unhooks the selection handler from the workbook, which can outlive the label.
        If disposing Then targetWorkbook = Nothing
        MyBase.Dispose(disposing)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Name = "ExcelHelpLabel"
    End Sub

End Class
