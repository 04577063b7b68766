' Logs into the current SNS. It checks that the site still matches the stored type, posts
' credentials in the format for that type, and confirms success by looking for a marker string. It
' then reads the member id from the profile page and stores the session cookies. On first use it
' also saves the profile item list and the stylesheet. A single cookie container carries the
' session through every request.
Imports zenviTor
Public Class SNSLoginAction
    Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(SNSLoginAction).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return False
    End Function

    Public Overrides Function getActionDesc() As String
        Return "SNSログイン"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)

        ' This container is shared by every request below, so the session set by the login post is
        ' sent with the later page fetches.
        Dim cookcon As New System.Net.CookieContainer
        Dim top_html As String, login_html As String, refer As String, html_prof As String
        Dim pid As Double
        Dim loginurl As String
        Dim oklogin As String
        Dim configProfUrl As String
        Dim prof_html As String

        Dim prof_list As List(Of String)

        '★ SNSにあるか)
        Try
            ' Unlike SNSAddAction, the WebException is not logged here; only the PAException
            ' message is reported.
            top_html = PAUtils.HttpGet(PACfg.UrlBase, cookcon, "URL:" & PACfg.UrlBase, form)
        Catch eurle As System.Net.WebException
            Throw New PAException("TYPE_INVALIDATE_OPERATION", PACfg.UrlBase & " にアクセスできません。")
        End Try

        '★ 正しいSNS?)
        Dim sns_type As String = PAUtils.ClassificationSNS(top_html, form)
        If IsNothing(sns_type) Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "URLにアクセスできません。")
        End If

        ' Detects when the site at the stored URL no longer has the type recorded for it.
        If PACfg.GetCurrentSettings.SnsType.Equals(sns_type) Then
        Else
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "記録されているSNSと型式が異なります。：" & sns_type)
        End If

        PAUtils.CheckAccessAllowed(top_html)

        '★ ID/PSWD有)
        If String.IsNullOrWhiteSpace(form.TextBoxUserName.Text) OrElse String.IsNullOrWhiteSpace(form.TextBoxPassword.Text) Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "ユーザ名とパスワードを入力してください。")
        End If

        '★ ログインする
        Dim logincon As New Hashtable
        ' The post fields depend on the SNS type. The plain Exception in the last branch is
        ' reported by the base class as an unexpected error.
        If PACfg.IsPNE2 Then
            logincon("m") = "pc"
            logincon("a") = "do_o_login"
            logincon("login_params") = ""
            logincon("username") = form.TextBoxUserName.Text
            logincon("password") = form.TextBoxPassword.Text
        ElseIf PACfg.IsFC2 Then
            logincon("email") = form.TextBoxUserName.Text
            logincon("password") = form.TextBoxPassword.Text
        Else
            Throw New Exception("予期せぬ条件分岐")
        End If
        ' The path comes from the extension settings. The default is empty, which posts to UrlBase
        ' itself.
        loginurl = PACfg.UrlBase & PACfg.GetExtensions("SNSLoginAction.loginurl", "")
        Dim loginretry As New NSMap
        login_html = PAUtils.HttpPost(loginurl, logincon, cookcon, "ログイン", form, loginretry)

        PAUtils.CheckAccessAllowed(login_html)

        ' Login counts as successful only if the response contains this marker. By default the
        ' marker is a logout-link parameter.
        oklogin = PACfg.GetExtensions("SNSLoginAction.oklogin", "a=do_inc_page_header_logout")
        If Not login_html.Contains(oklogin) Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "ログインに失敗しました。")
        End If

        '★ ID確認
        configProfUrl = PACfg.UrlBase & "?m=pc&a=page_h_prof"
        refer = "『マイページ確認』"
        html_prof = PAUtils.HttpGet(configProfUrl, cookcon, refer, form)

        ' Val reads the number from the captured id. If there is no match or the text is not
        ' numeric, the result is 0, which is reported as a format error; for example, a capture of
        ' 123 gives 123.
        pid = Val(NSUtils.PickoutText(html_prof, "target_c_member_id=(.*?)</p>"))
        If pid = 0 Then
            Throw New PAException("TYPE_INVALIDATE_FORMAT", "『マイページ確認』")
        End If
        form.TextBoxMemberId.Text = pid
        form.TextBoxMemberId.Update()

        '★ クッキー(更新するとデータが消えてしまう可能性が高い)
        PACfg.SetCookie(cookcon)

        Dim initProf As String = IO.Path.Combine(PACfg.PathSnsRoot, "prof_items.txt")
        ' The profile item list is built only when this file is missing.
        If Not IO.File.Exists(initProf) Then

            '★ プロフィール設定を薄く調べる)
            Dim configUrl As String = PACfg.UrlBase & "?m=pc&a=page_h_config_prof"
            refer = "『プロフィール項目一覧』"
            prof_html = PAUtils.HttpGet(configUrl, cookcon, refer, form)

            ' Cuts out the Center block. If the block is not found, the default items from
            ' PAUtils.getProfItems are used instead.
            prof_html = NSUtils.PickoutMidWithoutEscape(prof_html, "<div id=""Center"">", "</div><!-- Center -->")
            Dim sb_prof As New System.Text.StringBuilder
            If Not prof_html = "" Then
                '' 現状は名前・自己紹介・生年月日・検索設定・メールアドレス・
                If Not prof_html.Contains("<h3>プロフィール変更</h3>") Then
                    Throw New PAException("TYPE_INVALIDATE_FORMAT", "『プロフィール項目一覧』")
                End If

                ' Each th heading becomes one item. The required-field mark is removed, the
                ' search-setting and nickname rows are skipped, and the birth-year row is renamed
                ' to age. For example, "<strong>※</strong>生まれた年" becomes "年齢".
                prof_list = NSUtils.PickoutTexts(prof_html, "<th>(.*?)</th>")
                For Each prof As String In prof_list
                    prof = prof.Replace("<strong>※</strong>", "").Trim
                    If prof = "検索設定" Then
                        Continue For
                    ElseIf prof = "ニックネーム" Then
                        Continue For
                    ElseIf prof = "生まれた年" Then
                        prof = "年齢"
                    End If

                    sb_prof.Append(prof).Append(vbCrLf)
                Next
            Else
                Dim itms As String() = PAUtils.getProfItems
                For Each s_i As String In itms
                    sb_prof.Append(s_i).Append(vbCrLf)
                Next
            End If
            ' Writes one item per CRLF-separated line.
            PAUtils.WriteTextPA(PACfg.PathProfItems, sb_prof.ToString)
        End If


        '★ スタイルシート。ついでに出してしまう)
        Dim stylesheet As String = PACfg.GetExtensions("PAUtils.1", "xhtml_style.php")
        If Not IO.File.Exists(PACfg.PathCss) Then
            PAUtils.WriteTextPA(PACfg.PathCss, PAUtils.HttpGet(PACfg.UrlBase & stylesheet, cookcon, stylesheet, form))
        End If

    End Sub

End Class
