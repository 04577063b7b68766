''' <summary>
''' Checks the helpers that rebuilding relies on: template blocks read by file and block name,
''' marker-block replacement, picture sizing against a square box, and nickname links to saved
''' profiles. It also checks the extension settings a site gets when it is first selected. Tests
''' that touch files create a Work folder, and they select an SNS through PACfg.AddSettings and
''' ChangeSettings before calling the helper.
''' </summary>
Public Class RebuildRuleTests
    <Fact>
    Public Sub TemplateBlocksAreReadAndReplacedWithTheirMarkers()
        Assert.Equal("<li><a href=""{[DIR_NAME]}/{[FILE_NAME]}"">{[FILE_NAME]}</a></li>" & vbLf, PATplManager.GetTpl("tpl_index.txt/FILE_LIST_DIARY"))
        ' Each {[X--]}…{[--X]} block, markers included, becomes Z, so the two blocks turn the text
        ' into aZcZd.
        Dim text As String = "a{[X--]}b{[--X]}c{[X--]}b{[--X]}d"
        Assert.Equal("aZcZd", PATplManager.ReplaceInner(text, "X", "Z"))
        Assert.Equal("test", PATplManager.GetTpl("tpl_test.txt/TEST"))
    End Sub

    <Fact>
    Public Sub PictureSizesShrinkToTheBoxAndNeverGrow()
        Using w As New Work()
            Dim dir As String = w.Dir & Path.DirectorySeparatorChar
            ' An 800×400 picture in a 120 box is scaled by 120/800 to 120×60. A 90×120 picture in
            ' a 600 box stays 90×120, because it is never enlarged. A missing file gives 50×50.
            For Each size As Drawing.Size In {New Drawing.Size(800, 400), New Drawing.Size(90, 120)}
                Using bmp As New Drawing.Bitmap(size.Width, size.Height)
                    bmp.Save(dir & size.Width & ".png", Drawing.Imaging.ImageFormat.Png)
                End Using
            Next
            Assert.Equal({120, 60}, PneImgAreaInfo.CalcImgWidthHeight(dir, "800.png", 120))
            Assert.Equal({90, 120}, PneImgAreaInfo.CalcImgWidthHeight(dir, "90.png", 600))
            Assert.Equal({50, 50}, PneImgAreaInfo.CalcImgWidthHeight(dir, "missing.png", 120))
            ' For the 180 and 600 boxes, GetInfo sizes the same picture at 180×90 and 600×300. The
            ' tag fits 90×120 into a 60 box by halving it to 45×60.
            Dim info As PneImgAreaInfo = PneImgAreaInfo.GetInfo(dir & "800.png")
            Assert.Equal({180, 90, 600, 300}, {info.width180, info.height180, info.width600, info.height600})
            Assert.Equal("<a href=""90.png"" target=""_blank""><img src=""90.png"" width=""45px"" height=""60px"" /></a>", PneImgAreaInfo.CreateImgTag(dir, "90.png", 60))
        End Using
    End Sub

    <Fact>
    Public Sub NicknamesLinkOnlyToSavedProfiles()
        Using w As New Work()
            Directory.CreateDirectory(w.SnsPath("T1", "member_work"))
            File.WriteAllText(w.SnsPath("T1", "member_work", "m_prof_5.html"), "")
            PACfg.GetInstance().AddSettings("T1", "http://127.0.0.1:1/", "PNE2")
            PACfg.ChangeSettings("T1")
            ' Only member 5 has a saved m_prof_ page, so only "five" becomes a link, pointing to
            ' its rebuilt f_m_ page. "six" is followed by its ID in small type instead.
            Dim cache As NSMap = Nothing
            Assert.Equal("<a href='../member_work/f_m_5.html'>five</a>", PAUtils.NicknameWithLink(cache, "five", "5"))
            Assert.Equal("six<small>id=6</small>", PAUtils.NicknameWithLink(cache, "six", "6"))
        End Using
    End Sub

    <Fact>
    Public Sub AMysnsSiteGetsItsExtensionsShownOnFirstUse()
        ' Selecting a site under this host writes extensions.txt. GetExtensions returns the
        ' default on both calls, and the notice is shown only once.
        Using w As New Work(), a As New Answerer()
            Directory.CreateDirectory(w.SnsPath("M1"))
            PACfg.GetInstance().AddSettings("M1", "http://www.mysns.tv/m1/", "PNE2")
            PACfg.ChangeSettings("M1")
            Assert.True(File.Exists(w.SnsPath("M1", "extension", "extensions.txt")))
            Assert.Equal("default", PACfg.GetExtensions("PAUtils.1", "default"))
            Assert.Equal("default", PACfg.GetExtensions("PAUtils.1", "default"))
            Assert.Single(a.Messages)
            Assert.StartsWith("お知らせ:MYSNS.TV" & vbCrLf & "MYSNS.TVの拡張設定", a.Messages(0))
        End Using
    End Sub
End Class
