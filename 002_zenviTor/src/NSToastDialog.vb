''' <summary>
''' Shows a message centred on screen and then fades it out. A 50 ms timer lowers opacity by 0.05 on
''' each of 20 ticks, about one second in all, then closes and disposes the form. The shared field
''' refers only to the latest toast.
''' </summary>
Public Class NSToastDialog

    Private Shared toast As NSToastDialog
    Private fadeStepsLeft As Integer

    Shared Sub ShowTemporary(ByVal msg As String)
        toast = New NSToastDialog()
        toast.StartPosition = FormStartPosition.CenterScreen
        toast.Opacity = 1
        toast.Label1.Text = msg
        toast.fadeStepsLeft = 20
        toast.Show()
        toast.Timer1.Enabled = True
        toast.Timer1.Interval = 50

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Me.fadeStepsLeft > 0 Then
            Me.Opacity = Me.Opacity - 0.05
            Me.fadeStepsLeft = Me.fadeStepsLeft - 1
        Else
            Me.Timer1.Enabled = False
            Me.Close()
            Me.Dispose()
        End If
    End Sub
End Class
