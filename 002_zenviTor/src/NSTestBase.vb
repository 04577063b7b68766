' Base for test units. A subclass supplies a name and TestAll, which calls assert once per check,
' and each call adds a result to a private list. ExecuteTest runs TestAll, counts passes and
' failures, and shows the totals with each failure's trace in a message box titled with the unit
' name.
Imports System.Text

Public MustInherit Class NSTestBase
    Protected randomObject As Random
    Private resultList As List(Of TestResult)

    Protected Sub New()
        randomObject = New Random()
        resultList = New List(Of TestResult)
    End Sub

    Public MustOverride Function TestUnitName() As String

    Public MustOverride Sub TestAll()

    ''' <summary>
    ''' Results are never cleared, so a second call on the same instance counts the first run's
    ''' results again.
    ''' </summary>
    Public Sub ExecuteTest()
        TestAll()
        Dim resultOKCount As Integer = 0
        Dim resultNGCount As Integer = 0
        Dim ngTraces As New StringBuilder
        For Each result As TestResult In resultList
            If result.Result = True Then
                resultOKCount = resultOKCount + 1
            Else
                resultNGCount = resultNGCount + 1
                ngTraces.Append(result.TraceString & ControlChars.NewLine)
            End If
        Next

        Dim log As StringBuilder
        log = New StringBuilder
        log.Append("テスト実施件数：" & (resultOKCount + resultNGCount) & ControlChars.NewLine)
        log.Append("内、エラー件数：" & resultNGCount & ControlChars.NewLine)
        log.Append("----------------------------" & ControlChars.NewLine)
        log.Append(ngTraces.ToString)
        NSRichMessageBox.Msg(log.ToString, "【" & TestUnitName() & "】のテスト結果")
    End Sub

    Private Class TestResult
        Public Result As Boolean
        Public Message As String
        Public TraceString As String
    End Class

    Protected Sub assert(ByVal expected As Object, ByVal actual As Object)
        Dim result As TestResult = New TestResult
        ' The expected value's Equals decides, so boxed numbers must also match in type: assert(2,
        ' count) passes for an Integer count but not for a Long 2.
        If expected.Equals(actual) Then
            result.Result = True
            result.Message = "テスト成功"
        Else
            result.Result = False
            Dim exp As String
            If IsNothing(expected) Then
                exp = "<Nothing>"
            Else
                exp = expected.ToString
            End If
            Dim act As String
            If IsNothing(actual) Then
                act = "<Nothing>"
            Else
                act = actual.ToString
            End If
            result.Message = "テスト失敗： expected=[" & exp & "] actual=[" & act & "]"
            ' Adding the current stack trace lets the summary show which assert call failed.
            result.TraceString = "【" & result.Message & "】" & ControlChars.NewLine & System.Environment.StackTrace
        End If
        resultList.Add(result)
    End Sub
End Class
