' Logs in and rebuilds the friend list from scratch in the settings lists and the friend combo
' box. The member's own ID from the form goes in first. After that, each page of the friend
' management list is read for as long as a next link is present, and each friend's ID and name are
' added to both settings lists and the combo box in the same order. Paging stops with an error on
' a page identical to the previous one or past 100 pages. The lists are saved at the end.
Imports System.Net
Imports zenviTor

Public Class CheckMember : Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(CheckMember).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "メンバーチェック"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)

        NSUtils.MkDirAll(PACfg.PathMemberWork)

        Dim ck As New CookieContainer
        PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, ck, form)

        'マイミクID, マイミク名
        Dim sets As PASettings = PACfg.GetCurrentSettings()
        ' The two settings lists and the combo items are cleared together so that index n names
        ' the same person in all three.
        sets.FriendIdList.Clear()
        sets.FriendNameList.Clear()
        form.ComboBoxFriends.Items.Clear()

        'まず自分を取得
        Dim myself As New NSKeyValue
        ' Entry 0 is always the member's own profile. It is keyed by the member ID typed into the
        ' form, not by a value read from the site.
        myself.key = form.TextBoxMemberId.Text
        myself.value = "【マイプロフィール】"

        sets.FriendIdList.Add(myself.key)
        sets.FriendNameList.Add(myself.value)
        form.ComboBoxFriends.Items.Add(myself)
        form.ComboBoxFriends.SelectedItem = myself


        '次のリンクがあればさらに辿る
        Dim page As Integer = 1
        ' If the page parameter is ignored and the same HTML comes back, this comparison stops the
        ' loop instead of adding the same friends again.
        Dim prev_html As String = Nothing   '前回と同じページを取得した場合に抜けるため
        Do While (True)

            '一覧
            Dim list_html = PAUtils.HttpGet(PACfg.UrlBase() & "?m=pc&a=page_h_manage_friend&page=" & page, _
                                            ck, "フレンド管理" & page & "ページ目", form)
            If prev_html IsNot Nothing And prev_html = list_html Then
                Throw New PAException("TYPE_AVOIDED_SAME_RESPONSE", "フレンド管理" & page & "ページ目")
            End If
            prev_html = list_html
            If NSUtils.IsMatchPattern(list_html, PACfg.GetExtensions("CheckMember.1", "<div class=""partsHeading""><h3>.+管理</h3></div>")) = False Then
                Throw New PAException("TYPE_INVALIDATE_FORMAT", "フレンド管理" & page & "ページ目")
            End If

            ' When there are no friends, page 1 shows this message and the lists keep only the
            ' own-profile entry.
            If list_html.Contains("<p>マイフレンド登録がありません。</p>") Then
                Exit Do
            End If

            Dim str_list As List(Of String) = NSUtils.PickoutTexts(list_html, PACfg.GetExtensions("CheckMember.2", "<td class=""photo"">(.*?)</td>"))

            For Each row In str_list
                Dim member As New NSKeyValue

                member.key = NSUtils.PickoutText(row, PACfg.GetExtensions("CheckMember.3", "<a href=""\./\?m=pc\&amp;a=page_f_home\&amp;target_c_member_id=([0-9]+)"">"))
                member.value = NSUtils.PickoutText(row, PACfg.GetExtensions("CheckMember.4", "<br />(.*?)</a>"))

                sets.FriendIdList.Add(member.key)
                sets.FriendNameList.Add(member.value)

                form.ComboBoxFriends.Items.Add(member)
                ' Each added item becomes the selection, so the last friend read is the one
                ' selected when the loop ends.
                form.ComboBoxFriends.SelectedItem = member

            Next

            '「次を表示」があればループを継続する

            If list_html.Contains(">次を表示</a>") = False Then
                ' Only the next link keeps paging going, so a last page without it ends the loop
                ' normally.
                Exit Do
            End If
            page += 1

            ' Page is raised before this test, so reading stops with an error once 100 pages have
            ' been read and yet another is linked.
            If page > 100 Then
                Throw New PAException("TYPE_OVER_LIMIT", "フレンド管理が100ページを超えました。")
            End If
        Loop

        '保存
        PAForm.InitComboBox(form.ComboBoxFriends, sets.FriendIdList, sets.FriendNameList)
        form.UIToSettingsAndSave()

    End Sub
End Class
