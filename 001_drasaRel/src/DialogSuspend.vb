Public Class DialogSuspend
    Private Shared _ds As DialogSuspend
    Private _thread As New Threading.Thread(AddressOf ThreadWork)
    Private Const STATUS_WORKING As Integer = 1
    Private Const STATUS_SUSPEND_WAIT As Integer = 2
    Private Const STATUS_END As Integer = 9
    Private status As Integer = STATUS_WORKING

    Public Sub Start()
        _thread.Start()
    End Sub

    ''' <summary>
    ''' Ends the dialog's loop through STATUS_END and closes it on its own thread, so that its modal
    ''' loop ends and gives the other windows back.
    ''' </summary>
    Friend Sub [Stop]()
        While _thread.IsAlive
            Dim ds As DialogSuspend = _ds
            If ds IsNot Nothing AndAlso ds.IsHandleCreated AndAlso ds.Visible Then
                ds.status = STATUS_END
                ds.Invoke(New SuspendCheckDG(AddressOf ds.Close))
            End If
            _thread.Join(50)
        End While
    End Sub

    ''' <summary>
    ''' Builds a new dialog on this worker thread, so its ShowDialog message loop stays responsive
    ''' while the starting thread is busy.
    ''' </summary>
    Private Shared Sub ThreadWork()
        _ds = New DialogSuspend
        _ds.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
        _ds.ProgressBar1.Minimum = 0
        _ds.ProgressBar1.Maximum = 100
        ' ButtonAction returns Cancel, so each click closes the dialog; this loop reopens it until
        ' status reaches STATUS_END.
        While Not _ds.isEnd
            _ds.ShowDialog()
        End While
    End Sub

    Private Sub ButtonAction_Click(sender As Object, e As EventArgs) Handles ButtonAction.Click
        ' The first click only moves to the wait state and relabels the button; a second click
        ' ends the whole process at once.
        Select Case status
            Case STATUS_WORKING
                status = STATUS_SUSPEND_WAIT
                LabelMsg.Text = "中断するための準備をしています。"
                ButtonAction.Text = "強制終了"
            Case STATUS_SUSPEND_WAIT
                End '注意！！ End ステートメントは安全なコードの終了手段ではありませんが、潜在的な脅威にならないように対処られています。プログラムはただちに終了し、未処理のすべてのファイルは閉じられ、Visual Basic オブジェクトは解放され、作成された最後のオブジェクトのディストラクタが実行される前に実行は終了します。End ステートメントの後に実行されるコードは、すべて意図しない動作につながる可能性があります。使用前に注意して調査してください。ライブラリ コードでは絶対に End ステートメントを使用しないでください。End ステートメントではなく、明示的にオブジェクトの後片付けをしてから Sub または Function を抜ける (Exit)ことをお勧めします。後片付けの方法については、「End ステートメント」を参照してください。
            Case Else
                Throw New Exception("不正なStatus:" & status)
        End Select
    End Sub

    Private Function isEnd() As Boolean
        Return status = STATUS_END
    End Function

    ''' <summary>
    ''' Throws SuspendException once the button has been pressed; otherwise moves the progress bar
    ''' on by the step, starting again from 0 past 100. The dialog lives on its own thread.
    ''' </summary>
    Public Sub SuspendCheck(ByVal stepValue As Integer)
        If _ds Is Nothing Then Exit Sub
        If _ds.status = STATUS_SUSPEND_WAIT Then
            Throw New SuspendException
        End If
        If _ds.IsHandleCreated Then
            _ds.BeginInvoke(New SuspendCheckDG(Sub() _ds.ProgressBar1.Value = (_ds.ProgressBar1.Value + stepValue) Mod 101))
        End If
    End Sub

    Class SuspendException : Inherits Exception
    End Class

    Public Delegate Sub SetMaxCountDG(d As Double)
    Public Delegate Sub SuspendCheckDG()
    Public Delegate Function isWorkingDG() As Boolean

End Class
