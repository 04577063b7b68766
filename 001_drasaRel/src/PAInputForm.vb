' Saves the text box contents to the configured extension text path, shows an info message and
' closes; a second button empties the box.
Imports zenviTor

Public Class PAInputForm
    Const MT_LINESEP As String = vbLf

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        NSUtils.MkDirAll(PACfg.PathExtensionDir)
        PAUtils.WriteTextPA(PACfg.PathExtensionsText, maintext.Text)
        NSUtils.MsgInfo("拡張ファイルを追加しました")
        ' The form closes only after the write and the message calls have returned.
        Me.Close()
    End Sub

    Private Sub Buttonクリア_Click(sender As Object, e As EventArgs) Handles Buttonクリア.Click
        maintext.Clear()
    End Sub

End Class
