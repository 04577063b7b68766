Imports System.ComponentModel
Imports System.IO
Imports zenviTor

''' <summary>
''' Main window that wires each button to a named action, copies settings to and from its controls,
''' and enables controls step by step from the current state; it also implements NSCanDislay so that
''' code holding only that interface can write to the message box.
''' </summary>
Public Class PAForm
    Implements NSCanDislay

    ''' <summary>
    ''' The order of steps matters: the form's controls must exist before anything touches them, and
    ''' IS_DEBUG and the SNS combo must be filled before naviui runs, because naviui reads both to
    ''' decide what is visible and enabled.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call InitializeComponent()

        ' On the first run, when the root folder is missing, it is created and the user is told
        ' its full absolute path; on later runs this block is skipped silently.
        If Not Directory.Exists(PAUtils.PATH_APP_ROOT) Then
            Directory.CreateDirectory(PAUtils.PATH_APP_ROOT)
            NSUtils.MsgInfo("ellenixPAは【" + New DirectoryInfo(PAUtils.PATH_APP_ROOT).FullName + "】にファイルを作成します。")
        End If

        ' Set once at start-up. naviui uses this flag to show the developer menu, and the
        ' debug-only handlers below check it again.
        PAUtils.IS_DEBUG = PAPermission.GetDebugPermission()
        InitComboBoxSns()
        naviui()
    End Sub

    '* --------------------------
    '* 単体テスト実行
    '* --------------------------
    Private Sub ToolStripMenuItemUT_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemUT.Click
        ' The developer menu is hidden by naviui when IS_DEBUG is false, so this throw only guards
        ' against the handler being reached some other way.
        If Not PAUtils.IS_DEBUG Then
            Throw New Exception()
        End If

        ' The two suites run one after the other on the UI thread, so the toast appears only after
        ' both finish without throwing.
        Dim nstu As NSTestBase
        nstu = New PATest
        nstu.ExecuteTest()

        nstu = New NSTest
        nstu.ExecuteTest()

        NSToastDialog.ShowTemporary("単体テスト完了")
    End Sub

    Private Sub ToolStripMenuItemLicense_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemLicense.Click
        If Not PAUtils.IS_DEBUG Then
            Throw New Exception()
        End If

        ' PALicenseForm, PAMkMtForm and PAWebBrowserForm are called through the class name, which
        ' uses the VB default form instance. Show opens it without blocking this form.
        PALicenseForm.Show()
    End Sub

    '* --------------------------
    '* 開発中端末にしか表示されないUIを表示
    '* --------------------------
    Private Sub ToolStripMenuItem開発中UIの表示_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem開発中UIの表示.Click
        If Not PAUtils.IS_DEBUG Then
            Throw New Exception()
        End If

        ' Only reveals the developer panel. Nothing in this form hides it again.
        PanelDev1.Visible = True
    End Sub

    '* --------------------------
    '* 終了処理
    '* --------------------------
    Private Sub PAForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Settings are saved only when a current settings object exists, that is, after an SNS has
        ' been chosen. Closing before that saves nothing.
        If PACfg.existCurrentSettings() Then
            UIToSettingsAndSave()
        End If

    End Sub

    '* --------------------------
    '* 終了ボタンUI制御
    '* --------------------------
    Private Sub Button_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_End.Click
        ' The settings are saved here, before End ends the program. When the checkbox is ticked,
        ' the password box is blanked first, so the saved password is empty.
        If PACfg.existCurrentSettings() Then
            If CheckDelPass.Checked Then
                TextBoxPassword.Text = ""
                ' Repaints the cleared box at once, so the blank field is visible before the save
                ' and the exit.
                TextBoxPassword.Update()
            End If

            UIToSettingsAndSave()

        End If

        End
    End Sub

    '* --------------------------
    '* ユーザー入力補助用ヘルプボタンUI
    '* --------------------------
    Private Sub LabelSns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelSns.Click
        ' This label handler, and the label and link handlers that follow up to the SNS section,
        ' only show a fixed help text in an info box and change no state.
        NSUtils.MsgInfo("選択してください。初めて利用するときは、[追加]してください。なお、フォルダを削除すればこの一覧からも選択できなくなります。")
    End Sub

    Private Sub LabelUserName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelUserName.Click
        NSUtils.MsgInfo("ログイン用のユーザ名。多くの場合、メールアドレスです。")
    End Sub

    Private Sub Label_password_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_password.Click
        NSUtils.MsgInfo("ログイン用のパスワード。終了時にパスワードを記録させたくない場合は、「パスワードを消して終了」をチェックして「終了」ボタンを押してください。")
    End Sub

    Private Sub LabelMemberId_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelMemberId.Click
        NSUtils.MsgInfo("SNSに登録されているIDです。自動的に取得します。")
    End Sub

    Private Sub LabelLicenseType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelLicenseType.Click
        NSUtils.MsgInfo(PAPermission.LicenseHelp())
    End Sub

    Private Sub LabelYourKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelYourKey.Click
        NSUtils.MsgInfo("ユーザ名をサポートに連絡して発行される9桁のキーワードです。 (例： xxxx-xxxxx )")
    End Sub

    Private Sub LinkLabelDiary_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelDiary.LinkClicked
        ' The help lines are joined with vbCr only and shown through MsgInfo, not through
        ' DisplayMessage, so the vbCrLf conversion below does not apply to them.
        Dim sb As New System.Text.StringBuilder
        sb.Append("あなたの日記をダウンロードします。").Append(vbCr)
        sb.Append("【チェック】ボタンで最初の年月を取得します。").Append(vbCr)
        sb.Append("【DL】ボタンでダウンロードがはじまります。").Append(vbCr)
        sb.Append("ダウンロードを中断しても任意の年月から再開することができます。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    Private Sub LinkLabelMessage_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelMessage.LinkClicked
        Dim sb As New System.Text.StringBuilder
        sb.Append("メッセージをダウンロードします。").Append(vbCr)
        sb.Append("【チェック】ボタンで最初の年月を取得します。").Append(vbCr)
        sb.Append("【DL】ボタンでダウンロードがはじまります。").Append(vbCr)
        sb.Append("ダウンロードを中断しても任意の年月から再開することができます。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    Private Sub LinkLabelAlbum_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAlbum.LinkClicked
        Dim sb As New System.Text.StringBuilder
        sb.Append("アルバムをダウンロードします。").Append(vbCr)
        sb.Append("【チェック】ボタンで一覧を取得してください。").Append(vbCr)
        sb.Append("【DL】ボタンでダウンロードがはじまります。").Append(vbCr)
        sb.Append("ダウンロードを中断しても任意のアルバムからダウンロードを再開することができます。").Append(vbCr)
        sb.Append("アルバムを修正したら、もう一度【チェック】をしてください。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    Private Sub LinkLabelMember_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelMember.LinkClicked
        Dim sb As New System.Text.StringBuilder
        sb.Append("フレンド一覧からプロフィールと紹介文をダウンロードします。").Append(vbCr)
        sb.Append("【チェック】ボタンでフレンドの一覧を取得してください。").Append(vbCr)
        sb.Append("【DL】ボタンでダウンロードがはじまります。").Append(vbCr)
        sb.Append("ダウンロードを中断しても任意のフレンドからダウンロードを再開することができます。").Append(vbCr)
        sb.Append("フレンドが増えたら、もう一度【チェック】をしてください。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    Private Sub LinkLabelCommu_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelCommu.LinkClicked
        Dim sb As New System.Text.StringBuilder
        sb.Append("コミュニティの情報とトピックスをダウンロードします。").Append(vbCr)
        sb.Append("コミュニティIDを入力してから【DL】を押してください。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    Private Sub LinkLabelRebuild_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelRebuild.LinkClicked
        Dim sb As New System.Text.StringBuilder
        sb.Append("ダウンロード済みのファイルを再構成し、見やすいHTMLを生成します。").Append(vbCr)
        sb.Append("再構成されたファイルはindexl.htmlからプレビューできます。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    Private Sub LinkLabelScoreView_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelScoreView.LinkClicked
        Dim sb As New System.Text.StringBuilder
        sb.Append("再構成されたファイルを集計し、スコアを表示します。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    Private Sub LinkLabelExport_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelExport.LinkClicked
        Dim sb As New System.Text.StringBuilder
        sb.Append("ホームページスペースなど、ellenixPAの外にHTMLファイルを抽出できます。").Append(vbCr)
        sb.Append("なお、エクスポートは必須ではありません。再配置する必要がなければ、ダウンロードした情報は、ellenixPAフォルダ内のindex.htmlから参照できます。").Append(vbCr)
        sb.Append("【ご注意】").Append(vbCr)
        sb.Append("エクスポートには非公開設定の情報も含まれます。またコメントの投稿者はSNSへの公開を前提に書き込んでいる場合があります。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    Private Sub LinkLabelDelPass_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelDelPass.LinkClicked
        Dim sb As New System.Text.StringBuilder
        sb.Append("チェックを入れて終了ボタンを押せば、settings.xmlにパスワードを残さずに終了します。").Append(vbCr)

        NSUtils.MsgInfo(sb.ToString())
    End Sub

    '* --------------------------
    '* SNS選択
    '* --------------------------
    Private Sub ButtonAddSNS_Click(sender As System.Object, e As System.EventArgs) Handles ButtonAddSNS.Click
        ' Passes False, so no completion popup is shown after adding. If the combo then has items,
        ' selecting index 0 raises SelectedIndexChanged, which runs the selection action, but only
        ' when the index actually changes.
        ActionInvoker(Me, SNSAddAction.getActionId(), False)

        If ComboBoxSns.Items.Count > 0 Then
            ComboBoxSns.SelectedIndex = 0
        End If
    End Sub

    Private Sub ComboBoxSns_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxSns.SelectedIndexChanged
        ' Uses the two-argument overload, so a completion popup is requested each time the SNS
        ' selection changes.
        ActionInvoker(Me, SNSSelAction.getActionId())
    End Sub

    Private Sub ButtonLogin_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLogin.Click
        ActionInvoker(Me, SNSLoginAction.getActionId())
    End Sub

    '* --------------------------
    '* ライセンス認証ボタン
    '* --------------------------
    Private Sub ButtonInputLicense_Click(sender As System.Object, e As System.EventArgs) Handles ButtonInputLicense.Click
        ' ユーザーのpermission取得
        PAPermission.Init(TextBoxUserName.Text, TextBoxLicensekey.Text)

        ' ライセンス状況で表示する内容を変化
        If PAPermission.IsTrial() Then
            ' 正式ライセンスがない場合
            NSUtils.MsgErr("正しくありません。")
            ' No valid license: after the error message, the trial panel is shown with the
            ' remaining counts. In both branches the license label is refreshed and the typed key
            ' is saved to settings.
            PanelTrialInfo.Visible = True

            ' 試用残数を表示
            LabelRemainderDiaryCount.Text = PAPermission.GetRemainderDiary()
            ' The remaining counts are assigned to Text as returned by PAPermission; they are
            ' refreshed only when this button is pressed.
            LabelRemainderRequestCount.Text = PAPermission.GetRemainderRequest()

        Else
            ' 有効なライセンス
            NSUtils.MsgInfo("有効なライセンスです。")
            ' A valid license hides the trial panel that an earlier failed attempt may have shown.
            PanelTrialInfo.Visible = False

        End If

        ' ライセンス状況で表示する内容を変化
        LabelLicenseType.Text = PAPermission.LicenseDesc()

        ' IDを保存
        UIToSettingsAndSave()
    End Sub

    '* --------------------------
    '* 日記ダウンロード
    '* --------------------------
    Private Sub ButtonCheckDiary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCheckDiary.Click
        ' Each download or check button passes the type name from its action's getActionId to
        ' ActionInvoker, which creates that type by reflection. The form holds no direct reference
        ' to the action classes.
        ActionInvoker(Me, CheckDiary.getActionId())
    End Sub

    Private Sub Button_DLDiary_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDLDiary.Click
        ActionInvoker(Me, DLDiary.getActionId())
    End Sub

    '* --------------------------
    '* コミュニティダウンロード
    '* --------------------------
    Private Sub TextBoxCommuId_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxCommuId.TextChanged
        ' IDや画面状態の変化、制御をすべてを画面部品の変化時にフックできる
        naviui()
    End Sub

    Private Sub Button_DLCommu_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDLCommu.Click
        ' Reachable only when naviui has enabled the button, that is, when the community ID text
        ' is not exactly "0".
        ActionInvoker(Me, DLCommu.getActionId())
    End Sub

    '* --------------------------
    '* メッセージダウンロード
    '* --------------------------
    Private Sub ButtonCheckMessage_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCheckMsg.Click
        ActionInvoker(Me, CheckMsg.getActionId())
    End Sub

    Private Sub Button_DLMsg_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDLMsg.Click
        ActionInvoker(Me, DLMsg.getActionId())
    End Sub

    '* --------------------------
    '* アルバムダウンロード
    '* --------------------------
    Private Sub ButtonCheckAlbum_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCheckAlbum.Click
        ActionInvoker(Me, CheckAlbum.getActionId())
    End Sub

    Private Sub ButtonDLAlbum_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDLAlbum.Click
        ActionInvoker(Me, DLAlbum.getActionId())
    End Sub

    '* --------------------------
    '* メンバーダウンロード
    '* --------------------------
    Private Sub ButtonCheckMember_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCheckMember.Click
        ActionInvoker(Me, CheckMember.getActionId())
    End Sub

    Private Sub ButtonDLMember_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDLMember.Click
        ActionInvoker(Me, DLMember.getActionId())
    End Sub

    '* --------------------------
    '* インデックス再構成
    '* --------------------------
    Private Sub Button_Rebuild_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRebuild.Click
        ActionInvoker(Me, RebuildIndex.getActionId())
    End Sub

    '* --------------------------
    '* エクスポート
    '* --------------------------
    Private Sub ButtonExport_Click(sender As System.Object, e As System.EventArgs) Handles ButtonExport.Click
        ActionInvoker(Me, Export.getActionId())
    End Sub

    '* --------------------------
    '* すこビュー
    '* --------------------------
    Private Sub ButtonScoreView_Click(sender As System.Object, e As System.EventArgs) Handles ButtonScoreView.Click
        ' Opened modally with this form as its Owner, so the main window stays blocked until the
        ' score view is closed.
        Dim sv As New PAScoreViewForm()

        sv.Owner = Me

        sv.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shortcut overload that always asks for the completion popup (showFinPop = True).
    ''' </summary>
    Public Shared Sub ActionInvoker(ByRef form As PAForm, action_name As String)
        ActionInvoker(form, action_name, True)
    End Sub

    ''' <summary>
    ''' Resolves an action type from its name, builds a new instance, and hands it to
    ''' NSActionControl together with a PAInVo that carries this form and the popup flag. The form
    ''' parameter is ByRef but is never reassigned here.
    ''' </summary>
    Public Shared Sub ActionInvoker(ByRef form As PAForm, actionTypeName As String, showFinPop As Boolean)
        Dim invo As PAAction.PAInVo
        Dim actionType As Type
        Dim action As NSAction

        ' A fresh PAInVo is made for each call, so the form reference and popup flag of one action
        ' are never shared with another.
        invo = New PAAction.PAInVo
        invo._paform = form
        invo._showFinPop = showFinPop
        ' Type.GetType with a plain name only looks in the calling assembly and mscorlib, and it
        ' returns Nothing instead of throwing. The name from getActionId must therefore resolve
        ' there, or be assembly-qualified.
        actionType = Type.GetType(actionTypeName)
        If actionType Is Nothing Then
            Throw New Exception(actionTypeName & "のインスタンス化に失敗")
        End If
        ' CreateInstance with no arguments calls the type's public parameterless constructor. The
        ' result is assigned to an NSAction variable, so a type that is not an NSAction fails at
        ' this assignment.
        action = actionType.InvokeMember(Nothing, Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing)

        ' All execution, including any threading and the completion popup, is left to
        ' NSActionControl from here on.
        NSActionControl.ActionInvoker(action, invo)
    End Sub

    Private Sub TextBoxCommuId_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles TextBoxCommuId.Validating
        ' Cancelling keeps focus in the box until the text passes IsNumeric, so an empty box
        ' cannot be left either. The topic box below follows the same rule.
        If Not IsNumeric(TextBoxCommuId.Text) Then
            NSUtils.MsgErr("コミュニティIDは数値を入力してください。")
            e.Cancel = True
        End If
    End Sub

    Private Sub TextBoxTopicId_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles TextBoxTopicId.Validating
        If Not IsNumeric(TextBoxTopicId.Text) Then
            NSUtils.MsgErr("トピックIDは数値を入力してください。")
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Delegate used to marshal DisplayMessage back onto the UI thread when it is called from a
    ''' worker.
    ''' </summary>
    Delegate Sub MeMessageUpdateDG(message As String)
    Public Sub DisplayMessage(ByVal message As String) Implements NSCanDislay.DisplayMessage
        ' Invoke is synchronous, so a worker calling this waits until the text is shown. The
        ' re-entered call then takes the Else branch on the UI thread.
        If Me.InvokeRequired Then
            Me.Invoke(New MeMessageUpdateDG(AddressOf DisplayMessage), message)
        Else
            ' The message text uses vbCr as its line break. A multiline TextBox needs CR LF to
            ' break lines, so each vbCr is widened before display.
            message = message.Replace(vbCr, vbCrLf)
            TextBoxMessage.Text = message
            TextBoxMessage.Update()
        End If

    End Sub

    ''' <summary>
    ''' Copies every field of the current settings into the controls. It assumes a current settings
    ''' object exists and is the counterpart of UIToSettingsAndSave.
    ''' </summary>
    Public Sub SettingsToUI()
        Dim st As PASettings = PACfg.GetCurrentSettings()
        Dim keyList As List(Of String)
        Dim valueList As List(Of String)

        '固定
        Me.TextBoxMemberId.Text = st.MemberId
        Me.TextBoxUserName.Text = st.Username
        Me.TextBoxPassword.Text = st.Password
        Me.ComboBox_start_year.Text = st.StartYear
        Me.ComboBox_start_month.Text = st.StartMonth

        '日記
        keyList = New List(Of String)
        valueList = New List(Of String)
        ' Each diary becomes a combo item whose key is its file name and whose label is built as
        ' yyyy/mo/dd title, for example "2010", "04", "01", "Trip" gives "2010/04/01 Trip". The
        ' item whose key equals DiaryNextDLId is preselected.
        For Each diary As PneDiary In st.Diaries
            keyList.Add(diary.file_name)
            Dim s() As String = New String() {diary.yyyy, "/", diary.mo, "/", diary.dd, " ", diary.title}
            valueList.Add(String.Concat(s))
        Next
        InitComboBox(Me.ComboBoxDLDiary2, keyList, valueList, st.DiaryNextDLId)

        ' コミュニティ
        TextBoxCommuId.Text = st.CommuId
        TextBoxTopicId.Text = st.StartTopicId

        ' メッセージ
        ComboBoxStartMsgYear.Text = st.StartMsgYear
        ComboBoxStartMsgMonth.Text = st.StartMsgMonth

        ' ライセンスキー
        TextBoxLicensekey.Text = st.Licensekey

        ' アルバム
        InitComboBox(ComboBoxAlbums, st.AlbumIdList, st.AlbumTitleList, st.StartAlbumId)

        ' フレンド
        InitComboBox(ComboBoxFriends, st.FriendIdList, st.FriendNameList, st.StartFriendId)

        ' パスワード削除
        If st.Password.Equals("") Then
            CheckDelPass.Checked = True
        Else
            CheckDelPass.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the control values into the object returned by GetCurrentSettings and then passes
    ''' that same object to UpdateSettings, which performs the save.
    ''' </summary>
    Public Sub UIToSettingsAndSave()
        Dim st As PASettings = PACfg.GetCurrentSettings()

        ' SNS、ログイン、パスワード
        st.MemberId = TextBoxMemberId.Text
        st.Username = TextBoxUserName.Text
        st.Password = TextBoxPassword.Text

        ' 日記ダウンロード
        st.StartYear = Me.ComboBox_start_year.Text
        st.StartMonth = Me.ComboBox_start_month.Text

        ' コミュニティ
        st.CommuId = TextBoxCommuId.Text
        st.StartTopicId = TextBoxTopicId.Text

        ' メッセージ
        st.StartMsgYear = ComboBoxStartMsgYear.Text
        st.StartMsgMonth = ComboBoxStartMsgMonth.Text

        ' ライセンス
        st.Licensekey = TextBoxLicensekey.Text

        ' アルバム
        If ComboBoxAlbums.SelectedItem Is Nothing Then
            st.StartAlbumId = 0
        Else
            st.StartAlbumId = CType(ComboBoxAlbums.SelectedItem, NSKeyValue).key
        End If

        ' フレンド
        If ComboBoxFriends.SelectedItem Is Nothing Then
            st.StartFriendId = 0
        Else
            st.StartFriendId = CType(ComboBoxFriends.SelectedItem, NSKeyValue).key
        End If

        ' 保存
        PACfg.GetInstance().UpdateSettings(st)

    End Sub

    ''' <summary>
    ''' Items.Clear also resets SelectedIndex to -1, so after a refresh no SNS is selected until one
    ''' is picked or set in code.
    ''' </summary>
    Public Sub InitComboBoxSns()
        Dim l As List(Of NSKeyValue)
        l = PACfg.GetInstance().GetSnsIdUrlList()

        Me.ComboBoxSns.Items.Clear()
        For Each kv As NSKeyValue In l
            Me.ComboBoxSns.Items.Add(kv)
        Next
    End Sub

    ''' <summary>
    ''' Builds NSKeyValue items from parallel lists, pairing each key with the value at the same
    ''' index, or with "" when valueList is shorter. For keys {"a","b","c"}, values {"A","B"} and
    ''' initKey "b", the items are a:A, b:B, c:"" and index 1 is selected. With no match, index 0 is
    ''' selected, and an empty key list leaves nothing selected.
    ''' </summary>
    Public Shared Sub InitComboBox(ByRef comb As ComboBox, ByRef keyList As List(Of String), ByRef valueList As List(Of String), initKey As String)
        Dim keySelectedIndex As Integer = -1

        comb.Items.Clear()
        If keyList.Count > 0 Then
            keySelectedIndex = 0
            For i As Integer = 0 To keyList.Count - 1
                Dim kv As New NSKeyValue()
                kv.key = keyList(i)
                kv.value = ""

                If (valueList.Count - 1) >= i Then
                    kv.value = valueList(i)
                End If

                comb.Items.Add(kv)

                ' The loop does not stop at the first match, so with duplicate keys the last match
                ' wins. With VB string equality, Nothing equals "", so a Nothing initKey matches
                ' an empty key.
                If kv.key = initKey Then
                    keySelectedIndex = i
                End If
            Next
        End If

        If Not keySelectedIndex = -1 Then
            comb.SelectedIndex = keySelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Without an initial key, the first item is selected unless one of the keys is empty, which
    ''' would match Nothing.
    ''' </summary>
    Public Shared Sub InitComboBox(ByRef comb As ComboBox, ByRef keyList As List(Of String), ByRef valueList As List(Of String))
        InitComboBox(comb, keyList, valueList, Nothing)
    End Sub

    Delegate Sub naviuiDG()
    ''' <summary>
    ''' Disables every gated control, then re-enables them in stages, and each stage returns early
    ''' when its condition fails. Later stages therefore stay disabled: no SNS items leaves only the
    ''' add button, no selection also enables the combo, and a selection enables the core download
    ''' controls. It can be called from any thread.
    ''' </summary>
    Public Sub naviui()
        If Me.InvokeRequired Then
            Me.Invoke(New naviuiDG(AddressOf naviui))
        Else
            Me.ToolStripMenuItemDev.Visible = PAUtils.IS_DEBUG

            Me.ButtonAddSNS.Enabled = False
            Me.ComboBoxSns.Enabled = False
            Me.ButtonInputLicense.Enabled = False

            Me.ButtonCheckDiary.Enabled = False
            Me.ComboBox_start_year.Enabled = False
            Me.ComboBox_start_month.Enabled = False
            Me.ButtonDLDiary.Enabled = False

            Me.ButtonCheckMsg.Enabled = False
            Me.ComboBoxStartMsgYear.Enabled = False
            Me.ComboBoxStartMsgMonth.Enabled = False
            Me.ButtonDLMsg.Enabled = False

            Me.ButtonDLAlbum.Enabled = False
            Me.ComboBoxAlbums.Enabled = False
            Me.ButtonCheckAlbum.Enabled = False

            Me.ButtonCheckMember.Enabled = False
            Me.ComboBoxFriends.Enabled = False
            Me.ButtonDLMember.Enabled = False

            Me.TextBoxCommuId.Enabled = False
            Me.TextBoxTopicId.Enabled = False
            Me.ButtonDLCommu.Enabled = False

            Me.ButtonRebuild.Enabled = False
            Me.ButtonScoreView.Enabled = False
            Me.ButtonExport.Enabled = False
            Me.CheckDelPass.Enabled = False

            ' --

            Me.ButtonAddSNS.Enabled = True  ' SNS追加ボタンは押せる

            ' With no SNS registered, only the add button remains usable.
            If Me.ComboBoxSns.Items.Count = 0 Then
                Exit Sub
            End If

            Me.ComboBoxSns.Enabled = True  ' SNS選択可

            ' An SNS exists but none is selected, for example right after InitComboBoxSns. Only
            ' the add button and the combo can be used.
            If Me.ComboBoxSns.SelectedIndex = -1 Then
                Exit Sub
            End If

            ' --
            Me.ButtonInputLicense.Enabled = True  ' ライセンス認証ボタンは押せる

            Me.ButtonCheckDiary.Enabled = True
            Me.ComboBox_start_year.Enabled = True   ' 開始年月取得、日記DL
            Me.ComboBox_start_month.Enabled = True
            Me.ButtonDLDiary.Enabled = True

            Me.ButtonCheckMsg.Enabled = True
            Me.ComboBoxStartMsgYear.Enabled = True  ' メッセージDL
            Me.ComboBoxStartMsgMonth.Enabled = True
            Me.ButtonDLMsg.Enabled = True

            Me.ButtonCheckAlbum.Enabled = True  ' アルバムDL
            Me.ButtonCheckMember.Enabled = True

            Me.TextBoxCommuId.Enabled = True  ' コミュDL
            Me.CheckDelPass.Enabled = True

            ' --
            If ComboBoxAlbums.Items.Count > 0 Then
                Me.ComboBoxAlbums.Enabled = True
                Me.ButtonDLAlbum.Enabled = True
            End If
            If ComboBoxFriends.Items.Count > 0 Then
                Me.ComboBoxFriends.Enabled = True
                Me.ButtonDLMember.Enabled = True
            End If
            ' This is an exact text comparison: "0" disables the community download, while "00" or
            ' any other text enables it. Numeric validity is left to the Validating handlers.
            If Not TextBoxCommuId.Text = "0" Then
                Me.TextBoxTopicId.Enabled = True
                Me.ButtonDLCommu.Enabled = True
            End If

            ' --
            Dim canRebuild As Boolean = False
            If PACfg.existCurrentSettings Then
                Dim mayhave As Boolean
                ' Or, not OrElse, is used, so all five directory checks run even after one
                ' succeeds. Rebuild is offered when any downloaded work folder exists.
                mayhave = IO.Directory.Exists(PACfg.PathDiaryWork()) Or
                    IO.Directory.Exists(PACfg.PathMsgWork()) Or
                    IO.Directory.Exists(PACfg.PathCommuWork()) Or
                    IO.Directory.Exists(PACfg.PathAlbumWork()) Or
                    IO.Directory.Exists(PACfg.PathMemberWork())

                If mayhave Then
                    canRebuild = True
                End If
            End If

            If Not canRebuild Then Exit Sub

            Me.ButtonRebuild.Enabled = True
            ' Export and the score view both work on the rebuilt output, so they stay disabled
            ' until the index HTML file exists.
            If Not IO.File.Exists(PACfg.PathIndexHtml()) Then Exit Sub

            Me.ButtonExport.Enabled = True
            Me.ButtonScoreView.Enabled = True

        End If
    End Sub

    Private Sub ToolStripMenuItemAbout_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemAbout.Click
        ' Shown modally through its default instance, unlike the menu forms below, which open
        ' without blocking.
        AboutBoxPA.ShowDialog()
    End Sub

    Private Sub MT作成ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MT作成ToolStripMenuItem.Click
        PAMkMtForm.Show()
    End Sub

    Private Sub WebBrowserToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles WebBrowserToolStripMenuItem.Click
        PAWebBrowserForm.Show()
    End Sub

End Class
