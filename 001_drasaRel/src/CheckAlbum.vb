' Logs in, walks the paged album list of the logged-in member, and collects each album's numeric
' ID and title into two parallel lists. Each page is checked for the expected list format. The
' walk ends at the first page without an album list block, or after page 1 if the user accepts
' only the latest entries, or with an exception past 100 pages. The collected IDs and titles then
' replace the stored settings lists, refill the album combo box and are saved, and that stored
' list is what DLAlbum later walks.
Imports System.Net
Imports zenviTor

Public Class CheckAlbum : Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(CheckAlbum).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "アルバムチェック"
    End Function


    Public Overrides Sub executeMain(ByRef form As PAForm)

        NSUtils.MkDirAll(PACfg.PathAlbumWork)

        Dim cc As New CookieContainer

        ' DLCommon returns the member ID that goes into target_c_member_id in every list URL, and
        ' fills the cookie container that all later requests share.
        Dim my_id = PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, cc, form)

        Dim id_list As New List(Of Integer)
        Dim title_list As New List(Of String)

        Dim page As Integer = 1
        Do While (True)

            'アルバム一覧
            Dim page_name As String = "アルバム一覧" & page & "ページ目"
            Dim album_list_html = _
                PAUtils.HttpGet(PACfg.UrlBase() & "?m=pc&a=page_fh_album_list&target_c_member_id=" & my_id & "&page=" & page, _
                                cc, page_name, form)
            If PneAlbum.IsAlbumListFormat(album_list_html) = False Then
                Throw New PAException("TYPE_INVALIDATE_FORMAT", page_name)
            End If

            ' A page past the last one, or page 1 when there are no albums, lacks this block.
            ' Leaving here with an empty list leads to the no-album error below.
            If album_list_html.Contains("<div class=""dparts albumList"">") = False Then
                Exit Do
            End If

            Dim album_cells As List(Of String) = _
                NSUtils.PickoutTexts(album_list_html, _
                                     "<table>\n*<tr>\n*<td class=""photo"" rowspan=""4"">(.*?)</td>\n*</tr>\n*</table>")
            For Each album_cell In album_cells
                ' The trailing non-digit makes the match take the whole ID, so
                ' "target_c_album_id=123&" yields "123". A cell without an ID fails IsNumeric and
                ' aborts the whole check.
                Dim a_id As String = NSUtils.PickoutText(album_cell, "target_c_album_id=([0-9]+)[^0-9]")
                If IsNumeric(a_id) Then
                    id_list.Add(Val(a_id))
                    Dim a_title As String = NSUtils.PickoutText(album_cell, "<th>タイトル</th>\n<td colspan=""2"">(.*?)</td>")
                    ' ID and title are added in the same step, so index n of both lists describes
                    ' the same album.
                    title_list.Add(a_title)
                Else
                    Throw New Exception("一覧のテキストからアルバムIDの取得に失敗：" & album_cell)
                End If
            Next

            If page = 1 Then
                If NSUtils.MsgConfirm(
                "最新10件だけでよければ「はい」を、過去までさかのぼる場合は「いいえ」を押してください。"
                ) Then
                    Exit Do
                End If
            End If

            page += 1
            ' Page is raised before this test, so the check fails once page 100 has been read and
            ' the loop would go on.
            If page > 100 Then
                Throw New ApplicationException("アルバム一覧の取得が100ページを超えました。プログラムの不具合による無限ループの可能性があるため、念のため処理を中止します。")
            End If
        Loop

        If id_list.Count = 0 Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "まだアルバムがありません。")
        End If
        Me.AddInfoMessage(id_list.Count & "件のアルバムを検出しました。")

        '保存
        Dim sets As PASettings = PACfg.GetCurrentSettings()
        ' Both settings lists are cleared and refilled together, keeping them parallel for
        ' InitComboBox.
        sets.AlbumIdList.Clear()
        For Each id In id_list
            sets.AlbumIdList.Add(id)
        Next
        sets.AlbumTitleList.Clear()
        For Each title In title_list
            sets.AlbumTitleList.Add(title)
        Next

        PAForm.InitComboBox(form.ComboBoxAlbums, sets.AlbumIdList, sets.AlbumTitleList)

        form.UIToSettingsAndSave()
    End Sub
End Class
