Imports System.Reflection

Partial Public NotInheritable Class AboutBoxPA

    ''' <summary>
    ''' The caption falls back to the assembly name without extension when the title is empty,
    ''' replacing the designer's "drasaRel" text.
    ''' </summary>
    Private Sub AboutBoxPA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' アセンブリに関するタイトル情報を使ってダイアログをセットアップ

        Dim title As String

        ' アセンブリのタイトル属性はあるけど値が指定さていない場合、
        ' 代わりにアセンブリの名称を使用する。
        If My.Application.Info.Title <> "" Then
            title = My.Application.Info.Title
        Else
            title = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        Me.Text = String.Format("バージョン情報 {0}", title)

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub LabelCompanyName_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub TextBoxDescription_TextChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
End Class
