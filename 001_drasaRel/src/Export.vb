' Gathers the files to export: the index page, the stylesheet, scripts, the localfile tree, and
' from each work folder only the files that are not downloaded HTML pages or index lists. It then
' sums their sizes and asks the user to confirm. Next it asks for a destination folder, confirming
' again if that folder is not empty. Finally it copies each file under the destination, keeping
' its path relative to the SNS root and overwriting existing files.
Imports zenviTor

Public Class Export
    Inherits PAAction
    Public Shared Function getActionId() As String
        Return GetType(Export).FullName
    End Function
    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function
    Public Overrides Function getActionDesc() As String
        Return "エクスポート"
    End Function
    Public Overrides Sub executeMain(ByRef form As PAForm)
        Dim srcs As New List(Of IO.FileInfo)
        ' index.html and the CSS file are added when they exist.
        If IO.File.Exists(PACfg.PathIndexHtml()) Then srcs.Add(New IO.FileInfo(PACfg.PathIndexHtml()))
        If IO.File.Exists(PACfg.PathCss()) Then srcs.Add(New IO.FileInfo(PACfg.PathCss()))

        Dim js_dir As New IO.DirectoryInfo(PACfg.PathJsDir())
        If js_dir.Exists() Then
            For Each js_js As IO.FileInfo In js_dir.GetFiles()
                srcs.Add(New IO.FileInfo(js_js.FullName))
            Next
        End If

        Dim localfile As String = IO.Path.Combine(PACfg.PathSnsRoot(), "localfile")
        ' NSUtils.GetFileInfoAll is given the localfile folder together with the same list.
        NSUtils.GetFileInfoAll(localfile, srcs)

        If IO.Directory.Exists(PACfg.PathDiaryWork()) Then
            Dim file_diary1 As New IO.DirectoryInfo(PACfg.PathDiaryWork())
            For Each f_dr As IO.FileInfo In file_diary1.GetFiles()
                ' Downloaded diary pages and diary indexes are left out. Only the other files in
                ' the folder, and those in cmd and cmd/openpne, are exported.
                If NSUtils.IsMatchPattern(f_dr.Name, ("^d_.+\.html$")) Then
                    Continue For
                End If
                If NSUtils.IsMatchPattern(f_dr.Name, ("^d_list.+\.html$")) Then
                    Continue For
                End If
                srcs.Add(f_dr)
            Next

            Dim file_diary2 As New IO.DirectoryInfo(IO.Path.Combine(PACfg.PathDiaryWork(), "cmd"))
            If file_diary2.Exists() Then
                For Each f_cmd As IO.FileInfo In file_diary2.GetFiles()
                    srcs.Add(New IO.FileInfo(f_cmd.FullName))
                Next
                Dim file_diary3 = New IO.DirectoryInfo(IO.Path.Combine(file_diary2.FullName(), "openpne"))
                If file_diary3.Exists() Then
                    For Each f_openpne As IO.FileInfo In file_diary3.GetFiles()
                        srcs.Add(New IO.FileInfo(f_openpne.FullName))
                    Next
                End If
            End If
        End If

        If IO.Directory.Exists(PACfg.PathMsgWork()) Then
            Dim file_msg As New IO.DirectoryInfo(PACfg.PathMsgWork())
            For Each f_msg As IO.FileInfo In file_msg.GetFiles()
                ' Saved message pages and monthly message indexes are excluded.
                If NSUtils.IsMatchPattern(f_msg.Name, ("^msg_.+\.html$")) Then
                    Continue For
                End If
                If NSUtils.IsMatchPattern(f_msg.Name, ("^msg_list.+\.html$")) Then
                    Continue For
                End If
                srcs.Add(f_msg)
            Next
        End If


        If IO.Directory.Exists(PACfg.PathAlbumWork()) Then
            Dim file_album As New IO.DirectoryInfo(PACfg.PathAlbumWork())
            For Each f_Album As IO.FileInfo In file_album.GetFiles()
                If NSUtils.IsMatchPattern(f_Album.Name, ("^album_.+\.html$")) Then
                    Continue For
                End If
                If NSUtils.IsMatchPattern(f_Album.Name, ("^a_list.+\.html$")) Then
                    Continue For
                End If
                srcs.Add(f_Album)
            Next
        End If


        If IO.Directory.Exists(PACfg.PathMemberWork()) Then
            Dim file_member As New IO.DirectoryInfo(PACfg.PathMemberWork())
            For Each f_member As IO.FileInfo In file_member.GetFiles()
                ' Profile pages, introduction pages, the a_list_ indexes written by the member
                ' download, and member.xml are excluded.
                If NSUtils.IsMatchPattern(f_member.Name, ("^m_prof_.+\.html$")) Then
                    Continue For
                End If
                If NSUtils.IsMatchPattern(f_member.Name, ("^m_intro_.+\.html$")) Then
                    Continue For
                End If
                If NSUtils.IsMatchPattern(f_member.Name, ("^a_list_.+\.html$")) Then
                    Continue For
                End If
                If NSUtils.IsMatchPattern(f_member.Name, ("^member\.xml$")) Then
                    Continue For
                End If
                srcs.Add(f_member)
            Next
        End If

        If IO.Directory.Exists(PACfg.PathCommuWork()) Then
            Dim file_commu As New IO.DirectoryInfo(PACfg.PathCommuWork())
            For Each f_commu As IO.FileInfo In file_commu.GetFiles()
                ' Community, topic and topic-list pages are excluded.
                If NSUtils.IsMatchPattern(f_commu.Name, ("^commu_.+\.html$")) Then
                    Continue For
                End If
                If NSUtils.IsMatchPattern(f_commu.Name, ("^topic_.+\.html$")) Then
                    Continue For
                End If
                If NSUtils.IsMatchPattern(f_commu.Name, ("^t_list_.+\.html$")) Then
                    Continue For
                End If
                srcs.Add(f_commu)
            Next
        End If

        Dim total_size As Long
        For Each src In srcs
            ' Refresh rereads each file's length from disk before it is summed.
            src.Refresh()
            total_size = total_size + src.Length
        Next

        ' Thresholds use greater-than, so exactly 1024 bytes shows as "1024Byte". For example,
        ' 1536000 bytes is 1500.0 KB, which is over 1024, so it shows as "1.5MB".
        Dim execSize As String = total_size & "Byte"
        If total_size > 1024 Then
            Const k2m As Double = 1024
            Dim dsizeK As Double = total_size / k2m
            execSize = Format(dsizeK, "0.0") & "KB"
            If dsizeK > 1024 Then
                Dim dsizeM As Double = dsizeK / k2m
                execSize = Format(dsizeM, "0.0") & "MB"
            End If
        End If

        If Not NSUtils.MsgConfirm(srcs.Count & "個のファイル(" & execSize & ")をエクスポートしますか？") Then
            Throw New PAException("TYPE_USER_CANCEL", "")
        End If

        ' A folder picker is shown, and a result of Nothing is treated as no valid choice.
        Dim export_dir As IO.DirectoryInfo = NSUtils.GetFolderPathWithUI(form, Nothing)
        If export_dir Is Nothing Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "エクスポート先が正しく選択されませんでした。")
        End If

        If export_dir.GetFiles().Count > 0 Or export_dir.GetDirectories().Count > 0 Then
            If Not NSUtils.MsgConfirm("エクスポート先が空ではありません。つづけますか？") Then
                Throw New PAException("TYPE_USER_CANCEL", "")
            End If
        End If

        form.ProgressBar.Minimum = 0
        form.ProgressBar.Maximum = srcs.Count

        Dim exports As New List(Of IO.FileInfo)
        For Each src In srcs
            ' Taking the SNS root's full path out of the source path leaves a relative tail.
            ' Joining that tail under the export folder rebuilds the same layout.
            Dim tail As String = src.FullName().Replace(PACfg.PathSnsRootFullName(), "")
            Dim dst_path As String = IO.Path.Combine(export_dir.FullName, tail)
            Dim dst_file As New IO.FileInfo(dst_path)
            ' Missing subfolders are created before the copy, because CopyTo does not create them.
            If Not IO.Directory.Exists(dst_file.DirectoryName) Then
                IO.Directory.CreateDirectory(dst_file.DirectoryName)
            End If

            ' Files that already exist at the destination are overwritten.
            src.CopyTo(dst_path, True)
            form.ProgressBar.Value = form.ProgressBar.Value + 1
        Next

    End Sub
End Class
