' A form that hosts a WebBrowser control for reading diary pages. The address box and the Go, Pre
' and Next buttons drive navigation. Each completed page is decoded and scanned for links to the
' previous and next diary; these are stored in preUrl and nextUrl, which then enable the buttons.
' The shared HttpPost and ThreadMethod pair runs the form on its own STA thread, and the shared
' count decides what a call does: the first call creates the form and the second fills its email
' field, so the second call relies on the form that the first one set.
Imports zenviTor

Public Class PAWebBrowserForm
    ''' <summary>
    ''' Absolute addresses of the neighbouring diaries found on completed pages. A page without such
    ''' a link leaves the earlier value in place.
    ''' </summary>
    Dim preUrl As String = ""
    Dim nextUrl As String = ""

    ''' <summary>
    ''' Used only by the shared HttpPost and ThreadMethod pair, so that a second call can reach the
    ''' form the first one created.
    ''' </summary>
    Private Shared threadA As Threading.Thread = Nothing
    Private Shared form As PAWebBrowserForm = Nothing

    Private Sub PAWebBrowserForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This only fills in the default address; nothing loads until Go is pressed.
        TextBoxAddress.Text = "http://mixi.jp/"
        ButtonNext.Enabled = Not String.IsNullOrWhiteSpace(preUrl)
        ButtonPre.Enabled = Not String.IsNullOrWhiteSpace(nextUrl)
    End Sub

    ''' <summary>
    ''' Takes the first elements named email and password and fills in fixed values, then calls
    ''' submit on the element named login_form. Indexing (0) throws if the page lacks any of them.
    ''' </summary>
    Private Sub ログインToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ログインToolStripMenuItem.Click
        Dim doc As HtmlElementCollection = WebBrowser.Document.All
        Dim email As HtmlElementCollection = doc.GetElementsByName("email")
        Dim pass As HtmlElementCollection = doc.GetElementsByName("password")
        email(0).InnerText = "user@mail.example"
        pass(0).InnerText = "YOUR_PASSWORD"
        Dim loginButton As HtmlElementCollection = doc.GetElementsByName("login_form")
        loginButton(0).InvokeMember("submit")
    End Sub

