''' <summary>
''' The problem report's window: its title (xerr_add), description (xerr_desc), what to attach
''' (the screen picture xAtt_pict, the database xAtt_data when this machine is the database server,
''' xd_up = 1, the recording xatt_vidio, a file xExt_file) and whether it is a suggestion (xsugg).
''' Cancel sets xCont = 1.
''' </summary>
Public Class err_desc
    Public xd_up As Integer

    Private Sub err_desc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckBox2.Enabled = (xd_up = 1)
        xExt_file = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        xerr_add = Trim(TextBox1.Text)
        xerr_desc = Trim(TextBox2.Text)
        xAtt_pict = IIf(CheckBox1.Checked, 1, 0)
        xAtt_data = IIf(CheckBox2.Checked And CheckBox2.Enabled, 1, 0)
        xatt_vidio = IIf(CheckBox3.Checked, 1, 0)
        xsugg = IIf(CheckBox4.Checked, 1, 0)
        xCont = 0
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        xCont = 1
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            xExt_file = OpenFileDialog1.FileName
            Label3.Text = xExt_file
        End If
    End Sub
End Class
