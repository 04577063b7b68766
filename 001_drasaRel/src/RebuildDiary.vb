' Rebuilds locally viewable diary pages from the diary pages saved earlier in the diary work
' directory. executeMain first parses each saved page with regular expressions, each of which can
' be replaced through a GetExtensions key. Pages that share a diary serial are merged into one
' PneDiary inside a PneDiaries collection. The diaries are then sorted, and each one fills the
' diary template with the shared diary list, its own fields and its comment blocks before being
' written back into the same directory.
Imports zenviTor
Imports System.Text

Public Class RebuildDiary : Inherits PAAction

    ''' <summary>
    ''' Both templates are read once, when the class is first used; executeMain fills their {[...]}
    ''' placeholders with plain string Replace calls.
    ''' </summary>
    Shared TPL_DIARY As String = PAUtils.ReadResource("tpl_diary.txt")
    Shared TPL_DIARY_COMMENT As String = PAUtils.ReadResource("tpl_daiary_comment.txt")

    ''' <summary>
    ''' One entry of the diary list: {[連番]} gets the 1-based position after sorting, {[ファイル名]} the
    ''' rebuilt page name and {[タイトル]} the label built in executeMain.
    ''' </summary>
    Shared TPL_DIARY_LIST As String = "<li>{[連番]}<a href=""{[ファイル名]}"">{[タイトル]}</a></li>"


    ''' <summary>
    ''' Passed to PAUtils.NicknameWithLink for every comment and set back to Nothing when
    ''' executeMain finishes.
    ''' </summary>
    Shared nicknameWithLinkCache As NSMap = Nothing


    Public Shared Function getActionId() As String
        Return GetType(RebuildDiary).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function


    Public Overrides Function getActionDesc() As String
        Return "日記再構成"
    End Function


    Public Overrides Sub executeMain(ByRef form As PAForm)

        ' Without the work directory there is nothing to parse, so the action only reports an info
        ' message.
        If Not IO.Directory.Exists(PACfg.PathDiaryWork()) Then
            Me.AddInfoMessage("再構成する日記がありませんでした。")
            Return
        End If

        '   手順
        '   仮保存場所から全日記ファイルを読み込む。
        '   日記内容解析
        '   日記ファイル名をキーに日記内容をソート
        '   日記内容から、日記本文、日記一覧、コメントタグを生成
        '   日記本文形成テンプレートに日記内容を適用する


        Dim pneDs As New PneDiaries()
        ' Filtering happens inside the loop, so the progress bar maximum is the full file count
        ' and it also advances for skipped files.
        Dim arrFn As String() = IO.Directory.GetFiles(PACfg.PathDiaryWork())
        Dim cnt As Integer = 0

        form.ProgressBar.Minimum = 0
        form.ProgressBar.Maximum = arrFn.Count

        ' 仮作成された日記ファイルから日記を作成する
        For Each fn As String In arrFn

            cnt += 1
            form.ProgressBar.Value = cnt

            '   日記html以外のファイルは対象外
            If PickoutAfter(fn, ".") = "html" Then

                If fn.Contains("d_list_") OrElse fn.Contains("f_d_") Then
                    '   一覧ファイル
                    '   一度保存した再構成済みの日記を対象外にする
                    Continue For
                End If

                Dim text As String = CStr(ReadTextPA(fn))

                ' A file is skipped only when both markers are missing, so a page that has just
                ' one of the two links is still parsed.
                If Not text.Contains("前の日記") And Not text.Contains("次の日記") Then
                    '   日記以外のhtmlファイル対象外
                    '   目印：「前の日記」が含まれていなければ日記ではない。
                    Continue For
                End If

                form.DisplayMessage("仮保存した日記ファイルの読み込み中：" & fn)


                pneDs.user_name = "あなた"


                '   ファイル名から日記の連番を取得して、すでに同名の日記が存在しているか確認して、
                '   存在していればそこに上書き、存在しなければ新規日記オブジェクトを作ってアサインする
                Dim x_fn As String = PickoutAfter(fn, PACfg.PathDiaryWork())
                ' For a name such as d_12_3.html, removing d_ and .html leaves 12_3, and the cut
                ' at the underscore leaves 12, so pages 12_1 and 12_3 fill the same PneDiary.
                ' Replace removes every d_ in the name, not only the prefix.
                x_fn = x_fn.Replace("d_", "")
                x_fn = x_fn.Replace(".html", "")
                x_fn = PickoutBefore(x_fn, "_")
                Dim pneDy As PneDiary = Nothing
                ' A new object is added only when no diary matches, so file_name stays unique
                ' within pneDs.diaries.
                For Each x_pneDy As PneDiary In pneDs.diaries
                    If x_pneDy.file_name = x_fn Then
                        pneDy = x_pneDy
                    End If
                Next
                If pneDy Is Nothing Then
                    pneDy = New PneDiary()
                    pneDs.diaries.Add(pneDy)
                End If

                '   日記本文を解析する
                Dim head As String = PickoutText(text, GetExtensions("RebuildDiary.1", "<div id=""Center"">(.*?)<li><input type=""submit"" class=""input_submit"" value=""　編　集　"" /></li>"))
                Dim content As String = PickoutText(text, GetExtensions("RebuildDiary.2", "<div id=""Center"">(.*?)</div><\!-- Center -->"))

                pneDy.file_name = x_fn
                pneDy.title = PickoutText(head, GetExtensions("RebuildDiary.3", "<div class=""title"">\n<p class=""heading"">(.*?)</p>\n</div>\n<div class=""body"">"))

                ' With RebuildDiary.4 set to TRUE, each date part comes from its own configured
                ' regex. Otherwise the date text is cut at fixed positions: year 0-3, month 11-12,
                ' day 14-15, hour 23-24 and minute 26-27. Text shorter than 28 characters leaves
                ' the fields as they were, so a later page cannot clear dates set by an earlier
                ' one.
                If GetExtensions("RebuildDiary.4", "") <> "TRUE" Then
                    Dim x_dt As String = PickoutText(head, "<dl>\n<dt>(.*?)</dt>\n<dd>\n<div class=""title"">")
                    If 28 <= x_dt.Length Then
                        pneDy.yyyy = x_dt.Substring(0, 4)
                        pneDy.mo = x_dt.Substring(11, 2)
                        pneDy.dd = x_dt.Substring(14, 2)
                        pneDy.hh = x_dt.Substring(23, 2)
                        pneDy.mi = x_dt.Substring(26, 2)
                    End If
                Else
                    pneDy.yyyy = PickoutText(head, GetExtensions("RebuildDiary.5", ""))
                    pneDy.mo = PickoutText(head, GetExtensions("RebuildDiary.6", ""))
                    pneDy.dd = PickoutText(head, GetExtensions("RebuildDiary.7", ""))
                    pneDy.hh = PickoutText(head, GetExtensions("RebuildDiary.8", ""))
                    pneDy.mi = PickoutText(head, GetExtensions("RebuildDiary.9", ""))
                End If

                pneDy.hani = PickoutText(head, GetExtensions("RebuildDiary.10", "<p class=""public"">\n\（(.*?)）\n</p></div>"))


                ' Only the first photo list is read. The image list is cleared before it is
                ' refilled, so a later page of the same diary replaces it rather than adding to
                ' it.
                Dim photo As List(Of String) = PickoutTexts(head, GetExtensions("RebuildDiary.11", "<ul class=""photo"">(.*?)</ul>"))

                If 0 < photo.Count Then
                    '   写真を解析する
                    Dim img_file_names As List(Of String) = PickoutTexts(photo(0), "<a href=""\./img\.php\?filename=(.*?)&amp;m=pc")

                    pneDy.img_file_names.Clear()
                    For Each x_file_name As String In img_file_names
                        pneDy.img_file_names.Add(x_file_name)
                    Next

                Else
                    '   写真が含まれない日記も存在する
                End If

                '   本文
                pneDy.text = PickoutText(head, GetExtensions("RebuildDiary.15", "<div class=""body"">(.*?)</div>\n</dd>"))
                ' When the body capture still contains the photo list, only the text after it is
                ' kept, so images appear once, through {[写真一覧]}.
                If pneDy.text.Contains("<ul class=""photo"">") Then
                    pneDy.text = PickoutAfter(pneDy.text, "</a></li></ul>")
                End If


                If GetExtensions("RebuildDiary.4", "") = "TRUE" Then
                    pneDy.pre_url = PickoutText(content, GetExtensions("RebuildDiary.13", ""))
                    pneDy.next_url = PickoutText(content, GetExtensions("RebuildDiary.14", ""))
                Else
                    Dim sec As String = PickoutText(content, "<div class=""parts prevNextLinkLine"">(.*?)</p></div>")
                    Dim seP As String = PickoutText(PickoutText(sec, "<p class=""prev"">(.*?)前の日記"), "target_c_diary_id=(.*?)"">")
                    Dim seN As String = PickoutText(PickoutText(sec, "<p class=""next"">(.*?)次の日記"), "target_c_diary_id=(.*?)"">")
                    ' Empty captures are ignored, so a link found on any page of the diary
                    ' survives a later page that lacks it.
                    If 0 <> seP.Length Then
                        pneDy.pre_url = seP
                    End If
                    If 0 <> seN.Length Then
                        pneDy.next_url = seN
                    End If
                End If

                '   コメント解析
                Dim comment As List(Of String) = PickoutTexts(content, GetExtensions("RebuildDiary.16", "\n<dl>\n(.*?)\n</dl>"))
                ' Index 0 is skipped, so the first <dl> block of content is never taken as a
                ' comment; the entry itself is a <dl> block too, as the date regex on head shows.
                For i As Integer = 1 To comment.Count - 1
                    NSSw.s("RD.1")
                    Dim x_co As String = comment(i)
                    Dim co As New PneDiary.Comment()

                    pneDy.comments.Add(co)


                    co.seq = PickoutText(x_co, GetExtensions("RebuildDiary.18", "<p class=""heading""><strong>(.*?)</strong>"))
                    ' A heading without a number gets the comment's 1-based position among this
                    ' page's matches.
                    If co.seq = "" Then
                        co.seq = i
                    End If
                    NSSw.s("")
                    Dim mi As String = PickoutText(x_co, GetExtensions("RebuildDiary.26", "<p class=""heading"">(.*?)</p>"))
                    NSSw.s("")
                    Dim memberId As String = PARegex.diaryCommentMemberId(mi)
                    NSSw.s("")
                    Dim memberName As String = PARegex.diaryCommentMemberName(mi)
                    NSSw.s("")
                    co.user_name = PAUtils.NicknameWithLink(nicknameWithLinkCache, memberName, memberId)
                    NSSw.s("RD.2.2")
                    ' Comment dates use their own switch, RebuildDiary.19, which defaults to FALSE
                    ' and then uses the same fixed positions as the entry date.
                    If GetExtensions("RebuildDiary.19", "FALSE") = "FALSE" Then
                        Dim x_dt As String = PickoutText(x_co, "<dt>(.*?)<br /><input")
                        If 28 <= x_dt.Length Then
                            co.yyyy = x_dt.Substring(0, 4)
                            co.mo = x_dt.Substring(11, 2)
                            co.dd = x_dt.Substring(14, 2)
                            co.hh = x_dt.Substring(23, 2)
                            co.mi = x_dt.Substring(26, 2)
                        End If
                    Else
                        co.yyyy = PickoutText(x_co, GetExtensions("RebuildDiary.20", ""))
                        co.mo = PickoutText(x_co, GetExtensions("RebuildDiary.21", ""))
                        co.dd = PickoutText(x_co, GetExtensions("RebuildDiary.22", ""))
                        co.hh = PickoutText(x_co, GetExtensions("RebuildDiary.23", ""))
                        co.mi = PickoutText(x_co, GetExtensions("RebuildDiary.24", ""))
                    End If

                    NSSw.s("RD.3")

                    co.text = PickoutText(x_co, GetExtensions("RebuildDiary.25", "<p class=""text"">(.*?)</div>\n"))

                    NSSw.s("RD.4")

                    Dim x_p As String = PickoutText(x_co, "<ul class=""photo"">(.*?)</ul>")
                    Dim img_file_names As List(Of String) = PickoutTexts(x_p, "<a href=""\./img\.php\?filename=(.*?)&amp;m=pc")
                    For Each x_file_name As String In img_file_names
                        co.img_file_names.Add(x_file_name)
                    Next
                    NSSw.p("RD.4")
                Next

                ' Comments from every page of a diary pile up in one list, so they are sorted
                ' again after each page.
                pneDy.comments.Sort(New PneDiary.Comment.Comparer())

            End If

            NSSw.f()

        Next

        pneDs.diaries.Sort(New PneDiary.Comparer())

        '   日記を文字列に変換して書き出し
        cnt = 0
        form.ProgressBar.Value = cnt
        form.ProgressBar.Maximum = pneDs.diaries.Count
        Dim list As StringBuilder = Nothing
        For Each pneDy As PneDiary In pneDs.diaries

            NSSw.f()

            cnt += 1

            form.ProgressBar.Value = cnt

            form.DisplayMessage("仮保存した日記ファイルの再構成＆書き出し中：" & pneDy.title)


            Dim txt As String = TPL_DIARY

            txt = txt.Replace("{[SNS名]}", PACfg.SnsName())


            txt = txt.Replace("{[CSS_NAME]}", PACfg.CssName())

            txt = txt.Replace("{[ALBUM_DIR_NAME]}", "album_work")

            ' The diary list is the same on every page, so it is built on the first pass and
            ' reused.
            If list Is Nothing Then
                list = New StringBuilder()
                Dim renban As Integer = 0
                For Each dy As PneDiary In pneDs.diaries
                    renban += 1
                    Dim t As String = TPL_DIARY_LIST
                    Dim title As String = dy.title
                    ' Titles longer than 15 characters are cut to 13 characters plus an ellipsis,
                    ' so a 20-character title becomes 16 characters. Titles of 14 or 15 characters
                    ' stay whole.
                    If 15 < title.Length Then
                        title = title.Substring(0, 13) & "..."
                    End If
                    t = t.Replace("{[連番]}", renban)
                    t = t.Replace("{[ファイル名]}", dy.FileName_F)
                    ' For example, file_name 12, title Trip and 3 comments give the label #12
                    ' Trip(3).
                    t = t.Replace("{[タイトル]}", "#" & dy.file_name & " " & title & "(" & dy.comments.Count & ")")
                    list.Append(t)
                Next
            End If

            txt = txt.Replace("{[日記一覧]}", list.ToString())

            txt = txt.Replace("{[ファイル名]}", pneDy.FileName_F)

            txt = txt.Replace("{[ユーザ名]}", pneDs.user_name)

            txt = txt.Replace("{[タイトル]}", pneDy.title)

            txt = txt.Replace("{[年]}", pneDy.yyyy)
            txt = txt.Replace("{[月]}", pneDy.mo)
            txt = txt.Replace("{[日]}", pneDy.dd)
            txt = txt.Replace("{[時]}", pneDy.hh)
            txt = txt.Replace("{[分]}", pneDy.mi)

            txt = txt.Replace("{[公開範囲]}", pneDy.hani)

            Dim img_lis As New StringBuilder()

            For Each file_name As String In pneDy.img_file_names
                img_lis.Append("<li>" & PneImgAreaInfo.CreateImgTag(PACfg.PathDiaryWork(), file_name, 120) & "</li>")
            Next

            txt = txt.Replace("{[写真一覧]}", img_lis.ToString())

            txt = txt.Replace("{[本文]}", pneDy.text)

            txt = txt.Replace("{[前の日記URL]}", pneDy.PreUrl_F)

            txt = txt.Replace("{[次の日記URL]}", pneDy.NextUrl_F)


            Dim comment As New StringBuilder()

            For Each c As PneDiary.Comment In pneDy.comments

                Dim ctxt As String = TPL_DIARY_COMMENT

                ctxt = ctxt.Replace("{[連番]}", c.seq)

                ctxt = ctxt.Replace("{[投稿者]}", c.user_name)

                ctxt = ctxt.Replace("{[年]}", c.yyyy)
                ctxt = ctxt.Replace("{[月]}", c.mo)
                ctxt = ctxt.Replace("{[日]}", c.dd)
                ctxt = ctxt.Replace("{[時]}", c.hh)
                ctxt = ctxt.Replace("{[分]}", c.mi)

                ctxt = ctxt.Replace("{[本文]}", c.text)

                Dim pic_list As New StringBuilder()

                For Each file_name As String In c.img_file_names
                    pic_list.Append("<li>" & PneImgAreaInfo.CreateImgTag(PACfg.PathDiaryWork(), file_name, 120) & "</li>")
                Next

                ctxt = ctxt.Replace("{[写真一覧]}", pic_list.ToString())

                comment.Append(ctxt)

            Next

            txt = txt.Replace("{[コメント]}", comment.ToString())

            ' The path is built by plain concatenation, so PathDiaryWork is expected to end with a
            ' separator, as the earlier PickoutAfter on file names also assumes. The page goes to
            ' PALocalFileManager.executeRebuild and is then written with the same text.
            PALocalFileManager.executeRebuild(PACfg.PathDiaryWork() & pneDy.FileName_F, txt)
            PAUtils.WriteTextPA(PACfg.PathDiaryWork() & pneDy.FileName_F, txt)

            NSSw.f()

        Next

        nicknameWithLinkCache = Nothing

    End Sub

End Class
