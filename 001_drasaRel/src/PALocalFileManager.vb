' Finds the SNS skin images referenced by rebuilt HTML pages, points their src attributes at a
' local folder and downloads any missing files afterwards. executeRebuild edits each page's text
' in place. It records each local path, with the URL first seen for it, in two parallel lists.
' Flush then fetches only the files not already on disk and clears both lists.
Imports System.IO
Imports zenviTor

''' <summary>
''' Call order is PrepareRebuild, then executeRebuild for each page, then Flush. The lists are
''' Nothing outside that span, so the others throw if called first.
''' </summary>
Public Class PALocalFileManager
    Private Shared localPathList As List(Of String) = Nothing
    Private Shared accessUrlList As List(Of String) = Nothing

    Public Shared Sub PrepareRebuild()
        'LOCAL_IMAGE_FILE登録の準備。
        '(REBUILDとまとめない理由は、上記登録の前にバイナリ出力の必要なステップを進めているため。
        '後にまとめて出力すると全体の進捗が分かり難い。)
        localPathList = New List(Of String)
        accessUrlList = New List(Of String)
    End Sub
    Public Shared Sub executeRebuild(savepath As String, ByRef savetext As String)
        'JS,CSSはNodePageで
        'IMGはLocalマネージャで重複削除。
        'ローカル起動中なので、同じ画像でも重複DLする。
        Dim liImage = zenviTor.NSUtils.PickoutTexts(savetext, "<img src=""(.*?)""")
        For Each src In liImage
            Dim newsrc As String = ""
            ' Example: src UrlBase + "skin/a/b.png" becomes "../localfile/skin/a/b.png", which
            ' maps to PathSnsRoot combined with localfile, skin, a and b.png.
            If src.StartsWith(PACfg.UrlBase + "skin/") Then
                newsrc = src.Replace(PACfg.UrlBase + "skin/", "../localfile/skin/")
            ElseIf src.StartsWith("./skin/") Then
                newsrc = src.Replace("./skin/", "../localfile/skin/")
            Else
                '他社画像の場合等はスルー
            End If

            If newsrc <> "" Then
                ' Replaces every occurrence of src in the page, so repeated tags for the same
                ' image are all rewritten at once.
                savetext = savetext.Replace(src, newsrc)
                Dim lpath As String = newsrc.Replace("../", "")
                lpath = lpath.Replace("/", PAUtils.DIR_SEPARATOR)
                lpath = Path.Combine(PACfg.PathSnsRoot(), lpath)
                ' Keeps the two lists index-aligned and unique by local path; a later src that
                ' maps to the same file is not recorded.
                If Not localPathList.Contains(lpath) Then
                    localPathList.Add(lpath)
                    accessUrlList.Add(src)
                End If
            End If
        Next
    End Sub
    Public Shared Sub Flush(ByRef myForm As PAForm)
        ' A fresh cookie container, separate from the one held by PACfg.
        Dim cookie As New System.Net.CookieContainer()
        Dim missingCount As Integer = 0
        Dim doneCount As Integer = 0
        ' The trailing separator makes the prefix check below reject sibling folders whose names
        ' merely start with "localfile".
        Dim localRoot As String = New DirectoryInfo(Path.Combine(PACfg.PathSnsRoot(), "localfile")).FullName & Path.DirectorySeparatorChar
        ' The first pass only counts missing files, so the progress message can show a total.
        For idx As Integer = 0 To localPathList.Count - 1
            Dim lpath As String = localPathList(idx)
            If Not File.Exists(lpath) Then
                missingCount = missingCount + 1
            End If
        Next
        For idx As Integer = 0 To localPathList.Count - 1
            Dim lpath As String = localPathList(idx)
            Dim url As String = accessUrlList(idx)
            If Not File.Exists(lpath) Then
                ' Relative "./skin/" URLs stored by executeRebuild are made absolute by prefixing
                ' UrlBase.
                If url.StartsWith("./") Then
                    url = PACfg.UrlBase + url
                End If
                ' A failure on one image is logged as a warning and the loop continues with the
                ' next.
                Try
                    Dim fileinfo As New FileInfo(lpath)
                    ' A path that resolves outside the localfile folder is not downloaded.
                    If Not fileinfo.FullName.StartsWith(localRoot) Then Continue For
                    NSUtils.MkDirAll(fileinfo.DirectoryName)
                    ' Counted before the download, so a failed fetch still advances the counter,
                    ' while paths skipped by the folder check are not counted.
                    doneCount = doneCount + 1
                    Dim msg As String = "再構成後のHTMLに含まれた画像 " + doneCount.ToString + "個目/" + missingCount.ToString + vbNewLine + lpath
                    PAUtils.HttpGet_ImgStoreOnce(url, cookie, lpath, msg, myForm)
                Catch ex As Exception
                    'エラーの場合
                    PAUtils.WriteAddTextPA(PAUtils.PATH_Log, "[WARNING ] " + DateTime.Now.ToString + " " + ex.Message + " URL" + url + " LocalPath" + lpath + vbNewLine)
                End Try
            End If
        Next
        '後処理
        localPathList = Nothing
        accessUrlList = Nothing
    End Sub
End Class
