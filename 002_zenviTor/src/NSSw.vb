''' <summary>
''' Accumulates elapsed wall-clock time per string key in Clock objects held in one lazily created
''' NSMap; every public entry point returns at once unless _enable is True. s charges the time since
''' _starttime to the current key through p, then restarts the timer under the new key. p adds the
''' elapsed span to the Clock of the key passed in, restarts the timer and resets the current key to
''' "other", so the gap before the next s is charged to "other". f prints each key, padded to 20
''' characters, with its total.
''' </summary>
Public Class NSSw
    Public Shared _enable = False
    Friend Shared _currentKey As String = "other"
    Private Shared _starttime As DateTime = DateTime.Now
    Private _clockGroup As New NSMap

    Private Sub New()

    End Sub
    Private Class Clock
        Friend totalTime As TimeSpan

    End Class

    Private Shared instance As NSSw = Nothing
    Private Shared Function getInstance() As NSSw
        If instance Is Nothing Then
            instance = New NSSw()
        End If
        Return instance
    End Function
    ''' <summary>
    ''' 時間計測開始
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <remarks>処理キーは１つのみです。同時に動作する場合には正しい結果になりません。</remarks>
    Public Shared Sub s(ByVal key As String)
        If _enable = False Then Exit Sub
        p(_currentKey)
        _starttime = DateTime.Now
        _currentKey = key
    End Sub
    ''' <summary>
    ''' 時間計測一時停止
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <remarks>処理キーは１つのみです。同時に動作する場合には正しい結果になりません。</remarks>
    Public Shared Sub p(ByVal key As String)
        If _enable = False Then Exit Sub
        Dim c As Clock = getInstance().getSw(key)

        c.totalTime += DateTime.Now - _starttime
        _starttime = DateTime.Now
        _currentKey = "other"
    End Sub
    Public Shared Sub f()
        If _enable = False Then Exit Sub
        For Each key In getInstance()._clockGroup.KeySet
            Dim c As Clock = getInstance()._clockGroup.GetObject(key)
            Dim skey As String = Left(key & "                    ", 20)

            Console.WriteLine(skey & ":" & c.totalTime.ToString)
        Next
    End Sub
    Private Function getSw(ByVal key As String) As Clock
        Dim c As Clock
        With getInstance()
            If ._clockGroup.ContainsKey(key) Then
                c = ._clockGroup.GetObject(key)
            Else
                c = New Clock()
                ._clockGroup.Put(key, c)
            End If
        End With
        Return c
    End Function
End Class
