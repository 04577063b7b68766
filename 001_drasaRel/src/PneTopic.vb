' A community topic and its comments. IsTopicFormat recognises a topic page by its title block,
' and FileName_F names the local file. The comparers order topics by last_update, newest first,
' and comments by tc_seq, highest first.
Imports zenviTor
Public Class PneTopic
    Public commu_id As Integer
    Public topic_id As Integer
    Public topic_title As String
    Public yyyy As String
    Public mon As String
    Public dd As String
    Public hh As String
    Public min As String
    Public user_name As String
    Public user_id As Integer
    Public img_ids As List(Of String) = New List(Of String)
    Public text As String
    Public comments As List(Of PneTopicComment) = New List(Of PneTopicComment)
    Public last_update As String

    Public Shared Function IsTopicFormat(ByVal text) As Boolean
        ' The pattern needs the exact newlines around the title paragraph; the page counts as a
        ' topic page when the capture is non-empty.
        Return NSUtils.PickoutText(text, "<div class=""title"">\n<p>(.*?)</p>\n</div>") <> ""
    End Function

    Public Function FileName_F() As String
        Return "f_topic_" & topic_id & ".html"
    End Function

    Public Class Comparer
        Implements IComparer(Of PneTopic)

        Public Function Compare(x As PneTopic, y As PneTopic) As Integer Implements IComparer(Of PneTopic).Compare
            ' The arguments are swapped, so later values come first. Because this is a string
            ' comparison, last_update must be in a form that sorts as text.
            Return String.Compare(y.last_update, x.last_update)
        End Function
    End Class
End Class

Public Class PneTopicComment
    Public tc_seq As Integer
    Public tc_yyyy As String
    Public tc_mon As String
    Public tc_dd As String
    Public tc_hh As String
    Public tc_min As String
    Public tc_user_name As String
    Public tc_user_id As Integer
    Public tc_img_ids As List(Of String) = New List(Of String)
    Public tc_text As String

    Public Class Comparer
        Implements IComparer(Of PneTopicComment)

        Public Function Compare(x As PneTopicComment, y As PneTopicComment) As Integer Implements IComparer(Of PneTopicComment).Compare
            ' With tc_seq 5 as x and 3 as y, the result is 3 − 5 = −2, so 5 sorts before 3.
            Return y.tc_seq - x.tc_seq
        End Function
    End Class
End Class
