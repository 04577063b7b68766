Imports zenviTor.NSUtils

Public Class PAMkMtForm
    Const MT_LINESEP As String = vbLf

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim strDate As String = Me.TBX_yyyy_MM_dd.Text

        ' Only the length is checked. The parts are cut at fixed offsets 0, 5 and 8, so any
        ' separator characters are accepted.
        If strDate.Length <> 10 Then
            MsgErrTop("日付が不正")
            Return
        End If

        Dim ss_yyyy As String = strDate.Substring(0, 4)
        Dim ss_MM As String = strDate.Substring(5, 2)
        Dim ss_dd As String = strDate.Substring(8, 2)

        Dim strtmp As String = Me.TBX_meta.Text
        strtmp = strtmp.Replace("{$yyyy}", ss_yyyy)
        strtmp = strtmp.Replace("{$MM}", ss_MM)
        strtmp = strtmp.Replace("{$dd}", ss_dd)
        strtmp = strtmp.Replace("{$tags}", Me.TBX_tags.Text)
        ' The body is substituted before the title, so a "{$title}" typed inside the body is also
        ' replaced.
        strtmp = strtmp.Replace("{$contents}", Me.TBX_contents.Text)
        strtmp = strtmp.Replace("{$title}", Me.TBX_title.Text)

        Me.TXB_out.Text = strtmp
    End Sub

    Private Sub Buttonクリア_Click(sender As Object, e As EventArgs) Handles Buttonクリア.Click
        Me.TBX_yyyy_MM_dd.Clear()
        Me.TBX_tags.Clear()
        Me.TBX_contents.Clear()
        Me.TBX_title.Clear()
    End Sub
End Class
