' Logs in, then saves each friend's profile and introduction page, and the profile photo where one
' is found, to the member work folder. Friends are taken from the friends combo box, beginning at
' its current selection and moving the selection forward one entry per pass. Saved file names
' collect in a list that SaveUrlDLList writes out as an HTML index of links and then clears. That
' happens every 30 combo entries, and once more at the end.
Imports zenviTor

Public Class DLMember
    Inherits PAAction
    ''' <summary>
    ''' The type's full name serves as the action's identifier.
    ''' </summary>
    Public Shared Function getActionId() As String
        Return GetType(DLMember).FullName
    End Function
    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function
    Public Overrides Function getActionDesc() As String
        Return "メンバーダウンロード"
    End Function
    Public Overrides Sub executeMain(ByRef form As PAForm)
        ' The work folder is created before any page is written into it.
        NSUtils.MkDirAll(PACfg.PathMemberWork())
        ' One cookie container is shared by the login and every later request, so the pages are
        ' fetched within the logged-in session.
        Dim ic As New Net.CookieContainer
        PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, ic, form)
        Dim setting = PACfg.GetCurrentSettings()

        ' A friend ID list must already be in the settings before anything is downloaded.
        If setting.FriendIdList.Count = 0 Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "フレンド一覧を取得してください。")
        End If

        '文字列ベースで自動取得でDL

        Dim friend_file_list As New List(Of String) ''前回の分としてのメンバーIDリスト
        ' First and last member IDs in the current batch, used only to name the index file
        ' SaveUrlDLList writes.
        Dim url_dllist_start_id As Integer
        Dim url_dllist_last_id As Integer

        url_dllist_start_id = 0
        url_dllist_last_id = 0

        form.ProgressBar.Minimum = 0
        form.ProgressBar.Maximum = form.ComboBoxFriends.Items.Count

        For i As Integer = 0 To form.ComboBoxFriends.Items.Count - 1
            form.ProgressBar.Value = i
            ' Entries above the currently selected index are skipped, so a run resumes from
            ' whatever friend the user has selected.
            If i < form.ComboBoxFriends.SelectedIndex Then
                Continue For
            End If
            ' The member is read from the combo's current selection rather than from entry i. The
            ' advance to i + 1 at the end of each pass keeps the two in step.
            Dim kv = CType(form.ComboBoxFriends.SelectedItem, zenviTor.NSKeyValue)
            Dim member_id As String = kv.key
            Dim member_name As String = kv.value
            ' An empty list means a new batch is starting, either at the first member or just
            ' after SaveUrlDLList cleared it. Its ID becomes the start of the next index file's
            ' name.
            If friend_file_list.Count = 0 Then
                url_dllist_start_id = CInt(member_id)
            End If
            url_dllist_last_id = CInt(member_id)

            Dim url As String = PACfg.UrlBase() & "?m=pc&a=page_f_home&target_c_member_id=" & member_id

            '自分自身のプロフィールページは単独のURLになっている
            If member_id = form.TextBoxMemberId.Text Then
                url = PACfg.UrlBase() & "?m=pc&a=page_h_prof"
            End If

            Dim c_prof As String = PAUtils.HttpGet(url, ic, member_name & "さんのプロフィール", form)
            ' A page that fails the profile-format check stops the whole run with the member's
            ' name.
            If Not PneMember.IsMemberProfFormat(c_prof) Then
                Throw New PAException("TYPE_INVALIDATE_FORMAT", member_name)
            End If

            PAUtils.WriteTextPA(PACfg.PathMemberWork() & "m_prof_" & member_id & ".html", c_prof)
            friend_file_list.Add("m_prof_" & member_id & ".html")

            Dim introurl As String = PACfg.UrlBase() & "?m=pc&a=page_fh_intro&target_c_member_id=" & member_id

            Dim c_intro As String = PAUtils.HttpGet(introurl, ic, member_name & "さんの紹介文", form)
            If Not PARegex.IsMemberIntroFormat(c_intro) Then
                Throw New PAException("TYPE_INVALIDATE_FORMAT", member_name)
            End If

            PAUtils.WriteTextPA(PACfg.PathMemberWork() & "m_intro_" & member_id & ".html", c_intro)
            friend_file_list.Add("m_intro_" & member_id & ".html")

            ' The photo file name is cut from the profile HTML with a pattern that
            ' PACfg.GetExtensions may replace. An empty result means no match.
            Dim Img As String = NSUtils.PickoutText(c_prof, PACfg.GetExtensions("CheckMember.5", "<img src=""\.\/img\.php\?filename=(.*?)\&amp;w=[0-9]+\&amp;h=[0-9]+\&amp;m=pc"" class=""pict"" alt=""プロフィール写真"" />"))
            If Img = "" Then
                ' A Static local keeps its value between calls on the same object, so the notice
                ' is shown only the first time a photo cannot be found.
                Static printed As Boolean = True
                If printed Then
                    NSUtils.MsgInfo("一部のプロフィール写真は特殊な方式の為、ダウンロードされません。")
                    printed = False
                End If
            Else
                ' Only names that IsInsideFolder accepts for the work folder are downloaded and
                ' listed.
                If IsInsideFolder(PACfg.PathMemberWork(), Img) Then
                    Dim ImgUrl As String = PACfg.UrlBase() & "img.php?filename=" & Img & "&m=pc"
                    PAUtils.HttpGet_ImgStoreOnce(ImgUrl, ic, PACfg.PathMemberWork() & Img, member_name & "さんのプロフィール写真" & Img, form)
                    friend_file_list.Add(Img)
                End If
            End If

            ' The selection moves forward while i is below the last index of the friend ID list.
            ' This keeps the loop and the combo box on the same entry.
            If i < setting.FriendIdList.Count - 1 Then
                form.ComboBoxFriends.SelectedIndex = i + 1
                form.ComboBoxFriends.ResetText()
            End If

            ' The check uses the absolute combo index, not the number processed. Starting at index
            ' 10, the first checkpoint comes at i = 29, after 20 members, and then every 30 after
            ' that.
            If i Mod 30 = 29 Then
                SaveUrlDLList(PACfg.PathMemberWork(), url_dllist_start_id, url_dllist_last_id, friend_file_list)
                If i < setting.FriendIdList.Count - 1 Then
                    If Not NSUtils.MsgConfirm("連続して30人のプロフィールを保存しました。さらに続けますか？") Then
                        Exit For
                    End If
                End If
            End If
        Next
        ' Files left over since the last checkpoint get their own index. An earlier Exit For
        ' leaves this list empty, because it was cleared just before.
        If friend_file_list.Count <> 0 Then
            SaveUrlDLList(PACfg.PathMemberWork(), url_dllist_start_id, url_dllist_last_id, friend_file_list)
        End If
    End Sub
    ''' <summary>
    ''' The integer IDs are converted to strings here. IDs 101 and 250 give a_list_101_250.html,
    ''' which links to every collected file. The list is cleared afterwards, so the caller's next
    ''' member starts a new ID range.
    ''' </summary>
    Public Shared Sub SaveUrlDLList(path_work As String, start_id As String, end_id As String, ByRef file_list As List(Of String))
        ' An empty list writes no file.
        If file_list.Count = 0 Then
            Return
        End If
        Dim list_filename As String
        Dim list_filebody As String
        list_filename = "a_list_" & start_id & "_" & end_id & ".html"
        list_filebody = "<html><body>"
        For Each file_in_list As String In file_list
            list_filebody = list_filebody & "<a target='sns_t' href='" & file_in_list & "'>" & file_in_list & "</a><br />"
        Next
        list_filebody = list_filebody & "</body></html>"
        PAUtils.WriteTextPA(path_work & list_filename, list_filebody)

        file_list.Clear()
    End Sub

End Class
