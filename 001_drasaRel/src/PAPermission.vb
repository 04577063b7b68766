' Decides the license type from a user name and key, and enforces the trial limits on diary
' downloads and requests through one shared instance. Init resets the diary allowance and then
' lowers it by the number of diary files already present. DecrementRemainder and
' DecrementRemainderDL throw a TRIAL_LIMIT PAException once a trial counter reaches zero, and do
' nothing for licensed use.
Imports zenviTor
Imports System.IO

Public Class PAPermission
    Public Const LICENSE_TYPE_TRIAL As Integer = 0
    Public Const LICENSE_TYPE_PERSONAL As Integer = 1
    Public Const LICENSE_TYPE_SNS As Integer = 2

    Private license_type As Integer = LICENSE_TYPE_TRIAL

    Public Const INIT_REMAINDER_DIARY As Integer = 10
    Private _remainderDiary As Integer = INIT_REMAINDER_DIARY

    Public Const INIT_REMAINDER_REQUEST = 500
    ''' <summary>
    ''' Not reset by Init, so requests counted in trial mode accumulate for the life of the process.
    ''' </summary>
    Private _remainderRequest As Integer = INIT_REMAINDER_REQUEST

#Region "シングルトン"
    Private Sub New()
    End Sub
    Private Shared _instance As PAPermission
    Public Shared Function GetInstance() As PAPermission
        If _instance Is Nothing Then
            _instance = New PAPermission
        End If
        Return _instance
    End Function
#End Region

    Public Shared Sub Init(user_name As String, license_key As String)
        GetInstance.license_type = LICENSE_TYPE_TRIAL
        GetInstance()._remainderDiary = INIT_REMAINDER_DIARY

        Dim user_name_4 As String = user_name
        ' A name shorter than four characters is used whole, which makes the second key check
        ' repeat the first; a Nothing name throws here.
        If user_name.Length >= 4 Then
            user_name_4 = user_name.Substring(0, 4)
        End If

        Dim is_trial As Boolean = True

        ' The checks run in this order and stop at the first match. The SNS URL check is reached
        ' only when the others fail, and it then throws if no SNS is selected in PACfg.
        If license_key = CalcLicenseKey(user_name) Then
            GetInstance.license_type = LICENSE_TYPE_PERSONAL
            is_trial = False
        ElseIf license_key = CalcLicenseKey(user_name_4) Then
            GetInstance.license_type = LICENSE_TYPE_PERSONAL
            is_trial = False
        ElseIf license_key = "<MASTER_LICENSE_KEY>" Then
            GetInstance.license_type = LICENSE_TYPE_PERSONAL
            is_trial = False
        ElseIf license_key = CalcLicenseKey(PACfg.UrlBase()) Then
            GetInstance.license_type = LICENSE_TYPE_SNS
            is_trial = False
        Else
            '不正or空
            GetInstance.license_type = LICENSE_TYPE_TRIAL
            is_trial = True
        End If

        If is_trial Then
            '既に生成したDLの状態によって残数を減らす
            Dim cnt_d_fd, cnt_f_d As Integer
            cnt_d_fd = 0
            cnt_f_d = 0
            If Directory.Exists(PACfg.PathDiaryWork) Then
                For Each fn As String In Directory.GetFiles(PACfg.PathDiaryWork)
                    If NSUtils.IsMatchPattern(fn, "d_[0-9]+_[0-9]+\.html$") Then
                        cnt_d_fd = cnt_d_fd + 1
                    End If
                    If NSUtils.IsMatchPattern(fn, "f_d_[0-9]+\.html$") Then
                        cnt_f_d = cnt_f_d + 1
                    End If
                Next
            End If
            ' Example: 4 d_ files and 7 f_d_ files give 10 - 7 = 3 remaining. 12 files give -2,
            ' after which DecrementRemainder throws at once.
            GetInstance()._remainderDiary -= Math.Max(cnt_d_fd, cnt_f_d)
        End If
    End Sub

    ''' <summary>
    ''' Hashes the UTF-8 bytes with MD5 and renders 32 lowercase hex digits without dashes. It
    ''' returns digits 6 to 9, a dash, then digits 1 to 5 (zero-based): a 10-character string that
    ''' Init compares case-sensitively.
    ''' </summary>
    Public Shared Function CalcLicenseKey(src As String) As String
        Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(src)
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim bs As Byte() = md5.ComputeHash(data)
        Dim result As String = System.BitConverter.ToString(bs).ToLower().Replace("-", "")
        result = result.Substring(6, 4) + "-" + result.Substring(1, 5)
        Return result
    End Function

    Public Shared Function IsTrial() As Boolean
        Return GetInstance.license_type = LICENSE_TYPE_TRIAL
    End Function

    Public Shared Function LicenseDesc() As String
        If GetInstance.license_type = LICENSE_TYPE_TRIAL Then
            Return "試用版"
        ElseIf GetInstance.license_type = LICENSE_TYPE_PERSONAL Then
            Return "個人用ライセンス"
        ElseIf GetInstance.license_type = LICENSE_TYPE_SNS Then
            Return "SNS用ライセンス"
        End If
        ' Reached only if license_type holds a value outside the three constants, which Init never
        ' assigns.
        Throw New Exception("条件分岐不正")
    End Function
    Public Shared Function LicenseHelp() As String
        If GetInstance.license_type = LICENSE_TYPE_TRIAL Then
            Return "機能制限されています。全ての機能を実行するためにライセンスキーを取得してください。"
        ElseIf GetInstance.license_type = LICENSE_TYPE_PERSONAL Then
            Return "ライセンスキーのご登録、ありがとうございました。"
        ElseIf GetInstance.license_type = LICENSE_TYPE_SNS Then
            Return "ライセンスキーのご登録、ありがとうございました。"
        End If
        Throw New Exception("条件分岐不正")
    End Function

    Public Shared Function GetRemainderDiary() As Integer
        Return GetInstance()._remainderDiary
    End Function
    Public Shared Sub DecrementRemainder()
        If IsTrial() Then
            ' The check comes before the decrement, so starting from 10 the first ten calls
            ' succeed and the eleventh throws.
            If GetInstance()._remainderDiary <= 0 Then
                Throw New PAException(PAException.TYPE_TRIAL_LIMIT, "DLできる日記の制限数を超えました。")
            End If
            GetInstance()._remainderDiary -= 1
        End If
    End Sub

    Public Shared Function GetRemainderRequest() As Integer
        Return GetInstance()._remainderRequest
    End Function
    Public Shared Sub DecrementRemainderDL()
        If IsTrial() Then
            If GetInstance()._remainderRequest <= 0 Then
                Throw New PAException(PAException.TYPE_TRIAL_LIMIT, "リクエストできる制限数を超えました。")
            End If
            GetInstance()._remainderRequest -= 1
        End If
    End Sub

    Public Shared Function GetDebugPermission() As Boolean
        ' Only the presence of a file named IS_DEBUG in PATH_APP_ROOT matters, not its content.
        Return File.Exists(Path.Combine(PAUtils.PATH_APP_ROOT, "IS_DEBUG"))
    End Function

End Class