#Region "MyMethod"
    Private Sub ButtonGo_Click(sender As Object, e As EventArgs) Handles ButtonGo.Click
        DoGet()
    End Sub

    Private Sub ButtonPre_Click(sender As Object, e As EventArgs) Handles ButtonPre.Click
        ' New Uri throws here on a malformed address, unlike DoGet, which catches that.
        TextBoxAddress.Text = preUrl
        WebBrowser.Navigate(New Uri(TextBoxAddress.Text))
    End Sub

    Private Sub ButtonNext_Click(sender As Object, e As EventArgs) Handles ButtonNext.Click
        TextBoxAddress.Text = nextUrl
        WebBrowser.Navigate(New Uri(TextBoxAddress.Text))
    End Sub

    Private Sub WebBrowser_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser.DocumentCompleted
        ' Reads the raw bytes of the page and decodes them with the encoding the document
        ' declares, so the link patterns below match the text correctly.
        Dim doc_bin(WebBrowser.DocumentStream.Length) As Byte
        WebBrowser.DocumentStream.Read(doc_bin, 0, WebBrowser.DocumentStream.Length)
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(WebBrowser.Document.Encoding)
        Dim doc_text As String = enc.GetString(doc_bin)

        Dim diary_num As String

        ' The group captures the href that sits just before the previous-diary link text. A
        ' capture of "view_diary.pl?id=5" is appended to the site root to form preUrl.
        If NSUtils.IsMatchPattern(doc_text, "href=""([^""]+)"">前の日記") Then
            Dim pre_map As NSMap = NSUtils.PickoutGroup(doc_text, "href=""([^""]+)"">前の日記")
            diary_num = pre_map.GetString("1")
            preUrl = "http://mixi.jp/" + diary_num
        End If

        If NSUtils.IsMatchPattern(doc_text, "href=""([^""]+)"">次の日記") Then
            Dim next_map As NSMap = NSUtils.PickoutGroup(doc_text, "href=""([^""]+)"">次の日記")
            diary_num = next_map.GetString("1")
            nextUrl = "http://mixi.jp/" + diary_num
        End If
        ' Each button is enabled only once a non-blank address for that direction is known.
        ButtonPre.Enabled = Not String.IsNullOrWhiteSpace(preUrl)
        ButtonNext.Enabled = Not String.IsNullOrWhiteSpace(nextUrl)
    End Sub

    Private Sub WebBrowser_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WebBrowser.Navigating

    End Sub

    Private Sub Button2_ToFirstDiary_Click(sender As Object, e As EventArgs)
        WebBrowser.Navigate(New Uri("http://mixi.jp/list_diary.pl?from=navi"))
        currentAction = 2
    End Sub

    ''' <summary>
    ''' Starts at 1, so the first HttpPost call hands action 1 to its thread.
    ''' </summary>
    Private Shared count As Integer = 1

#End Region

#Region "Singleton"
    ''' <summary>
    ''' Each call starts a new STA thread, which WinForms and the WebBrowser control require, and
    ''' returns Nothing at once without waiting for that thread.
    ''' </summary>
    Public Shared Function HttpPost(ByVal url As String, ByVal submitFormName As String, ByVal params As Hashtable,
                                    ByRef cookie As System.Net.CookieContainer, ByVal accName As String, ByVal form As PAForm) As String

        threadA = New Threading.Thread(New Threading.ParameterizedThreadStart(AddressOf ThreadMethod))
        threadA.SetApartmentState(Threading.ApartmentState.STA)
        ' The counter picks the thread's action: 1 creates and shows the form, 2 fills the email
        ' field. The thread is handed the value the counter had before this call moved it on.
        threadA.Start(Threading.Interlocked.Increment(count) - 1)
        Return Nothing
    End Function

    Private Shared Sub ThreadMethod(ByVal action As Object)
        ' The action arrives as Object and is compared late-bound. Action 1 blocks in
        ' Application.Run until the form closes.
        If action = 1 Then
            form = New PAWebBrowserForm()
            ' Run shows the form and keeps this thread's message loop going until it closes.
            Application.Run(form)
        End If
        If action = 2 Then
            ' The form belongs to the thread that runs its message loop, so the fill runs there.
            form.Invoke(New MethodInvoker(Sub()
                                              ' Fills the first element named email in the page
                                              ' currently shown. Invoke blocks this thread until
                                              ' the fill is done.
                                              Dim doc As HtmlElementCollection = form.WebBrowser.Document.All
                                              Dim email As HtmlElementCollection = doc.GetElementsByName("email")
                                              email(0).InnerText = "test"
                                          End Sub))

            ' Resetting to 1 means the next HttpPost call again gets action 1 and creates a fresh
            ' form.
            count = 1
        End If
    End Sub
#End Region

#Region "Instance"
    Public Sub DoGet()
        ' An empty address is ignored, and a malformed one is swallowed by the catch, so neither
        ' call navigates.
        If String.IsNullOrEmpty(TextBoxAddress.Text) Then
            Return
        End If
        Try
            WebBrowser.Navigate(New Uri(TextBoxAddress.Text))
        Catch ex As UriFormatException

        End Try
    End Sub

    ''' <summary>
    ''' Sets the text of the first element that has the given name; throws if the page has none.
    ''' </summary>
    Public Sub SetValue(ByVal elename As String, ByVal value As String)
        Dim doc As HtmlElementCollection = WebBrowser.Document.All
        Dim elements As HtmlElementCollection = doc.GetElementsByName(elename)
        elements(0).InnerText = value
    End Sub

    Private currentAction As Integer

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        ' Shows the source text of the current page in a message box.
        Dim docText As String = WebBrowser.DocumentText
        NSRichMessageBox.Msg(docText, "メッセージ")
    End Sub

    Public Class SetText
        Public Sub New(ByVal name As String, ByVal value As String)

        End Sub
    End Class

    Public Class Submit
    End Class
#End Region
End Class
