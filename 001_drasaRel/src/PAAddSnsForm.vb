' Collects a new site ID and URL. On load it proposes an unused ID; on Add it validates both
' fields, adds a trailing slash to the URL and sets isEventAddClick before closing, so the caller
' can tell Add apart from Cancel or the close box.
Imports zenviTor.NSUtils
Public Class PAAddSnsForm
    Public isEventAddClick As Boolean = False
    Private Sub PAAddSnsForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim num As Integer = 1
        ' Picks the first number whose folder is missing under the app root. For example, if
        ' MySNS1 and MySNS2 exist, it proposes MySNS3, and a gap such as a missing MySNS1 is
        ' reused.
        While IO.Directory.Exists(IO.Path.Combine(PAUtils.PATH_APP_ROOT, "MySNS" & num))
            num += 1
        End While
        TextBoxSnsId.Text = "MySNS" & num
    End Sub

    Private Sub ButtonAdd_Click(sender As System.Object, e As System.EventArgs) Handles ButtonAdd.Click
        ' An empty ID fails, because the pattern needs at least one ASCII letter or digit.
        If Not IsMatchPattern(TextBoxSnsId.Text, "^[0-9a-zA-Z]+$") Then
            MsgErr("サイトIDは英数字で入力してください。")
            Return
        End If
        If Not IsMatchPattern(TextBoxSnsUrl.Text, "^s?https?://[-_.!~*'()a-zA-Z0-9;/?:@&=+$,%#]+$") Then
            MsgErr("サイトURLの書式が不正です。")
            Return
        End If
        ' Set only after both checks pass, so a rejected entry leaves the flag False.
        isEventAddClick = True
        If Not TextBoxSnsUrl.Text.EndsWith("/") Then
            TextBoxSnsUrl.Text = TextBoxSnsUrl.Text & "/"
            TextBoxSnsUrl.Update()
        End If
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub LabelSnsId_Click(sender As System.Object, e As System.EventArgs) Handles LabelSnsId.Click
        MsgInfo("分かりやすい名前をつけてください。(例：MySNS1)")
    End Sub

    Private Sub LabelSnsUrl_Click(sender As System.Object, e As System.EventArgs) Handles LabelSnsUrl.Click
        MsgInfo("ご利用しているSNSのURL。(例：http://sns.example.com/) ")
    End Sub
End Class
