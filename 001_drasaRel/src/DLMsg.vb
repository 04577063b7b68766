' Logs in and walks month by month from the configured start month. For each month it pages
' through the inbox and then the outbox message lists. Each message found is saved to the message
' work folder, or read back if it was saved earlier, and its attached images are fetched. For each
' box and month that yielded files, an HTML index of links is written. SelectYMComb keeps the year
' and month combo boxes showing the month being processed.
Imports zenviTor

Public Class DLMsg
    Inherits PAAction
    Public Shared Function getActionId() As String
        Return GetType(DLMsg).FullName
    End Function
    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function
    Public Overrides Function getActionDesc() As String
        Return "メッセージダウンロード"
    End Function
    Public Overrides Sub executeMain(ByRef form As PAForm)
        NSUtils.MkDirAll(PACfg.PathMsgWork())

        ' A single cookie container carries the login session through every request.
        Dim ic As New Net.CookieContainer
        PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, ic, form)

        Dim setting = PACfg.GetCurrentSettings()

        ' Counts messages processed since the last "continue?" confirmation. It runs across boxes
        ' and months.
        Dim count As Integer = 0

        Dim cal As New NSCalendarCursor(setting.StartMsgYear, setting.StartMsgMonth)
        ' The loop continues for as long as the calendar cursor's moveNext returns True, reading
        ' the current year and month each time.
        Do While cal.moveNext
            Dim year As Integer = cal.GetIndexY()
            Dim month As Integer = cal.GetIndexM()

            ' Holds file names for one box of this month. It is cleared after each box's index is
            ' written, so the outbox index does not repeat inbox files.
            Dim url_dllist_file As New List(Of String) ''前回の分としてのメンバーIDリスト
            ' The last list page fetched, kept across pages and both boxes of the month.
            Dim prev_list_html As String = Nothing

            For box_kind As Integer = 1 To 2
                Dim box_str As String
                Dim kind_str As String
                If box_kind = 1 Then
                    box_str = "inbox"
                    kind_str = "受信メッセージ"
                Else
                    box_str = "outbox"
                    kind_str = "送信済みメッセージ"
                End If
                Dim page_num As Integer = 1
                Dim page_last As Boolean = False
                Do While (Not page_last)
                    Dim msg_url As String = PACfg.UrlBase() & "?m=pc&a=page_h_message_box&year=" & year & "&month=" & month & "&box=" & box_str
                    ' The inbox and outbox use different page parameters, ru_page and s_page.
                    If box_kind = 1 Then
                        msg_url = msg_url & "&ru_page=" & page_num
                    Else
                        msg_url = msg_url & "&s_page=" & page_num
                    End If
                    Dim msg_title_head As String = year & "年" & month & "月 種別[" & kind_str & "]"
                    Dim msg_title As String = msg_title_head & page_num & "ページ目のメッセージ一覧"
                    Dim msg_list_html As String = PAUtils.HttpGet(msg_url, ic, msg_title, form)

                    ' Stops the run if the server returns exactly the same list page again.
                    ' Otherwise a server that ignored the page parameter would be fetched
                    ' repeatedly until the 100-page limit.
                    If Not prev_list_html Is Nothing And prev_list_html = msg_list_html Then
                        Throw New PAException("TYPE_AVOIDED_SAME_RESPONSE", msg_title)
                    End If

                    prev_list_html = msg_list_html

                    If Not msg_list_html.Contains(PACfg.GetExtensions("DLMsg.1", "<h3>各月のメッセージ</h3>")) Then
                        Throw New PAException("TYPE_INVALIDATE_FORMAT", msg_title)
                    End If

                    ' A "no messages" page ends this box for the month, and no index is written
                    ' for an empty box.
                    If NSUtils.IsMatchPattern(msg_list_html, PACfg.GetExtensions("DLMsg.4", "<p>メッセージがありません。</p>")) Then
                        page_last = True
                        Exit Do
                    End If

                    SelectYMComb(year, month, form)

                    ' Message rows are taken only from the text between the Center div and the
                    ' container's closing marker. Missing markers give an empty string and an
                    ' error.
                    Dim center_html As String = NSUtils.PickoutMidWithoutEscape(msg_list_html, PACfg.GetExtensions("DLMsg.2.1", "<div id=""Center"">"), PACfg.GetExtensions("DLMsg.2.2", "</div><!-- Container -->"))

                    If center_html = "" Then
                        Throw New PAException("TYPE_INVALIDATE_FORMAT", "メッセージ一覧からcenter_html")
                    End If

                    Dim before_msg_list As List(Of String) = NSUtils.PickoutTexts(center_html, "<tr(.*?)</tr>")

                    ' The confirmation is only considered on the first page of a box. When more
                    ' than 20 messages have been handled since the last confirmation, for example
                    ' 25 in the inbox, it is asked before the outbox starts. Declining cancels the
                    ' run; accepting resets the count to 0.
                    If page_num = 1 Then
                        If count > 20 Then
                            If Not NSUtils.MsgConfirm(count & "件処理しました。さらに" & msg_title_head & "以降も取得しますか？") Then
                                Throw New PAException("TYPE_USER_CANCEL", "")
                            Else
                                count = 0
                            End If
                        End If
                    Else
                        '' 先のページに行くときは、処理を省略する
                    End If

                    For Each before_msg As String In before_msg_list
                        ' Rows without a numeric message ID, such as headers, are skipped and not
                        ' counted.
                        Dim msg_id As String = NSUtils.PickoutText(before_msg, "target_c_message_id=([0-9]*?)&amp")
                        If msg_id = "" Then
                            Continue For
                        End If

                        count = count + 1

                        Dim url_msg As String = PACfg.UrlBase() & "?m=pc&a=page_h_message&target_c_message_id=" & msg_id

                        ' A Static local keeps its value between calls on the same object, so the
                        ' "already saved" notice appears only once.
                        Static msg_duplicate_alert As Boolean = False

                        Dim c_msg As String
                        ' A message saved earlier is read from disk instead of fetched. It is
                        ' still listed, and its images are still processed.
                        If IO.File.Exists(PACfg.PathMsgWork() & "msg_" & msg_id & ".html") Then
                            If Not msg_duplicate_alert Then
                                NSUtils.MsgInfo("取得済みのメッセージはダウンロードを省略します。")
                                msg_duplicate_alert = True
                            End If
                            form.DisplayMessage("【アクセス省略】" & msg_title & "のメッセージ" & msg_id & "は保存済みです。")
                            c_msg = PAUtils.ReadTextPA(PACfg.PathMsgWork() & "msg_" & msg_id & ".html")
                        Else
                            c_msg = PAUtils.HttpGet(url_msg, ic, msg_title & "のメッセージ ID=" & msg_id, form)
                            If Not c_msg.Contains(PACfg.GetExtensions("DLMsg.3", "<div class=""partsHeading""><h3>メッセージの詳細</h3></div>")) Then
                                Throw New PAException("TYPE_INVALIDATE_FORMAT", "メッセージID=" & msg_id)
                            End If

                            PAUtils.WriteTextPA(PACfg.PathMsgWork() & "msg_" & msg_id & ".html", c_msg)
                        End If
                        url_dllist_file.Add("msg_" & msg_id & ".html")

                        ' Image names are taken from the links inside each photo list in the
                        ' message. Names that IsInsideFolder rejects are skipped.
                        Dim images As List(Of String) = NSUtils.PickoutTexts(c_msg, "<ul class=""photo"">(.*?)</ul>")
                        For Each image_ul_li As String In images
                            Dim image_names As List(Of String) = NSUtils.PickoutTexts(image_ul_li, "<a href=""\./img\.php\?filename=(.*?)&amp;m=pc")
                            For Each image_name As String In image_names
                                If Not IsInsideFolder(PACfg.PathMsgWork(), image_name) Then
                                    Continue For
                                End If
                                Dim url_img As String = PACfg.UrlBase() & "img.php?filename=" & image_name & "&m=pc"
                                PAUtils.HttpGet_ImgStoreOnce(url_img, ic, PACfg.PathMsgWork() & image_name, msg_title & "の画像" & image_name, form)
                                url_dllist_file.Add(image_name)
                            Next
                        Next

                    Next

                    ' The absence of a "next" link marks the last page. Otherwise paging
                    ' continues, with more than 100 pages in one box and month treated as an
                    ' error.
                    If Not msg_list_html.Contains(">次を表示</a>") Then
                        page_last = True
                        Exit Do
                    Else
                        page_num = page_num + 1
                        If page_num > 100 Then
                            Throw New PAException("TYPE_OVER_LIMIT", "ひと月当りのメッセージ一覧が100ページを超えました。")
                        End If
                    End If
                Loop

                If url_dllist_file.Count > 0 Then
                    Dim list_filebody As String = "<html><body>"
                    For Each file_in_list As String In url_dllist_file
                        list_filebody = list_filebody & "<a target='windowA' href='" & file_in_list & "'>" & file_in_list & "</a><br />"
                    Next
                    list_filebody = list_filebody & "</body></html>"
                    ' The index name holds the box, the year and the month, with the month
                    ' zero-padded so that 3 becomes 03.
                    PAUtils.WriteTextPA(PACfg.PathMsgWork() & "msg_list_" & box_str & "_" & year & "_" & String.Format("{0:00}", month) & ".html", list_filebody)
                    url_dllist_file.Clear()
                End If
            Next
        Loop

    End Sub
    ''' <summary>
    ''' Selects the combo entries whose text equals the given year and month. Val yields a Double,
    ''' so each item's text is compared as a number, and "03" matches 3. No Exit For follows a
    ''' match, so the last match wins.
    ''' </summary>
    Public Shared Sub SelectYMComb(year As Integer, month As Integer, ByRef form As PAForm)
        With form.ComboBoxStartMsgYear
            For i As Integer = 0 To .Items.Count - 1
                If .Items.Item(i).ToString() = Val(year) Then
                    .SelectedIndex = i
                    .ResetText()
                End If
            Next
        End With
        With form.ComboBoxStartMsgMonth
            For i As Integer = 0 To .Items.Count - 1
                If .Items.Item(i).ToString() = Val(month) Then
                    .SelectedIndex = i
                    .ResetText()
                End If
            Next
        End With
    End Sub
End Class
