' Works out display sizes for saved images. It reads each file's pixel size and shrinks it so the
' longer side fits a limit, keeping the aspect ratio. GetInfo fills both the 180 and 600 pairs for
' one path. CalcImgWidthHeight measures dir plus filename for any limit, and CreateImgTag wraps
' that result in a linked img tag. Both measuring paths end in calcWidthHeight.
Imports zenviTor

Public Class PneImgAreaInfo
    Public width180 As Integer = 180
    Public height180 As Integer = 180
    Public width600 As Integer = 600
    Public height600 As Integer = 600

    ''' <summary>
    ''' 画像ファイルから、
    ''' ※横幅180*縦幅180、横幅600*縦幅600、の情報を取得する
    ''' </summary>
    ''' <param name="filepath">ファイルパス</param>
    ''' <returns>PneImgAreaInfo</returns>
    Public Shared Function GetInfo(ByVal filepath As String) As PneImgAreaInfo
        Dim fi As New PneImgAreaInfo

        Dim width As Integer
        Dim height As Integer

        ' A missing or zero-length file yields 0 by 0, which calcWidthHeight leaves unscaled, so
        ' the result holds zeros rather than the field defaults. Data that cannot be decoded as an
        ' image is not caught here, so the exception reaches the caller.
        If IO.File.Exists(filepath) Then
            Using reader As New System.IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read)

                If (reader.Length = 0) Then
                    width = 0
                    height = 0
                Else
                    Using img As System.Drawing.Image = System.Drawing.Image.FromStream(reader)
                        width = img.Width
                        height = img.Height
                    End Using
                End If

            End Using
        Else
            width = 0
            height = 0
        End If

        Dim widthAndheight180 As Integer() = calcWidthHeight(width, height, 180)
        fi.width180 = widthAndheight180(0)
        fi.height180 = widthAndheight180(1)
        Dim widthAndheight600 As Integer() = calcWidthHeight(width, height, 600)
        fi.width600 = widthAndheight600(0)
        fi.height600 = widthAndheight600(1)

        Return fi
    End Function

    Public Shared Function CreateImgTag(ByVal dir As String, ByVal filename As String, ByVal maxsize As Integer) As String
        Dim widthAndHeight As Integer() = CalcImgWidthHeight(dir, filename, maxsize)

        ' Only filename goes into href and src, so both links resolve relative to the page; dir
        ' serves only to find the file for measuring.
        Return "<a href=""" & filename & """ target=""_blank""><img src=""" & filename & """ width=""" & widthAndHeight(0) & "px"" height=""" & widthAndHeight(1) & "px"" /></a>"
    End Function

    ''' <summary>
    ''' dir=送信ならXXXX/mixi00000/、受信ならXXXX/もしくはXXXX/ など
    ''' </summary>
    ''' <param name="dir">ディレクトリ</param>
    ''' <param name="filename">ファイル名</param>
    ''' <param name="maxsize">max</param>
    Public Shared Function CalcImgWidthHeight(ByVal dir As String, ByVal filename As String, ByVal maxsize As Integer) As Integer()
        NSSw.s("PneImgAreaInfo")


        Dim width As Integer
        Dim height As Integer

        ' dir is joined to filename by plain concatenation, so it must end with a separator. A
        ' missing, empty or undecodable file falls back to 50 by 50 instead of failing.
        If (IO.File.Exists(dir + filename)) Then

            Using reader As New System.IO.FileStream(dir + filename, IO.FileMode.Open, IO.FileAccess.Read)

                If (reader.Length = 0) Then
                    If (IS_DEBUG) Then WriteAddTextPA(PATH_Log, "[WARN ] " + System.DateTime.Now.ToString + " " + dir + filename + "のサイズがゼロ" + vbCr)
                    width = 50
                    height = 50
                Else
                    Try
                        Using img As System.Drawing.Image = System.Drawing.Image.FromStream(reader)
                            width = img.Width
                            height = img.Height
                        End Using
                    Catch ex As System.ArgumentException
                        WriteAddTextPA(PATH_Log, "[WARN ] " + System.DateTime.Now.ToString + " " + ex.Message + "(このSNSは画像が直接ダウンロードできないタイプ)" + vbCr)
                        width = 50
                        height = 50
                    End Try
                End If

            End Using
        Else
            If (IS_DEBUG) Then WriteAddTextPA(PATH_Log, "[WARN ] " + System.DateTime.Now.ToString + " " + dir + filename + "が保存されていません。" + vbCr)
            width = 50
            height = 50
        End If

        Return calcWidthHeight(width, height, maxsize)
    End Function

    ''' <summary>
    ''' Divides both sides by the ratio of the longer side to maxsize and rounds them, and never
    ''' enlarges an image already within maxsize. Example: 800 by 400 with maxsize 600 gives ratio
    ''' 1.333 and returns 600 by 300; with 180 the ratio is 4.444 and it returns 180 by 90.
    ''' </summary>
    Private Shared Function calcWidthHeight(ByVal orgWidth As Integer, ByVal orgHeight As Integer, ByVal maxsize As Integer) As Integer()
        Dim max_wh As Integer = Math.Max(orgWidth, orgHeight)

        If (max_wh > maxsize) Then
            Dim percent As Double = max_wh / maxsize
            orgWidth = CInt(Math.Round(orgWidth / percent))
            orgHeight = CInt(Math.Round(orgHeight / percent))
        End If

        Dim ii(1) As Integer
        ii(0) = orgWidth
        ii(1) = orgHeight

        Return ii
    End Function
End Class
