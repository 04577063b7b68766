' Makes the SNS chosen in the combo box current, loads its settings into the form, and initialises
' permissions from the user name and license key just loaded. The trial panel and its remaining
' counts are shown only for trial licenses. MustSettings returns False, so this runs before any
' SNS is current.
Imports zenviTor
Public Class SNSSelAction
    Inherits PAAction
    Public Shared Function getActionId() As String
        Return GetType(SNSSelAction).FullName
    End Function

    Public Overrides Function MustSettings() As Boolean
        Return False
    End Function

    Public Overrides Function getActionDesc() As String
        Return "SNS選択"
    End Function

    Public Overrides Sub executeMain(ByRef form As PAForm)

        ' SelectedItem must be an NSKeyValue, and its key selects the settings. With nothing
        ' selected, the call below fails and the base class reports an unexpected error.
        Dim selected_sns As NSKeyValue = form.ComboBoxSns.SelectedItem
        PACfg.ChangeSettings(selected_sns.key)
        form.SettingsToUI()

        ' PAPermission
        PAPermission.Init(form.TextBoxUserName.Text, form.TextBoxLicensekey.Text)
        If PAPermission.IsTrial Then
            form.PanelTrialInfo.Visible = True
            form.LabelRemainderDiaryCount.Text = PAPermission.GetRemainderDiary
            form.LabelRemainderRequestCount.Text = PAPermission.GetRemainderRequest
        Else
            form.PanelTrialInfo.Visible = False
        End If
        form.LabelLicenseType.Text = PAPermission.LicenseDesc
        form.ButtonInputLicense.Enabled = True

    End Sub

End Class
