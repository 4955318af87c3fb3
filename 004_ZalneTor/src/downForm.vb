Public Class downForm
    ' Downloads up_file from the update server into the folder PrintPath; xresult tells whether it came.
    Private Sub downForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Label1.Text = up_file
        Application.DoEvents()
        Try
            xresult = New FtpAndPrintHelper().down_upd(up_file, PrintPath)
        Catch ex As Exception
            xresult = False
        End Try
        Me.Close()
    End Sub
End Class
