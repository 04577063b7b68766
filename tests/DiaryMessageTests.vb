''' <summary>
''' Runs the diary and message jobs against the test site. The tests check the start month each
''' check picks, the files each download saves, the trial limit, the suspend dialog and the
''' empty-site messages. Check jobs write the earliest month into the year and month combo boxes.
''' Download jobs take the start month from the current PACfg settings, which the tests set directly
''' before calling executeMain. PAPermission.GetRemainderRequest is read before and after a job to
''' count the requests it spent.
''' </summary>
Public Class DiaryMessageTests
    ''' <summary>
    ''' Set to one month before the moment the class is loaded. The expected list file names pair
    ''' this month with the current one.
    ''' </summary>
    Private Shared ReadOnly M1 As DateTime = DateTime.Now.AddMonths(-1)

    <Fact>
    Public Sub DiaryCheckSelectsTheOldestMonth()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' The check picks the oldest month that has a diary on the test site.
            PAForm.ActionInvoker(form, CheckDiary.getActionId())
            Assert.Equal("2013", form.ComboBox_start_year.Text)
            Assert.Equal("11", form.ComboBox_start_month.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DiaryDownloadSavesEntriesCommentPagesPhotosAndMonthLists()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' Starting one month back makes the download cover last month and this month, so one
            ' list page is saved for each.
            PACfg.GetCurrentSettings().StartYear = M1.Year
            PACfg.GetCurrentSettings().StartMonth = M1.Month
            Call New DLDiary().executeMain(form)
            Dim saved As String() = w.Saved("diary_work")
            Assert.Equal({"d_501_1.html", "d_501_1.jpg", "d_501_c1.jpg", "d_502_1.html", "d_502_2.html", "d_503_1.html",
                          "d_list_" & M1.ToString("yyyy_MM") & ".html", "d_list_" & DateTime.Now.ToString("yyyy_MM") & ".html"}, saved)
            Assert.Equal("6", form.LabelRemainderDiaryCount.Text)
            Assert.Contains("<strong>3</strong>", File.ReadAllText(w.SnsPath("MySNS1", "diary_work", "d_502_2.html")))
            ' Last month's list page links the comment photo d_501_c1.jpg by its own file name.
            Assert.Contains("href='d_501_c1.jpg'", File.ReadAllText(w.SnsPath("MySNS1", "diary_work", "d_list_" & M1.ToString("yyyy_MM") & ".html")))
        End Using
    End Sub

    <Fact>
    Public Sub DiaryDownloadStopsAtTheTrialLimit()
        Using w As New Work(), site As New Site(), a As New Answerer()
            ' Nine empty f_d_ pages are placed in diary_work before the form is built. With them
            ' present, the job must throw the trial-limit PAException, leaving exactly one
            ' d_*_*.html page saved.
            Directory.CreateDirectory(w.SnsPath("MySNS1", "diary_work"))
            For i As Integer = 1 To 9
                File.WriteAllText(w.SnsPath("MySNS1", "diary_work", "f_d_" & i & ".html"), "")
            Next
            Dim form As PAForm = w.Form()
            site.Register(form)
            PACfg.GetCurrentSettings().StartYear = M1.Year
            PACfg.GetCurrentSettings().StartMonth = M1.Month
            Dim e As PAException = Assert.Throws(Of PAException)(Sub() Call New DLDiary().executeMain(form))
            Assert.Equal("試用版の制限により処理できません。:DLできる日記の制限数を超えました。", e.my_message)
            Assert.Single(Directory.GetFiles(w.SnsPath("MySNS1", "diary_work"), "d_*_*.html"))
        End Using
    End Sub

    <Fact>
    Public Sub TheSuspendButtonStopsADownload()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' Index 0 in both combo boxes is the earliest start offered, which gives the job the
            ' most pages to fetch while the suspend dialog is pressed.
            form.ComboBox_start_year.SelectedIndex = 0
            form.ComboBox_start_month.SelectedIndex = 0
            ' The clicker thread polls every 100 ms until a DialogSuspend is visible. It then
            ' presses the dialog's action button through Invoke on the dialog's thread.
            Dim clicker As New Threading.Thread(
                Sub()
                    Dim ds As DialogSuspend = Nothing
                    While ds Is Nothing OrElse Not ds.Visible
                        Threading.Thread.Sleep(100)
                        ds = Application.OpenForms.OfType(Of DialogSuspend).FirstOrDefault()
                    End While
                    ds.Invoke(New MethodInvoker(AddressOf ds.ButtonAction.PerformClick))
                End Sub)
            clicker.Start()
            Dim before As Integer = PAPermission.GetRemainderRequest()
            PAForm.ActionInvoker(form, DLDiary.getActionId())
            Assert.Contains("[お知らせ]処理を中断しました。", form.TextBoxMessage.Text)
            ' At least one request is spent before the press stops the job.
            Assert.InRange(before - PAPermission.GetRemainderRequest(), 1, 8)
        End Using
    End Sub

    <Fact>
    Public Sub MessageCheckSelectsTheEarlierOfInboxAndOutbox()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' The check compares the oldest inbox month with the oldest outbox month and keeps the
            ' earlier one.
            PAForm.ActionInvoker(form, CheckMsg.getActionId())
            Assert.Equal("2013", form.ComboBoxStartMsgYear.Text)
            Assert.Equal("12", form.ComboBoxStartMsgMonth.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MessageDownloadSavesBothBoxesAndReadsSavedMessagesBack()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' The inbox gets list pages for both months and the outbox only for last month.
            ' Message 602's page carries the recipient header.
            PACfg.GetCurrentSettings().StartMsgYear = M1.Year
            PACfg.GetCurrentSettings().StartMsgMonth = M1.Month
            Call New DLMsg().executeMain(form)
            Dim saved As String() = w.Saved("msg_work")
            Assert.Equal({"msg_601.html", "msg_601_1.jpg", "msg_602.html", "msg_603.html", "msg_list_inbox_" & M1.ToString("yyyy_MM") & ".html",
                          "msg_list_inbox_" & DateTime.Now.ToString("yyyy_MM") & ".html", "msg_list_outbox_" & M1.ToString("yyyy_MM") & ".html"}, saved)
            Assert.Contains("<th>宛 先</th>", File.ReadAllText(w.SnsPath("MySNS1", "msg_work", "msg_602.html")))
            Dim before As Integer = PAPermission.GetRemainderRequest()
            Call New DLMsg().executeMain(form)
            Assert.True(a.Has("取得済みのメッセージはダウンロードを省略します。"))
            Assert.Equal(6, before - PAPermission.GetRemainderRequest()) ' login and profile, then four list pages: no message page
        End Using
    End Sub

    <Fact>
    Public Sub ChecksOnAnSnsWithNothingWrittenSaySo()
        ' This Site is loaded from empty.xml. Each check reports that nothing is there, and the
        ' friend list holds only the user's own profile entry.
        Using w As New Work(), site As New Site("empty.xml"), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            PAForm.ActionInvoker(form, CheckDiary.getActionId())
            PAForm.ActionInvoker(form, CheckMsg.getActionId())
            PAForm.ActionInvoker(form, CheckAlbum.getActionId())
            PAForm.ActionInvoker(form, CheckMember.getActionId())
            Assert.True(a.Has("まだ日記が書かれていません。"))
            Assert.True(a.Has("まだメッセージがありません。"))
            Assert.True(a.Has("まだアルバムがありません。"))
            Assert.Equal({"[1] 【マイプロフィール】"}, form.ComboBoxFriends.Items.Cast(Of Object).Select(Function(o) o.ToString()))
        End Using
    End Sub
End Class
