''' <summary>
''' Carries a failure category, chosen from the type constants, together with a detail message. The
''' base Exception message is always type + ":" + message. my_message instead gets a Japanese title
''' for the category, and must_log marks the categories that call for logging.
''' </summary>
Public Class PAException
    Inherits Exception

    Public Const TYPE_NONE As String = "TYPE_NONE"
    '不正な操作
    Public Const TYPE_INVALIDATE_OPERATION As String = "TYPE_INVALIDATE_OPERATION"
    '中断操作
    Public Const TYPE_USER_CANCEL As String = "TYPE_USER_CANCEL"
    '解析できない形式
    Public Const TYPE_INVALIDATE_FORMAT As String = "TYPE_INVALIDATE_FORMAT"
    'オーバーリミット（永久ループへの対策による制限）
    Public Const TYPE_OVER_LIMIT As String = "TYPE_OVER_LIMIT"
    '同じ画面を連続して取得（解析対象の画面が更新されなくなっている可能性）
    Public Const TYPE_AVOIDED_SAME_RESPONSE As String = "TYPE_AVOIDED_SAME_RESPONSE"
    '試用版制限
    Public Const TYPE_TRIAL_LIMIT As String = "TYPE_TRIAL_LIMIT"

    ''' <summary>
    ''' Stays Nothing for TYPE_NONE or any type string not matched by the Select Case.
    ''' </summary>
    Public my_message As String
    ''' <summary>
    ''' Set to True only for TYPE_INVALIDATE_FORMAT, TYPE_OVER_LIMIT and TYPE_AVOIDED_SAME_RESPONSE.
    ''' </summary>
    Public must_log As Boolean = False

    Sub New(type As String, message As String)
        MyBase.New(type + ":" + message)
        Select Case type
            Case TYPE_INVALIDATE_OPERATION
                SetMessage("不正な操作", message)

            Case TYPE_USER_CANCEL
                SetMessage("キャンセルのため処理を中断しました。", message)

            Case TYPE_INVALIDATE_FORMAT
                SetMessage("対応していない形式です。プログラムのカスタマイズが必要です。", message)
                must_log = True

            Case TYPE_OVER_LIMIT
                SetMessage("オーバーリミット。安全のために停止します。プログラムのカスタマイズが必要です。", message)

                must_log = True

            Case TYPE_AVOIDED_SAME_RESPONSE
                SetMessage("同じ画面を連続して取得した為、安全のために停止します。プログラムのカスタマイズが必要です。", message)

                must_log = True

            Case TYPE_TRIAL_LIMIT
                SetMessage("試用版の制限により処理できません。", message)

        End Select
    End Sub

    Private Sub SetMessage(title As String, message As String)
        Me.my_message = title + ":" + message
    End Sub
End Class
