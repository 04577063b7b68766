' Downloads each album from the one selected in the album combo box to the end of the stored ID
' list. For each album it saves every album page, the cover image, each photo page and the images
' into the album work folder. The combo box selection is advanced after each album, so the
' selected item names the album being fetched. Saved file names are collected in order and written
' out as an HTML link list at every fifth list index and at the end, and the user is asked after
' each batch whether to continue. CheckAlbum must have filled the ID list first.
Imports System.Net
Imports zenviTor

Public Class DLAlbum : Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(DLAlbum).FullName
    End Function


    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "アルバムダウンロード"
    End Function


    Public Overrides Sub executeMain(ByRef form As PAForm)

        NSUtils.MkDirAll(PACfg.PathAlbumWork)
        Dim ck As New CookieContainer
        PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, ck, form)
        Dim sets As PASettings = PACfg.GetCurrentSettings()

        ' The ID list is filled by CheckAlbum. Without it there is nothing to iterate over.
        If sets.AlbumIdList.Count = 0 Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "【チェック】をしてアルバム一覧を取得してください。")
        End If

        Dim collect_hrefs As New List(Of String)
        Dim start_id As Integer = 0
        Dim end_id As Integer = 0

        '連続ダウンロード処理
        'プログレスバー
        form.ProgressBar.Minimum = 0
        ' Maximum is the album count and Value is the current index i, set before any skip, so
        ' skipped albums still move the bar.
        form.ProgressBar.Maximum = sets.AlbumIdList.Count

        For i = 0 To sets.AlbumIdList.Count - 1

            form.ProgressBar.Value = i

            ' Albums before the combo box's selected index are skipped, which lets a run resume
            ' from any album.
            If i < form.ComboBoxAlbums.SelectedIndex Then
                Continue For
            End If

            ' The selected item is used here, not AlbumIdList(i). The selection is moved to i + 1
            ' at the end of each album, which keeps it in step with i.
            Dim akv As NSKeyValue = form.ComboBoxAlbums.SelectedItem
            Dim it_album As String = akv.key
            Dim title As String = akv.value

            ' collect_hrefs is empty at the start of each batch because SaveUrlDLList clears it.
            ' So start_id is the batch's first album and end_id its latest.
            If collect_hrefs.Count = 0 Then
                start_id = it_album
            End If
            end_id = it_album


            '個別ページ処理 複数あれば複数処理
            Dim album_page As Integer = 1
            Do While (True)
                '一覧
                Dim dst_name As String = "アルバムID=" & it_album & "(" & album_page & "ページ目)"
                Dim url As String = PACfg.UrlBase & "?m=pc&a=page_fh_album&target_c_album_id=" & it_album & "&page=" & album_page
                Dim album_html As String = PAUtils.HttpGet(url, ck, dst_name, form)

                If PneAlbum.IsAlbumFormat(album_html) = False Then
                    Throw New PAException("TYPE_INVALIDATE_FORMAT", dst_name)
                End If

                ' Page 1 is always kept. A later page without the photo list heading is treated as
                ' past the end.
                If album_page >= 2 Then
                    If album_html.Contains("<h3>写真一覧</h3>") = False Then
                        Exit Do
                    End If
                End If

                ' For example, page 2 of album 57 is saved as album_57_2.html, and the same
                ' relative name goes into the link list.
                Dim sfile_base_name As String = "album_" & it_album & "_" & album_page & ".html"
                PAUtils.WriteTextPA(PACfg.PathAlbumWork & sfile_base_name, album_html)
                collect_hrefs.Add(sfile_base_name)

                If album_page = 1 Then

                    '表紙画像があれば取得
                    Dim sfile_base_name_go As String = NSUtils.PickoutText(album_html, "<img src=""\.\/img\.php\?filename=(.*?)\&amp;")
                    ' Each extracted file name is resolved against the work folder before use. A
                    ' name that leads outside it stops the download with a format error.
                    If IsInAlbumWork(sfile_base_name_go) = False Then
                        Throw New PAException("TYPE_INVALIDATE_FORMAT", "アルバムID=" & it_album & "の表紙画像" & sfile_base_name_go)
                    End If
                    Dim img_go As String = PACfg.UrlBase & "img.php?filename=" & sfile_base_name_go & "&m=pc"
                    PAUtils.HttpGet_ImgStoreOnce(img_go, ck, PACfg.PathAlbumWork & sfile_base_name_go, _
                                                    "アルバムID=" & it_album & "の表紙画像" & sfile_base_name_go, form)
                    collect_hrefs.Add(sfile_base_name_go)
                End If

                '個別ページ処理
                Dim idlist As List(Of String) = NSUtils.PickoutTexts(album_html, "<p class=""image"">(.*?)</p>")
                ' Each photo cell on the album page yields one photo page ID, and that page is
                ' fetched and saved under the album and photo IDs.
                For Each e_id In idlist

                    Dim it_id As String = NSUtils.PickoutText(e_id, "target_c_album_image_id=([0-9]+)[^0-9]")

                    Dim url_album_page As String = PACfg.UrlBase & "?m=pc&a=page_fh_album_image_show&target_c_album_image_id=" & it_id
                    Dim html_a_image_page As String = PAUtils.HttpGet(url_album_page, ck, "アルバム写真ページ ID=" & it_id, form)

                    If PneAlbum.Photo.IsAlbumPhotoFormat(html_a_image_page) = False Then
                        Throw New PAException("TYPE_INVALIDATE_FORMAT", "アルバム写真ページ ID=" & it_id)
                    End If

                    Dim sfile_page_base_name As String = "album_" & it_album & "_image_" & it_id & ".html"
                    PAUtils.WriteTextPA(PACfg.PathAlbumWork & sfile_page_base_name, html_a_image_page)
                    collect_hrefs.Add(sfile_page_base_name)


                    '写真のURLから画像をダウンロード
                    Dim image_go_id As List(Of String) = NSUtils.PickoutTexts(album_html, "<p class=""image"">(.*?)</p>")
                    For Each image_go_it In image_go_id

                        Dim sfile_image_base_name As String = NSUtils.PickoutText(image_go_it, "<img src=""\.\/img\.php\?filename=(.*?)\&amp;")
                        If IsInAlbumWork(sfile_image_base_name) = False Then
                            Throw New PAException("TYPE_INVALIDATE_FORMAT", "アルバム写真ページ ID=" & it_id & "の画像 " & sfile_image_base_name)
                        End If
                        Dim img_go As String = PACfg.UrlBase & "img.php?filename=" & sfile_image_base_name & "&m=pc"
                        PAUtils.HttpGet_ImgStoreOnce(img_go, ck, PACfg.PathAlbumWork & sfile_image_base_name, _
                                                        "アルバム写真ページ ID=" & it_id & "の画像 " & sfile_image_base_name, form)
                        collect_hrefs.Add(sfile_image_base_name)

                    Next
                Next

                '「次を表示」があればループを継続する
                If album_html.Contains(">次を表示</a>") = False Then
                    Exit Do
                End If
                album_page += 1
                ' As with the album list, the 100-page limit stops an endless chain of next links.
                If album_page > 100 Then
                    Throw New PAException("TYPE_OVER_LIMIT", "1つのアルバムが100ページを超えています。")
                End If

            Loop

            ' Moving the selection to the next index is what makes the next iteration pick the
            ' next album. The last album leaves the selection as it is.
            If i < sets.AlbumIdList.Count - 1 Then
                form.ComboBoxAlbums.SelectedIndex = i + 1
                form.ComboBoxAlbums.ResetText()
            End If

            '5つおきにリストファイル保存
            If i Mod 5 = 4 Then
                SaveUrlDLList(start_id, end_id, collect_hrefs)

                ' There is no prompt after the last album. Answering No ends the loop only after
                ' this batch has been saved.
                If i < sets.AlbumIdList.Count - 1 Then
                    If Not NSUtils.MsgConfirm("連続して5件のアルバム取得しました。さらに続けますか？") Then
                        Exit For
                    End If
                End If
            End If


        Next

        ' Only files collected since the last batch save remain here, so an empty list writes no
        ' file.
        If collect_hrefs.Count <> 0 Then
            SaveUrlDLList(start_id, end_id, collect_hrefs)
        End If
    End Sub


    ''' <summary>
    ''' Empty names pass. Otherwise the base folder comes from the full path of the work path plus
    ''' "_". With a work path of work\album\, the base is work\album\ as a full path. "a.jpg"
    ''' resolves inside it and passes, while "..\a.jpg" resolves one level up and fails.
    ''' </summary>
    Private Shared Function IsInAlbumWork(ByVal file_name As String) As Boolean
        If String.IsNullOrEmpty(file_name) Then
            Return True
        End If
        Dim sep As String = System.IO.Path.DirectorySeparatorChar.ToString()
        Dim base_dir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(PACfg.PathAlbumWork & "_"))
        base_dir = base_dir.TrimEnd(System.IO.Path.DirectorySeparatorChar) & sep
        Dim full_path As String = System.IO.Path.GetFullPath(PACfg.PathAlbumWork & file_name)
        Return full_path.StartsWith(base_dir, StringComparison.OrdinalIgnoreCase)
    End Function


    ''' <summary>
    ''' Writes a_list_&lt;start&gt;_&lt;end&gt;.html into the work folder, for example
    ''' a_list_12_40.html, with one link per collected file in order. It then empties the caller's
    ''' list.
    ''' </summary>
    Public Shared Sub SaveUrlDLList(ByVal start_id As String, ByVal end_id As String, ByRef file_list As List(Of String))

        Dim sfile_list_name As String = "a_list_" & start_id & "_" & end_id & ".html"

        Dim html As String = "<html><body>"

        For Each id In file_list

            ' The link text and href are the same relative file name, so the links resolve when
            ' the list file is opened from the work folder, and all of them use the sns_t target.
            html += "<a target='sns_t' href='" & id & "'>" & id & "</a><br />"

        Next

        html += "</body></html>"

        PAUtils.WriteTextPA(PACfg.PathAlbumWork & sfile_list_name, html)

        ' Clearing the list makes the next batch start empty, which in turn resets start_id in the
        ' caller.
        file_list.Clear()
    End Sub

End Class
