Public Class PrintForm
    ' Shown as a window, it asks for the printer and closes with the dialog's answer.
    Private Sub PrintForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.DialogResult = PrintDialog1.ShowDialog()
    End Sub
End Class
