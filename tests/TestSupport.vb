Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh working folder for one test: the program's ./drasaRel/ lies under it. Disposing closes
''' the program's main form and goes back.
''' </summary>
Public Class Work
    Implements IDisposable
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "drasaRelTest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _oldDir As String = Environment.CurrentDirectory

    Public Sub New(Optional ByVal createRoot As Boolean = True)
        Directory.CreateDirectory(Dir)
        Environment.CurrentDirectory = Dir
        If createRoot Then Directory.CreateDirectory(PAUtils.PATH_APP_ROOT)
        ForgetSelection()
    End Sub

    ''' <summary>
    ''' The selected SNS of an earlier test or window: a new process starts without it.
    ''' </summary>
    Private Shared Sub ForgetSelection()
        GetType(PACfg).GetField("_instance", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Closes the main window and starts the program's form again, as a new start would.
    ''' </summary>
    Public Function Restart() As PAForm
        drasaRel.My.MyProject.Forms.PAForm.Close()
        ForgetSelection()
        Return Form()
    End Function

    ''' <summary>
    ''' The program's main form: its default instance, shown, as the start makes it.
    ''' </summary>
    Public Function Form() As PAForm
        Dim f As PAForm = drasaRel.My.MyProject.Forms.PAForm
        If Not f.Visible Then f.Show()
        Return f
    End Function

    Public Function SnsPath(ByVal ParamArray parts As String()) As String
        Return Path.Combine({Dir, "drasaRel"}.Concat(parts).ToArray())
    End Function

    ''' <summary>
    ''' The names of the files a job saved in a work folder of MySNS1, in order.
    ''' </summary>
    Public Function Saved(ByVal folder As String) As String()
        Return Directory.GetFiles(SnsPath("MySNS1", folder)).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        drasaRel.My.MyProject.Forms.PAForm = Nothing
        Environment.CurrentDirectory = _oldDir
    End Sub
End Class

''' <summary>
''' Answers the program's message boxes and dialogs from the test side. A timer on the test's thread
''' looks at the open forms whenever a modal loop runs: a message box is noted and answered (a
''' question takes the next of Confirms, else Yes); any other modal dialog goes to OnDialog.
''' </summary>
Public Class Answerer
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Confirms As New Queue(Of Boolean)
    Public OnDialog As Func(Of Form, Boolean)
    Private ReadOnly _timer As New Timer With {.Interval = 100}
    Private ReadOnly _done As New HashSet(Of Form)

    Public Sub New(Optional ByVal onDialog As Func(Of Form, Boolean) = Nothing)
        Me.OnDialog = onDialog
        AddHandler _timer.Tick, AddressOf Tick
        _timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If _done.Contains(f) OrElse TypeOf f Is DialogSuspend OrElse Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                _done.Add(f)
                Messages.Add(f.Text & ":" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                If f.Text = "確認" Then
                    f.DialogResult = If(Confirms.Count = 0 OrElse Confirms.Dequeue(), DialogResult.Yes, DialogResult.No)
                Else
                    f.DialogResult = DialogResult.OK
                End If
            ElseIf f.Modal AndAlso OnDialog IsNot Nothing AndAlso OnDialog(f) Then
                _done.Add(f)
            End If
        Next
    End Sub

    Public Function Has(ByVal text As String) As Boolean
        Return Messages.Any(Function(m) m.Contains(text))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class

''' <summary>
''' The SNS stand-in, started in this process on a free local port with a data file of tests/data.
''' {M0} and {M1} in the file become the current and the previous month (yyyy-MM).
''' </summary>
Public Class Site
    Implements IDisposable
    Public ReadOnly Url As String
    Private ReadOnly _server As SnsStandIn.SnsServer

    Public Sub New(Optional ByVal dataFile As String = "site.xml")
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim text As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", dataFile))
        text = text.Replace("{M0}", DateTime.Now.ToString("yyyy-MM")).Replace("{M1}", DateTime.Now.AddMonths(-1).ToString("yyyy-MM"))
        Dim dataPath As String = Path.GetTempFileName()
        File.WriteAllText(dataPath, text)
        _server = New SnsStandIn.SnsServer(port, dataPath)
        _server.Start()
        Url = "http://127.0.0.1:" & port & "/"
    End Sub

    ''' <summary>
    ''' Registers the SNS as the Add job leaves it, selects it in the form and fills the login.
    ''' </summary>
    Public Sub Register(ByVal form As PAForm, Optional ByVal id As String = "MySNS1", Optional ByVal password As String = "taro-pass")
        Directory.CreateDirectory(Path.Combine(PAUtils.PATH_APP_ROOT, id))
        PACfg.GetInstance().AddSettings(id, Url, "PNE2")
        form.InitComboBoxSns()
        form.ComboBoxSns.SelectedIndex = form.ComboBoxSns.Items.Cast(Of NSKeyValue).ToList().FindIndex(Function(kv) kv.key = id)
        form.TextBoxUserName.Text = "taro"
        form.TextBoxPassword.Text = password
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Stop()
    End Sub
End Class
