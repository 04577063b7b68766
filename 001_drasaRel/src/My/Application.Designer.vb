Namespace My
    ''' <summary>
    ''' The start: the My framework's Main runs this application, whose main form is the default
    ''' instance of PAForm.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.drasaRel.PAForm
        End Sub
    End Class
End Namespace
