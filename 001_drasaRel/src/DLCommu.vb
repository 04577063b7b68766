''' <summary>
''' Downloads one community's pages after logging in: the community top page and its photo, the
''' topic list, and then every page of each topic with its attached images. All of it is written
''' into the community work directory. executeMain first fetches and checks the top page. It then
''' either resumes from the topic id list kept in the current settings or rebuilds that list by
''' paging through the topic list and saves it back. Topics are fetched in ascending id order, and
''' the form's topic id box is moved on as each one finishes so a later run can pick up from there.
''' SaveUrlList writes an HTML index of the saved files every 20 topics and once more at the end.
''' </summary>
Public Class DLCommu

    Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(DLCommu).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "コミュニティダウンロード"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)
        'まず作業中ディレクトリを作成
        If Not System.IO.Directory.Exists(PACfg.PathCommuWork) Then
            System.IO.Directory.CreateDirectory(PACfg.PathCommuWork)
        End If

        'CookieContainerの取得（headerに認証情報をセット）
        Dim cc As New System.Net.CookieContainer
        ' Logs in with the form's user name and password and leaves the session cookies in cc,
        ' which every later HttpGet call here reuses.
        PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, cc, form)

        'フォームチェック
        Dim commu_id = form.TextBoxCommuId.Text
        If commu_id = "" Or commu_id = "0" Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "コミュニティIDに数字を入力してください。")
        End If

        'トップページ取得
        Dim text As String = PAUtils.HttpGet(PACfg.UrlBase() & "?m=pc&a=page_c_home&target_c_commu_id=" & commu_id, cc, "コミュニティトップ", form)
        ' The "not found" page is recognised before the format check, so a wrong id reports that
        ' no community exists rather than an unexpected format.
        If text.Contains("<td>該当するコミュニティが見つかりません。</td>") Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "該当するコミュニティが見つかりません。")
        End If
        If Not PneCommunity.IsCommuTopFormat(text, commu_id) Then
            Throw New PAException("TYPE_INVALIDATE_FORMAT", "コミュニティトップ")
        End If
        ' The community name is read only to show it in the confirmation prompt that follows.
        Dim commu_name As String = zenviTor.NSUtils.PickoutText(text, "<tr><th>コミュニティ名</th><td>(.*?)</td></tr>")

        Dim auto_continue As Boolean = False
        If Not zenviTor.NSUtils.MsgConfirm(commu_name & "のダウンロードを行いますか？") Then
            Throw New PAException("TYPE_USER_CANCEL", "")
        End If

        'フォーラムトップを保存
        Dim filename As String = "commu_" & commu_id & ".html"
        ' The top page is kept as commu_{id}.html; for id 12 that is commu_12.html.
        PAUtils.WriteTextPA(PACfg.PathCommuWork & filename, text)

        'コミュニティ写真(?)画像を保存
        Dim commu_pict As String = zenviTor.NSUtils.PickoutText(text, "<p class=""photo""><img src=""(.*?)"" class=""pict"" alt=""コミュニティ写真"" /></p>")
        ' The photo name is the text between "filename=" and "m=pc", cut at the first "&"; for
        ' example "img.php?filename=a_1.jpg&amp;m=pc" gives "a_1.jpg".
        Dim commu_pict_name As String = zenviTor.NSUtils.PickoutText(commu_pict, "filename=(.*?)m=pc")
        commu_pict_name = zenviTor.NSUtils.PickoutBefore(commu_pict_name, "&")
        ' An empty name (no photo) or a name that would resolve outside the work directory is not
        ' downloaded.
        If commu_pict_name <> "" AndAlso IsUnderDir(PACfg.PathCommuWork, commu_pict_name) Then
            PAUtils.HttpGet_ImgStoreOnce(PACfg.UrlBase() & "img.php?filename=" & commu_pict_name & "&m=pc", cc, PACfg.PathCommuWork & commu_pict_name, "コミュニティ写真" & commu_pict_name, form)
        End If

        'トピックIDのリストを取得＆中断状態から復帰
        Dim resume_key_topicid As Integer = 0
        ' The saved topic id list holds the community id at index 0 and the sorted topic ids after
        ' it. A resume is offered only when index 0 matches the id typed now.
        Dim sets As PASettings = PACfg.GetCurrentSettings
        Dim topic_id_list As New List(Of Integer)
        If sets.TopicIdList.Count <> 0 AndAlso sets.TopicIdList(0) = commu_id Then
            For i As Integer = 1 To sets.TopicIdList.Count - 1 'アクセス負担を考慮し前回の途中までしか取得しない。
                If i = 1 Then
                    ' Index 1 is the smallest stored id, because the list was sorted before it was
                    ' saved, so by itself this skips nothing; the topic id box can raise it below.
                    resume_key_topicid = sets.TopicIdList(i)
                End If
                topic_id_list.Add(sets.TopicIdList(i))
            Next
            topic_id_list.Sort()
            If zenviTor.NSUtils.MsgConfirm("前回の作業を継続する場合は「はい」を、最近書き込みがあった20件だけの場合や、全てを再取得する場合は、「いいえ」を押してください。") Then
            Else
                ' Answering no empties the list, which sends control into the rebuild branch just
                ' below.
                topic_id_list.Clear()
            End If
        Else
            topic_id_list = New List(Of Integer)
        End If

        If topic_id_list.Count = 0 Then
            resume_key_topicid = 0
            ' Resetting the box to 0 means the later comparison with the smallest topic id cannot
            ' raise the resume point on a fresh run.
            form.TextBoxTopicId.Text = 0
            form.TextBoxTopicId.Update()

            Dim new_topic_id_list As New List(Of Integer)
            Dim topic_list_page_idx As Integer = 1
            Dim max_page As Integer = 50 'とりあえず50 (実際にはそんなにないはず)
            While True
                'トピックリストページの一覧を取得
                Dim q_text As String = PAUtils.HttpGet(PACfg.UrlBase() & "?m=pc&a=page_c_topic_list&target_c_commu_id=" & commu_id & "&page=" & topic_list_page_idx, cc, "トピック一覧" & topic_list_page_idx & "ページ目", form)
                If Not q_text.Contains("<h3>トピックを作成する</h3>") Then
                    If auto_continue Then
                        If Not q_text.Contains("<h3>トピック一覧</h3>") Then Throw New PAException("TYPE_INVALIDATE_FORMAT", "トピック一覧")
                    End If
                End If

                ' A page without the topic list heading means the paging has gone past the last
                ' list page, so collection stops there.
                If Not q_text.Contains("<div class=""partsHeading""><h3>トピック一覧</h3></div>") Then
                    Exit While
                End If

                Dim topic_d_list As List(Of String) = zenviTor.NSUtils.PickoutTexts(q_text, "<dl>(.*?)</dl>\n")
                For Each d In topic_d_list
                    ' The capture runs from the topic id up to "</a>", giving text such as
                    ' 345">Title; the id is the part before the closing quote and bracket, so
                    ' "345".
                    Dim t_t_id_name As String = zenviTor.NSUtils.PickoutText(d, "<p class=""heading""><a href=""\./\?m=pc\&amp;a=page_c_topic_detail\&amp;target_c_commu_topic_id=(.*?)</a></p>\n")
                    If Not t_t_id_name.Contains(""">") Then
                        Throw New ApplicationException("トピック一覧のテキストからトピックのIDと名前の取得に失敗：" & d)
                    End If
                    Dim t_t_id As String = zenviTor.NSUtils.PickoutBefore(t_t_id_name, """>") 'あとで名前が必要になるかも、だけども。
                    new_topic_id_list.Add(t_t_id)
                Next
                If topic_list_page_idx = 1 Then
                    ' Answering yes after the first page keeps only that page's topics, which are
                    ' the most recently active ones.
                    If zenviTor.NSUtils.MsgConfirm("最近の書き込みがあった20件だけでよければ「はい」を、過去までさかのぼる場合は「いいえ」を押してください。") Then
                        Exit While
                    End If
                End If

                topic_list_page_idx += 1
                ' At most 50 list pages are read; asking for page 51 raises an over-limit error
                ' instead.
                If topic_list_page_idx > max_page Then
                    Throw New PAException("TYPE_OVER_LIMIT", "ひとつのトピック一覧が50ページ以上。")
                End If
            End While

            ' With no topics found, the method returns before the settings are overwritten, so any
            ' earlier saved list is left as it was.
            If new_topic_id_list.Count = 0 Then
                AddInfoMessage("ダウンロードするトピックがありませんでした。")
                Exit Sub
            End If
            new_topic_id_list.Sort()

            zenviTor.NSUtils.MsgInfo(new_topic_id_list.Count & "件のトピックを検出しました。")
            ' The list is rewritten as the community id followed by the sorted topic ids, which is
            ' the layout the resume check at the start expects.
            sets.TopicIdList.Clear()
            sets.TopicIdList.Add(commu_id)
            For Each t In new_topic_id_list
                sets.TopicIdList.Add(t)
            Next
            form.UIToSettingsAndSave()
            topic_id_list = new_topic_id_list
        End If

        ' A topic id box value above the smallest id becomes the resume point. For example, with
        ' ids 101, 150 and 200 and the box at 150, topic 101 is skipped.
        If Val(form.TextBoxTopicId.Text) > topic_id_list(0) Then
            resume_key_topicid = Val(form.TextBoxTopicId.Text)
        End If

        Dim t_url_list As New List(Of String)
        Dim t_cont_start As Integer = 0
        Dim t_cont_end As Integer = 0
        form.ProgressBar.Minimum = 0
        form.ProgressBar.Maximum = topic_id_list.Count
        For topic_id_list_idx As Integer = 0 To topic_id_list.Count - 1
            Dim t_id = topic_id_list(topic_id_list_idx)
            ' The bar counts list positions, including topics skipped by the resume point.
            form.ProgressBar.Value = topic_id_list_idx

            If t_id < resume_key_topicid Then
                Continue For
            End If

            ' t_url_list is empty at the start and after each SaveUrlList call, so t_cont_start is
            ' the first topic of the current batch and t_cont_end its latest.
            If t_url_list.Count = 0 Then
                t_cont_start = t_id
            End If
            t_cont_end = t_id

            Dim t_page_idx = 1
            While True
                Dim t_url = PACfg.UrlBase() & "?m=pc&a=page_c_topic_detail&target_c_commu_topic_id=" & t_id & "&page=" & t_page_idx
                Dim t_text As String = PAUtils.HttpGet(t_url, cc, "トピックID=" & t_id & "(" & t_page_idx & "ページ目)", form)
                If Not PneTopic.IsTopicFormat(t_text) Then
                    Throw New PAException("TYPE_INVALIDATE_FORMAT", "トピックID=" & t_id & "(" & t_page_idx & "ページ目)")
                End If
                ' From page 2 on, a page without the posts heading is taken as past the last page.
                ' The loop ends quietly, and that page is not saved.
                If t_page_idx >= 2 Then
                    If Not t_text.Contains("<h3>書き込み</h3>") Then
                        Exit While 'おそらく最後のページを超えている（エラーにはしない）
                    End If
                End If
                Dim t_filename As String = "topic_" & t_id & "_" & t_page_idx & ".html"
                PAUtils.WriteTextPA(PACfg.PathCommuWork & t_filename, t_text)
                t_url_list.Add(t_filename)

                '書き込み付属画像を保存
                Dim com_item_list As List(Of String) = zenviTor.NSUtils.PickoutTexts(t_text, "<ul class=""photo"">(.*?)</ul>")
                For Each ci In com_item_list
                    Dim com_photo_list As List(Of String) = zenviTor.NSUtils.PickoutTexts(ci, "<a href=""\./img\.php\?filename=(.*?)&amp;m=pc")
                    For Each cp In com_photo_list
                        ' Image names that would resolve outside the work directory are neither
                        ' downloaded nor listed.
                        If Not IsUnderDir(PACfg.PathCommuWork, cp) Then
                            Continue For
                        End If
                        Dim com_photo_url As String = PACfg.UrlBase() & "img.php?filename=" & cp & "&m=pc"
                        PAUtils.HttpGet_ImgStoreOnce(com_photo_url, cc, PACfg.PathCommuWork & cp, "トピックID=" & t_id & "(" & t_page_idx & "ページ目)の画像" & cp, form)
                        t_url_list.Add(cp)
                    Next
                Next

                ' The "show 100 at a time" link appears only when the comments span several pages,
                ' so its absence means this page was the last.
                If Not t_text.Contains("page_size=100#commentList"">100件ずつ表示</a>") Then
                    'すべてのコメントを表示している場合
                    Exit While
                Else
                    t_page_idx += 1
                    ' Page 51 of one topic raises an over-limit error rather than being fetched.
                    If 50 < t_page_idx Then
                        Throw New PAException("TYPE_OVER_LIMIT", "ひとつのトピックが50ページ以上です。(書き込みが1000を超えている)")
                    End If
                End If
            End While

            ' After a topic is finished, the box shows the next topic id. An interrupted run can
            ' then resume from it through the comparison before the loop.
            If topic_id_list_idx < topic_id_list.Count - 1 Then 'これ以上続きがある
                form.TextBoxTopicId.Text = topic_id_list(topic_id_list_idx + 1)
                form.TextBoxTopicId.Update()
            End If

            ' Indexes 19, 39, 59 and so on close a batch of 20 list positions. For example, with
            ' 45 topics, files are written after positions 19 and 39, and the last 5 are written
            ' after the loop.
            If topic_id_list_idx Mod 20 = 19 Then
                SaveUrlList(commu_id, t_cont_start, t_cont_end, t_url_list)
                If topic_id_list_idx < topic_id_list.Count - 1 Then
                    ' Stopping here leaves the box on the next topic, and the batch has already
                    ' been written, so nothing fetched is lost.
                    If Not zenviTor.NSUtils.MsgConfirm("連続して20件のトピックを取得しました。さらに続けますか？（あとで再開することもできます。）") Then
                        Exit For
                    End If
                End If
            End If
        Next

        ' Writes whatever the last, partial batch collected; an empty list means the last batch
        ' was already written inside the loop.
        If t_url_list.Count <> 0 Then
            SaveUrlList(commu_id, t_cont_start, t_cont_end, t_url_list)
        End If
    End Sub

    ''' <summary>
    ''' Writes an HTML page linking every saved page and image of one batch, named after the
    ''' community and the first and last topic id. For example, 12, 101 and 250 give
    ''' t_list_commu_12_101_250.html.
    ''' </summary>
    Public Shared Sub SaveUrlList(ByVal commu_id As String, ByVal start_topic_id As String, ByVal end_topic_id As String, ByRef t_url_list As List(Of String))
        Dim fname As String = "t_list_commu_" & commu_id & "_" & start_topic_id & "_" & end_topic_id & ".html"
        Dim t_list_html As String = "<html><body>"
        For Each u In t_url_list
            t_list_html &= "<a target='sns_t' href='" & u & "'>" & u & "</a><br />"
        Next
        t_list_html &= "</body></html>"
        PAUtils.WriteTextPA(PACfg.PathCommuWork & fname, t_list_html)
        ' Emptying the caller's list, which is passed ByRef, is what makes executeMain start a new
        ' batch and reset t_cont_start.
        t_url_list.Clear()
    End Sub

End Class
