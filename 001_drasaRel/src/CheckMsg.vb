' Logs in, reads the inbox and outbox message lists, and takes the year and month from the last
' entry in each box's monthly index. The earlier of the two year-months is passed to
' DLMsg.SelectYMComb. A box with no month keeps the 9999/99 sentinel, so the other box wins, and
' when neither box yields a month nothing is selected. getLastLine raises the no-messages or
' bad-format error for either box.
Imports System.Net
Imports zenviTor

Public Class CheckMsg : Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(CheckMsg).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "メッセージチェック"
    End Function


    Public Overrides Sub executeMain(ByRef form As PAForm)

        NSUtils.MkDirAll(PACfg.PathMsgWork)

        Dim ck As New CookieContainer
        PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, ck, form)

        'ログインして一覧ページへ
        '受信ボックスへ
        Dim in_list_html As String = PAUtils.HttpGet(PACfg.UrlBase() & "?m=pc&a=page_h_message_box", _
                                                  ck, "メッセージ一覧(受信箱)", form)

        Dim in_last_line As String = getLastLine(in_list_html)

        ' 9999 and 99 mean that no month was found. The Integer variables take the digits
        ' extracted from the link text.
        Dim in_y As Integer = 9999, in_m As Integer = 99
        If in_last_line IsNot Nothing Then
            in_y = NSUtils.PickoutText(in_last_line, "year=([0-9]{4})")
            in_m = NSUtils.PickoutText(in_last_line, "month=([0-9]+)")
        End If


        'オレンジボタン押下でフォームに出る
        '送信ボックスへ
        Dim out_list_html As String = PAUtils.HttpGet(PACfg.UrlBase() & "?m=pc&a=page_h_message_box&box=outbox", _
                                                  ck, "メッセージ一覧(送信箱)", form)
        Dim out_last_line As String = getLastLine(out_list_html)

        Dim out_y As Integer = 9999, out_m As Integer = 99
        If out_last_line IsNot Nothing Then
            out_y = NSUtils.PickoutText(out_last_line, "year=([0-9]{4})")
            out_m = NSUtils.PickoutText(out_last_line, "month=([0-9]+)")
        End If

        Dim y As Integer = 9999, m As Integer = 99

        ' If the inbox year is greater, the outbox month is taken. With equal years the smaller
        ' month wins, so months 5 and 3 give 3. A box left at 9999 always loses to a real year.
        If in_y > out_y Then
            y = out_y : m = out_m
        ElseIf in_y = out_y Then
            If in_m > out_m Then
                y = out_y : m = out_m
            Else
                y = in_y : m = in_m
            End If
        Else
            y = in_y : m = in_m
        End If
        ' Both parts differ from the sentinel only when at least one box yielded a month.
        If y <> 9999 And m <> 99 Then
            DLMsg.SelectYMComb(y, m, form)
        End If

    End Sub


    ''' <summary>
    ''' Returns the last li of the monthly index block, or Nothing when the block holds no li. A
    ''' missing block is always an error, and the no-messages text decides which error it is.
    ''' </summary>
    Private Function getLastLine(ByVal msg_list_html As String) As String

        '一番上のリンクを取得　(日付とID)
        Dim y_list As String = NSUtils.PickoutText(msg_list_html, PACfg.GetExtensions("CheckMsg.1", "<h3>各月のメッセージ</h3></div>(.*?)</ul>"))
        ' An empty extraction means either an empty mailbox, which is reported as an invalid
        ' operation, or a page with an unexpected layout.
        If y_list = "" Then
            If msg_list_html.Contains("<p>メッセージがありません。</p>") Then
                Throw New PAException("TYPE_INVALIDATE_OPERATION", "まだメッセージがありません。")
            Else
                Throw New PAException("TYPE_INVALIDATE_FORMAT", "メッセージ一覧ページ")
            End If
        End If
        Dim y_list_li As List(Of String) = NSUtils.PickoutTexts(y_list, PACfg.GetExtensions("CheckMsg.3", "<li>(.*?)</li>"))

        If y_list_li.Count > 0 Then
            '一覧の一番上(最後)の月をセット
            Return y_list_li(y_list_li.Count - 1)
        End If

        Return Nothing
    End Function


End Class
