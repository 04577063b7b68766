' Wraps regular expressions that pull a commenter's member id and name out of diary comment
' headings and recognise member introduction pages.
Imports zenviTor

Public Class PARegex

    Public Shared Function diaryCommentMemberId(comment_heading As String) As String
        Return NSUtils.PickoutText(comment_heading, "target_c_member_id=([0-9]+)[^0-9]")
    End Function
    Public Shared Function diaryCommentMemberName(comment_heading As String) As String
        ' Strips tags (quoted attribute values may contain '>'), then a leading digits-and-colon
        ' prefix; "<b>12:name</b>" becomes "name".
        Dim ret As String = NSUtils.RegexRplace(comment_heading, "<(""[^""]*""|'[^']*'|[^'"">])*>", "")
        ret = NSUtils.RegexRplace(ret, "^[0-9]+:", "")
        Return ret
    End Function
    Public Shared Function IsMemberIntroFormat(html) As Boolean
        Return NSUtils.IsMatchPattern(html, PACfg.GetExtensions("PARegex.IsMemberIntroFormat.1", "<div class=""partsHeading""><h3>.+からの紹介文</h3></div>"))
    End Function
End Class
