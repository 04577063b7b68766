' A community record holding its topics, with a sort, a page check and a local file name.
Imports zenviTor
Public Class PneCommunity
    Public commu_id As Integer
    Public commu_name As String
    Public commu_img_id As String
    Public commu_start_date As String
    Public commu_admin_id As Integer
    Public commu_admin_name As String
    Public commu_cat As String
    Public commu_member_count As String
    Public commu_joken As String
    Public commu_des As String
    Public topics As List(Of PneTopic) = New List(Of PneTopic)

    Public Sub SortTopics()
        ' Sorts topics by newest last_update first, per PneTopic.Comparer.
        topics.Sort(New PneTopic.Comparer())
    End Sub

    Public Shared Function IsCommuTopFormat(ByVal text As String, ByVal commu_id As String) As Boolean
        ' The text captured after c_commu_id=, just before the community-top link, must equal
        ' commu_id exactly.
        Return NSUtils.PickoutText(text, "c_commu_id=([0-9]*?)"">コミュニティトップ") = commu_id
    End Function

    Public Function FileName_F() As String
        ' commu_id 15 gives "f_commu_15.html".
        Return "f_commu_" & commu_id & ".html"
    End Function
End Class
