' Registers a new SNS. It asks for an id and URL in a dialog, then fetches the URL and accepts the
' site only if it classifies as PNE2 or FC2 and passes the access check. Next it creates a folder
' named by the id under the application root and records the settings. MustSettings returns False,
' so this runs with no SNS selected.
Imports zenviTor
Public Class SNSAddAction
    Inherits PAAction
    Public Shared Function getActionId() As String
        Return GetType(SNSAddAction).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return False
    End Function

    Public Overrides Function getActionDesc() As String
        Return "SNS追加"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)

        Dim dialog As New PAAddSnsForm
        dialog.Owner = form
        dialog.ShowDialog()
        ' Closing the dialog without the add button adds only an info message, so the action is
        ' still reported as completed.
        If Not dialog.isEventAddClick Then
            AddInfoMessage("SNSの登録を中止しました。")
            Exit Sub
        End If

        Dim sns_id As String = dialog.TextBoxSnsId.Text
        Dim snsurl As String = dialog.TextBoxSnsUrl.Text

        '★ アクセス確認)
        Dim html_response As String
        Try
            ' The cookie container is used only for this one request. The WebException is logged
            ' and replaced by a PAException, so the user sees this message rather than the generic
            ' one.
            html_response = PAUtils.HttpGet(snsurl, New System.Net.CookieContainer, "URL:" & snsurl, form)
        Catch eurle As System.Net.WebException
            PAUtils.WriteErrorLog(eurle)
            Throw New PAException("TYPE_INVALIDATE_OPERATION", snsurl & " にアクセスできません。")
        End Try

        '★ 種類判断)
        Dim sns_type As String = PAUtils.ClassificationSNS(html_response, form)
        Dim sns_type_valid As String = ""
        ' A page that cannot be classified is treated as unreachable.
        If IsNothing(sns_type) Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "URLにアクセスできません。")
        End If
        ' Only these two types are accepted. Any other type ends the action with a format error.
        If "PNE2".Equals(sns_type) OrElse "FC2".Equals(sns_type) Then
            sns_type_valid = sns_type
        Else
            Throw New PAException("TYPE_INVALIDATE_FORMAT", "URL " & snsurl)
        End If

        PAUtils.CheckAccessAllowed(html_response)

        '★ 作業空間があるか)
        Dim newPath As String = IO.Path.Combine(PAUtils.PATH_APP_ROOT, sns_id)
        ' The folder is the duplicate check. It is created before AddSettings, so if AddSettings
        ' fails, a retry with the same id stops here.
        If IO.Directory.Exists(newPath) Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "このSNSはすでに登録されています。")
        End If

        '★ 作業空間を作る)
        IO.Directory.CreateDirectory(newPath)

        '★ 設定ファイル＆一欄わすれないため)
        PACfg.GetInstance.AddSettings(sns_id, snsurl, sns_type_valid)
        ' Reloads the combo box so the new entry can be selected.
        form.InitComboBoxSns()

    End Sub

End Class
