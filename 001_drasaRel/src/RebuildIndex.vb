' Rebuilds every local preview section and the index page that links to them. executeMain calls
' PALocalFileManager.PrepareRebuild and then runs the diary, community, message, member and album
' rebuild actions on the same form. Next, RebuildIndexInit fetches missing common files and writes
' the bundled scripts, and FillFileList fills the index template once for each work directory.
' Last, it flushes the local file set and writes index.html under the SNS root, while
' RenbanComparer orders each directory's pages by the numbers in their names.
Imports zenviTor
Imports System.Text

Public Class RebuildIndex : Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(RebuildIndex).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "プレビュー再構成"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)

        Dim ms As New NSMap
        ms.Put("ellenixSL.NSRicheMessageBox.title", "選んでください。")
        ms.Put("doDiary", True)
        ms.Put("doCommu", True)
        ms.Put("doMsg", True)
        ms.Put("doMember", True)
        ms.Put("doAlbum", True)
        ms.Put("doDLLocalFile", True)
        Dim r As New NSRichMessageBox(ms)
        ' The dialog's result is read, but m is then replaced by a new map with every flag set to
        ' True, so every step below runs.
        Dim m As NSMap = r.GetResult()

        m = New NSMap()
        m.Put("doDiary", True)
        m.Put("doCommu", True)
        m.Put("doMsg", True)
        m.Put("doMember", True)
        m.Put("doAlbum", True)
        m.Put("doDLLocalFile", True)

        ' This runs before the section rebuilds. RebuildDiary, for one, passes each page it writes
        ' to PALocalFileManager.executeRebuild, and Flush near the end comes after all of them.
        PALocalFileManager.PrepareRebuild()

        If m.GetBoolean("doDiary") Then
            Dim rd As New RebuildDiary()
            rd.executeMain(form)
        End If
        If m.GetBoolean("doCommu") Then
            Dim rd As New RebuildCommu()
            rd.executeMain(form)
        End If
        If m.GetBoolean("doMsg") Then
            Dim rd As New RebuildMsg()
            rd.executeMain(form)
        End If
        If m.GetBoolean("doMember") Then
            Dim rd As New RebuildMember()
            rd.executeMain(form)
        End If
        If m.GetBoolean("doAlbum") Then
            Dim rd As New RebuildAlbum()
            rd.executeMain(form)
        End If

        ' The sections are rebuilt first so that their f_ pages exist when FillFileList scans the
        ' work directories.
        RebuildIndexInit(form)

        Dim html As String = PATplManager.GetTpl("tpl_index.txt")
        html = html.Replace("{[SNS名]}", PACfg.SnsName())
        html = html.Replace("{[CSS_NAME]}", PACfg.CssName())

        html = FillFileList(html, PACfg.PathDiaryWork(), "diary_work", "FILE_LIST_DIARY", "日記", form)
        html = FillFileList(html, PACfg.PathCommuWork(), "commu_work", "FILE_LIST_COMMU", "コミュニティ", form)
        html = FillFileList(html, PACfg.PathMsgWork(), "msg_work", "FILE_LIST_MSG", "メッセージ", form)
        html = FillFileList(html, PACfg.PathAlbumWork(), "album_work", "FILE_LIST_ALBUM", "アルバム", form)
        html = FillFileList(html, PACfg.PathMemberWork(), "member_work", "FILE_LIST_MEMBER", "メンバー", form)

        If m.GetBoolean("doDLLocalFile") Then
            '   ローカル用ファイル構成整備
            PALocalFileManager.Flush(form)
        End If

        Dim file As String = New IO.FileInfo(IO.Path.Combine(PACfg.PathSnsRoot(), "index.html")).FullName
        PAUtils.WriteTextPA(file, html)
        AddInfoMessage(file & "に書き出しました。")

    End Sub

    ''' <summary>
    ''' Downloads the common files through PAUtils.DLCommon, using the user name and password on the
    ''' form, when the CSS file or the profile items file is missing. A failure only adds a warning,
    ''' so the rebuild continues without those files. The bundled scripts are written into the
    ''' script directory on every call, and the diary command scripts only when the diary work
    ''' directory exists.
    ''' </summary>
    Sub RebuildIndexInit(ByRef form As PAForm)
        Dim run As Boolean = False
        If Not IO.File.Exists(PACfg.PathCss()) Then
            run = True
        End If
        If Not IO.File.Exists(PACfg.PathProfItems()) Then
            run = True
        End If
        If run Then
            Try
                Dim cookie As New System.Net.CookieContainer()
                PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, cookie, form)
            Catch ex As Exception
                AddWarnMessage("再構成に必要なファイルの一部が取得できませんでした。")
            End Try
        End If

        NSUtils.MkDirAll(PACfg.PathJsDir)

        Dim pathjs_jq As String = IO.Path.Combine(PACfg.PathJsDir, "jQuery.js")
        Dim pathjs_drasaRel As String = IO.Path.Combine(PACfg.PathJsDir, "drasaRel.js")
        Dim pathjs_pne As String = IO.Path.Combine(PACfg.PathJsDir, "pne.js")

        PAUtils.WriteResourceToFile(pathjs_jq, "js.jQuery.js")
        PAUtils.WriteResourceToFile(pathjs_drasaRel, "js.drasaRel.js")
        PAUtils.WriteResourceToFile(pathjs_pne, "js.pne.js")

        If IO.Directory.Exists(PACfg.PathDiaryWork()) Then
            Dim pathcmd As String = IO.Path.Combine(PACfg.PathDiaryWork(), "cmd")
            Dim pathopenpne As String = IO.Path.Combine(pathcmd, "openpne")
            NSUtils.MkDirAll(pathcmd)
            NSUtils.MkDirAll(pathopenpne)

            Dim pathcmd_youtube As String = IO.Path.Combine(pathcmd, "www.youtube.com.js")
            Dim pathopenpne_pc_page_fh_album As String = IO.Path.Combine(pathopenpne, "pc_page_fh_album.js")
            Dim pathopenpne_pc_page_fh_album_image_show As String = IO.Path.Combine(pathopenpne, "pc_page_fh_album_image_show.js")

            PAUtils.WriteResourceToFile(pathcmd_youtube, "diary.cmd.www.youtube.com.js")
            PAUtils.WriteResourceToFile(pathopenpne_pc_page_fh_album, "diary.cmd.openpne.pc_page_fh_album.js")
            PAUtils.WriteResourceToFile(pathopenpne_pc_page_fh_album_image_show, "diary.cmd.openpne.pc_page_fh_album_image_show.js")

        End If

    End Sub

    ''' <summary>
    ''' Keeps only names that start with f_ and whose extension is exactly .html, sorts them with
    ''' RenbanComparer and renders one inner-template entry for each file. It writes ファイルなし when the
    ''' directory yields no entry and 未ダウンロード when the directory is missing.
    ''' </summary>
    Private Shared Function FillFileList(ByVal html As String, ByVal path_work As String, ByVal dir_name As String, ByVal inner_tpl_name As String, ByVal label As String, ByRef form As PAForm) As String
        If IO.Directory.Exists(path_work) Then
            Dim files As New List(Of String)
            For Each f As String In IO.Directory.GetFiles(path_work)
                Dim fi As New IO.FileInfo(f)
                If Not fi.Name.StartsWith("f_") Then
                ElseIf fi.Extension <> ".html" Then
                Else
                    files.Add(fi.Name)
                End If
            Next
            files.Sort(New RenbanComparer)
            Dim cnt As Integer = 0
            form.ProgressBar.Minimum = 0
            ' Each call resets the shared progress bar, so it shows progress within the current
            ' directory only.
            form.ProgressBar.Maximum = (files.Count)
            Dim list As New System.Text.StringBuilder()
            For Each file As String In files

                cnt += 1
                form.ProgressBar.Value = cnt
                form.DisplayMessage("再構成後の" & label & "をindex.htmlに組み込み中：" & file)
                Dim txt As String = PATplManager.GetTpl("tpl_index.txt/" & inner_tpl_name)
                txt = txt.Replace("{[DIR_NAME]}", dir_name)
                txt = txt.Replace("{[FILE_NAME]}", file)
                list.Append(txt)
            Next
            Dim l As String = list.ToString()
            If l.Trim() = "" Then
                Return PATplManager.ReplaceInner(html, inner_tpl_name, "ファイルなし")
            Else
                Return PATplManager.ReplaceInner(html, inner_tpl_name, list.ToString())
            End If
        Else
            Return PATplManager.ReplaceInner(html, inner_tpl_name, "未ダウンロード")
        End If
    End Function

    Public Sub TestSort()
        Dim files As String() = {"f_d_10.html", "f_d_7.html", "f_msg_10.html", "f_msg_7.html", "f_album_2.html"}

    End Sub

    ''' <summary>
    ''' Orders rebuilt page names by the numbers in them rather than as text, so f_d_7.html sorts
    ''' before f_d_10.html because 7 - 10 = -3. The kind comes from x's prefix alone, and y is
    ''' stripped of the same prefixes, which holds because each work directory is sorted separately.
    ''' Names with no known prefix compare as equal.
    ''' </summary>
    Private Class RenbanComparer
        Implements IComparer(Of String)

        Public Function Compare(x As String, y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare

            Dim d As Integer = 0
            If x.StartsWith("f_d_") Then
                Dim x_num As String = x
                x_num = x_num.Replace("f_d_", "")
                x_num = x_num.Replace(".html", "")
                Dim y_num As String = y
                y_num = y_num.Replace("f_d_", "")
                y_num = y_num.Replace(".html", "")
                ' Val reads the leading number of what remains, and the Double difference is
                ' narrowed to Integer; List.Sort uses only its sign.
                d = Val(x_num) - Val(y_num)
            End If
            If x.StartsWith("f_commu_") Or x.StartsWith("f_topic_") Then
                ' Topic pages sort before community pages; two pages of the same kind have both
                ' prefixes stripped and are compared by number.
                If x.StartsWith("f_commu_") And y.StartsWith("f_topic_") Then
                    d = 1
                ElseIf x.StartsWith("f_topic_") And y.StartsWith("f_commu_") Then
                    d = -1
                Else
                    Dim x_num As String = x
                    x_num = x_num.Replace("f_commu_", "")
                    x_num = x_num.Replace("f_topic_", "")
                    x_num = x_num.Replace(".html", "")
                    Dim y_num As String = y
                    y_num = y_num.Replace("f_commu_", "")
                    y_num = y_num.Replace("f_topic_", "")
                    y_num = y_num.Replace(".html", "")
                    d = Val(x_num) - Val(y_num)
                End If
            End If
            If x.StartsWith("f_msg_") Then
                Dim x_num As String = x
                x_num = x_num.Replace("f_msg_", "")
                x_num = x_num.Replace(".html", "")
                Dim y_num As String = y
                y_num = y_num.Replace("f_msg_", "")
                y_num = y_num.Replace(".html", "")
                d = Val(x_num) - Val(y_num)
            End If
            If x.StartsWith("f_album_") Then
                ' Album pages come first and image pages after them. In f_album_3_image_5.html,
                ' the rest 3_image_5 gives album 3 and, on a tie, image 5, so images are grouped
                ' by album and then ordered by image number.
                If x.Contains("_image_") And Not y.Contains("_image_") Then
                    d = 1
                ElseIf Not x.Contains("_image_") And y.Contains("_image_") Then
                    d = -1
                ElseIf Not x.Contains("_image_") Then
                    Dim x_num As String = x
                    x_num = x_num.Replace("f_album_", "")
                    x_num = x_num.Replace(".html", "")
                    Dim y_num As String = y
                    y_num = y_num.Replace("f_album_", "")
                    y_num = y_num.Replace(".html", "")
                    d = Val(x_num) - Val(y_num)
                Else
                    Dim x_rest As String = x
                    x_rest = x_rest.Replace("f_album_", "")
                    x_rest = x_rest.Replace(".html", "")
                    Dim x_album As String = PickoutBefore(x_rest, "_")
                    Dim y_rest As String = y
                    y_rest = y_rest.Replace("f_album_", "")
                    y_rest = y_rest.Replace(".html", "")
                    Dim y_album As String = PickoutBefore(y_rest, "_")
                    d = Val(x_album) - Val(y_album)
                    If d = 0 Then
                        '   同じアルバム
                        x_rest = PickoutAfter(x_rest, "image_")
                        y_rest = PickoutAfter(y_rest, "image_")
                        d = Val(x_rest) - Val(y_rest)
                    End If

                End If
            End If
            ' Message names never reach this branch, because f_msg_ differs from f_m_ in its
            ' fourth character.
            If x.StartsWith("f_m_") Then
                Dim x_num As String = x
                x_num = x_num.Replace("f_m_", "")
                x_num = x_num.Replace(".html", "")
                Dim y_num As String = y
                y_num = y_num.Replace("f_m_", "")
                y_num = y_num.Replace(".html", "")
                d = Val(x_num) - Val(y_num)
            End If

            Return d
        End Function

    End Class

End Class
