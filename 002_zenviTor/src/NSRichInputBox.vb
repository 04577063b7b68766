''' <summary>
''' Prompts for one line of text. The caller sets Message and InputText before showing the form;
''' Register copies the edited text back and sets DoneRegisterButton, while Cancel closes and leaves
''' both unchanged.
''' </summary>
Public Class NSRichInputBox
    Public Message As String = "入力してください。"
    Public InputText As String = ""
    Public DoneRegisterButton As Boolean = False

    Private Sub NSRichInputBox_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LabelMessage.Text = Message
        TextBoxInput.Text = InputText
    End Sub

    Private Sub ButtonReg_Click(sender As System.Object, e As System.EventArgs) Handles ButtonReg.Click
        InputText = TextBoxInput.Text
        DoneRegisterButton = True
        Me.Close()
    End Sub

    Private Sub TextBoxInput_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBoxInput.KeyDown
        ' Ctrl+A selects the whole input.
        If e.KeyCode = Keys.A AndAlso e.Control Then
            CType(sender, TextBox).SelectAll()
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
End Class
