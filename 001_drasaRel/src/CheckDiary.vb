' Logs in, checks that the diary list page has the expected heading, and cuts out its monthly
' index block. An empty block is reported as having no diary yet. Otherwise the year and month of
' the block's last list item are handed to DLDiary.SelectYMComb.
Imports System.Net
Imports zenviTor

''' <summary>
''' Finds the months that have diary entries and selects the last month in the list through
''' DLDiary.SelectYMComb.
''' </summary>
Public Class CheckDiary : Inherits PAAction

    Public Shared Function getActionId() As String
        Return GetType(CheckDiary).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "日記チェック"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)

        NSUtils.MkDirAll(PACfg.PathDiaryWork)

        Dim cc As New CookieContainer
        PAUtils.DLCommon(form.TextBoxUserName.Text, form.TextBoxPassword.Text, cc, form)
        Dim sets As PASettings = PACfg.GetCurrentSettings()

        '一覧　個人ページ(非ajax)
        Dim list_html As String = PAUtils.HttpGet(PACfg.UrlBase() & "?m=pc&a=page_fh_diary_list", cc, "日記一覧", form)
        If list_html.Contains(PACfg.GetExtensions("CheckDiary.1", "<h3>日記を書く</h3>")) = False Then
            Throw New PAException("TYPE_INVALIDATE_FORMAT", "日記一覧ページ")
        End If
        ' Only the ul block under the monthly heading is kept, so the li search below cannot pick
        ' up items from other parts of the page.
        Dim year_months_html As String = _
                NSUtils.PickoutText(list_html, PACfg.GetExtensions("CheckDiary.2", "<h3>各月の日記</h3></div>(.*?)</ul>"))
        If year_months_html = "" Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "まだ日記が書かれていません。")
        End If
        Dim year_months_li_list As List(Of String) = NSUtils.PickoutTexts(year_months_html, PACfg.GetExtensions("CheckDiary.3", "<li>(.*?)</li>"))
        ' With no li items in the block, nothing is selected and the action ends without an error.
        If year_months_li_list.Count > 0 Then

            '最後(一番上)の月のオレンジボタンを押す
            Dim month_select_html_last As String = year_months_li_list(year_months_li_list.Count - 1)

            ' Year must be exactly four digits, while month takes any digit run, so "month=3"
            ' gives "3". Both are passed on as strings.
            Dim sely As String = NSUtils.PickoutText(month_select_html_last, "year=([0-9]{4})")
            Dim selm As String = NSUtils.PickoutText(month_select_html_last, "month=([0-9]+)")

            DLDiary.SelectYMComb(sely, selm, form)
        End If


    End Sub
End Class
