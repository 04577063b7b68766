' Rebuilds the community and topic pages saved in the work folder PACfg.PathCommuWork. It reads
' every saved "topic_*.html" file into PneTopic objects, merging files that share a topic ID, and
' every "commu_*.html" file into PneCommunity objects. It attaches each topic to the community
' whose ID matches, then renders both kinds of page from the templates and writes them back over
' the same file names. ReadTopic has to run before ReadCommu, because ReadCommu groups the topic
' list it is given. The form's progress bar is reset by each stage in turn.
Imports System.IO
Imports System.Text
Imports zenviTor

Public Class RebuildCommu
    Inherits PAAction

    ''' <summary>
    ''' The three page templates are read from resources once, when the class is first used, and
    ''' every export then starts from fresh copies of them. Each placeholder in the form {[name]} is
    ''' filled with String.Replace, which replaces every occurrence.
    ''' </summary>
    Private Shared TPL_COMMU As String = PAUtils.ReadResource("tpl_commu.txt")
    Private Shared TPL_COMMU_TOPIC As String = PAUtils.ReadResource("tpl_commu_topic.txt")
    Private Shared TPL_COMMU_TOPIC_COMMENT As String = PAUtils.ReadResource("tpl_commu_topic_comment.txt")

    ''' <summary>
    ''' Row template for one entry in a community page's topic list, holding the 1-based position,
    ''' the topic page file name and the displayed title.
    ''' </summary>
    Private Shared TPL_COMMU_TOPIC_LIST As String = "<li>{[連番]}<a href=""{[ファイル名]}"">{[タイトル]}</a></li>"

    ''' <summary>
    ''' Shadows the base member so that the action is identified by this type's full name.
    ''' </summary>
    Public Shared Shadows Function getActionId() As String
        Return GetType(RebuildCommu).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "コミュニティ再構成"
    End Function

    ''' <summary>
    ''' Stops with an info message when the work folder is missing or no community file could be
    ''' read. Otherwise it parses topics, then communities, then exports both.
    ''' </summary>
    Public Overrides Sub executeMain(ByRef form As PAForm)
        Dim topic_list As List(Of PneTopic)
        Dim commu_list As List(Of PneCommunity)

        If (Not Directory.Exists(PACfg.PathCommuWork)) Then
            AddInfoMessage("再構成するコミュニティがありませんでした。")
            Return
        End If

        topic_list = ReadTopic(form)

        ' ReadTopic returns Nothing when it aborts on a malformed topic file. That result is
        ' replaced by an empty list here, so community pages are still rebuilt, only with no
        ' topics listed.
        If topic_list Is Nothing Then
            topic_list = New List(Of PneTopic)
        End If

        commu_list = ReadCommu(topic_list)
        ' ReadCommu also returns Nothing when it aborts, and that case is handled the same way as
        ' finding no community files.
        If (commu_list Is Nothing OrElse commu_list.Count = 0) Then
            AddInfoMessage("再構成するコミュニティがありませんでした。")
            Return
        End If

        form.ProgressBar.Minimum = 0
        ' This maximum only holds until ExportCommuAndTopic resets the bar to each community's own
        ' topic count.
        form.ProgressBar.Maximum = topic_list.Count
        ExportCommuAndTopic(commu_list, 0, form)

    End Sub

    ''' <summary>
    ''' フォルダ内の保存済みトピック情報を読み取ってリストへ展開
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadTopic(ByRef form As PAForm) As List(Of PneTopic)
        ' Scans the work folder and turns each topic file into a PneTopic with its header fields
        ' and comments. A file for a topic ID that is already in the list adds its comments to
        ' that existing object. Parsing relies on fixed HTML fragments and fixed-width date
        ' strings, so a differently shaped page yields empty fields or an exception.
        Dim files As String()
        Dim count As Integer
        Dim topic_fi As FileInfo
        Dim comment_idx As Integer

        Dim topic_y As PneTopic
        Dim topic_list As New List(Of PneTopic)
        Dim center_html As String
        Dim topic_file_html As String
        Dim topic_head As String
        Dim comment_list As List(Of String)
        Dim file_path As String
        Dim comment_dt As String
        Dim id_text As String
        Dim link_line As String
        Dim topic_dt As String
        Dim author_html As String
        Dim name_block As String
        Dim comment_html As String
        Dim topic_id As Integer
        Dim comment_y As PneTopicComment

        files = Directory.GetFiles(PACfg.PathCommuWork)
        count = 0

        form.ProgressBar.Minimum = 0
        ' The bar counts every file in the folder, skipped ones included, so it still reaches its
        ' maximum at the end of the scan.
        form.ProgressBar.Maximum = files.Count

        For Each file_path In files

            NSSw.f()

            count += 1
            form.ProgressBar.Value = count

            topic_fi = New FileInfo(file_path)
            ' Only files named "topic_*.html" are handled. The same folder also holds the
            ' community files and images.
            If (topic_fi.Extension <> ".html") Then
                Continue For
            End If
            If (topic_fi.Name.StartsWith("topic_") = False) Then
                Continue For
            End If

            form.DisplayMessage("仮保存したコミュニティトピックファイルの読み込み中：" + file_path)

            ' ファイル名をトピックID数値に変換
            ' 旧アルバムファイル名からも変換できるように次のようにしてある
            ' topic_663363932_20120429125125.html
            '        -> 663363932
            id_text = topic_fi.Name
            ' For "topic_663363932_20120429125125.html", the steps give
            ' "topic_663363932_20120429125125", then "663363932_20120429125125", then "663363932".
            id_text = id_text.Replace(".html", "")
            id_text = id_text.Replace("topic_", "")
            id_text = NSUtils.PickoutBefore(id_text, "_")
            ' A name whose ID part is not numeric is only skipped, while a file whose content
            ' fails IsTopicFormat aborts the whole scan.
            If (IsNumeric(id_text) = False) Then
                NSUtils.MsgInfo("次のファイルはトピックの形式ではありません。スキップします。" + topic_fi.Name)
                Continue For
            End If
            topic_id = Val(id_text)

            topic_file_html = PAUtils.ReadTextPA(file_path)

            If (PneTopic.IsTopicFormat(topic_file_html) = False) Then
                NSUtils.MsgErr("次のファイルはトピックの形式ではありません。中断します。" + topic_fi.Name)
                Return Nothing
            End If

            ' 同一トピIDの存在をチェックしている
            topic_y = Nothing
            ' A linear search on topic_id lets several files for the same topic (such as separate
            ' pages) merge into one object. Later files overwrite the header fields and add to the
            ' comment list.
            For Each s In topic_list
                If (s.topic_id = topic_id) Then
                    topic_y = s
                    Exit For
                End If
            Next

            ' なければトピックオブジェクト生成
            If (topic_y Is Nothing) Then
                topic_y = New PneTopic
                topic_y.topic_id = topic_id

                ' リストに追加
                topic_list.Add(topic_y)
            End If

            ' The community ID is taken from the digits after target_c_commu_id= in the link line.
            ' ReadCommu later uses it to attach this topic to its community.
            link_line = NSUtils.PickoutText(topic_file_html, "<div class=""parts linkLine""><ul class=""moreInfo"">(.*?)</ul></div>")
            link_line = NSUtils.PickoutText(link_line, "target_c_commu_id=([0-9]*?)"">")
            topic_y.commu_id = link_line

            ' トピックタイトル他を生成
            center_html = NSUtils.PickoutText(topic_file_html, "<div id=""Center"">(.*?)</div><\!-- Center -->")
            ' The header is the Center block up to the edit button. When that button is absent,
            ' PickoutBefore gives "", and the fallback pattern ending at the first closing
            ' dd/dl/div sequence is tried instead.
            topic_head = NSUtils.PickoutBefore(center_html, "<li><input type=""submit"" class=""input_submit"" value=""　編　集　"" /></li>")

            If (topic_head = "") Then
                Debug.Print("PickoutBeforeにて「キーワード不正」は想定済み")
                topic_head = NSUtils.PickoutText(center_html, "(.*?)</dd>\n</dl>\n</div></div>")
            End If
            If (topic_head = "") Then ' それでもダメなら仕方なし・・
                Throw New ApplicationException("トピヘッダが取得できない")
            End If

            topic_y.topic_id = topic_id
            topic_y.topic_title = NSUtils.PickoutText(topic_head, "<div class=""title"">\n<p>(.*?)</p>\n</div>\n<div class=""name"">")

            topic_dt = NSUtils.PickoutText(topic_head, "<dt>(.*?)</dt>")
            ' The topic date is cut at fixed offsets, with year at 0, month at 5, day at 8, hour
            ' at 17 and minute at 20. A shorter date string throws ArgumentOutOfRangeException.
            topic_y.yyyy = topic_dt.Substring(0, 4)
            topic_y.mon = topic_dt.Substring(5, 2)
            topic_y.dd = topic_dt.Substring(8, 2)
            topic_y.hh = topic_dt.Substring(17, 2)
            topic_y.min = topic_dt.Substring(20, 2)
            ' last_update is built from zero-padded two-digit parts so that string comparison
            ' orders it by time. For example "2012年04月29日12時51分" sorts before "2012年05月01日09時00分"
            ' because "04" < "05".
            topic_y.last_update = topic_y.yyyy + "年" + topic_y.mon + "月" + topic_y.dd + "日" + topic_y.hh + "時" + topic_y.min + "分"

            name_block = NSUtils.PickoutText(topic_head, "<div class=""name"">\n<p>(.*?)</p>\n</div>")
            ' Without a name block, the author is stored as ID 0 with an empty name.
            If (name_block = "") Then
                topic_y.user_id = 0
                topic_y.user_name = ""
            Else
                topic_y.user_id = NSUtils.PickoutText(name_block, "target_c_member_id=([0-9]*?)"">")
                topic_y.user_name = NSUtils.PickoutText(name_block, "target_c_member_id=[0-9]*?"">(.*?)</a>")
            End If

            ' Only the header part is searched for the topic's own photos, so photos that belong
            ' to comments are not collected here.
            topic_y.img_ids = PAUtils.GetImgIdListFromPhotoUL(topic_head)
            topic_y.text = NSUtils.PickoutText(topic_head, "<p class=""text"">(.*?)</p>")

            ' トピック書き込みリストを作成
            comment_list = NSUtils.PickoutTexts(center_html, "\n<dl>\n(.*?)\n</dl>")

            ' 1つ目は本文なのでえんがちょ
            For comment_idx = 1 To comment_list.Count - 1

                comment_html = comment_list.Item(comment_idx)

                comment_y = New PneTopicComment
                topic_y.comments.Add(comment_y)

                comment_y.tc_seq = NSUtils.PickoutText(comment_html, "<p class=""heading""><strong>(.*?)</strong>")

                comment_dt = NSUtils.PickoutText(comment_html, "<dt>(.*?)</dt>")
                ' Comment dates use a different fixed layout from topic dates, with year at 0,
                ' month at 11, day at 14, hour at 23 and minute at 26.
                comment_y.tc_yyyy = comment_dt.Substring(0, 4)
                comment_y.tc_mon = comment_dt.Substring(11, 2)
                comment_y.tc_dd = comment_dt.Substring(14, 2)
                comment_y.tc_hh = comment_dt.Substring(23, 2)
                comment_y.tc_min = comment_dt.Substring(26, 2)

                Dim comment_update As String
                comment_update = comment_y.tc_yyyy + "年" + comment_y.tc_mon + "月" + comment_y.tc_dd + "日" + comment_y.tc_hh + "時" + comment_y.tc_min + "分"

                ' 経験測だと最終書込が必ずしも一番下でないので.. 一応比較して再度比較して確実にしてやる
                If (String.Compare(topic_y.last_update, comment_update) < 0) Then
                    ' last_update therefore ends up as the latest of the topic date and all
                    ' comment dates, whatever order the comments appear in.
                    topic_y.last_update = comment_update
                End If

                ' The author pattern includes this comment's own sequence number, so it matches
                ' the heading of this comment only. Any delete link after the author is cut off
                ' first.
                author_html = NSUtils.PickoutText(comment_html, "<p class=""heading""><strong>" & comment_y.tc_seq & "</strong>:(.*?)</p>")
                If (author_html.Contains("<a href=""./?m=pc&amp;a=page_c_topic_write_delete_confirm")) Then
                    author_html = NSUtils.PickoutBefore(author_html, "<a href=""./?m=pc&amp;a=page_c_topic_write_delete_confirm")
                End If

                ' ゴミ掃除
                author_html = author_html.Replace("<a href=""./?m=pc&amp;a=page_c_topic_write_delete_confirm&amp;target_c_commu_topic_comment_id=245794"">削除</a>", "")
                author_html = author_html.Trim(" "c)

                If (author_html = "") Then
                    ' これは管理人が書き込み削除した場合にnullだそうな。
                    comment_y.tc_user_name = ""
                    comment_y.tc_user_id = 0
                Else
                    ' The member ID and name come from the first member link in the author HTML.
                    ' This is the same way the topic author is read.
                    comment_y.tc_user_id = NSUtils.PickoutText(author_html, "target_c_member_id=([0-9]*?)"">")
                    comment_y.tc_user_name = NSUtils.PickoutText(author_html, "target_c_member_id=[0-9]*?"">(.*?)</a>")
                End If

                comment_y.tc_img_ids = PAUtils.GetImgIdListFromPhotoUL(comment_html)
                comment_y.tc_text = NSUtils.PickoutText(comment_html, "<p class=""text"">(.*?)</p>\n</div>\n")

            Next

            ' Sorting after every file keeps the merged comments ordered with
            ' PneTopicComment.Comparer, even when comments come from several files.
            topic_y.comments.Sort(New PneTopicComment.Comparer)

        Next

        Return topic_list

    End Function

    ''' <summary>
    ''' コミュニティ情報のリストを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadCommu(ByRef topic_list As List(Of PneTopic)) As List(Of PneCommunity)
        ' Builds one PneCommunity for each "commu_*.html" file and attaches to it every parsed
        ' topic whose commu_id matches. A non-numeric ID in the file name skips the file, while
        ' failing IsCommuTopFormat aborts the scan and returns Nothing.
        Dim commu_list As List(Of PneCommunity)
        Dim files As String()
        Dim file_path As String
        Dim comu_fi As FileInfo
        Dim comu_id As Integer
        Dim commu_html As String
        Dim commu_y As PneCommunity
        Dim id_text, admin_html, photo_src As String

        commu_list = New List(Of PneCommunity)

        files = Directory.GetFiles(PACfg.PathCommuWork)
        For Each file_path In files

            comu_fi = New FileInfo(file_path)
            If (comu_fi.Extension <> ".html") Then
                Continue For
            End If
            If (comu_fi.Name.StartsWith("commu_") = False) Then
                Continue For
            End If

            ' ファイル名をコミュニティID数値に変換
            id_text = comu_fi.Name
            ' Unlike topic names, community names carry no suffix after the ID. For example
            ' "commu_123.html" gives "123".
            id_text = id_text.Replace(".html", "")
            id_text = id_text.Replace("commu_", "")
            If (IsNumeric(id_text) = False) Then
                NSUtils.MsgInfo("次のファイルはコミュニティトップの形式ではありません。スキップします。" + comu_fi.Name)
                Continue For
            End If
            comu_id = Val(id_text)

            commu_html = PAUtils.ReadTextPA(file_path)

            ' The ID text is passed along with the page, so the format check is made against this
            ' particular community.
            If (PneCommunity.IsCommuTopFormat(commu_html, id_text) = False) Then
                NSUtils.MsgErr("次のファイルはコミュニティトップの形式ではありません。中断します。" + comu_fi.Name)
                Return Nothing
            End If

            commu_y = New PneCommunity
            commu_list.Add(commu_y)

            commu_y.commu_id = comu_id
            commu_y.commu_name = NSUtils.PickoutText(commu_html, "<tr><th>コミュニティ名</th><td>(.*?)</td></tr>")

            photo_src = NSUtils.PickoutText(commu_html, "<p class=""photo""><img src=""(.*?)"" class=""pict"" alt=""コミュニティ写真"" /></p>")
            ' The image ID is the filename= query value from the community photo's src, up to the
            ' first "&amp".
            commu_y.commu_img_id = NSUtils.PickoutText(photo_src, "filename=(.*?)&amp")

            commu_y.commu_start_date = NSUtils.PickoutText(commu_html, "<tr><th>開設日</th><td>(.*?)</td></tr>")

            admin_html = NSUtils.PickoutText(commu_html, "<tr><th>管理者</th><td>(.*?)</td></tr>")
            ' The admin ID comes from the member link, and the name from the first text between
            ' ">" and "</a>" in the same cell.
            commu_y.commu_admin_id = NSUtils.PickoutText(admin_html, "target_c_member_id=([0-9]*?)"">")
            commu_y.commu_admin_name = NSUtils.PickoutText(admin_html, ">(.*?)</a>")

            commu_y.commu_cat = NSUtils.PickoutText(commu_html, "<tr><th>カテゴリ</th><td>(.*?)</td></tr>")
            commu_y.commu_member_count = NSUtils.PickoutText(commu_html, "<tr><th>メンバー数</th><td>(.*?)</td></tr>")
            commu_y.commu_joken = NSUtils.PickoutText(commu_html, "<tr><th>参加条件と<br />公開範囲</th><td>(.*?)</td></tr>")
            commu_y.commu_des = NSUtils.PickoutText(commu_html, "<tr><th>コミュニティ<br />説明文</th><td>(.*?)</td></tr>")

            ' A topic whose community has no saved community file is matched by no community, so
            ' no page is written for it.
            For Each y In topic_list
                If (y.commu_id = commu_y.commu_id) Then
                    commu_y.topics.Add(y)
                End If
            Next

            ' A community's topics are sorted with PneTopic.Comparer before the topic list is
            ' built.
            commu_y.topics.Sort(New PneTopic.Comparer)

        Next

        Return commu_list

    End Function

    ''' <summary>
    ''' コミュニティ情報のリストを元に、ファイル生成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub ExportCommuAndTopic(ByVal commu_list As List(Of PneCommunity), ByVal cursor As Integer, ByRef form As PAForm)
        ' Writes one page per community and one per topic, each to PACfg.PathCommuWork plus the
        ' object's FileName_F. Each page is first passed to PALocalFileManager.executeRebuild and
        ' then saved with WriteTextPA. The cursor argument is reset before use, so the value
        ' passed in has no effect.
        Dim topic_list_html As StringBuilder
        Dim serial As Integer
        Dim tpl_comu As String
        Dim tpl_topic As String
        Dim tpl_comment As String
        Dim photo_list As StringBuilder
        Dim comments_html As StringBuilder
        Dim comment_photo_list As StringBuilder
        Dim title As String
        Dim size As Integer()
        Dim row As String

        For Each comu_y In commu_list
            NSSw.f()
            tpl_comu = TPL_COMMU
            tpl_comu = tpl_comu.Replace("{[SNS名]}", PACfg.SnsName)
            tpl_comu = tpl_comu.Replace("{[CSS_NAME]}", PACfg.CssName)
            tpl_comu = tpl_comu.Replace("{[ファイル名]}", comu_y.FileName_F)
            tpl_comu = tpl_comu.Replace("{[写真ファイル名]}", comu_y.commu_img_id)
            size = PneImgAreaInfo.CalcImgWidthHeight(PACfg.PathCommuWork, comu_y.commu_img_id, 180)
            ' size(0) fills the width slot and size(1) the height slot.
            tpl_comu = tpl_comu.Replace("{[写真幅]}", size(0))
            tpl_comu = tpl_comu.Replace("{[写真高さ]}", size(1))
            tpl_comu = tpl_comu.Replace("{[コミュニティ名]}", comu_y.commu_name)
            tpl_comu = tpl_comu.Replace("{[開設日]}", comu_y.commu_start_date)
            tpl_comu = tpl_comu.Replace("{[管理者名]}", comu_y.commu_admin_name)
            tpl_comu = tpl_comu.Replace("{[管理者ID]}", comu_y.commu_admin_id)
            tpl_comu = tpl_comu.Replace("{[カテゴリ]}", comu_y.commu_cat)
            tpl_comu = tpl_comu.Replace("{[メンバー数]}", comu_y.commu_member_count)
            tpl_comu = tpl_comu.Replace("{[参加条件と公開範囲]}", comu_y.commu_joken)
            tpl_comu = tpl_comu.Replace("{[説明文]}", comu_y.commu_des)

            ' The topic list is assembled from TPL_COMMU_TOPIC_LIST rows in the order left by the
            ' PneTopic.Comparer sort.
            topic_list_html = New StringBuilder

            serial = 0
            For Each y In comu_y.topics
                serial += 1
                row = TPL_COMMU_TOPIC_LIST
                title = y.topic_title
                ' Titles longer than 25 characters are cut to 23 and given "...". For example a
                ' 30-character title becomes 26 characters.
                If (title.Length > 25) Then
                    title = title.Substring(0, 23) + "..."
                End If
                ' The {[連番]} slot receives the topic's place in the list, from 1.
                row = row.Replace("{[連番]}", serial)
                row = row.Replace("{[ファイル名]}", y.FileName_F)
                ' The displayed title has the form "#title(n)", where n is the comment count. For
                ' example, a topic "Hello" with three comments shows "#Hello(3)".
                row = row.Replace("{[タイトル]}", "#" & title & "(" & y.comments.Count & ")")
                topic_list_html.Append(row)
            Next

            tpl_comu = tpl_comu.Replace("{[トピック一覧]}", topic_list_html.ToString)

            PALocalFileManager.executeRebuild(PACfg.PathCommuWork + comu_y.FileName_F, tpl_comu)
            PAUtils.WriteTextPA(PACfg.PathCommuWork + comu_y.FileName_F, tpl_comu)


            ' --------------------------------------------
            ' トピック書き込み

            cursor = 0
            ' The progress bar is reset for each community and counts only that community's
            ' topics.
            form.ProgressBar.Minimum = 0
            form.ProgressBar.Maximum = comu_y.topics.Count

            For Each topic_y In comu_y.topics

                cursor += 1
                form.ProgressBar.Value = cursor

                form.DisplayMessage("コミュニティトピックファイルの再構成＆書き出し中：" + topic_y.topic_title)
                tpl_topic = TPL_COMMU_TOPIC
                tpl_topic = tpl_topic.Replace("{[SNS名]}", PACfg.SnsName)
                tpl_topic = tpl_topic.Replace("{[CSS_NAME]}", PACfg.CssName)
                tpl_topic = tpl_topic.Replace("{[トピックID]}", topic_y.topic_id)
                tpl_topic = tpl_topic.Replace("{[コミュニティID]}", comu_y.commu_id)
                tpl_topic = tpl_topic.Replace("{[コミュニティ名]}", comu_y.commu_name)
                tpl_topic = tpl_topic.Replace("{[年]}", topic_y.yyyy)
                tpl_topic = tpl_topic.Replace("{[月]}", topic_y.mon)
                tpl_topic = tpl_topic.Replace("{[日]}", topic_y.dd)
                tpl_topic = tpl_topic.Replace("{[時]}", topic_y.hh)
                tpl_topic = tpl_topic.Replace("{[分]}", topic_y.min)
                tpl_topic = tpl_topic.Replace("{[タイトル]}", topic_y.topic_title)
                tpl_topic = tpl_topic.Replace("{[作成者]}", topic_y.user_name)
                tpl_topic = tpl_topic.Replace("{[作成者ID]}", topic_y.user_id)

                photo_list = New StringBuilder
                For Each photo_id In topic_y.img_ids
                    ' Each photo becomes a list item built by PneImgAreaInfo.CreateImgTag with 120
                    ' as its size argument. Comment photos below are built the same way.
                    photo_list.Append("<li>" + PneImgAreaInfo.CreateImgTag(PACfg.PathCommuWork, photo_id, 120) + "</li>")
                Next
                tpl_topic = tpl_topic.Replace("{[写真一覧]}", photo_list.ToString)

                tpl_topic = tpl_topic.Replace("{[本文]}", topic_y.text)

                comments_html = New StringBuilder
                ' Comments are rendered in their sorted order, and each gets its own copy of
                ' TPL_COMMU_TOPIC_COMMENT.
                For Each comment_y In topic_y.comments
                    tpl_comment = TPL_COMMU_TOPIC_COMMENT
                    tpl_comment = tpl_comment.Replace("{[連番]}", comment_y.tc_seq)
                    tpl_comment = tpl_comment.Replace("{[作成者名]}", comment_y.tc_user_name)
                    tpl_comment = tpl_comment.Replace("{[作成者ID]}", comment_y.tc_user_id)
                    tpl_comment = tpl_comment.Replace("{[年]}", comment_y.tc_yyyy)
                    tpl_comment = tpl_comment.Replace("{[月]}", comment_y.tc_mon)
                    tpl_comment = tpl_comment.Replace("{[日]}", comment_y.tc_dd)
                    tpl_comment = tpl_comment.Replace("{[時]}", comment_y.tc_hh)
                    tpl_comment = tpl_comment.Replace("{[分]}", comment_y.tc_min)

                    tpl_comment = tpl_comment.Replace("{[本文]}", comment_y.tc_text)

                    comment_photo_list = New StringBuilder
                    For Each photo_id In comment_y.tc_img_ids
                        comment_photo_list.Append("<li>" + PneImgAreaInfo.CreateImgTag(PACfg.PathCommuWork, photo_id, 120) + "</li>")
                    Next
                    tpl_comment = tpl_comment.Replace("{[写真一覧]}", comment_photo_list.ToString)
                    comments_html.Append(tpl_comment)

                    tpl_topic = tpl_topic.Replace("{[コミュニティID]}", comu_y.commu_id)
                    tpl_topic = tpl_topic.Replace("{[コミュニティ名]}", comu_y.commu_name)

                Next
                ' All comment blocks are joined and inserted into the single {[書き込み]} slot, after
                ' the topic's own fields have been filled.
                tpl_topic = tpl_topic.Replace("{[書き込み]}", comments_html.ToString)

                PALocalFileManager.executeRebuild(PACfg.PathCommuWork + topic_y.FileName_F, tpl_topic)
                PAUtils.WriteTextPA(PACfg.PathCommuWork + topic_y.FileName_F, tpl_topic)

            Next
        Next
    End Sub

End Class
