' Base class for the palette actions. Its execute method checks that current SNS settings exist
' when the subclass requires them, then copies the form into the settings and runs executeMain
' between susctr.Start and susctr.Stop. It turns every exception from that step into an error or
' info message, and shows the collected messages in dialogs and in one report on the form.
' Afterwards it resets the progress bar and saves the settings again.
Imports zenviTor

''' <summary>
'''《アクション》：パレット動作
''' </summary>
''' <remarks></remarks>
Public MustInherit Class PAAction
    Inherits NSAction

    '止める君
    Protected susctr As New DialogSuspend

    ''' <summary>
    ''' Input object for all actions. It also implements ScoreView.SVInVo, so one instance can be
    ''' passed to ScoreView.
    ''' </summary>
    Public Class PAInVo
        Implements NSAction.I_InVo, ScoreView.SVInVo

        Public _paform As PAForm
        Public _showFinPop As Boolean
        Public _paScoreViewForm As PAScoreViewForm
    End Class

    ''' <summary>
    ''' Returns inVo as PAInVo. Every step of execute depends on this cast succeeding and on _paform
    ''' being set.
    ''' </summary>
    Private Function params() As PAInVo
        Return inVo
    End Function

    Public Overrides Sub execute()

        ' Read once and reused for both saves. If executeMain creates the current settings, no
        ' save happens afterwards.
        Dim isExistCurrent As Boolean = PACfg.existCurrentSettings

        ' This throw comes before the Try, so it reaches the caller instead of becoming a reported
        ' message.
        If MustSettings() And Not isExistCurrent Then
            Throw New Exception("SNS設定未選択")
        End If

        If isExistCurrent Then
            ' Writes the form values into the settings before the work starts, so executeMain sees
            ' the latest input.
            params._paform.UIToSettingsAndSave()
        End If
        params._paform.DisplayMessage(getActionDesc & " 開始")

        ' The Finally block calls Stop on every exit path, including the throws caught below.
        susctr.Start()
        Try
            executeMain(params._paform)
        Catch e As PAException
            If e.must_log Then
                PAUtils.WriteErrorLog(e)
            End If
            AddErrorMessage(e.my_message)
        Catch ee As DialogSuspend.SuspendException
            ' An interruption is recorded as information, not as an error, so the completion text
            ' is still reported.
            AddInfoMessage("処理を中断しました。")
        Catch ew As System.Net.WebException
            AddErrorMessage("タイムアウトなどのアクセス失敗(WebException)が発生しました。")
            PAUtils.WriteErrorLog(ew)
        Catch eae As ApplicationException
            AddErrorMessage("予期せぬ不具合(ApplicationException)が発生しました。")
            PAUtils.WriteErrorLog(eae)
        Catch eall As Exception
            AddErrorMessage("予期せぬ不具合(Exception)が発生しました。")
            PAUtils.WriteErrorLog(eall)
        Finally
            susctr.Stop()
        End Try

        ''報告
        Dim sb_inform As New System.Text.StringBuilder
        ' The completion text appears only when there are no errors. The popup appears only when
        ' _showFinPop is set.
        If GetErrorMessages().Count = 0 Then
            If params._showFinPop Then
                NSUtils.MsgInfo(getActionDesc & "が完了しました。") '必須ではない
            End If
            sb_inform.Append(getActionDesc & "が完了しました。").Append(vbCr)
        End If
        ' Errors and warnings each get a dialog and a line in the report. Info messages go only
        ' into the report.
        If GetErrorMessages().Count > 0 Then
            For Each v_msg As String In GetErrorMessages()
                NSUtils.MsgErr(v_msg)
                sb_inform.Append("[エラー]" & v_msg & vbCr).Append(vbCr)
            Next
        End If
        If GetWarnMessages().Count > 0 Then
            For Each v_msg As String In GetWarnMessages()
                NSUtils.MsgWarn(v_msg)
                sb_inform.Append("[ご注意]" & v_msg & vbCr).Append(vbCr)
            Next
        End If
        If GetInfoMessages().Count > 0 Then
            For Each v_msg As String In GetInfoMessages()
                sb_inform.Append("[お知らせ]" & v_msg & vbCr).Append(vbCr)
            Next
        End If
        ' The whole report is passed to DisplayMessage in one call.
        params._paform.DisplayMessage(sb_inform.ToString)
        params._paform.ProgressBar.Value = 0

        If isExistCurrent Then
            params._paform.UIToSettingsAndSave()
        End If
        params._paform.naviui()

    End Sub

    ''' <summary>
    ''' アクション開始前にSNS設定が必要かどうか
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Overloads Function MustSettings() As Boolean

    Public MustOverride Overloads Sub executeMain(ByRef form As PAForm)

End Class
