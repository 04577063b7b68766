' Holds one album read from saved pages: its id, cover photo, title, description, creation time
' split into text parts, and its photos. The shared checks recognise a page kind by a fixed
' heading in its text. The file-name helpers map album and photo ids to local HTML names, and the
' comparers order albums newest first and photos by file name.
Imports zenviTor

Public Class PneAlbum
    Public Id As String = ""
    Public CoverPhotoFileName As String = ""
    Public CoverPhotoAreaInfo As PneImgAreaInfo = New PneImgAreaInfo()
    Public Title As String = ""
    Public Desc As String = ""
    Public Renge As String = ""
    Public CreatedYear4 As String = ""
    Public CreatedMonth2 As String = ""
    Public CreatedDay2 As String = ""
    Public CreatedHour2 As String = ""
    Public CreatedMinutes2 As String = ""

    ''' <summary>
    ''' アルバムリスト用フォーマット
    ''' </summary>
    Public Shared Function IsAlbumListFormat(ByVal text As Object) As Boolean
        ' The argument is typed Object, so Contains is resolved late-bound; a String argument
        ' works.
        Return text.Contains("<h3>アルバムを作成する</h3>")
    End Function

    ''' <summary>
    ''' アルバム用フォーマット
    ''' </summary>
    Public Shared Function IsAlbumFormat(ByVal text As Object) As Boolean
        Return text.Contains("<h3>最新のアルバム</h3>")
    End Function

    Public Class AlbumComparer
        Implements IComparer(Of PneAlbum)

        Public Function Compare(x As PneAlbum, y As PneAlbum) As Integer Implements IComparer(Of PneAlbum).Compare
            ' Concatenating the parts gives a key such as "202301020304". This orders correctly
            ' only when each part always has the same width.
            Dim x_str As String = x.CreatedYear4 + x.CreatedMonth2 + x.CreatedDay2 +
                x.CreatedHour2 + x.CreatedMinutes2
            Dim y_str As String = y.CreatedYear4 + y.CreatedMonth2 + y.CreatedDay2 +
                y.CreatedHour2 + y.CreatedMinutes2
            ' The arguments are swapped, so later keys sort first: "202301020304" comes before
            ' "202212311259".
            Return String.Compare(y_str, x_str)
        End Function
    End Class

    Public Class Photo
        Public PhotoPageId As String = ""
        Public PhotoFileName As String = ""
        Public PhotoDesc As String = ""
        Public AlbumId As String = ""
        Public ImgAreaInfo As PneImgAreaInfo = New PneImgAreaInfo()

        Public Shared Function IsAlbumPhotoFormat(ByVal text As Object) As Boolean
            Return text.Contains("<h3>写真の表示</h3>")
        End Function

        Public Shared Function AlbumPhotoPageIdToFileName(ByVal album_id As String, ByVal photo_page_id As String) As String
            ' Album "12" and photo page "34" give "f_album_12_image_34.html".
            Return "f_album_" + album_id + "_image_" + photo_page_id + ".html"
        End Function

        Public Class Comparer
            Implements IComparer(Of Photo)

            Public Function Compare(x As Photo, y As Photo) As Integer Implements IComparer(Of Photo).Compare
                Return String.Compare(x.PhotoFileName, y.PhotoFileName)
            End Function
        End Class
    End Class

    Public Shared Function AlbumIdToFileName(id As String) As String
        ' Id "7" gives "f_album_7.html".
        Return "f_album_" + id + ".html"
    End Function


    Public Photos As List(Of Photo) = New List(Of Photo)
End Class
