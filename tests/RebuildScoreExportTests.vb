Imports System.Reflection

''' <summary>
''' One archive of the test site, filled by every download job; each test works on a copy of it.
''' </summary>
Public Class ArchiveFixture
    Implements IDisposable
    ''' <summary>
    ''' The Site stays open for the fixture's whole life so each CopyTo can register it with a new
    ''' form.
    ''' </summary>
    Public ReadOnly Site As New Site()
    ''' <summary>
    ''' The SNS folder the constructor filled, used as the source of every copy.
    ''' </summary>
    Public ReadOnly SnsDir As String

    ''' <summary>
    ''' xUnit builds one fixture for the whole test class, so the downloads run once. Diaries and
    ''' messages start one month back through executeMain, community 801 is answered Yes then No,
    ''' and the album and friend checks run before their downloads.
    ''' </summary>
    Public Sub New()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = w.Form()
            Site.Register(form)
            Dim m1 As DateTime = DateTime.Now.AddMonths(-1)
            PACfg.GetCurrentSettings().StartYear = m1.Year
            PACfg.GetCurrentSettings().StartMonth = m1.Month
            Call New DLDiary().executeMain(form)
            PACfg.GetCurrentSettings().StartMsgYear = m1.Year
            PACfg.GetCurrentSettings().StartMsgMonth = m1.Month
            Call New DLMsg().executeMain(form)
            a.Confirms.Enqueue(True)
            a.Confirms.Enqueue(False)
            form.TextBoxCommuId.Text = "801"
            PAForm.ActionInvoker(form, DLCommu.getActionId())
            For Each job As String In {CheckAlbum.getActionId(), DLAlbum.getActionId(), CheckMember.getActionId(), DLMember.getActionId()}
                PAForm.ActionInvoker(form, job)
            Next
            SnsDir = w.SnsPath("MySNS1")
        End Using
    End Sub

    ''' <summary>
    ''' Copies the archive's folders named into the test's own and selects it.
    ''' </summary>
    Public Function CopyTo(ByVal w As Work, ByVal ParamArray folders As String()) As PAForm
        ' A file's path relative to SnsDir decides whether it is copied. Top-level files always
        ' go, and deeper files go only when their first folder is named. For example, index.html
        ' is copied on every call, but diary_work's d_501_1.jpg is copied only when diary_work is
        ' listed.
        For Each f As String In Directory.GetFiles(SnsDir, "*", SearchOption.AllDirectories)
            Dim rel As String = f.Substring(SnsDir.Length + 1)
            If Not rel.Contains(Path.DirectorySeparatorChar) OrElse folders.Contains(rel.Split(Path.DirectorySeparatorChar)(0)) Then
                ' The folder is created first because File.Copy does not create folders. File.Copy
                ' also throws on an existing file, so the target Work must be fresh.
                Directory.CreateDirectory(Path.GetDirectoryName(w.SnsPath("MySNS1", rel)))
                File.Copy(f, w.SnsPath("MySNS1", rel))
            End If
        Next
        Dim form As PAForm = w.Form()
        Site.Register(form)
        ' The member ID field is filled with 1 before the form is returned.
        form.TextBoxMemberId.Text = "1"
        Return form
    End Function

    ''' <summary>
    ''' Releases the Site that was kept open for the class.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Site.Dispose()
    End Sub
End Class

