''' <summary>
''' Drives the album, friend and community jobs of PAForm against the local test site. Each test
''' builds a fresh Work folder, registers the Site with the form and scripts dialog answers through
''' the Answerer. Check jobs fill the combo boxes, and the matching download jobs read the selected
''' entry, so a check must run and an entry be chosen before DLAlbum or DLMember is invoked. Results
''' are judged by the file names Work.Saved returns for a work folder and by the messages the
''' Answerer recorded or the form's message box shows.
''' </summary>
Public Class AlbumMemberCommuTests
    <Fact>
    Public Sub AlbumCheckListsTheAlbumsAndDownloadResumesFromTheSelectedOne()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' The queued False goes to the first confirmation the jobs below raise. Queued answers
            ' are used in order.
            a.Confirms.Enqueue(False)
            PAForm.ActionInvoker(form, CheckAlbum.getActionId())
            ' The list runs newest first, so index 1 below is album 701, the last entry.
            ' Downloading from it saves album 701's pages and photos and nothing of album 702.
            Assert.Equal({"[702] アルバム702", "[701] アルバム701"}, form.ComboBoxAlbums.Items.Cast(Of Object).Select(Function(o) o.ToString()))
            Assert.Contains("[お知らせ]2件のアルバムを検出しました。", form.TextBoxMessage.Text)
            form.ComboBoxAlbums.SelectedIndex = 1
            PAForm.ActionInvoker(form, DLAlbum.getActionId())
            Assert.Equal({"a_701.jpg", "a_701_1.jpg", "a_701_2.jpg", "a_701_3.jpg", "a_list_701_701.html", "album_701_1.html", "album_701_2.html",
                          "album_701_image_7011.html", "album_701_image_7012.html", "album_701_image_7013.html"}, w.Saved("album_work"))
        End Using
    End Sub

    <Fact>
    Public Sub FriendCheckListsMeFirstAndDownloadResumesFromTheSelectedFriend()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            PAForm.ActionInvoker(form, CheckMember.getActionId())
            Assert.Equal({"[1] 【マイプロフィール】", "[2] ハナコ", "[3] ジロウ", "[4] シロウ"}, form.ComboBoxFriends.Items.Cast(Of Object).Select(Function(o) o.ToString()))
            ' Index 2 is friend 3. The download goes on to friend 4 but skips friends 1 and 2, and
            ' m_3.jpg is the only photo saved, which fits the notice asserted below.
            form.ComboBoxFriends.SelectedIndex = 2
            PAForm.ActionInvoker(form, DLMember.getActionId())
            Assert.Equal({"a_list_3_4.html", "m_3.jpg", "m_intro_3.html", "m_intro_4.html", "m_prof_3.html", "m_prof_4.html"}, w.Saved("member_work"))
            Assert.True(a.Has("一部のプロフィール写真は特殊な方式の為、ダウンロードされません。"))
        End Using
    End Sub

    <Fact>
    Public Sub CommunityDownloadSavesTopicsAndASecondRunContinues()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            form.TextBoxCommuId.Text = "801"
            ' The first queued answer accepts the download question, and the second declines the
            ' next confirmation.
            a.Confirms.Enqueue(True)
            a.Confirms.Enqueue(False)
            PAForm.ActionInvoker(form, DLCommu.getActionId())
            Assert.True(a.Has("テストコミュのダウンロードを行いますか？"))
            Assert.True(a.Has("3件のトピックを検出しました。"))
            Assert.Equal({"c_801.jpg", "commu_801.html", "t_8012_1.jpg", "t_8012_c2.jpg", "t_list_commu_801_8011_8013.html",
                          "topic_8011_1.html", "topic_8012_1.html", "topic_8012_2.html", "topic_8013_1.html"}, w.Saved("commu_work"))
            ' The settings keep the community ID followed by the topic IDs just saved. The second
            ' run reads this list to continue.
            Assert.Equal({"801", "8011", "8012", "8013"}, PACfg.GetCurrentSettings().TopicIdList)
            Dim before As Integer = PAPermission.GetRemainderRequest()
            PAForm.ActionInvoker(form, DLCommu.getActionId())
            Assert.True(a.Has("前回の作業を継続する場合は"))
            Assert.Equal(4, before - PAPermission.GetRemainderRequest()) ' login, profile, top page, then topic 8013 alone
            ' The test site gives community 802 no topics, so only its top page is saved.
            form.TextBoxCommuId.Text = "802"
            PAForm.ActionInvoker(form, DLCommu.getActionId())
            Assert.Contains("ダウンロードするトピックがありませんでした。", form.TextBoxMessage.Text)
            Assert.Contains("commu_802.html", w.Saved("commu_work"))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadsRefuseWhatIsMissing()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' No check has run yet, so both the album and the friend download refuse for lack of a
            ' list.
            PAForm.ActionInvoker(form, DLAlbum.getActionId())
            Assert.True(a.Has("【チェック】をしてアルバム一覧を取得してください。"))
            PAForm.ActionInvoker(form, DLMember.getActionId())
            Assert.True(a.Has("フレンド一覧を取得してください。"))
            PAForm.ActionInvoker(form, DLCommu.getActionId())
            Assert.True(a.Has("コミュニティIDに数字を入力してください。"))
            form.TextBoxCommuId.Text = "999"
            PAForm.ActionInvoker(form, DLCommu.getActionId())
            Assert.True(a.Has("不正な操作:該当するコミュニティが見つかりません。"))
            Assert.False(File.Exists(w.SnsPath("MySNS1", "commu_work", "commu_999.html")))
        End Using
    End Sub
End Class
