''' <summary>
''' Drives the main form's SNS jobs end to end against a local Site, with an Answerer noting and
''' closing every message box. The jobs covered are adding a site through the Add dialog, selecting
''' a registered site after a restart, entering a licence key, logging in, and saving when the
''' window closes. Each test builds a fresh Work first, so the form's default instance and PACfg
''' start without a selection. Site.Register writes the settings the Add job would leave and selects
''' the entry. Message checks go through Answerer.Has, which matches substrings of the noted
''' "title:text" pairs.
''' </summary>
Public Class SnsJobTests
    ''' <summary>
    ''' Fills the Add dialog with each entry in turn, pressing Add after each.
    ''' </summary>
    Private Shared Function AddDialog(ByVal ParamArray entries As String()()) As Func(Of Form, Boolean)
        ' The function returns False for any form other than the Add dialog, so the Answerer keeps
        ' looking at that form on later ticks. BeginInvoke delays the typing until the dialog's
        ' modal loop runs. Each Add press finishes, including any message box it raises, before
        ' the next entry is typed.
        Return Function(f)
                   Dim d As PAAddSnsForm = TryCast(f, PAAddSnsForm)
                   If d Is Nothing Then Return False
                   d.BeginInvoke(Sub()
                                     For Each entry As String() In entries
                                         d.TextBoxSnsId.Text = entry(0)
                                         d.TextBoxSnsUrl.Text = entry(1)
                                         d.ButtonAdd.PerformClick()
                                     Next
                                 End Sub)
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub AddRefusesBadEntriesThenRegistersAndSelects()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            ' There are three attempts: an id with a space, a non-http URL, and then a valid id
            ' whose URL lacks the trailing slash. The listed item shows site.Url with the slash,
            ' so the stored URL ends with "/".
            a.OnDialog = AddDialog({"my sns", site.Url}, {"MySNS1", "ftp://127.0.0.1/"}, {"MySNS1", site.Url.TrimEnd("/"c)})
            form.ButtonAddSNS.PerformClick()
            Assert.True(a.Has("サイトIDは英数字で入力してください。"))
            Assert.True(a.Has("サイトURLの書式が不正です。"))
            ' Only the third entry leaves a folder with settings.xml. It becomes the selected item
            ' and is shown as a trial licence.
            Assert.True(File.Exists(w.SnsPath("MySNS1", "settings.xml")))
            Assert.Equal("[MySNS1] " & site.Url, form.ComboBoxSns.SelectedItem.ToString())
            Assert.Equal("試用版", form.LabelLicenseType.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AddRefusesAnIdTwiceASiteOfAnotherKindAndOneThatRefusesRobots()
        Using w As New Work(), site As New Site(), robots As New Site("robots.xml"), a As New Answerer()
            Dim form As PAForm = w.Form()
            ' Register makes MySNS1 exist first, so adding the same id again is refused as a
            ' duplicate.
            site.Register(form)
            a.OnDialog = AddDialog({"MySNS1", site.Url})
            form.ButtonAddSNS.PerformClick()
            Assert.True(a.Has("このSNSはすでに登録されています。"))
            ' A page that is not a recognised login form is refused with the unsupported-format
            ' title plus the URL. The robots-marked site is refused as well, and neither refusal
            ' leaves a folder behind.
            a.OnDialog = AddDialog({"Other1", site.Url & "skin/top/"})
            form.ButtonAddSNS.PerformClick()
            Assert.True(a.Has("対応していない形式です。プログラムのカスタマイズが必要です。:URL " & site.Url & "skin/top/"))
            a.OnDialog = AddDialog({"Robots1", robots.Url})
            form.ButtonAddSNS.PerformClick()
            Assert.True(a.Has("noindex,nofollow"))
            Assert.False(Directory.Exists(w.SnsPath("Robots1")))
            Assert.False(Directory.Exists(w.SnsPath("Other1")))
        End Using
    End Sub

    <Fact>
    Public Sub SelectFillsTheFormAndShowsTheTrial()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' The community id typed before Restart must survive it. Closing stores it with the
            ' settings, and selecting the site again reloads it together with the user name.
            form.TextBoxCommuId.Text = "801"
            Dim again As PAForm = w.Restart()
            again.ComboBoxSns.SelectedIndex = 0
            Assert.Equal("taro", again.TextBoxUserName.Text)
            Assert.Equal("801", again.TextBoxCommuId.Text)
            ' On the trial the panel shows the initial diary allowance, since no diary was saved
            ' yet, alongside the current request allowance.
            Assert.True(again.PanelTrialInfo.Visible)
            Assert.Equal(PAPermission.INIT_REMAINDER_DIARY.ToString(), again.LabelRemainderDiaryCount.Text)
            Assert.Equal(PAPermission.GetRemainderRequest().ToString(), again.LabelRemainderRequestCount.Text)
            Assert.True(again.ButtonDLCommu.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AWrongLicenceKeyKeepsTheTrial()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' The malformed key is rejected with an error and the licence stays a trial, yet the
            ' key is still written to settings.xml.
            form.TextBoxLicensekey.Text = "abcd-12345"
            form.ButtonInputLicense.PerformClick()
            Assert.True(a.Has("エラー:正しくありません。"))
            Assert.True(PAPermission.IsTrial())
            Assert.Equal("試用版", form.LabelLicenseType.Text)
            Assert.Contains("abcd-12345", File.ReadAllText(w.SnsPath("MySNS1", "settings.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub LoginFillsTheMemberIdAndSavesProfileItemsAndStylesheet()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' ActionInvoker runs the login job by its action id. On success the member id from the
            ' site lands in the form and in settings.xml, and the profile item names and the
            ' site's stylesheet are saved as files in the SNS folder.
            PAForm.ActionInvoker(form, SNSLoginAction.getActionId())
            Assert.True(a.Has("SNSログインが完了しました。"))
            Assert.Equal("1", form.TextBoxMemberId.Text)
            Assert.Equal({"性別", "自己紹介"}, File.ReadAllLines(w.SnsPath("MySNS1", "prof_items.txt")))
            Assert.Contains("font-size", File.ReadAllText(w.SnsPath("MySNS1", "sns.css")))
            Assert.Contains("<MemberId>1</MemberId>", File.ReadAllText(w.SnsPath("MySNS1", "settings.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub LoginWithAWrongPasswordFailsAndAnEmptyOneSendsNothing()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            ' A wrong password gives the failed-login error and leaves the member id at "0".
            site.Register(form, password:="wrong")
            PAForm.ActionInvoker(form, SNSLoginAction.getActionId())
            Assert.True(a.Has("エラー:不正な操作:ログインに失敗しました。"))
            Assert.Equal("0", form.TextBoxMemberId.Text)
            ' With an empty password the diary check stops before sending anything, so the request
            ' allowance is unchanged.
            form.TextBoxPassword.Text = ""
            Dim before As Integer = PAPermission.GetRemainderRequest()
            PAForm.ActionInvoker(form, CheckDiary.getActionId())
            Assert.True(a.Has("ログイン情報が未入力です。"))
            Assert.Equal(before, PAPermission.GetRemainderRequest())
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowSavesTheForm()
        Using w As New Work(), site As New Site(), a As New Answerer()
            Dim form As PAForm = w.Form()
            site.Register(form)
            ' Closing the form writes its current fields, so the changed password appears in
            ' settings.xml.
            form.TextBoxPassword.Text = "kept-pass"
            form.Close()
            Assert.Contains("<Password>kept-pass</Password>", File.ReadAllText(w.SnsPath("MySNS1", "settings.xml")))
        End Using
    End Sub
End Class
