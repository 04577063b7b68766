' Rebuilds the album section of a locally saved site from the album pages saved to the album work
' folder. executeMain reads each album_*.html file and sorts it into an album page or a photo page
' by whether its name contains "_image_". It scrapes fields out of the HTML with regular
' expressions. Photos are then attached to their albums by album id, both lists are sorted, and
' image sizes are read for the covers and photos. Each album page and photo page is then
' regenerated from templates, and album.js is written last, listing the albums and their attached
' photos.
Imports System.Text

Public Class RebuildAlbum 'なんこれ
    Inherits PAAction

    ''' <summary>
    ''' Returns the type's full name, so the id changes along with the class name or namespace.
    ''' </summary>
    Public Shared Function getActionId() As String
        Return GetType(RebuildAlbum).FullName
    End Function

    ''' <summary>
    ''' Always returns True for this action.
    ''' </summary>
    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "アルバム再構成"
    End Function

    ''' <summary>
    ''' Runs in a fixed order: parse the saved pages, attach and sort, read image sizes, then write
    ''' the pages and album.js. The writing steps depend on the sorted photo lists and image sizes
    ''' filled in by the earlier steps. A malformed file name or page format throws and stops the
    ''' rebuild before any file is written.
    ''' </summary>
    Public Overrides Sub executeMain(ByRef form As PAForm)
        '-------
        '  gen album.js
        '  album.html セット
        '-------
        Dim newAlbums As List(Of PneAlbum)

        ' A missing work folder is not an error: an info message is added and nothing is written,
        ' not even album.js.
        If System.IO.Directory.Exists(PACfg.PathAlbumWork) = False Then
            AddInfoMessage("再構成するアルバムがありませんでした。")
            Return
        End If

        Dim albumFilePaths() As String = System.IO.Directory.GetFiles(PACfg.PathAlbumWork)
        Dim iProgress As Integer = 0

        form.ProgressBar.Minimum = 0 ' 途中経過表示
        ' The first progress pass counts every file in the folder, including the ones skipped
        ' below, so the bar still reaches its maximum.
        form.ProgressBar.Maximum = albumFilePaths.Count ' 途中経過表示

        newAlbums = New List(Of PneAlbum)
        Dim photos As New List(Of PneAlbum.Photo)

        For Each fullpath As String In albumFilePaths
            iProgress += 1 ' 途中経過表示
            form.ProgressBar.Value = iProgress '途中経過表示

            Dim fileObj As New System.IO.FileInfo(fullpath)

            If fileObj.Extension <> ".html" Then
                Continue For
            End If

            '------------------------------------------------------------
            ' album.html を読み込み
            '------------------------------------------------------------

            If fileObj.Name.StartsWith("album_") = False Then ' album_ で始まるファイル以外は対象外
                Continue For
            End If

            form.DisplayMessage("仮保存したアルバムファイルの読み込み中：" + fullpath)

            ' Photo pages are told apart from album pages only by "_image_" in the name; any other
            ' album_*.html file is treated as an album page.
            If fileObj.Name.Contains("_image_") Then
                ' アルバム写真の読み込み

                Dim work As String = fileObj.Name

                ' Replace removes every occurrence, not just the prefix and suffix; for example
                ' "album_12_image_345.html" becomes "12_image_345".
                work = work.Replace(".html", "")
                work = work.Replace("album_", "")

                ' The album id comes from the part before "_image_" with underscores stripped. If
                ' it is not numeric, the whole rebuild aborts.
                Dim str_album_id As String = zenviTor.NSUtils.PickoutBefore(work, "_image_")
                str_album_id = str_album_id.Replace("_", "")
                If Not IsNumeric(str_album_id) Then
                    Throw New ApplicationException("アルバム写真ファイル名不正：" + fileObj.Name)
                End If

                ' The photo page id after "_image_" stays a string and must also be numeric; it
                ' later names the rebuilt photo page and goes into album.js.
                Dim album_photo_page_id As String = zenviTor.NSUtils.PickoutAfter(work, "_image_")
                If Not IsNumeric(album_photo_page_id) Then
                    Throw New ApplicationException("アルバム写真ファイル名不正：" + fileObj.Name)
                End If

                ' The photo is added to the list before its page is validated; if validation
                ' fails, the exception ends the whole action anyway.
                Dim photo = New PneAlbum.Photo
                photos.Add(photo)

                photo.PhotoPageId = album_photo_page_id
                photo.AlbumId = str_album_id

                ' 基本フォーマット
                Dim text_album_photo As String = PAUtils.ReadTextPA(fullpath)
                If Not PneAlbum.Photo.IsAlbumPhotoFormat(text_album_photo) Then
                    Throw New PAException("TYPE_INVALIDATE_FORMAT", "アルバム写真 " + fileObj.Name)
                End If

                ' Both fields are matched only inside the Center block: the file name is the
                ' img.php filename parameter up to the first "&amp;", and the description is the
                ' cell after the 写真説明 header.
                Dim ms_block_middle As String = zenviTor.NSUtils.PickoutMidWithoutEscape(text_album_photo, "<div id=""Center"">", "</div><!-- Center -->")

                photo.PhotoFileName = zenviTor.NSUtils.PickoutText(ms_block_middle, "<p class=""photo""><img src=""\.\/img\.php\?filename=(.*?)\&amp;")

                photo.PhotoDesc = zenviTor.NSUtils.PickoutText(ms_block_middle, "<th>写真説明</th>\n<td>(.*?)</td>")

            Else

                Dim work As String = fileObj.Name

                work = work.Replace(".html", "")
                work = work.Replace("album_", "")

                ' Album page ids come from the part of the name before the next underscore and
                ' must be numeric.
                Dim str_album_id As String = zenviTor.NSUtils.PickoutBefore(work, "_")

                If Not IsNumeric(str_album_id) Then
                    Throw New ApplicationException("アルバムファイル名不正：" + fileObj.Name)
                End If

                Dim newAlbum As PneAlbum = Nothing

                ' Several album pages can share one id. They all update the same PneAlbum, and the
                ' last file read overwrites its fields.
                For Each album As PneAlbum In newAlbums
                    If album.Id = str_album_id Then
                        newAlbum = album
                    End If
                Next

                If newAlbum Is Nothing Then
                    newAlbum = New PneAlbum
                    newAlbums.Add(newAlbum)
                    newAlbum.Id = str_album_id
                End If

                Dim text_album As String = PAUtils.ReadTextPA(fullpath)

                ' 基本フォーマット
                If Not PneAlbum.IsAlbumFormat(text_album) Then
                    Throw New PAException("TYPE_INVALIDATE_FORMAT", "アルバム " + fileObj.Name)
                End If

                Dim ms_block_middle As String = zenviTor.NSUtils.PickoutMidWithoutEscape(text_album, "<div id=""Center"">", "</div><!-- Center -->")

                ' These fields are matched against the whole page text rather than the Center
                ' block; the cover comes from the img.php link inside the photo cell with rowspan
                ' 5.
                newAlbum.CoverPhotoFileName = zenviTor.NSUtils.PickoutText(text_album, "<td class=""photo"" rowspan=""5"">\n<a href=""\.\/img\.php\?filename=(.*?)\&amp;")
                newAlbum.Title = zenviTor.NSUtils.PickoutText(text_album, "<th>タイトル</th>\n<td>(.*?)</td>")
                newAlbum.Desc = zenviTor.NSUtils.PickoutText(text_album, "<th>説明文</th>\n<td>(.*?)</td>")
                newAlbum.Renge = zenviTor.NSUtils.PickoutText(text_album, "<th>公開範囲</th>\n<td>(.*?)</td>")
                ' The creation date cell is expected as four-digit year, 年, two-digit month, 月,
                ' two-digit day, 日, a space, then HH:MM. Each regex below captures one of those
                ' parts as a string, keeping any leading zero.
                Dim dateReg As String = zenviTor.NSUtils.PickoutText(text_album, "<th>作成日時</th>\n<td>(.*?)</td>")
                newAlbum.CreatedYear4 = zenviTor.NSUtils.PickoutText(dateReg, "([0-9]{4})年[0-9]{2}月[0-9]{2}日 [0-9]{2}:[0-9]{2}")
                newAlbum.CreatedMonth2 = zenviTor.NSUtils.PickoutText(dateReg, "[0-9]{4}年([0-9]{2})月[0-9]{2}日 [0-9]{2}:[0-9]{2}")
                newAlbum.CreatedDay2 = zenviTor.NSUtils.PickoutText(dateReg, "[0-9]{4}年[0-9]{2}月([0-9]{2})日 [0-9]{2}:[0-9]{2}")
                newAlbum.CreatedHour2 = zenviTor.NSUtils.PickoutText(dateReg, "[0-9]{4}年[0-9]{2}月[0-9]{2}日 ([0-9]{2}):[0-9]{2}")
                newAlbum.CreatedMinutes2 = zenviTor.NSUtils.PickoutText(dateReg, "[0-9]{4}年[0-9]{2}月[0-9]{2}日 [0-9]{2}:([0-9]{2})")

            End If
        Next

        ' Albums are sorted before photos are attached, so the album list, each album page and
        ' album.js all follow the comparer's order.
        newAlbums.Sort(New PneAlbum.AlbumComparer)

        ' Photos whose album id matches no album page are never attached, so they get no page and
        ' are left out of album.js. Their image sizes are still read below.
        For Each newAlbum As PneAlbum In newAlbums '写真
            For Each photo In photos
                If photo.AlbumId = newAlbum.Id Then
                    newAlbum.Photos.Add(photo)
                End If
            Next
        Next

        For Each newAlbum As PneAlbum In newAlbums '写真
            newAlbum.Photos.Sort(New PneAlbum.Photo.Comparer)
        Next


        '------------------------------------------------------------
        ' 画像画像を読み込み
        '------------------------------------------------------------
        iProgress = 0

        For Each newAlbum As PneAlbum In newAlbums '表紙
            ' Paths are built by plain concatenation, so PathAlbumWork must end with a separator;
            ' album.js at the end uses Path.Combine instead.
            newAlbum.CoverPhotoAreaInfo = PneImgAreaInfo.GetInfo(PACfg.PathAlbumWork + newAlbum.CoverPhotoFileName)
        Next
        For Each photo As PneAlbum.Photo In photos '写真
            photo.ImgAreaInfo = PneImgAreaInfo.GetInfo(PACfg.PathAlbumWork + photo.PhotoFileName)
        Next


        '------------------------------------------------------------
        ' album_*.html 書き出し
        '------------------------------------------------------------

        form.ProgressBar.Minimum = 0 ' 途中経過表示
        form.ProgressBar.Maximum = newAlbums.Count ' 途中経過表示

        ' Built once, on the first album, and reused for every album page, since each page shows
        ' the same list of all albums.
        Dim newAlbumListHtml As StringBuilder = Nothing

        For Each newAlbum As PneAlbum In newAlbums
            iProgress += 1 ' 途中経過表示
            form.ProgressBar.Value = iProgress '途中経過表示
            form.DisplayMessage("アルバムファイルの再構成＆書き出し中：" + newAlbum.Title)


            ' Each album page starts from a fresh template copy. Placeholders are replaced
            ' literally, while AlbumList and AlbumPhoto are repeated blocks filled in through
            ' ReplaceInner.
            Dim newAlbumFileHtml As String = PATplManager.GetTpl("tpl_album.txt")

            newAlbumFileHtml = newAlbumFileHtml.Replace("{[SNS_NAME]}", PACfg.SnsName)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CSS_NAME]}", PACfg.CssName)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[AlbumFileName]}", PneAlbum.AlbumIdToFileName(newAlbum.Id))

            If newAlbumListHtml Is Nothing Then
                newAlbumListHtml = New System.Text.StringBuilder
                Dim idx As Integer = 0
                For Each alist As PneAlbum In newAlbums
                    idx = idx + 1
                    Dim tmp As String = PATplManager.GetTpl("tpl_album.txt/AlbumList")
                    tmp = tmp.Replace("{[AlbumList.FileName]}", PneAlbum.AlbumIdToFileName(alist.Id))
                    tmp = tmp.Replace("{[AlbumList.Title]}", alist.Title)
                    newAlbumListHtml.Append(tmp)
                Next
            End If
            newAlbumFileHtml = PATplManager.ReplaceInner(newAlbumFileHtml, "AlbumList", newAlbumListHtml.ToString)

            newAlbumFileHtml = newAlbumFileHtml.Replace("{[Title]}", newAlbum.Title)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CoverPhotoFileName]}", newAlbum.CoverPhotoFileName)
            ' Album pages use the 180-size dimensions for the cover and photo thumbnails, while
            ' the photo pages below use the 600 sizes.
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CoverPhotoFileWidth]}", CStr(newAlbum.CoverPhotoAreaInfo.width180))
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CoverPhotoFileHeight]}", CStr(newAlbum.CoverPhotoAreaInfo.height180))
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[Desc]}", newAlbum.Desc)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[Renge]}", newAlbum.Renge)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CreatedYear4]}", newAlbum.CreatedYear4)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CreatedMonth2]}", newAlbum.CreatedMonth2)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CreatedDay2]}", newAlbum.CreatedDay2)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CreatedHour2]}", newAlbum.CreatedHour2)
            newAlbumFileHtml = newAlbumFileHtml.Replace("{[CreatedMinutes2]}", newAlbum.CreatedMinutes2)

            Dim newAlbumPhotoListHtml = New System.Text.StringBuilder

            For Each newPhoto As PneAlbum.Photo In newAlbum.Photos
                Dim tmp As String = PATplManager.GetTpl("tpl_album.txt/AlbumPhoto")
                ' The page name is built from the photo's AlbumId, which equals newAlbum.Id here
                ' because photos were attached by that match.
                tmp = tmp.Replace("{[AlbumPhoto.PhotoPageName]}", PneAlbum.Photo.AlbumPhotoPageIdToFileName(newPhoto.AlbumId, newPhoto.PhotoPageId))
                tmp = tmp.Replace("{[AlbumPhoto.PhotoFileName]}", newPhoto.PhotoFileName)
                tmp = tmp.Replace("{[AlbumPhoto.PhotoFileWidth]}", CStr(newPhoto.ImgAreaInfo.width180))
                tmp = tmp.Replace("{[AlbumPhoto.PhotoFileHeight]}", CStr(newPhoto.ImgAreaInfo.height180))
                tmp = tmp.Replace("{[AlbumPhoto.Desc]}", newPhoto.PhotoDesc)
                newAlbumPhotoListHtml.Append(tmp)
            Next
            newAlbumFileHtml = PATplManager.ReplaceInner(newAlbumFileHtml, "AlbumPhoto", newAlbumPhotoListHtml.ToString)

            ' The rebuilt page is handed to executeRebuild with its target path and then written
            ' to that same path.
            PALocalFileManager.executeRebuild(PACfg.PathAlbumWork + PneAlbum.AlbumIdToFileName(newAlbum.Id), newAlbumFileHtml)
            PAUtils.WriteTextPA(PACfg.PathAlbumWork + PneAlbum.AlbumIdToFileName(newAlbum.Id), newAlbumFileHtml)


            ' album_*_image_*.html を書き出し

            For Each photo In newAlbum.Photos
                ' Each attached photo gets its own page, linking back to its album page through
                ' AlbumFileName.
                Dim tplHtml As String = PATplManager.GetTpl("tpl_album_image.txt")

                tplHtml = tplHtml.Replace("{[SNS_NAME]}", PACfg.SnsName)
                tplHtml = tplHtml.Replace("{[CSS_NAME]}", PACfg.CssName)
                tplHtml = tplHtml.Replace("{[AlbumPhotoFileName]}", PneAlbum.Photo.AlbumPhotoPageIdToFileName(newAlbum.Id, photo.PhotoPageId))
                tplHtml = tplHtml.Replace("{[PhotoFileName]}", photo.PhotoFileName)
                tplHtml = tplHtml.Replace("{[PhotoFileWidth]}", CStr(photo.ImgAreaInfo.width600))
                tplHtml = tplHtml.Replace("{[PhotoFileHeight]}", CStr(photo.ImgAreaInfo.height600))
                tplHtml = tplHtml.Replace("{[PhotoDesc]}", photo.PhotoDesc)
                tplHtml = tplHtml.Replace("{[AlbumFileName]}", PneAlbum.AlbumIdToFileName(newAlbum.Id))

                PALocalFileManager.executeRebuild(PACfg.PathAlbumWork + PneAlbum.Photo.AlbumPhotoPageIdToFileName(newAlbum.Id, photo.PhotoPageId), tplHtml)
                PAUtils.WriteTextPA(PACfg.PathAlbumWork + PneAlbum.Photo.AlbumPhotoPageIdToFileName(newAlbum.Id, photo.PhotoPageId), tplHtml)
            Next

        Next

        ' album.js holds two arrays, both in sorted order. album_obj has one entry per album, and
        ' album_img_obj has one entry per attached photo. Widths and heights are written as quoted
        ' strings, and every property and entry is followed by a comma.
        Dim jsObject As New StringBuilder

        ' アルバムオブジェクトの作成
        jsObject.Append("var album_obj = [").Append(vbCrLf)

        For Each album As PneAlbum In newAlbums
            jsObject.Append("{").Append(vbCrLf)
            jsObject.Append("""album_id"": """ + album.Id + """,").Append(vbCrLf)
            jsObject.Append("""album_cover_image"": """ + album.CoverPhotoFileName + """,").Append(vbCrLf)
            jsObject.Append("""image_width180"": """ & album.CoverPhotoAreaInfo.width180 & """,").Append(vbCrLf)
            jsObject.Append("""image_height180"": """ & album.CoverPhotoAreaInfo.height180 & """,").Append(vbCrLf)
            jsObject.Append("},").Append(vbCrLf)
        Next
        jsObject.Append("];").Append(vbCrLf)

        ' アルバム写真オブジェクトの作成
        jsObject.Append("var album_img_obj = [").Append(vbCrLf)

        For Each album As PneAlbum In newAlbums
            For Each photo In album.Photos
                jsObject.Append("{").Append(vbCrLf)
                jsObject.Append("""album_id"": """ + photo.AlbumId + """,").Append(vbCrLf)
                jsObject.Append("""album_image"": """ + photo.PhotoPageId + """,").Append(vbCrLf)
                jsObject.Append("""image_filename"": """ + photo.PhotoFileName + """,").Append(vbCrLf)
                jsObject.Append("""image_width180"": """ & photo.ImgAreaInfo.width180 & """,").Append(vbCrLf)
                jsObject.Append("""image_height180"": """ & photo.ImgAreaInfo.height180 & """,").Append(vbCrLf)
                jsObject.Append("},").Append(vbCrLf)
            Next
        Next
        jsObject.Append("];").Append(vbCrLf)

        ' Written only after every album and photo page has been written.
        PAUtils.WriteTextPA(System.IO.Path.Combine(PACfg.PathAlbumWork, "album.js"), jsObject.ToString)

    End Sub

End Class
