''' <summary>
''' Checks what the main form does at start. With no app folder it creates one, says so, and enables
''' only Add, since the list is empty. With folders present it lists only those whose settings name
''' the folder and reports any mismatch.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub FirstStartCreatesTheFolderAndSaysSo()
        Using w As New Work(createRoot:=False), a As New Answerer()
            Dim form As PAForm = w.Form()
            Assert.True(Directory.Exists(w.SnsPath()))
            Assert.True(a.Has("にファイルを作成します。"))
            Assert.True(form.ButtonAddSNS.Enabled)
            Assert.False(form.ComboBoxSns.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ListsOnlyFoldersWhoseSettingsNameThem()
        Using w As New Work(), a As New Answerer()
            Directory.CreateDirectory(w.SnsPath("Good1"))
            PACfg.GetInstance().AddSettings("Good1", "http://127.0.0.1:1/", "PNE2")
            Directory.CreateDirectory(w.SnsPath("Other"))
            PACfg.GetInstance().AddSettings("Other", "http://127.0.0.1:2/", "PNE2")
            ' Moving the folder after its settings were written makes the stored id Other disagree
            ' with the folder name Moved. The entry is left out of the list, and the message names
            ' both.
            Directory.Move(w.SnsPath("Other"), w.SnsPath("Moved"))
            Dim form As PAForm = w.Form()
            Assert.Equal({"[Good1] http://127.0.0.1:1/"}, form.ComboBoxSns.Items.Cast(Of Object).Select(Function(o) o.ToString()))
            Assert.True(a.Has("フォルダ名不正：SNS ID=Other フォルダ名=Moved"))
            Assert.True(form.ComboBoxSns.Enabled)
        End Using
    End Sub
End Class
