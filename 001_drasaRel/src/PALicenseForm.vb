Public Class PALicenseForm

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim un As String = Me.TextBoxUserName.Text
        Dim un4 As String = un

        ' Names shorter than four characters are used whole, so both keys then come from the same
        ' input.
        If un.Length >= 4 Then
            un4 = un.Substring(0, 4)
        End If

        Me.TextBoxLisenceKey.Text = PAPermission.CalcLicenseKey(un)
        Me.TextBoxLisenceKey4.Text = PAPermission.CalcLicenseKey(un4)

        Dim sns As String = Me.TextBoxSnsUrl.Text
        Me.TextBoxLisenceKeySNS.Text = PAPermission.CalcLicenseKey(sns)

    End Sub
End Class
