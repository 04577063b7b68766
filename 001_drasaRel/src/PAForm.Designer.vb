<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PAForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PAForm))
        Me.TextBoxMemberId = New System.Windows.Forms.TextBox()
        Me.LabelSns = New System.Windows.Forms.Label()
        Me.LabelUserName = New System.Windows.Forms.Label()
        Me.TextBoxUserName = New System.Windows.Forms.TextBox()
        Me.Label_password = New System.Windows.Forms.Label()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.Button_End = New System.Windows.Forms.Button()
        Me.ButtonRebuild = New System.Windows.Forms.Button()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.ButtonDLCommu = New System.Windows.Forms.Button()
        Me.TextBoxCommuId = New System.Windows.Forms.TextBox()
        Me.LabelCommuName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxTopicId = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ButtonDLMsg = New System.Windows.Forms.Button()
        Me.ButtonDLAlbum = New System.Windows.Forms.Button()
        Me.ButtonDLMember = New System.Windows.Forms.Button()
        Me.ComboBoxStartMsgYear = New System.Windows.Forms.ComboBox()
        Me.ComboBoxStartMsgMonth = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ComboBoxFriends = New System.Windows.Forms.ComboBox()
        Me.TextBoxLicensekey = New System.Windows.Forms.TextBox()
        Me.LabelYourKey = New System.Windows.Forms.Label()
        Me.LabelLicenseType = New System.Windows.Forms.Label()
        Me.ComboBoxSns = New System.Windows.Forms.ComboBox()
        Me.ButtonAddSNS = New System.Windows.Forms.Button()
        Me.ButtonInputLicense = New System.Windows.Forms.Button()
        Me.LabelMemberId = New System.Windows.Forms.Label()
        Me.TextBoxMessage = New System.Windows.Forms.TextBox()
        Me.LabelRemainderDiaryDesc = New System.Windows.Forms.Label()
        Me.LabelRemainderDiaryCount = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonCheckMember = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelTrialInfo = New System.Windows.Forms.Panel()
        Me.LabelRemainderRequestCount = New System.Windows.Forms.Label()
        Me.LabelRemainderRequestDesc = New System.Windows.Forms.Label()
        Me.LinkLabelMember = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelMessage = New System.Windows.Forms.LinkLabel()
        Me.ButtonCheckMsg = New System.Windows.Forms.Button()
        Me.LinkLabelAlbum = New System.Windows.Forms.LinkLabel()
        Me.ButtonCheckAlbum = New System.Windows.Forms.Button()
        Me.LinkLabelCommu = New System.Windows.Forms.LinkLabel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ButtonScoreView = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ComboBox_start_year = New System.Windows.Forms.ComboBox()
        Me.Label_start_year = New System.Windows.Forms.Label()
        Me.ComboBox_start_month = New System.Windows.Forms.ComboBox()
        Me.Label_start_month = New System.Windows.Forms.Label()
        Me.ButtonDLDiary = New System.Windows.Forms.Button()
        Me.LinkLabelDiary = New System.Windows.Forms.LinkLabel()
        Me.ButtonCheckDiary = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.ComboBoxAlbums = New System.Windows.Forms.ComboBox()
        Me.LinkLabelRebuild = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelScoreView = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelExport = New System.Windows.Forms.LinkLabel()
        Me.CheckDelPass = New System.Windows.Forms.CheckBox()
        Me.LinkLabelDelPass = New System.Windows.Forms.LinkLabel()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItemHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDev = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemUT = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemLicense = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem開発中UIの表示 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MT作成ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebBrowserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelDev1 = New System.Windows.Forms.Panel()
        Me.ButtonLogin = New System.Windows.Forms.Button()
        Me.CheckBoxDLDiaryOp1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonDLDiary2 = New System.Windows.Forms.Button()
        Me.ComboBoxDLDiary2 = New System.Windows.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        Me.PanelTrialInfo.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.PanelDev1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxMemberId
        '
        Me.TextBoxMemberId.Location = New System.Drawing.Point(290, 185)
        Me.TextBoxMemberId.Name = "TextBoxMemberId"
        Me.TextBoxMemberId.ReadOnly = True
        Me.TextBoxMemberId.Size = New System.Drawing.Size(95, 19)
        Me.TextBoxMemberId.TabIndex = 99
        '
        'LabelSns
        '
        Me.LabelSns.AutoSize = True
        Me.LabelSns.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSns.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelSns.Location = New System.Drawing.Point(10, 145)
        Me.LabelSns.Name = "LabelSns"
        Me.LabelSns.Size = New System.Drawing.Size(56, 12)
        Me.LabelSns.TabIndex = 2
        Me.LabelSns.Text = "SNS選択"
        '
        'LabelUserName
        '
        Me.LabelUserName.AutoSize = True
        Me.LabelUserName.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelUserName.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelUserName.Location = New System.Drawing.Point(10, 185)
        Me.LabelUserName.Name = "LabelUserName"
        Me.LabelUserName.Size = New System.Drawing.Size(51, 12)
        Me.LabelUserName.TabIndex = 5
        Me.LabelUserName.Text = "ユーザ名"
        '
        'TextBoxUserName
        '
        Me.TextBoxUserName.Location = New System.Drawing.Point(68, 185)
        Me.TextBoxUserName.Name = "TextBoxUserName"
        Me.TextBoxUserName.Size = New System.Drawing.Size(149, 19)
        Me.TextBoxUserName.TabIndex = 6
        '
        'Label_password
        '
        Me.Label_password.AutoSize = True
        Me.Label_password.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label_password.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label_password.Location = New System.Drawing.Point(10, 216)
        Me.Label_password.Name = "Label_password"
        Me.Label_password.Size = New System.Drawing.Size(57, 12)
        Me.Label_password.TabIndex = 8
        Me.Label_password.Text = "パスワード"
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Location = New System.Drawing.Point(68, 213)
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxPassword.Size = New System.Drawing.Size(149, 19)
        Me.TextBoxPassword.TabIndex = 9
        '
        'Button_End
        '
        Me.Button_End.Location = New System.Drawing.Point(474, 521)
        Me.Button_End.Name = "Button_End"
        Me.Button_End.Size = New System.Drawing.Size(156, 23)
        Me.Button_End.TabIndex = 40
        Me.Button_End.Text = "終了"
        Me.Button_End.UseVisualStyleBackColor = True
        '
        'ButtonRebuild
        '
        Me.ButtonRebuild.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonRebuild.Location = New System.Drawing.Point(474, 295)
        Me.ButtonRebuild.Name = "ButtonRebuild"
        Me.ButtonRebuild.Size = New System.Drawing.Size(156, 118)
        Me.ButtonRebuild.TabIndex = 33
        Me.ButtonRebuild.Text = "再構成"
        Me.ButtonRebuild.UseVisualStyleBackColor = True
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(12, 91)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(373, 19)
        Me.ProgressBar.TabIndex = 99
        '
        'ButtonDLCommu
        '
        Me.ButtonDLCommu.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonDLCommu.Location = New System.Drawing.Point(322, 482)
        Me.ButtonDLCommu.Name = "ButtonDLCommu"
        Me.ButtonDLCommu.Size = New System.Drawing.Size(63, 31)
        Me.ButtonDLCommu.TabIndex = 31
        Me.ButtonDLCommu.Text = "DL"
        Me.ButtonDLCommu.UseVisualStyleBackColor = True
        '
        'TextBoxCommuId
        '
        Me.TextBoxCommuId.Location = New System.Drawing.Point(148, 489)
        Me.TextBoxCommuId.Name = "TextBoxCommuId"
        Me.TextBoxCommuId.Size = New System.Drawing.Size(59, 19)
        Me.TextBoxCommuId.TabIndex = 29
        '
        'LabelCommuName
        '
        Me.LabelCommuName.AutoSize = True
        Me.LabelCommuName.Location = New System.Drawing.Point(103, 492)
        Me.LabelCommuName.Name = "LabelCommuName"
        Me.LabelCommuName.Size = New System.Drawing.Size(39, 12)
        Me.LabelCommuName.TabIndex = 25
        Me.LabelCommuName.Text = "コミュID"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(213, 492)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 12)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "トピID"
        '
        'TextBoxTopicId
        '
        Me.TextBoxTopicId.Location = New System.Drawing.Point(244, 489)
        Me.TextBoxTopicId.Name = "TextBoxTopicId"
        Me.TextBoxTopicId.Size = New System.Drawing.Size(34, 19)
        Me.TextBoxTopicId.TabIndex = 30
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(281, 492)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(23, 12)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "から"
        '
        'ButtonDLMsg
        '
        Me.ButtonDLMsg.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonDLMsg.Location = New System.Drawing.Point(322, 346)
        Me.ButtonDLMsg.Name = "ButtonDLMsg"
        Me.ButtonDLMsg.Size = New System.Drawing.Size(63, 31)
        Me.ButtonDLMsg.TabIndex = 19
        Me.ButtonDLMsg.Text = "DL"
        Me.ButtonDLMsg.UseVisualStyleBackColor = True
        '
        'ButtonDLAlbum
        '
        Me.ButtonDLAlbum.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonDLAlbum.Location = New System.Drawing.Point(322, 390)
        Me.ButtonDLAlbum.Name = "ButtonDLAlbum"
        Me.ButtonDLAlbum.Size = New System.Drawing.Size(63, 31)
        Me.ButtonDLAlbum.TabIndex = 23
        Me.ButtonDLAlbum.Text = "DL"
        Me.ButtonDLAlbum.UseVisualStyleBackColor = True
        '
        'ButtonDLMember
        '
        Me.ButtonDLMember.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonDLMember.Location = New System.Drawing.Point(322, 434)
        Me.ButtonDLMember.Name = "ButtonDLMember"
        Me.ButtonDLMember.Size = New System.Drawing.Size(63, 30)
        Me.ButtonDLMember.TabIndex = 27
        Me.ButtonDLMember.Text = "DL"
        Me.ButtonDLMember.UseVisualStyleBackColor = True
        '
        'ComboBoxStartMsgYear
        '
        Me.ComboBoxStartMsgYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStartMsgYear.FormattingEnabled = True
        Me.ComboBoxStartMsgYear.Items.AddRange(New Object() {"2007", "2008", "2009", "2010", "2011", "2012", "2013", "2014"})
        Me.ComboBoxStartMsgYear.Location = New System.Drawing.Point(148, 353)
        Me.ComboBoxStartMsgYear.Name = "ComboBoxStartMsgYear"
        Me.ComboBoxStartMsgYear.Size = New System.Drawing.Size(59, 20)
        Me.ComboBoxStartMsgYear.TabIndex = 17
        '
        'ComboBoxStartMsgMonth
        '
        Me.ComboBoxStartMsgMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStartMsgMonth.FormattingEnabled = True
        Me.ComboBoxStartMsgMonth.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.ComboBoxStartMsgMonth.Location = New System.Drawing.Point(236, 353)
        Me.ComboBoxStartMsgMonth.Name = "ComboBoxStartMsgMonth"
        Me.ComboBoxStartMsgMonth.Size = New System.Drawing.Size(40, 20)
        Me.ComboBoxStartMsgMonth.TabIndex = 18
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(207, 356)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 12)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "年"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(283, 400)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(23, 12)
        Me.Label10.TabIndex = 44
        Me.Label10.Text = "から"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(282, 444)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 12)
        Me.Label12.TabIndex = 47
        Me.Label12.Text = "から"
        '
        'ComboBoxFriends
        '
        Me.ComboBoxFriends.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxFriends.FormattingEnabled = True
        Me.ComboBoxFriends.Location = New System.Drawing.Point(148, 441)
        Me.ComboBoxFriends.Name = "ComboBoxFriends"
        Me.ComboBoxFriends.Size = New System.Drawing.Size(130, 20)
        Me.ComboBoxFriends.TabIndex = 26
        '
        'TextBoxLicensekey
        '
        Me.TextBoxLicensekey.Location = New System.Drawing.Point(3, 23)
        Me.TextBoxLicensekey.Name = "TextBoxLicensekey"
        Me.TextBoxLicensekey.Size = New System.Drawing.Size(99, 19)
        Me.TextBoxLicensekey.TabIndex = 42
        '
        'LabelYourKey
        '
        Me.LabelYourKey.AutoSize = True
        Me.LabelYourKey.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelYourKey.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelYourKey.Location = New System.Drawing.Point(3, 8)
        Me.LabelYourKey.Name = "LabelYourKey"
        Me.LabelYourKey.Size = New System.Drawing.Size(70, 12)
        Me.LabelYourKey.TabIndex = 41
        Me.LabelYourKey.Text = "ライセンスキー"
        '
        'LabelLicenseType
        '
        Me.LabelLicenseType.AutoSize = True
        Me.LabelLicenseType.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelLicenseType.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelLicenseType.Location = New System.Drawing.Point(59, 45)
        Me.LabelLicenseType.Name = "LabelLicenseType"
        Me.LabelLicenseType.Size = New System.Drawing.Size(41, 12)
        Me.LabelLicenseType.TabIndex = 43
        Me.LabelLicenseType.Text = "試用版"
        '
        'ComboBoxSns
        '
        Me.ComboBoxSns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSns.FormattingEnabled = True
        Me.ComboBoxSns.Location = New System.Drawing.Point(72, 142)
        Me.ComboBoxSns.Name = "ComboBoxSns"
        Me.ComboBoxSns.Size = New System.Drawing.Size(313, 20)
        Me.ComboBoxSns.TabIndex = 3
        '
        'ButtonAddSNS
        '
        Me.ButtonAddSNS.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonAddSNS.Location = New System.Drawing.Point(400, 140)
        Me.ButtonAddSNS.Name = "ButtonAddSNS"
        Me.ButtonAddSNS.Size = New System.Drawing.Size(64, 23)
        Me.ButtonAddSNS.TabIndex = 4
        Me.ButtonAddSNS.Text = "追加(&S)"
        Me.ButtonAddSNS.UseVisualStyleBackColor = True
        '
        'ButtonInputLicense
        '
        Me.ButtonInputLicense.Location = New System.Drawing.Point(107, 11)
        Me.ButtonInputLicense.Name = "ButtonInputLicense"
        Me.ButtonInputLicense.Size = New System.Drawing.Size(49, 31)
        Me.ButtonInputLicense.TabIndex = 44
        Me.ButtonInputLicense.Text = "登録"
        Me.ButtonInputLicense.UseVisualStyleBackColor = True
        '
        'LabelMemberId
        '
        Me.LabelMemberId.AutoSize = True
        Me.LabelMemberId.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelMemberId.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelMemberId.Location = New System.Drawing.Point(233, 188)
        Me.LabelMemberId.Name = "LabelMemberId"
        Me.LabelMemberId.Size = New System.Drawing.Size(53, 12)
        Me.LabelMemberId.TabIndex = 7
        Me.LabelMemberId.Text = "メンバーID"
        '
        'TextBoxMessage
        '
        Me.TextBoxMessage.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TextBoxMessage.Location = New System.Drawing.Point(12, 27)
        Me.TextBoxMessage.Multiline = True
        Me.TextBoxMessage.Name = "TextBoxMessage"
        Me.TextBoxMessage.ReadOnly = True
        Me.TextBoxMessage.Size = New System.Drawing.Size(373, 58)
        Me.TextBoxMessage.TabIndex = 1
        '
        'LabelRemainderDiaryDesc
        '
        Me.LabelRemainderDiaryDesc.BackColor = System.Drawing.Color.LightSteelBlue
        Me.LabelRemainderDiaryDesc.Location = New System.Drawing.Point(2, 8)
        Me.LabelRemainderDiaryDesc.Name = "LabelRemainderDiaryDesc"
        Me.LabelRemainderDiaryDesc.Size = New System.Drawing.Size(99, 25)
        Me.LabelRemainderDiaryDesc.TabIndex = 58
        Me.LabelRemainderDiaryDesc.Text = "日記をﾀﾞｳﾝﾛｰﾄﾞできる残数"
        Me.LabelRemainderDiaryDesc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelRemainderDiaryCount
        '
        Me.LabelRemainderDiaryCount.BackColor = System.Drawing.Color.LightSteelBlue
        Me.LabelRemainderDiaryCount.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelRemainderDiaryCount.Location = New System.Drawing.Point(107, 8)
        Me.LabelRemainderDiaryCount.Name = "LabelRemainderDiaryCount"
        Me.LabelRemainderDiaryCount.Size = New System.Drawing.Size(46, 16)
        Me.LabelRemainderDiaryCount.TabIndex = 59
        Me.LabelRemainderDiaryCount.Text = "0"
        Me.LabelRemainderDiaryCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(283, 356)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 12)
        Me.Label2.TabIndex = 60
        Me.Label2.Text = "月から"
        '
        'ButtonCheckMember
        '
        Me.ButtonCheckMember.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCheckMember.Location = New System.Drawing.Point(85, 440)
        Me.ButtonCheckMember.Name = "ButtonCheckMember"
        Me.ButtonCheckMember.Size = New System.Drawing.Size(46, 20)
        Me.ButtonCheckMember.TabIndex = 25
        Me.ButtonCheckMember.Text = "チェック"
        Me.ButtonCheckMember.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.PanelTrialInfo)
        Me.Panel1.Controls.Add(Me.TextBoxLicensekey)
        Me.Panel1.Controls.Add(Me.ButtonInputLicense)
        Me.Panel1.Controls.Add(Me.LabelYourKey)
        Me.Panel1.Controls.Add(Me.LabelLicenseType)
        Me.Panel1.Location = New System.Drawing.Point(474, 119)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(157, 169)
        Me.Panel1.TabIndex = 63
        '
        'PanelTrialInfo
        '
        Me.PanelTrialInfo.Controls.Add(Me.LabelRemainderRequestCount)
        Me.PanelTrialInfo.Controls.Add(Me.LabelRemainderDiaryCount)
        Me.PanelTrialInfo.Controls.Add(Me.LabelRemainderDiaryDesc)
        Me.PanelTrialInfo.Controls.Add(Me.LabelRemainderRequestDesc)
        Me.PanelTrialInfo.Location = New System.Drawing.Point(-1, 72)
        Me.PanelTrialInfo.Name = "PanelTrialInfo"
        Me.PanelTrialInfo.Size = New System.Drawing.Size(157, 67)
        Me.PanelTrialInfo.TabIndex = 60
        Me.PanelTrialInfo.Visible = False
        '
        'LabelRemainderRequestCount
        '
        Me.LabelRemainderRequestCount.BackColor = System.Drawing.Color.LightSteelBlue
        Me.LabelRemainderRequestCount.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelRemainderRequestCount.Location = New System.Drawing.Point(107, 37)
        Me.LabelRemainderRequestCount.Name = "LabelRemainderRequestCount"
        Me.LabelRemainderRequestCount.Size = New System.Drawing.Size(46, 18)
        Me.LabelRemainderRequestCount.TabIndex = 60
        Me.LabelRemainderRequestCount.Text = "0"
        Me.LabelRemainderRequestCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelRemainderRequestDesc
        '
        Me.LabelRemainderRequestDesc.BackColor = System.Drawing.Color.LightSteelBlue
        Me.LabelRemainderRequestDesc.Location = New System.Drawing.Point(2, 37)
        Me.LabelRemainderRequestDesc.Name = "LabelRemainderRequestDesc"
        Me.LabelRemainderRequestDesc.Size = New System.Drawing.Size(99, 25)
        Me.LabelRemainderRequestDesc.TabIndex = 59
        Me.LabelRemainderRequestDesc.Text = "ﾘｸｴｽﾄ送信の残数"
        Me.LabelRemainderRequestDesc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LinkLabelMember
        '
        Me.LinkLabelMember.AutoSize = True
        Me.LinkLabelMember.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LinkLabelMember.Location = New System.Drawing.Point(16, 439)
        Me.LinkLabelMember.Name = "LinkLabelMember"
        Me.LinkLabelMember.Size = New System.Drawing.Size(63, 18)
        Me.LinkLabelMember.TabIndex = 24
        Me.LinkLabelMember.TabStop = True
        Me.LinkLabelMember.Text = "メンバー"
        '
        'LinkLabelMessage
        '
        Me.LinkLabelMessage.AutoSize = True
        Me.LinkLabelMessage.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LinkLabelMessage.Location = New System.Drawing.Point(17, 351)
        Me.LinkLabelMessage.Name = "LinkLabelMessage"
        Me.LinkLabelMessage.Size = New System.Drawing.Size(45, 18)
        Me.LinkLabelMessage.TabIndex = 15
        Me.LinkLabelMessage.TabStop = True
        Me.LinkLabelMessage.Text = "メッセ"
        '
        'ButtonCheckMsg
        '
        Me.ButtonCheckMsg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCheckMsg.Location = New System.Drawing.Point(85, 352)
        Me.ButtonCheckMsg.Name = "ButtonCheckMsg"
        Me.ButtonCheckMsg.Size = New System.Drawing.Size(46, 20)
        Me.ButtonCheckMsg.TabIndex = 16
        Me.ButtonCheckMsg.Text = "チェック"
        Me.ButtonCheckMsg.UseVisualStyleBackColor = True
        '
        'LinkLabelAlbum
        '
        Me.LinkLabelAlbum.AutoSize = True
        Me.LinkLabelAlbum.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LinkLabelAlbum.Location = New System.Drawing.Point(17, 395)
        Me.LinkLabelAlbum.Name = "LinkLabelAlbum"
        Me.LinkLabelAlbum.Size = New System.Drawing.Size(67, 18)
        Me.LinkLabelAlbum.TabIndex = 20
        Me.LinkLabelAlbum.TabStop = True
        Me.LinkLabelAlbum.Text = "アルバム"
        '
        'ButtonCheckAlbum
        '
        Me.ButtonCheckAlbum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCheckAlbum.Location = New System.Drawing.Point(85, 396)
        Me.ButtonCheckAlbum.Name = "ButtonCheckAlbum"
        Me.ButtonCheckAlbum.Size = New System.Drawing.Size(46, 20)
        Me.ButtonCheckAlbum.TabIndex = 21
        Me.ButtonCheckAlbum.Text = "チェック"
        Me.ButtonCheckAlbum.UseVisualStyleBackColor = True
        '
        'LinkLabelCommu
        '
        Me.LinkLabelCommu.AutoSize = True
        Me.LinkLabelCommu.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LinkLabelCommu.Location = New System.Drawing.Point(16, 487)
        Me.LinkLabelCommu.Name = "LinkLabelCommu"
        Me.LinkLabelCommu.Size = New System.Drawing.Size(80, 18)
        Me.LinkLabelCommu.TabIndex = 28
        Me.LinkLabelCommu.TabStop = True
        Me.LinkLabelCommu.Text = "コミュニティ"
        '
        'Panel3
        '
        Me.Panel3.BackgroundImage = CType(resources.GetObject("Panel3.BackgroundImage"), System.Drawing.Image)
        Me.Panel3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel3.Location = New System.Drawing.Point(404, 289)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(60, 224)
        Me.Panel3.TabIndex = 71
        '
        'ButtonScoreView
        '
        Me.ButtonScoreView.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonScoreView.Location = New System.Drawing.Point(474, 453)
        Me.ButtonScoreView.Name = "ButtonScoreView"
        Me.ButtonScoreView.Size = New System.Drawing.Size(78, 45)
        Me.ButtonScoreView.TabIndex = 35
        Me.ButtonScoreView.Text = "すこビュー"
        Me.ButtonScoreView.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BackgroundImage = CType(resources.GetObject("Panel4.BackgroundImage"), System.Drawing.Image)
        Me.Panel4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel4.Location = New System.Drawing.Point(474, 432)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(156, 15)
        Me.Panel4.TabIndex = 73
        '
        'Panel5
        '
        Me.Panel5.BackgroundImage = CType(resources.GetObject("Panel5.BackgroundImage"), System.Drawing.Image)
        Me.Panel5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel5.Location = New System.Drawing.Point(45, 250)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(172, 38)
        Me.Panel5.TabIndex = 74
        '
        'ComboBox_start_year
        '
        Me.ComboBox_start_year.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_start_year.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox_start_year.FormattingEnabled = True
        Me.ComboBox_start_year.Items.AddRange(New Object() {"2007", "2008", "2009", "2010", "2011", "2012", "2013", "2014"})
        Me.ComboBox_start_year.Location = New System.Drawing.Point(148, 300)
        Me.ComboBox_start_year.Name = "ComboBox_start_year"
        Me.ComboBox_start_year.Size = New System.Drawing.Size(59, 21)
        Me.ComboBox_start_year.TabIndex = 12
        '
        'Label_start_year
        '
        Me.Label_start_year.AutoSize = True
        Me.Label_start_year.Location = New System.Drawing.Point(207, 304)
        Me.Label_start_year.Name = "Label_start_year"
        Me.Label_start_year.Size = New System.Drawing.Size(17, 12)
        Me.Label_start_year.TabIndex = 6
        Me.Label_start_year.Text = "年"
        '
        'ComboBox_start_month
        '
        Me.ComboBox_start_month.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_start_month.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox_start_month.FormattingEnabled = True
        Me.ComboBox_start_month.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.ComboBox_start_month.Location = New System.Drawing.Point(235, 300)
        Me.ComboBox_start_month.Name = "ComboBox_start_month"
        Me.ComboBox_start_month.Size = New System.Drawing.Size(41, 21)
        Me.ComboBox_start_month.TabIndex = 13
        '
        'Label_start_month
        '
        Me.Label_start_month.AutoSize = True
        Me.Label_start_month.Location = New System.Drawing.Point(283, 304)
        Me.Label_start_month.Name = "Label_start_month"
        Me.Label_start_month.Size = New System.Drawing.Size(35, 12)
        Me.Label_start_month.TabIndex = 7
        Me.Label_start_month.Text = "月から"
        '
        'ButtonDLDiary
        '
        Me.ButtonDLDiary.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonDLDiary.Location = New System.Drawing.Point(322, 289)
        Me.ButtonDLDiary.Name = "ButtonDLDiary"
        Me.ButtonDLDiary.Size = New System.Drawing.Size(63, 40)
        Me.ButtonDLDiary.TabIndex = 14
        Me.ButtonDLDiary.Text = "DL"
        Me.ButtonDLDiary.UseVisualStyleBackColor = True
        '
        'LinkLabelDiary
        '
        Me.LinkLabelDiary.AutoSize = True
        Me.LinkLabelDiary.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LinkLabelDiary.Location = New System.Drawing.Point(17, 299)
        Me.LinkLabelDiary.Name = "LinkLabelDiary"
        Me.LinkLabelDiary.Size = New System.Drawing.Size(46, 18)
        Me.LinkLabelDiary.TabIndex = 10
        Me.LinkLabelDiary.TabStop = True
        Me.LinkLabelDiary.Text = "日記"
        '
        'ButtonCheckDiary
        '
        Me.ButtonCheckDiary.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCheckDiary.Location = New System.Drawing.Point(74, 300)
        Me.ButtonCheckDiary.Name = "ButtonCheckDiary"
        Me.ButtonCheckDiary.Size = New System.Drawing.Size(57, 20)
        Me.ButtonCheckDiary.TabIndex = 11
        Me.ButtonCheckDiary.Text = "チェック"
        Me.ButtonCheckDiary.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel2.Location = New System.Drawing.Point(400, 27)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(230, 83)
        Me.Panel2.TabIndex = 75
        '
        'ButtonExport
        '
        Me.ButtonExport.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonExport.Location = New System.Drawing.Point(558, 453)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(72, 45)
        Me.ButtonExport.TabIndex = 37
        Me.ButtonExport.Text = "エクスポート"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'ComboBoxAlbums
        '
        Me.ComboBoxAlbums.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAlbums.FormattingEnabled = True
        Me.ComboBoxAlbums.Location = New System.Drawing.Point(147, 397)
        Me.ComboBoxAlbums.Name = "ComboBoxAlbums"
        Me.ComboBoxAlbums.Size = New System.Drawing.Size(130, 20)
        Me.ComboBoxAlbums.TabIndex = 22
        '
        'LinkLabelRebuild
        '
        Me.LinkLabelRebuild.AutoSize = True
        Me.LinkLabelRebuild.Location = New System.Drawing.Point(613, 416)
        Me.LinkLabelRebuild.Name = "LinkLabelRebuild"
        Me.LinkLabelRebuild.Size = New System.Drawing.Size(18, 12)
        Me.LinkLabelRebuild.TabIndex = 32
        Me.LinkLabelRebuild.TabStop = True
        Me.LinkLabelRebuild.Text = "[?]"
        '
        'LinkLabelScoreView
        '
        Me.LinkLabelScoreView.AutoSize = True
        Me.LinkLabelScoreView.Location = New System.Drawing.Point(534, 501)
        Me.LinkLabelScoreView.Name = "LinkLabelScoreView"
        Me.LinkLabelScoreView.Size = New System.Drawing.Size(18, 12)
        Me.LinkLabelScoreView.TabIndex = 34
        Me.LinkLabelScoreView.TabStop = True
        Me.LinkLabelScoreView.Text = "[?]"
        '
        'LinkLabelExport
        '
        Me.LinkLabelExport.AutoSize = True
        Me.LinkLabelExport.Location = New System.Drawing.Point(612, 501)
        Me.LinkLabelExport.Name = "LinkLabelExport"
        Me.LinkLabelExport.Size = New System.Drawing.Size(18, 12)
        Me.LinkLabelExport.TabIndex = 36
        Me.LinkLabelExport.TabStop = True
        Me.LinkLabelExport.Text = "[?]"
        '
        'CheckDelPass
        '
        Me.CheckDelPass.AutoSize = True
        Me.CheckDelPass.Checked = True
        Me.CheckDelPass.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckDelPass.Font = New System.Drawing.Font("MS UI Gothic", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckDelPass.Location = New System.Drawing.Point(474, 550)
        Me.CheckDelPass.Name = "CheckDelPass"
        Me.CheckDelPass.Size = New System.Drawing.Size(124, 15)
        Me.CheckDelPass.TabIndex = 39
        Me.CheckDelPass.Text = "パスワードを消して終了"
        Me.CheckDelPass.UseVisualStyleBackColor = True
        '
        'LinkLabelDelPass
        '
        Me.LinkLabelDelPass.AutoSize = True
        Me.LinkLabelDelPass.Location = New System.Drawing.Point(612, 550)
        Me.LinkLabelDelPass.Name = "LinkLabelDelPass"
        Me.LinkLabelDelPass.Size = New System.Drawing.Size(18, 12)
        Me.LinkLabelDelPass.TabIndex = 38
        Me.LinkLabelDelPass.TabStop = True
        Me.LinkLabelDelPass.Text = "[?]"
        '
        'MenuStrip
        '
        Me.MenuStrip.BackColor = System.Drawing.Color.Honeydew
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemHelp, Me.ToolStripMenuItemDev})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(643, 26)
        Me.MenuStrip.TabIndex = 100
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'ToolStripMenuItemHelp
        '
        Me.ToolStripMenuItemHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAbout})
        Me.ToolStripMenuItemHelp.Name = "ToolStripMenuItemHelp"
        Me.ToolStripMenuItemHelp.Size = New System.Drawing.Size(75, 22)
        Me.ToolStripMenuItemHelp.Text = "ヘルプ(&H)"
        '
        'ToolStripMenuItemAbout
        '
        Me.ToolStripMenuItemAbout.Name = "ToolStripMenuItemAbout"
        Me.ToolStripMenuItemAbout.Size = New System.Drawing.Size(181, 22)
        Me.ToolStripMenuItemAbout.Text = "ellenixPAについて(&A)"
        '
        'ToolStripMenuItemDev
        '
        Me.ToolStripMenuItemDev.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemUT, Me.ToolStripMenuItemLicense, Me.ToolStripMenuItem開発中UIの表示, Me.MT作成ToolStripMenuItem, Me.WebBrowserToolStripMenuItem})
        Me.ToolStripMenuItemDev.Name = "ToolStripMenuItemDev"
        Me.ToolStripMenuItemDev.Size = New System.Drawing.Size(104, 22)
        Me.ToolStripMenuItemDev.Text = "開発者メニュー"
        '
        'ToolStripMenuItemUT
        '
        Me.ToolStripMenuItemUT.Name = "ToolStripMenuItemUT"
        Me.ToolStripMenuItemUT.Size = New System.Drawing.Size(162, 22)
        Me.ToolStripMenuItemUT.Text = "単体テスト"
        '
        'ToolStripMenuItemLicense
        '
        Me.ToolStripMenuItemLicense.Name = "ToolStripMenuItemLicense"
        Me.ToolStripMenuItemLicense.Size = New System.Drawing.Size(162, 22)
        Me.ToolStripMenuItemLicense.Text = "ライセンス管理"
        '
        'ToolStripMenuItem開発中UIの表示
        '
        Me.ToolStripMenuItem開発中UIの表示.Name = "ToolStripMenuItem開発中UIの表示"
        Me.ToolStripMenuItem開発中UIの表示.Size = New System.Drawing.Size(162, 22)
        Me.ToolStripMenuItem開発中UIの表示.Text = "開発中UIの表示"
        '
        'MT作成ToolStripMenuItem
        '
        Me.MT作成ToolStripMenuItem.Name = "MT作成ToolStripMenuItem"
        Me.MT作成ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.MT作成ToolStripMenuItem.Text = "MT作成"
        '
        'WebBrowserToolStripMenuItem
        '
        Me.WebBrowserToolStripMenuItem.Name = "WebBrowserToolStripMenuItem"
        Me.WebBrowserToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.WebBrowserToolStripMenuItem.Text = "WebBrowser"
        '
        'PanelDev1
        '
        Me.PanelDev1.BackColor = System.Drawing.Color.DarkOliveGreen
        Me.PanelDev1.Controls.Add(Me.ButtonLogin)
        Me.PanelDev1.Controls.Add(Me.CheckBoxDLDiaryOp1)
        Me.PanelDev1.Controls.Add(Me.Label1)
        Me.PanelDev1.Controls.Add(Me.ButtonDLDiary2)
        Me.PanelDev1.Controls.Add(Me.ComboBoxDLDiary2)
        Me.PanelDev1.Location = New System.Drawing.Point(235, 210)
        Me.PanelDev1.Name = "PanelDev1"
        Me.PanelDev1.Size = New System.Drawing.Size(229, 78)
        Me.PanelDev1.TabIndex = 101
        Me.PanelDev1.Visible = False
        '
        'ButtonLogin
        '
        Me.ButtonLogin.Location = New System.Drawing.Point(151, 1)
        Me.ButtonLogin.Name = "ButtonLogin"
        Me.ButtonLogin.Size = New System.Drawing.Size(75, 23)
        Me.ButtonLogin.TabIndex = 41
        Me.ButtonLogin.Text = "ログイン"
        Me.ButtonLogin.UseVisualStyleBackColor = True
        '
        'CheckBoxDLDiaryOp1
        '
        Me.CheckBoxDLDiaryOp1.AutoSize = True
        Me.CheckBoxDLDiaryOp1.Checked = True
        Me.CheckBoxDLDiaryOp1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDLDiaryOp1.Font = New System.Drawing.Font("MS UI Gothic", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxDLDiaryOp1.Location = New System.Drawing.Point(3, 55)
        Me.CheckBoxDLDiaryOp1.Name = "CheckBoxDLDiaryOp1"
        Me.CheckBoxDLDiaryOp1.Size = New System.Drawing.Size(129, 15)
        Me.CheckBoxDLDiaryOp1.TabIndex = 40
        Me.CheckBoxDLDiaryOp1.Text = "ﾀﾞｳﾝﾛｰﾄﾞ済みも再取得"
        Me.CheckBoxDLDiaryOp1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(203, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "から"
        '
        'ButtonDLDiary2
        '
        Me.ButtonDLDiary2.Location = New System.Drawing.Point(151, 50)
        Me.ButtonDLDiary2.Name = "ButtonDLDiary2"
        Me.ButtonDLDiary2.Size = New System.Drawing.Size(75, 23)
        Me.ButtonDLDiary2.TabIndex = 1
        Me.ButtonDLDiary2.Text = "ﾀﾞｳﾝﾛｰﾄﾞ"
        Me.ButtonDLDiary2.UseVisualStyleBackColor = True
        '
        'ComboBoxDLDiary2
        '
        Me.ComboBoxDLDiary2.FormattingEnabled = True
        Me.ComboBoxDLDiary2.Location = New System.Drawing.Point(3, 24)
        Me.ComboBoxDLDiary2.Name = "ComboBoxDLDiary2"
        Me.ComboBoxDLDiary2.Size = New System.Drawing.Size(194, 20)
        Me.ComboBoxDLDiary2.TabIndex = 0
        '
        'PAForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Honeydew
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(643, 583)
        Me.Controls.Add(Me.PanelDev1)
        Me.Controls.Add(Me.LinkLabelDelPass)
        Me.Controls.Add(Me.CheckDelPass)
        Me.Controls.Add(Me.LinkLabelExport)
        Me.Controls.Add(Me.LinkLabelScoreView)
        Me.Controls.Add(Me.LinkLabelRebuild)
        Me.Controls.Add(Me.ComboBoxAlbums)
        Me.Controls.Add(Me.ButtonExport)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ButtonCheckDiary)
        Me.Controls.Add(Me.LinkLabelDiary)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Label_start_year)
        Me.Controls.Add(Me.ComboBox_start_month)
        Me.Controls.Add(Me.ComboBox_start_year)
        Me.Controls.Add(Me.Label_start_month)
        Me.Controls.Add(Me.ButtonDLDiary)
        Me.Controls.Add(Me.ButtonScoreView)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.LinkLabelCommu)
        Me.Controls.Add(Me.ButtonCheckAlbum)
        Me.Controls.Add(Me.LinkLabelAlbum)
        Me.Controls.Add(Me.ButtonCheckMsg)
        Me.Controls.Add(Me.LinkLabelMessage)
        Me.Controls.Add(Me.LinkLabelMember)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ButtonCheckMember)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxMessage)
        Me.Controls.Add(Me.LabelMemberId)
        Me.Controls.Add(Me.ButtonAddSNS)
        Me.Controls.Add(Me.ComboBoxSns)
        Me.Controls.Add(Me.ComboBoxFriends)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ComboBoxStartMsgMonth)
        Me.Controls.Add(Me.ComboBoxStartMsgYear)
        Me.Controls.Add(Me.ButtonDLMember)
        Me.Controls.Add(Me.ButtonDLAlbum)
        Me.Controls.Add(Me.ButtonDLMsg)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxTopicId)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LabelCommuName)
        Me.Controls.Add(Me.TextBoxCommuId)
        Me.Controls.Add(Me.ButtonDLCommu)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.ButtonRebuild)
        Me.Controls.Add(Me.Button_End)
        Me.Controls.Add(Me.TextBoxPassword)
        Me.Controls.Add(Me.Label_password)
        Me.Controls.Add(Me.TextBoxUserName)
        Me.Controls.Add(Me.LabelUserName)
        Me.Controls.Add(Me.LabelSns)
        Me.Controls.Add(Me.TextBoxMemberId)
        Me.Controls.Add(Me.MenuStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "PAForm"
        Me.Text = "drasaRel 7.3.6"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelTrialInfo.ResumeLayout(False)
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.PanelDev1.ResumeLayout(False)
        Me.PanelDev1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxMemberId As System.Windows.Forms.TextBox
    Friend WithEvents LabelSns As System.Windows.Forms.Label
    Friend WithEvents LabelUserName As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label_password As System.Windows.Forms.Label
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents Button_End As System.Windows.Forms.Button
    Friend WithEvents ButtonRebuild As System.Windows.Forms.Button
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ButtonDLCommu As System.Windows.Forms.Button
    Friend WithEvents TextBoxCommuId As System.Windows.Forms.TextBox
    Friend WithEvents LabelCommuName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTopicId As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ButtonDLMsg As System.Windows.Forms.Button
    Friend WithEvents ButtonDLAlbum As System.Windows.Forms.Button
    Friend WithEvents ButtonDLMember As System.Windows.Forms.Button
    Friend WithEvents ComboBoxStartMsgYear As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxStartMsgMonth As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxFriends As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxLicensekey As System.Windows.Forms.TextBox
    Friend WithEvents LabelYourKey As System.Windows.Forms.Label
    Friend WithEvents LabelLicenseType As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSns As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonAddSNS As System.Windows.Forms.Button
    Friend WithEvents ButtonInputLicense As System.Windows.Forms.Button
    Friend WithEvents LabelMemberId As System.Windows.Forms.Label
    Friend WithEvents TextBoxMessage As System.Windows.Forms.TextBox
    Friend WithEvents LabelRemainderDiaryDesc As System.Windows.Forms.Label
    Friend WithEvents LabelRemainderDiaryCount As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonCheckMember As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LinkLabelMember As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelMessage As System.Windows.Forms.LinkLabel
    Friend WithEvents ButtonCheckMsg As System.Windows.Forms.Button
    Friend WithEvents LinkLabelAlbum As System.Windows.Forms.LinkLabel
    Friend WithEvents ButtonCheckAlbum As System.Windows.Forms.Button
    Friend WithEvents LinkLabelCommu As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ButtonScoreView As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ComboBox_start_year As System.Windows.Forms.ComboBox
    Friend WithEvents Label_start_year As System.Windows.Forms.Label
    Friend WithEvents ComboBox_start_month As System.Windows.Forms.ComboBox
    Friend WithEvents Label_start_month As System.Windows.Forms.Label
    Friend WithEvents ButtonDLDiary As System.Windows.Forms.Button
    Friend WithEvents LinkLabelDiary As System.Windows.Forms.LinkLabel
    Friend WithEvents ButtonCheckDiary As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ButtonExport As System.Windows.Forms.Button
    Friend WithEvents ComboBoxAlbums As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabelRebuild As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelScoreView As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelExport As System.Windows.Forms.LinkLabel
    Friend WithEvents CheckDelPass As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabelDelPass As System.Windows.Forms.LinkLabel
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItemDev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemUT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemLicense As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelTrialInfo As System.Windows.Forms.Panel
    Friend WithEvents LabelRemainderRequestCount As System.Windows.Forms.Label
    Friend WithEvents LabelRemainderRequestDesc As System.Windows.Forms.Label
    Friend WithEvents PanelDev1 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxDLDiaryOp1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonDLDiary2 As System.Windows.Forms.Button
    Friend WithEvents ComboBoxDLDiary2 As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripMenuItem開発中UIの表示 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonLogin As System.Windows.Forms.Button
    Friend WithEvents MT作成ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebBrowserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
