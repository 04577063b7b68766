Imports System.Reflection

Public Class DevMenuTests
    ''' <summary>
    ''' The IS_DEBUG file is written into the SNS folder before the form is built, and the form
    ''' built after it must show its development menu.
    ''' </summary>
    Private Shared Function DebugForm(ByVal w As Work) As PAForm
        File.WriteAllText(w.SnsPath("IS_DEBUG"), "")
        Dim form As PAForm = w.Form()
        Assert.True(form.ToolStripMenuItemDev.Visible)
        Return form
    End Function

    <Fact>
    Public Sub UnitTestItemShowsThePATestThenTheNSTestResultAndTheToast()
        ' The process-wide default proxy is saved so the Finally below can restore it. Until then,
        ' every WebRequest made by the unit-test run goes to the test site.
        Dim proxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        Using w As New Work(), a As New Answerer(), site As New Site()
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy(site.Url)
            Dim form As PAForm = DebugForm(w)
            Dim results As New List(Of String)
            ' Dialogs other than NSRichMessageBox are declined by returning False. For a result
            ' box, its caption and message are recorded, and OK is clicked through BeginInvoke so
            ' that the click runs once the dialog's own message loop has started.
            a.OnDialog = Function(f)
                             Dim box As NSRichMessageBox = TryCast(f, NSRichMessageBox)
                             If box Is Nothing Then Return False
                             results.Add(box.Text & vbLf & box.TextBoxMessage.Text)
                             box.BeginInvoke(New MethodInvoker(AddressOf box.ButtonOK.PerformClick))
                             Return True
                         End Function
            Try
                form.ToolStripMenuItemUT.PerformClick()
            Finally
                Net.WebRequest.DefaultWebProxy = proxy
            End Try
            ' Two result boxes appear, with the PATest one first. Its message reports 17 tests and
            ' no errors.
            Assert.Equal(2, results.Count)
            Assert.StartsWith("【PATest】のテスト結果" & vbLf & "テスト実施件数：17" & vbCrLf & "内、エラー件数：0", results(0))
            Assert.StartsWith("【NSTest】のテスト結果" & vbLf & "テスト実施件数：61", results(1))
            Dim toast As NSToastDialog = Application.OpenForms.OfType(Of NSToastDialog).Single()
            Assert.Equal("単体テスト完了", toast.Label1.Text)
            toast.Close()
        End Using
    End Sub

    <Fact>
    Public Sub LicenceToolShowsKeysComputedFromItsInput()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = DebugForm(w)
            form.ToolStripMenuItemLicense.PerformClick()
            Dim tool As PALicenseForm = Application.OpenForms.OfType(Of PALicenseForm).Single()
            tool.TextBoxUserName.Text = "someone"
            tool.TextBoxSnsUrl.Text = "http://sns.example/"
            tool.Button1.PerformClick()
            ' The full key must be four hex digits, a dash and five hex digits. The second box
            ' must equal CalcLicenseKey of the user name's first four characters, here "some" from
            ' "someone". The SNS key must differ from the full key.
            Assert.Matches("^[0-9a-f]{4}-[0-9a-f]{5}$", tool.TextBoxLisenceKey.Text)
            Assert.Equal(PAPermission.CalcLicenseKey("some"), tool.TextBoxLisenceKey4.Text)
            Assert.NotEqual(tool.TextBoxLisenceKey.Text, tool.TextBoxLisenceKeySNS.Text)
            tool.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DevelopmentUiItemShowsTheLoginPanel()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = DebugForm(w)
            ' The login panel starts hidden, and the menu item shows it with its login button
            ' selectable.
            Assert.False(form.PanelDev1.Visible)
            form.ToolStripMenuItem開発中UIの表示.PerformClick()
            Assert.True(form.PanelDev1.Visible)
            Assert.True(form.ButtonLogin.CanSelect)
        End Using
    End Sub

    <Fact>
    Public Sub MtItemFillsTheTemplateAndRefusesABadDate()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = DebugForm(w)
            form.MT作成ToolStripMenuItem.PerformClick()
            Dim mt As PAMkMtForm = Application.OpenForms.OfType(Of PAMkMtForm).Single()
            ' A month and day without leading zeros are refused. The padded form below is
            ' accepted, and the output prints the date as month/day/year with a zero time.
            mt.TBX_yyyy_MM_dd.Text = "2014/3/5"
            mt.Button1.PerformClick()
            Assert.True(a.Has("エラー:日付が不正"))
            mt.TBX_yyyy_MM_dd.Text = "2014/03/05"
            mt.TBX_title.Text = "題名"
            mt.TBX_tags.Text = "旅行"
            mt.TBX_contents.Text = "本文です"
            mt.Button1.PerformClick()
            Assert.Contains("TITLE: 題名", mt.TXB_out.Text)
            Assert.Contains("DATE: 03/05/2014 00:00:00", mt.TXB_out.Text)
            Assert.Contains("TAGS: 旅行", mt.TXB_out.Text)
            Assert.Contains("本文です", mt.TXB_out.Text)
            mt.Close()
        End Using
    End Sub

    <Fact>
    Public Sub WebBrowserItemOpensItsWindow()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = DebugForm(w)
            form.WebBrowserToolStripMenuItem.PerformClick()
            Dim browser As PAWebBrowserForm = Application.OpenForms.OfType(Of PAWebBrowserForm).Single()
            Assert.True(browser.Visible)
            ' The window opens on its start address. Go is then pressed with an address that has
            ' no scheme.
            Assert.Equal("http://mixi.jp/", browser.TextBoxAddress.Text)
            browser.TextBoxAddress.Text = "mixi.jp"
            browser.ButtonGo.PerformClick()
            browser.Close()
            ' The form that HttpPost opens on its own thread answers there until it is closed.
            PAWebBrowserForm.HttpPost("http://127.0.0.1:1/", "login_form", New Hashtable, Nothing, "ログイン", form)
            Dim posted As PAWebBrowserForm = Nothing
            ' Polls up to 100 times at 50 ms, about five seconds, until the posted window exists
            ' and has a handle, because it is created on another thread.
            For i As Integer = 1 To 100
                posted = Application.OpenForms.OfType(Of PAWebBrowserForm).SingleOrDefault()
                If posted IsNot Nothing AndAlso posted.IsHandleCreated Then Exit For
                Threading.Thread.Sleep(50)
            Next
            ' Close is posted to that window's own thread, and the test waits up to 5000 ms for
            ' the close to run.
            Assert.True(posted.BeginInvoke(New MethodInvoker(AddressOf posted.Close)).AsyncWaitHandle.WaitOne(5000))
        End Using
    End Sub

    <Fact>
    Public Sub HelpLabelsShowTheirTextsAndAboutOpensWithItsTitle()
        Using w As New Work(), a As New Answerer()
            Dim form As PAForm = w.Form()
            ' OnClick and OnLinkClicked are protected, so reflection raises the click events the
            ' help labels and links respond to.
            Dim onClick As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
            For Each label As Label In {form.LabelSns, form.LabelUserName, form.Label_password, form.LabelMemberId, form.LabelLicenseType, form.LabelYourKey}
                onClick.Invoke(label, {EventArgs.Empty})
            Next
            Dim onLink As MethodInfo = GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance)
            For Each link As LinkLabel In {form.LinkLabelDiary, form.LinkLabelMessage, form.LinkLabelAlbum, form.LinkLabelMember, form.LinkLabelCommu,
                                           form.LinkLabelRebuild, form.LinkLabelScoreView, form.LinkLabelExport, form.LinkLabelDelPass}
                onLink.Invoke(link, {New LinkLabelLinkClickedEventArgs(Nothing)})
            Next
            ' Six labels plus nine links give 15 messages, so each click shows exactly one
            ' message.
            Assert.Equal(15, a.Messages.Count)
            Assert.True(a.Has("お知らせ:ログイン用のユーザ名。"))
            Assert.True(a.Has("機能制限されています。"))
            Assert.True(a.Has("コミュニティIDを入力してから【DL】を押してください。"))
            Dim title As String = Nothing
            ' Only the About box is handled. Its caption is kept and Close is posted so that the
            ' menu click returns.
            a.OnDialog = Function(f)
                             If Not TypeOf f Is AboutBoxPA Then Return False
                             title = f.Text
                             f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                             Return True
                         End Function
            form.ToolStripMenuItemAbout.PerformClick()
            Assert.Equal("バージョン情報 drasaRel", title)
        End Using
    End Sub
End Class