Public Class RebuildScoreExportTests
    Implements IClassFixture(Of ArchiveFixture)
    ''' <summary>
    ''' All five work folders, passed to CopyTo when a test needs the whole archive.
    ''' </summary>
    Private Shared ReadOnly AllKinds As String() = {"diary_work", "msg_work", "album_work", "member_work", "commu_work"}
    Private ReadOnly _archive As ArchiveFixture

    Public Sub New(ByVal archive As ArchiveFixture)
        _archive = archive
    End Sub

    ''' <summary>
    ''' Joins the parts under the MySNS1 folder and returns that file's text.
    ''' </summary>
    Private Shared Function Read(ByVal w As Work, ByVal ParamArray parts As String()) As String
        Return File.ReadAllText(w.SnsPath({"MySNS1"}.Concat(parts).ToArray()))
    End Function

    ''' <summary>
    ''' A folder that already holds a file, chosen in the folder dialog when the export asks.
    ''' </summary>
    Private Shared Function ExportFolder(ByVal w As Work, ByVal a As Answerer) As String
        ' old.txt keeps the folder non-empty, so the export asks whether to continue.
        Dim target As String = Path.Combine(w.Dir, "export")
        Directory.CreateDirectory(target)
        File.WriteAllText(Path.Combine(target, "old.txt"), "")
        ' The folder dialog is recognised by its type name. Its FolderBrowserDialog is reached
        ' through the non-public owner field and given the target before the dialog result is set
        ' to OK.
        a.OnDialog = Function(f)
                         If f.GetType().Name <> "DialogForm" Then Return False
                         CType(f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FolderBrowserDialog).SelectedPath = target
                         f.DialogResult = DialogResult.OK
                         Return True
                     End Function
        Return target
    End Function

    <Fact>
    Public Sub RebuildWritesEveryKindOfPageAndTheIndex()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = _archive.CopyTo(w, AllKinds)
            ' Rebuilding writes the f_ pages and index.html from the copied downloaded pages.
            form.ButtonRebuild.PerformClick()
            Assert.True(a.Has("プレビュー再構成が完了しました。"))
            Dim index As String = Read(w, "index.html")
            ' Line feeds are removed because . does not match them, so each pattern can check
            ' order across lines: diaries in order, topics before their community page, and the
            ' album list before its images.
            Assert.Matches("diary_work/f_d_501\.html.*diary_work/f_d_502\.html.*diary_work/f_d_503\.html", index.Replace(vbLf, ""))
            Assert.Matches("f_topic_8011\.html.*f_topic_8013\.html.*f_commu_801\.html", index.Replace(vbLf, ""))
            Assert.Matches("f_album_702\.html.*f_album_701_image_7011\.html.*f_album_701_image_7013\.html.*f_album_702_image_7021\.html", index.Replace(vbLf, ""))
            Dim diary As String = Read(w, "diary_work", "f_d_501.html")
            Assert.Contains("写真つき", diary)
            ' The diary shows the third day of last month at 09:05, which matches the fixture's
            ' month-relative download.
            Assert.Contains(DateTime.Now.AddMonths(-1).ToString("yyyy年MM月") & "03日 09:05", diary)
            Assert.Contains("<img src=""d_501_1.jpg"" width=""120px"" height=""60px"" />", diary)
            ' Member 2 has a saved profile, so the name links to the rebuilt page of member 2.
            Assert.Contains("<a href='../member_work/f_m_2.html'>ハナコ</a>", diary)
            Assert.Contains("../localfile/skin/default/img/emoji/sun.gif", diary)
            Assert.True(File.Exists(w.SnsPath("MySNS1", "localfile", "skin", "default", "img", "emoji", "sun.gif")))
            ' Splitting on the comment tag gives one more piece than there are matches, so this
            ' counts three comment blocks.
            Assert.Equal(3, Read(w, "diary_work", "f_d_502.html").Split({"<dl class=""comment"">"}, StringSplitOptions.None).Length - 1)
            Assert.Contains("<th>差出人</th><td>ハナコ <small>id=2</small>", Read(w, "msg_work", "f_msg_601.html"))
            Assert.Contains("width=""600px"" height=""450px""", Read(w, "album_work", "f_album_701_image_7011.html"))
            Assert.Contains("""album_id"": ""701""", Read(w, "album_work", "album.js"))
            Assert.Contains("幼なじみです。", Read(w, "member_work", "f_m_2.html"))
            Assert.Equal("<CountMyIntro>1</CountMyIntro>", Read(w, "member_work", "member.xml"))
            Dim commu As String = Read(w, "commu_work", "f_commu_801.html")
            ' The community page links topic 8012 exactly once.
            Assert.Equal(1, commu.Split({"f_topic_8012.html"}, StringSplitOptions.None).Length - 1)
            Assert.Contains("書き込みC", Read(w, "commu_work", "f_topic_8012.html"))
            Assert.True(File.Exists(w.SnsPath("MySNS1", "js", "jQuery.js")))
            Assert.True(File.Exists(w.SnsPath("MySNS1", "diary_work", "cmd", "openpne", "pc_page_fh_album.js")))
            Assert.True(form.ButtonExport.Enabled)
            Assert.True(form.ButtonScoreView.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ScoreViewCountsTheRebuiltPages()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = _archive.CopyTo(w, AllKinds)
            ' The index is rebuilt directly rather than through the button, and naviui is called
            ' before the score button is pressed.
            Call New RebuildIndex().executeMain(form)
            Dim shown As New List(Of String)
            ' BeginInvoke makes the work start inside the score dialog's loop. The labels are read
            ' after Calculate is pressed, and Close ends the dialog.
            a.OnDialog = Function(f)
                             Dim sv As PAScoreViewForm = TryCast(f, PAScoreViewForm)
                             If sv Is Nothing Then Return False
                             sv.BeginInvoke(Sub()
                                                sv.ButtonCalcScore.PerformClick()
                                                shown.AddRange({sv.LabelCountDiary.Text, sv.LabelDiaryDesc.Text, sv.LabelCountMsg.Text, sv.LabelCountAlbum.Text,
                                                                sv.LabelCountMember.Text, sv.LabelCountMyIntro.Text, sv.LabelMemberDesc.Text, sv.LabelTotalScore.Text})
                                                sv.ButtonClose.PerformClick()
                                            End Sub)
                             Return True
                         End Function
            form.naviui()
            form.ButtonScoreView.PerformClick()
            ' The intro share is the one introduction counted in member.xml over 4 friends, which
            ' gives 25.0%.
            Assert.Equal({"3ページ", "レベル0 三日坊主", "3通", "4枚", "4人", "25.0%", "レベル1 信頼される民", "15.0"}, shown)
            ' The main form is enabled again once the dialog has closed.
            Assert.True(form.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AKindNeverDownloadedIsMarkedAndScoresZeroMembers()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = _archive.CopyTo(w, "diary_work")
            Call New RebuildIndex().executeMain(form)
            ' Only diary_work was copied, so each of the other four kinds is marked as never
            ' downloaded.
            Assert.Equal(4, Read(w, "index.html").Split({"未ダウンロード"}, StringSplitOptions.None).Length - 1)
            Dim score As New ScoreView()
            ' ScoreView runs through the action pipeline with an input object carrying the form.
            ' Its result is read from NSAction's non-public outVo field.
            Call NSActionControl.ActionInvoker(score, New PAAction.PAInVo With {._paform = form})
            Dim result As ScoreView.SVOutVo = Assert.IsType(Of ScoreView.SVOutVo)(GetType(NSAction).GetField("outVo", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(score))
            ' With no member folder, the friend count is 0 and the intro share is 0.0% rather than
            ' an error. The three diary pages alone give a total of 3.0.
            Assert.Equal("0人", result.count_member)
            Assert.Equal("0.0%", result.count_my_intro)
            Assert.Equal("3.0", result.total_score)
        End Using
    End Sub

    <Fact>
    Public Sub ExportCopiesTheArchiveToTheChosenFolder()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = _archive.CopyTo(w, AllKinds)
            form.ButtonRebuild.PerformClick()
            Dim target As String = ExportFolder(w, a)
            form.ButtonExport.PerformClick()
            ' Both questions are raised: the export confirmation and the warning that the folder
            ' is not empty.
            Assert.True(a.Has("をエクスポートしますか？"))
            Assert.True(a.Has("エクスポート先が空ではありません。つづけますか？"))
            Assert.Contains("diary_work/f_d_501.html", File.ReadAllText(Path.Combine(target, "index.html")))
            ' The stylesheet, scripts, rebuilt pages, pictures and skin files all reach the
            ' target.
            For Each kept As String In {"sns.css", "js/jQuery.js", "diary_work/f_d_501.html", "diary_work/d_501_1.jpg", "diary_work/cmd/www.youtube.com.js",
                                        "msg_work/f_msg_601.html", "album_work/album.js", "member_work/m_1.jpg", "commu_work/f_topic_8012.html", "localfile/skin/default/img/emoji/sun.gif"}
                Assert.True(File.Exists(Path.Combine(target, kept)), kept)
            Next
            ' The downloaded diary page is not exported, though its rebuilt f_ page is.
            Assert.False(File.Exists(Path.Combine(target, "diary_work", "d_501_1.html")))
        End Using
    End Sub

    <Fact>
    Public Sub ExportCancelledAtEitherQuestionCopiesNothing()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = _archive.CopyTo(w, "diary_work")
            Call New RebuildIndex().executeMain(form)
            Dim target As String = ExportFolder(w, a)
            ' The first run declines the export question. The second accepts it and then declines
            ' the non-empty warning. Both runs stop with the cancel message, and the folder keeps
            ' only old.txt.
            a.Confirms.Enqueue(False)
            PAForm.ActionInvoker(form, Export.getActionId())
            a.Confirms.Enqueue(True)
            a.Confirms.Enqueue(False)
            PAForm.ActionInvoker(form, Export.getActionId())
            Assert.Equal(2, a.Messages.Where(Function(m) m.Contains("キャンセルのため処理を中断しました。")).Count())
            Assert.Equal({Path.Combine(target, "old.txt")}, Directory.GetFileSystemEntries(target))
        End Using
    End Sub
End Class
