''' <summary>
''' Modal dialog that shows a text message, or in tree mode a tree of nodes, and closes on OK. The
''' shared Msg helper formats its argument, shows a new box modally and disposes it afterwards. For
''' a tree, callers call TreeViewMode and add nodes with TreeViewResultNodesAdd before ShowDialog,
''' as Test does.
''' </summary>
Public Class NSRichMessageBox
    Implements NSCanDislay

    Public Const PARAM_KEY_TITLE As String = "jalraRix.NSRicheMessageBox.title"

    Public Shared Sub Test()
        Dim rmb As NSRichMessageBox
        rmb = New NSRichMessageBox

        rmb.TreeViewMode()

        rmb.ShowDialog()
        rmb.Dispose()
    End Sub

    Public Sub DisplayMessage(ByVal message As String) Implements zenviTor.NSCanDislay.DisplayMessage
        TextBoxMessage.Text = message
        ' Update repaints the text box at once, so a message set while the caller is still busy
        ' shows without waiting for the message loop.
        TextBoxMessage.Update()
    End Sub

    Public Shared Sub Msg(ByVal message As Object, Optional ByVal caption As String = "メッセージ")
        Dim str As String = message.ToString
        ' A string list is shown as its items joined by a comma and space inside braces, so a list
        ' of abc and def becomes {abc, def}; any other object shows its ToString.
        If TypeOf message Is System.Collections.Generic.List(Of String) Then
            Dim sb As New System.Text.StringBuilder
            For Each s As String In CType(message, System.Collections.Generic.List(Of String))
                If sb.Length > 0 Then sb.Append(", ")
                sb.Append(s)
            Next
            sb.Insert(0, "{")
            sb.Append("}")
            str = sb.ToString
        End If
        Dim rmb As NSRichMessageBox
        rmb = New NSRichMessageBox
        rmb.Text = caption
        rmb.DisplayMessage(str)
        rmb.ShowDialog()
        rmb.Dispose()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

    Public Sub TreeViewMode()
        TreeViewResult.Size = TextBoxMessage.Size
        TreeViewResult.Location = TextBoxMessage.Location
        TreeViewResult.Visible = True
        TextBoxMessage.Visible = False
    End Sub

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public Sub New(ByVal initParam As zenviTor.NSMap)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public Sub SetOption(ByVal key As String, ByVal defaultValue As Boolean)
    End Sub

    Public Function GetResult() As zenviTor.NSMap
        ' 何もしない
        Return Nothing
    End Function

    Public Sub TreeViewResultNodesAdd(ByVal treeNode As System.Windows.Forms.TreeNode)
        TreeViewResult.Nodes.Add(treeNode)
    End Sub

End Class
