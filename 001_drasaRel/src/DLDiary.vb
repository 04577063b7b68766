''' <summary>
''' Downloads the logged-in member's diary month by month into the diary work directory, starting
''' from the year and month stored in the current settings. For each month, executeMain pages
''' through the diary list and fetches every page of each listed diary with its attached images. It
''' then writes a per-month HTML index linking the saved files. SelectYMComb moves the form's start
''' year and month boxes to the month being worked on. Once more than 20 pages have been saved since
''' the last prompt, the user is asked whether to go on.
''' </summary>
Public Class DLDiary

    Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(DLDiary).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "日記ダウンロード"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)
        zenviTor.NSUtils.MkDirAll(PACfg.PathDiaryWork)

        'CookieContainerの取得（headerに認証情報をセット）
        Dim cc As New System.Net.CookieContainer
        ' The login returns the member id used in every list URL and leaves the session cookies in
        ' cc.
        Dim memberid = PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, cc, form)

        ' Counts diary pages saved, not diaries, and is reset after each confirmation.
        Dim saved_since_confirm As Integer
        Dim sets As PASettings = PACfg.GetCurrentSettings

        saved_since_confirm = 0

        Dim cal_cur As New zenviTor.NSCalendarCursor(CInt(sets.StartYear), CInt(sets.StartMonth))
        While cal_cur.moveNext
            susctr.SuspendCheck(10)

            Dim idx_y As Integer = cal_cur.GetIndexY
            Dim idx_m As Integer = cal_cur.GetIndexM

            '年月インデックスから日記一覧を取得
            Dim diary_file_list As New List(Of String)
            Dim page_idx As Integer = 1
            Dim is_last_list_page As Boolean = False
            While Not is_last_list_page
                susctr.SuspendCheck(10)

                Dim m_url As String = PACfg.UrlBase() & "?m=pc&a=page_fh_diary_list&target_c_member_id=" & memberid & "&year=" & idx_y & "&month=" & idx_m & "&page=" & page_idx
                Dim m_info As String = idx_y & "年" & idx_m & "月" & page_idx & "ページ目の年月日記一覧"
                Dim m_text As String = PAUtils.HttpGet(m_url, cc, m_info, form)

                If Not m_text.Contains(PACfg.GetExtensions("DLDiary.1", "<h3>各月の日記</h3>")) Then
                    Throw New PAException("TYPE_INVALIDATE_FORMAT", m_info)
                End If

                ' A list page without the "items shown" text has no entries. This ends the month,
                ' and a month with no diaries produces no index file.
                If Not m_text.Contains("件を表示") Then
                    is_last_list_page = True
                    Exit While
                End If
                ' Done only after a page with entries is found, so the boxes follow the month
                ' actually being downloaded.
                SelectYMComb(idx_y, idx_m, form)

                Dim d_list As List(Of String) = zenviTor.NSUtils.PickoutTexts(m_text, PACfg.GetExtensions("DLDiary.2", "<dl>(.*?)</dl>"))

                Dim log_pageinfo As String = idx_y & "年" & idx_m & "月(" & page_idx & "ページ目) "
                If page_idx = 1 Then
                    ' The prompt appears only at the first list page of a month, once more than 20
                    ' pages have been saved. For example, at 23 it asks about continuing, and
                    ' declining aborts with a user-cancel exception.
                    If saved_since_confirm > 20 Then 'ページを進めるときだけ。
                        If zenviTor.NSUtils.MsgConfirm(saved_since_confirm & "件処理しました。さらに" & log_pageinfo & "以降も取得しますか？") Then
                        Else
                            Throw New PAException("TYPE_USER_CANCEL", "")
                        End If
                        saved_since_confirm = 0
                    End If
                End If

                For Each d In d_list

                    Dim d_id As String = zenviTor.NSUtils.PickoutText(d, PACfg.GetExtensions("DLDiary.3", "<p><a href=""\./\?m=pc\&amp;a=page_fh_diary\&amp;target_c_diary_id=(.*?)\&amp"))
                    ' An entry whose link does not match the id pattern, or whose id would put its
                    ' pages outside the work directory, is skipped.
                    If d_id = "" OrElse Not IsUnderDir(PACfg.PathDiaryWork, "d_" & d_id & "_1.html") Then
                        Continue For
                    End If

                    Dim d_page_idx As Integer = 1

                    Dim is_last_diary_page As Boolean = False
                    Dim d_content_hist As String = ""
                    While Not is_last_diary_page
                        susctr.SuspendCheck(10)
                        Dim d_url = PACfg.UrlBase() & "?m=pc&a=page_fh_diary&target_c_diary_id=" & d_id & "&page=" & d_page_idx
                        Dim d_text As String = PAUtils.HttpGet(d_url, cc, log_pageinfo & "の日記" & d_id & "_" & d_page_idx, form)
                        ' A page identical to the previous fetch ends this diary. Without this
                        ' check, a server that keeps returning the same page would loop until the
                        ' page limit.
                        If d_content_hist = d_text Then 'トップページと同じ内容を掴んでくることがあるのを対策
                            is_last_diary_page = True
                            Exit While
                        End If
                        d_content_hist = d_text

                        ' From page 2 on, a page without the comment heading is taken as past the
                        ' last page and is not saved.
                        If Not d_text.Contains(PACfg.GetExtensions("DLDiary.5", "<h3>コメント</h3>")) Then
                            If (d_page_idx >= 2) Then
                                is_last_diary_page = True
                                Exit While
                            End If
                        End If

                        ' In trial mode each saved page uses up one unit of the remaining
                        ' allowance, and the label shows the new count.
                        If PAPermission.IsTrial Then
                            PAPermission.DecrementRemainder()
                            form.LabelRemainderDiaryCount.Text = PAPermission.GetRemainderDiary
                        End If
                        saved_since_confirm += 1
                        ' Pages are saved as d_{id}_{page}.html, the same name the path check
                        ' above tested for page 1.
                        PAUtils.WriteTextPA(PACfg.PathDiaryWork & "d_" & d_id & "_" & d_page_idx & ".html", d_text)
                        diary_file_list.Add("d_" & d_id & "_" & d_page_idx & ".html")

                        '日記付属メディア保存処理
                        Dim diary_item_list As List(Of String) = zenviTor.NSUtils.PickoutTexts(d_text, PACfg.GetExtensions("DLDiary.4", "<ul class=""photo"">(.*?)</ul>"))
                        For Each ci In diary_item_list
                            Dim diary_media_list As List(Of String) = zenviTor.NSUtils.PickoutTexts(ci, "<a href=""\./img\.php\?filename=(.*?)&amp;m=pc")
                            For Each cp In diary_media_list
                                susctr.SuspendCheck(10)
                                ' Media names that would resolve outside the work directory are
                                ' neither fetched nor listed.
                                If Not IsUnderDir(PACfg.PathDiaryWork, cp) Then
                                    Continue For
                                End If
                                Dim diary_photo_url As String = PACfg.UrlBase() & "img.php?filename=" & cp & "&m=pc"
                                PAUtils.HttpGet_ImgStoreOnce(diary_photo_url, cc, PACfg.PathDiaryWork & cp, log_pageinfo & "の日記" & d_id & "_" & d_page_idx & " 画像" & cp, form)
                                diary_file_list.Add(cp)
                            Next
                        Next

                        If d_text.Contains("page_size=100#commentList"">100件ずつ表示</a>") Then
                            'コメントが多すぎる。複数ページにまたがっている
                            d_page_idx += 1
                        Else
                            'コメントはすべて表示されている
                            is_last_diary_page = True
                            Exit While
                        End If

                        ' The page number is raised before this test, so page 21 raises an
                        ' over-limit error instead of being fetched.
                        If 20 < d_page_idx Then
                            Throw New PAException("TYPE_OVER_LIMIT", "コメントの多い日記が20ページを超えています。")
                        End If
                    End While
                Next

                page_idx += 1
                ' At most 10 list pages are read per month; needing an 11th raises an over-limit
                ' error.
                If 10 < page_idx Then
                    Throw New PAException("TYPE_OVER_LIMIT", "ひと月当りの日記が10ページを超えています。")
                End If
            End While

            If diary_file_list.Count <> 0 Then
                Dim diary_list_html As String = "<html><body>"
                For Each d In diary_file_list
                    diary_list_html &= "<a target='sns_d' href='" & d & "'>" & d & "</a><br />"
                Next
                diary_list_html &= "</body></html>"
                ' The index is named by year and two-digit month, so month 3 ends in "_03.html",
                ' and it links each saved page and image in the order they were fetched.
                PAUtils.WriteTextPA(PACfg.PathDiaryWork & "d_list_" & idx_y & "_" & String.Format("{0:00}", idx_m) & ".html", diary_list_html)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Selects the combo box items whose text matches the given year and month. A value with no
    ''' matching item leaves that box unchanged.
    ''' </summary>
    Public Shared Sub SelectYMComb(ByVal year As Integer, ByVal month As Integer, ByRef form As PAForm)
        For i As Integer = 0 To form.ComboBox_start_year.Items.Count - 1
            If form.ComboBox_start_year.Items(i).ToString = Val(year) Then
                form.ComboBox_start_year.SelectedIndex = i
                form.ComboBox_start_year.ResetText()
            End If
        Next
        For i As Integer = 0 To form.ComboBox_start_month.Items.Count - 1
            If form.ComboBox_start_month.Items(i).ToString = Val(month) Then
                form.ComboBox_start_month.SelectedIndex = i
                form.ComboBox_start_month.ResetText()
            End If
        Next
    End Sub

End Class
