' Builds an activity score from files already saved locally, without network access. It counts
' files matching fixed name patterns in the diary, message, album and member work folders, and
' reads a self-introduction count from member.xml. It sums these into a total and maps each count
' to a level label. The results are returned as display strings through outVo. MustSettings
' returns True because every folder path comes from the current settings.
Imports zenviTor
Public Class ScoreView
    Inherits PAAction
    Public Shared Function getActionId() As String
        Return GetType(ScoreView).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return True
    End Function

    Public Overrides Function getActionDesc() As String
        Return "すこビュー"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)
        Dim count_recent_diary As Integer = 0

        ''日記の数
        If IO.Directory.Exists(PACfg.PathDiaryWork) Then
            Dim path_diary_work As New IO.DirectoryInfo(PACfg.PathDiaryWork)
            For Each file_i As IO.FileInfo In path_diary_work.GetFiles
                If NSUtils.IsMatchPattern(file_i.Name, "^f_d_[0-9]+\.html$") Then
                    count_recent_diary += 1
                End If
            Next
        End If

        Dim count_recent_msg As Integer = 0
        ''メッセージの数
        If IO.Directory.Exists(PACfg.PathMsgWork) Then
            Dim path_msg_work As New IO.DirectoryInfo(PACfg.PathMsgWork)
            For Each file_i As IO.FileInfo In path_msg_work.GetFiles
                If NSUtils.IsMatchPattern(file_i.Name, "^f_msg_[0-9]+\.html$") Then
                    count_recent_msg += 1
                End If
            Next
        End If

        Dim count_recent_album_c As Integer = 0
        ''アルバムの数
        If IO.Directory.Exists(PACfg.PathAlbumWork) Then
            Dim path_album_work As New IO.DirectoryInfo(PACfg.PathAlbumWork)
            For Each file_i As IO.FileInfo In path_album_work.GetFiles
                ' Counts album image pages, named like f_album_3_image_7.html.
                If NSUtils.IsMatchPattern(file_i.Name, "^f_album_[0-9]+_image_[0-9]+\.html$") Then
                    count_recent_album_c += 1
                End If
            Next
        End If

        Dim count_recent_member As Integer = 0
        ''メンバーの数
        If IO.Directory.Exists(PACfg.PathMemberWork) Then
            Dim path_member_work As New IO.DirectoryInfo(PACfg.PathMemberWork)
            For Each file_m As IO.FileInfo In path_member_work.GetFiles
                If NSUtils.IsMatchPattern(file_m.Name, "^f_m_[0-9]+\.html$") Then
                    count_recent_member += 1
                End If
            Next
        End If

        ''自己紹介
        Dim my_intro As Double = 0
        If IO.Directory.Exists(PACfg.PathMemberWork) Then
            Dim member_xml As String = IO.Path.Combine(PACfg.PathMemberWork, "member.xml")
            If IO.File.Exists(member_xml) Then
                Dim readMember As String = PAUtils.ReadTextPA(member_xml)
                Dim cntmyintro As String = NSUtils.PickoutText(readMember, "<CountMyIntro>([0-9]+)</CountMyIntro>")
                If IsNumeric(cntmyintro) Then
                    my_intro = Val(cntmyintro)
                End If
            End If
        End If

        ' Converts the count into a ratio per member. Zero members forces 0, which avoids dividing
        ' by zero; for example, 2 intros over 8 members gives 0.25.
        If count_recent_member = 0 Then
            my_intro = 0
        Else
            my_intro = my_intro / count_recent_member
        End If

        ' Equals the member count plus the raw intro count; for example, 8 * (1 + 0.25) = 10.
        Dim intrScore As Double = count_recent_member * (1 + my_intro)

        ''スコアの計算
        Dim total_score As Double = (count_recent_diary + count_recent_msg + count_recent_album_c) + intrScore

        Dim Level_Diary As String
        ' Diaries have a separate label at exactly 3, so level 1 starts at 4. For messages and
        ' albums, level 1 already starts at 3.
        Select Case count_recent_diary
            Case 0 To 2
                Level_Diary = "レベル0"
            Case 3
                Level_Diary = "レベル0 三日坊主"
            Case 4 To 9
                Level_Diary = "レベル1 律儀な日記"
            Case 10 To 29
                Level_Diary = "レベル2 黄金の日記"
            Case 30 To 59
                Level_Diary = "レベル3 プラチナダイアリー"
            Case Is >= 60
                Level_Diary = "レベル4 ダイアリーマスター"
            Case Else
                Level_Diary = "？？？"
        End Select

        Dim Level_Msg As String
        Select Case count_recent_msg
            Case 0 To 2
                Level_Msg = "レベル0"
            Case 3 To 9
                Level_Msg = "レベル1 見習いメッセンジャー"
            Case 10 To 29
                Level_Msg = "レベル2 筆マメちゃん"
            Case 30 To 59
                Level_Msg = "レベル3 溢れんばかりのポスト"
            Case Is >= 60
                Level_Msg = "レベル4 ハガキ職人"
            Case Else
                Level_Msg = "？？？"
        End Select

        Dim Level_Album As String
        Select Case count_recent_album_c
            Case 0 To 2
                Level_Album = "レベル0"
            Case 3 To 9
                Level_Album = "レベル1 見習いカメラマン"
            Case 10 To 29
                Level_Album = "レベル2 筆マメちゃん"
            Case 30 To 59
                Level_Album = "レベル3 世界のカメラ王"
            Case Is >= 60
                Level_Album = "レベル4 アルバムマスター"
            Case Else
                Level_Album = "？？？"
        End Select

        Dim Level_Network As String
        ' intrScore is the member count plus the self-intro count, a whole number but for floating
        ' error, so it is rounded before it is matched to a range.
        Select Case Math.Round(intrScore)
            Case 0 To 2
                Level_Network = "レベル0"
            Case 3 To 9
                Level_Network = "レベル1 信頼される民"
            Case 10 To 29
                Level_Network = "レベル2 町内会長"
            Case 30 To 59
                Level_Network = "レベル3 SNSの主"
            Case Is >= 60
                Level_Network = "レベル4 伝説の人脈ホルダー"
            Case Else
                Level_Network = "？？？"
        End Select


        ' All values become display strings with units. A ratio of 0.25 shows as "25.0%", and a
        ' total of 22 shows as "22.0".
        Dim res As New SVOutVo
        res.count_diary = count_recent_diary & "ページ"
        res.count_msg = count_recent_msg & "通"
        res.count_album = count_recent_album_c & "枚"
        res.count_member = count_recent_member & "人"
        res.count_my_intro = Format((my_intro * 100), "0.0") & "%"
        res.total_score = Format(total_score, "0.0")

        res.count_diary_desc = Level_Diary
        res.count_msg_desc = Level_Msg
        res.count_album_desc = Level_Album
        res.count_member_desc = Level_Network
        outVo = res
    End Sub

    ''' <summary>
    ''' Adds nothing to I_InVo. PAAction.PAInVo implements it so it can be passed to this action.
    ''' </summary>
    Public Interface SVInVo
        Inherits NSAction.I_InVo
    End Interface

    Public Class SVOutVo
        Implements NSAction.I_OutVo
        Public count_diary As String
        Public count_msg As String
        Public count_album As String
        Public count_member As String
        Public count_my_intro As String
        Public total_score As String

        Public count_diary_desc As String
        Public count_msg_desc As String
        Public count_album_desc As String
        Public count_member_desc As String
    End Class

End Class
