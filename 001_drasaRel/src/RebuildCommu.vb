Imports System.IO
Imports System.Text
Imports zenviTor

''' <summary>
''' This is the rebuild action. It parses the saved commu_*.html and topic_*.html pages in
''' PathCommuWork, then rewrites them from templates.
''' </summary>
Public Class RebuildCommu
    Inherits PAAction

    ''' <summary>
    ''' The templates are read once, when the type is first used, and shared by every run.
    ''' </summary>
    Private Shared TPL_COMMU As String = PAUtils.ReadResource("tpl_commu.txt")
    Private Shared TPL_COMMU_TOPIC As String = PAUtils.ReadResource("tpl_commu_topic.txt")
    Private Shared TPL_COMMU_TOPIC_COMMENT As String = PAUtils.ReadResource("tpl_commu_topic_comment.txt")

    Private Shared TPL_COMMU_TOPIC_LIST As String = "<li>{[連番]}<a href=""{[ファイル名]}"">{[タイトル]}</a></li>"

    Public Shared Shadows Function getActionId() As String
        Return GetType(RebuildCommu).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "コミュニティ再構成"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)
        Dim s1 As String

        Dim topic_list As List(Of PneTopic)
        Dim commu_list As List(Of PneCommunity)

        ' Without the work folder there is nothing to read, so the action ends with an info
        ' message.
        If (Not Directory.Exists(PACfg.PathCommuWork)) Then
            AddInfoMessage("再構成するコミュニティがありませんでした。")
            Return
        End If

        topic_list = ReadTopic(form)

        If topic_list Is Nothing Then
            topic_list = New List(Of PneTopic)
        End If

        commu_list = ReadCommu(topic_list)
        If (commu_list Is Nothing OrElse commu_list.Count = 0) Then
            AddInfoMessage("再構成するコミュニティがありませんでした。")
            Return
        End If

        s1 = 0
        form.ProgressBar.Minimum = 0
        ' ExportCommuAndTopic resets these bounds per community before it uses them.
        form.ProgressBar.Maximum = topic_list.Count
        ExportCommuAndTopic(commu_list, s1, form)

    End Sub

    ''' <summary>
    ''' フォルダ内の保存済みトピック情報を読み取ってリストへ展開
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadTopic(ByRef form As PAForm) As List(Of PneTopic)
        Dim ss As String()
        Dim count As Integer
        Dim e_fi As FileInfo
        Dim ai As Integer

        Dim topic_y As PneTopic
        Dim topic_list As New List(Of PneTopic)
        Dim topic_s As String
        Dim comment_s As String
        Dim comment_s1 As String
        Dim comment_list As List(Of String)
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim ai1 As Integer
        Dim comment_y As PneTopicComment

        ss = Directory.GetFiles(PACfg.PathCommuWork)
        count = 0

        form.ProgressBar.Minimum = 0
        form.ProgressBar.Maximum = ss.Count

        For Each s1 In ss

            NSSw.f()

            count += 1
            ' Every file in the folder advances the bar, including skipped ones, so the bar ends
            ' at the full file count.
            form.ProgressBar.Value = count

            e_fi = New FileInfo(s1)
            ' Only .html files whose names start with topic_ are parsed. Other files are skipped
            ' without a message.
            If (e_fi.Extension <> ".html") Then
                Continue For
            End If
            If (e_fi.Name.StartsWith("topic_") = False) Then
                Continue For
            End If

            form.DisplayMessage("仮保存したコミュニティトピックファイルの読み込み中：" + s1)

            ' ファイル名をトピックID数値に変換
            ' 旧アルバムファイル名からも変換できるように次のようにしてある
            ' topic_663363932_20120429125125.html
            '        -> 663363932
            s2 = e_fi.Name
            s2 = s2.Replace(".html", "")
            s2 = s2.Replace("topic_", "")
            s2 = NSUtils.PickoutBefore(s2, "_")
            ' A non-numeric ID only skips this file. A page in the wrong format (checked below)
            ' aborts the whole read.
            If (IsNumeric(s2) = False) Then
                NSUtils.MsgInfo("次のファイルはトピックの形式ではありません。スキップします。" + e_fi.Name)
                Continue For
            End If
            ' The ID must fit in an Integer. A digit string above Int32.MaxValue passes IsNumeric
            ' but overflows on this conversion.
            ai1 = Val(s2)

            ' s1 still holds the file path here. It is reused for comment dates inside the loop
            ' below, so the path must come from e_fi after that point.
            comment_s = PAUtils.ReadTextPA(s1)

            If (PneTopic.IsTopicFormat(comment_s) = False) Then
                NSUtils.MsgErr("次のファイルはトピックの形式ではありません。中断します。" + e_fi.Name)
                ' One malformed topic file stops all topic reading. The caller turns Nothing into
                ' an empty list, so community pages are still regenerated, with empty topic lists.
                Return Nothing
            End If

            ' 同一トピIDの存在をチェックしている
            topic_y = Nothing
            ' An earlier file with the same topic ID is reused, so its fields are overwritten by
            ' this file rather than a second object being created.
            For Each s In topic_list
                If (s.topic_id = ai1) Then
                    topic_y = s
                    Exit For
                End If
            Next

            ' なければトピックオブジェクト生成
            If (topic_y Is Nothing) Then
                topic_y = New PneTopic
                topic_y.topic_id = ai1

                ' リストに追加
                topic_list.Add(topic_y)
            End If

            ' The community ID is the target_c_commu_id value taken from the page's link line.
            s2 = NSUtils.PickoutText(comment_s, "<div class=""parts linkLine""><ul class=""moreInfo"">(.*?)</ul></div>")
            s2 = NSUtils.PickoutText(s2, "target_c_commu_id=([0-9]*?)"">")
            topic_y.commu_id = s2

            ' トピックタイトル他を生成
            topic_s = NSUtils.PickoutText(comment_s, "<div id=""Center"">(.*?)</div><\!-- Center -->")
            ' The header normally ends just before the edit button. When that button is absent,
            ' the text up to the closing </dd></dl> block is used instead.
            comment_s1 = NSUtils.PickoutBefore(topic_s, "<li><input type=""submit"" class=""input_submit"" value=""　編　集　"" /></li>")

            If (comment_s1 = "") Then
                Debug.Print("PickoutBeforeにて「キーワード不正」は想定済み")
                comment_s1 = NSUtils.PickoutText(topic_s, "(.*?)</dd>\n</dl>\n</div></div>")
            End If
            If (comment_s1 = "") Then ' それでもダメなら仕方なし・・
                Throw New ApplicationException("トピヘッダが取得できない")
            End If

            topic_y.topic_id = ai1
            topic_y.topic_title = NSUtils.PickoutText(comment_s1, "<div class=""title"">\n<p>(.*?)</p>\n</div>\n<div class=""name"">")

            s2 = NSUtils.PickoutText(comment_s1, "<dt>(.*?)</dt>")
            ' The topic date is read by fixed offsets: year 0-3, month 5-6, day 8-9, hour 17-18,
            ' minute 20-21. A missing or shorter <dt> (under 22 characters) throws
            ' ArgumentOutOfRangeException and stops the whole rebuild.
            topic_y.yyyy = s2.Substring(0, 4)
            topic_y.mon = s2.Substring(5, 2)
            topic_y.dd = s2.Substring(8, 2)
            topic_y.hh = s2.Substring(17, 2)
            topic_y.min = s2.Substring(20, 2)
            topic_y.last_update = topic_y.yyyy + "年" + topic_y.mon + "月" + topic_y.dd + "日" + topic_y.hh + "時" + topic_y.min + "分"

            s3 = NSUtils.PickoutText(comment_s1, "<div class=""name"">\n<p>(.*?)</p>\n</div>")
            ' A topic header with no name block gets user_id 0 and an empty user name.
            If (s3 = "") Then
                topic_y.user_id = 0
                topic_y.user_name = ""
            Else
                topic_y.user_id = NSUtils.PickoutText(s3, "target_c_member_id=([0-9]*?)"">").ToString
                topic_y.user_name = NSUtils.PickoutText(s3, "target_c_member_id=[0-9]*?"">(.*?)</a>")
            End If

            topic_y.img_ids = PAUtils.GetImgIdListFromPhotoUL(comment_s1)
            topic_y.text = NSUtils.PickoutText(comment_s1, "<p class=""text"">(.*?)</p>")

            ' トピック書き込みリストを作成
            comment_list = NSUtils.PickoutTexts(topic_s, "\n<dl>\n(.*?)\n</dl>")

            ' 1つ目は本文なのでえんがちょ
            For ai = 1 To comment_list.Count - 1

                s4 = comment_list.Item(ai)

                comment_y = New PneTopicComment
                topic_y.comments.Add(comment_y)

                comment_y.tc_seq = NSUtils.PickoutText(s4, "<p class=""heading""><strong>(.*?)</strong>")

                s1 = NSUtils.PickoutText(s4, "<dt>(.*?)</dt>")
                ' Comment dates use a different layout from the topic header: year 0-3, month
                ' 11-12, day 14-15, hour 23-24, minute 26-27. The <dt> text must be at least 28
                ' characters long.
                comment_y.tc_yyyy = s1.Substring(0, 4)
                comment_y.tc_mon = s1.Substring(11, 2)
                comment_y.tc_dd = s1.Substring(14, 2)
                comment_y.tc_hh = s1.Substring(23, 2)
                comment_y.tc_min = s1.Substring(26, 2)

                Dim tt As String
                tt = comment_y.tc_yyyy + "年" + comment_y.tc_mon + "月" + comment_y.tc_dd + "日" + comment_y.tc_hh + "時" + comment_y.tc_min + "分"

                ' 経験測だと最終書込が必ずしも一番下でないので.. 一応比較して再度比較して確実にしてやる
                If (String.Compare(topic_y.last_update, tt) < 0) Then
                    topic_y.last_update = tt
                End If

                s2 = NSUtils.PickoutText(s4, "<p class=""heading""><strong>" & comment_y.tc_seq & "</strong>:(.*?)</p>")
                ' Anything from the delete-confirm link onward is cut off, so only the author
                ' markup remains.
                If (s2.Contains("<a href=""./?m=pc&amp;a=page_c_topic_write_delete_confirm")) Then
                    s2 = NSUtils.PickoutBefore(s2, "<a href=""./?m=pc&amp;a=page_c_topic_write_delete_confirm")
                End If

                ' ゴミ掃除
                s2 = s2.Replace("<a href=""./?m=pc&amp;a=page_c_topic_write_delete_confirm&amp;target_c_commu_topic_comment_id=245794"">削除</a>", "")
                s2 = s2.Trim(" "c)

                ' An empty author means the post was deleted by the administrator. The ID becomes
                ' 0 and the name stays empty.
                If (s2 = "") Then
                    ' これは管理人が書き込み削除した場合にnullだそうな。
                    comment_y.tc_user_name = ""
                    comment_y.tc_user_id = 0
                Else
                    comment_y.tc_user_id = NSUtils.PickoutText(s2, "target_c_member_id=([0-9]*?)"">").ToString
                    comment_y.tc_user_name = NSUtils.PickoutText(s2, "target_c_member_id=[0-9]*?"">(.*?)</a>")
                End If

                comment_y.tc_img_ids = PAUtils.GetImgIdListFromPhotoUL(s4)
                comment_y.tc_text = NSUtils.PickoutText(s4, "<p class=""text"">(.*?)</p>\n</div>\n")

            Next

            ' Comments are sorted once, after every comment of this file has been added.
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
        Dim commu_list As List(Of PneCommunity)
        Dim ss As String()
        Dim s1 As String
        Dim comu_fi As FileInfo
        Dim comu_id As Integer
        Dim comu_s As String
        Dim commu_y As PneCommunity
        Dim s2, s4 As String

        commu_list = New List(Of PneCommunity)

        ss = Directory.GetFiles(PACfg.PathCommuWork)
        For Each s1 In ss

            comu_fi = New FileInfo(s1)
            If (comu_fi.Extension <> ".html") Then
                Continue For
            End If
            ' Only files named commu_<digits>.html are treated as community top pages.
            If (comu_fi.Name.StartsWith("commu_") = False) Then
                Continue For
            End If

            ' ファイル名をコミュニティID数値に変換
            s2 = comu_fi.Name
            s2 = s2.Replace(".html", "")
            s2 = s2.Replace("commu_", "")
            ' Unlike topic names, no trailing part after "_" is cut off here, so the whole
            ' remainder must be numeric.
            If (IsNumeric(s2) = False) Then
                NSUtils.MsgInfo("次のファイルはコミュニティトップの形式ではありません。スキップします。" + comu_fi.Name)
                Continue For
            End If
            comu_id = Val(s2)

            comu_s = PAUtils.ReadTextPA(s1)

            If (PneCommunity.IsCommuTopFormat(comu_s, s2) = False) Then
                NSUtils.MsgErr("次のファイルはコミュニティトップの形式ではありません。中断します。" + comu_fi.Name)
                ' Returning Nothing makes the caller report that there is nothing to rebuild, so
                ' no page is written at all.
                Return Nothing
            End If

            commu_y = New PneCommunity
            commu_list.Add(commu_y)

            commu_y.commu_id = comu_id
            commu_y.commu_name = NSUtils.PickoutText(comu_s, "<tr><th>コミュニティ名</th><td>(.*?)</td></tr>")

            s4 = NSUtils.PickoutText(comu_s, "<p class=""photo""><img src=""(.*?)"" class=""pict"" alt=""コミュニティ写真"" /></p>")
            commu_y.commu_img_id = NSUtils.PickoutText(s4, "filename=(.*?)&amp")

            commu_y.commu_start_date = NSUtils.PickoutText(comu_s, "<tr><th>開設日</th><td>(.*?)</td></tr>")

            s2 = NSUtils.PickoutText(comu_s, "<tr><th>管理者</th><td>(.*?)</td></tr>")
            commu_y.commu_admin_id = NSUtils.PickoutText(s2, "target_c_member_id=([0-9]*?)"">")
            commu_y.commu_admin_name = NSUtils.PickoutText(s2, ">(.*?)</a>")

            commu_y.commu_cat = NSUtils.PickoutText(comu_s, "<tr><th>カテゴリ</th><td>(.*?)</td></tr>")
            commu_y.commu_member_count = NSUtils.PickoutText(comu_s, "<tr><th>メンバー数</th><td>(.*?)</td></tr>")
            commu_y.commu_joken = NSUtils.PickoutText(comu_s, "<tr><th>参加条件と<br />公開範囲</th><td>(.*?)</td></tr>")
            commu_y.commu_des = NSUtils.PickoutText(comu_s, "<tr><th>コミュニティ<br />説明文</th><td>(.*?)</td></tr>")

            ' A topic is attached only to a community whose commu_ page was read. Topics whose
            ' community page is absent are never written out.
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
        Dim sb0 As StringBuilder
        Dim i1 As Integer
        Dim tpl_comu As String
        Dim tpl_topic As String
        Dim tpl_comment As String
        Dim sb1 As StringBuilder
        Dim sb2 As StringBuilder
        Dim sb3 As StringBuilder
        Dim s1 As String
        Dim ss As Integer()
        Dim s2 As String

        For Each comu_y In commu_list
            NSSw.f()
            tpl_comu = TPL_COMMU
            tpl_comu = tpl_comu.Replace("{[SNS名]}", PACfg.SnsName)
            tpl_comu = tpl_comu.Replace("{[CSS_NAME]}", PACfg.CssName)
            tpl_comu = tpl_comu.Replace("{[ファイル名]}", comu_y.FileName_F)
            tpl_comu = tpl_comu.Replace("{[写真ファイル名]}", comu_y.commu_img_id)
            ss = PneImgAreaInfo.CalcImgWidthHeight(PACfg.PathCommuWork, comu_y.commu_img_id, 180)
            ' ss(0) fills the width slot and ss(1) the height slot.
            tpl_comu = tpl_comu.Replace("{[写真幅]}", ss(0))
            tpl_comu = tpl_comu.Replace("{[写真高さ]}", ss(1))
            tpl_comu = tpl_comu.Replace("{[コミュニティ名]}", comu_y.commu_name)
            tpl_comu = tpl_comu.Replace("{[開設日]}", comu_y.commu_start_date)
            tpl_comu = tpl_comu.Replace("{[管理者名]}", comu_y.commu_admin_name)
            tpl_comu = tpl_comu.Replace("{[管理者ID]}", comu_y.commu_admin_id)
            tpl_comu = tpl_comu.Replace("{[カテゴリ]}", comu_y.commu_cat)
            tpl_comu = tpl_comu.Replace("{[メンバー数]}", comu_y.commu_member_count)
            tpl_comu = tpl_comu.Replace("{[参加条件と公開範囲]}", comu_y.commu_joken)
            tpl_comu = tpl_comu.Replace("{[説明文]}", comu_y.commu_des)

            sb0 = Nothing
            If (sb0 Is Nothing) Then
                sb0 = New StringBuilder

                i1 = 0
                For Each y In comu_y.topics
                    i1 += 1
                    s2 = TPL_COMMU_TOPIC_LIST
                    s1 = y.topic_title
                    ' Titles longer than 25 characters are cut to 23 plus "...". A 30-character
                    ' title becomes 26 characters.
                    If (s1.Length > 25) Then
                        s1 = s1.Substring(0, 23) + "..."
                    End If
                    ' The {[連番]} slot receives the topic's place in the list, from 1.
                    s2 = s2.Replace("{[連番]}", i1)
                    s2 = s2.Replace("{[ファイル名]}", y.FileName_F)
                    ' The link text is "#", the title, then the comment count in parentheses, for
                    ' example #Hello(12).
                    s2 = s2.Replace("{[タイトル]}", "#" & s1 & "(" & y.comments.Count & ")")
                    sb0.Append(s2)
                Next

            End If
            ' The topic list markup replaces {[トピック一覧]}. A community without topics gets an empty
            ' list.
            tpl_comu = tpl_comu.Replace("{[トピック一覧]}", sb0.ToString)

            PALocalFileManager.executeRebuild(PACfg.PathCommuWork + comu_y.FileName_F, tpl_comu)
            PAUtils.WriteTextPA(PACfg.PathCommuWork + comu_y.FileName_F, tpl_comu)


            ' --------------------------------------------
            ' トピック書き込み

            cursor = 0
            ' The range is reset for each community, so the bar shows progress within the current
            ' community's topics only.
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

                sb1 = New StringBuilder
                For Each photo_id In topic_y.img_ids
                    sb1.Append("<li>" + PneImgAreaInfo.CreateImgTag(PACfg.PathCommuWork, photo_id, 120) + "</li>")
                Next
                tpl_topic = tpl_topic.Replace("{[写真一覧]}", sb1.ToString)

                tpl_topic = tpl_topic.Replace("{[本文]}", topic_y.text)

                sb2 = New StringBuilder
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

                    sb3 = New StringBuilder
                    For Each photo_id In comment_y.tc_img_ids
                        sb3.Append("<li>" + PneImgAreaInfo.CreateImgTag(PACfg.PathCommuWork, photo_id, 120) + "</li>")
                    Next
                    tpl_comment = tpl_comment.Replace("{[写真一覧]}", sb3.ToString)
                    sb2.Append(tpl_comment)

                    tpl_topic = tpl_topic.Replace("{[コミュニティID]}", comu_y.commu_id)
                    tpl_topic = tpl_topic.Replace("{[コミュニティ名]}", comu_y.commu_name)

                Next
                tpl_topic = tpl_topic.Replace("{[書き込み]}", sb2.ToString)

                PALocalFileManager.executeRebuild(PACfg.PathCommuWork + topic_y.FileName_F, tpl_topic)
                PAUtils.WriteTextPA(PACfg.PathCommuWork + topic_y.FileName_F, tpl_topic)

            Next
        Next
    End Sub

End Class
