<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PALicenseForm
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PALicenseForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxUserName = New System.Windows.Forms.TextBox()
        Me.TextBoxSnsUrl = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBoxLisenceKey = New System.Windows.Forms.TextBox()
        Me.TextBoxLisenceKey4 = New System.Windows.Forms.TextBox()
        Me.TextBoxLisenceKeySNS = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ライセンス発行"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "ユーザ名"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "SNSUrl"
        '
        'TextBoxUserName
        '
        Me.TextBoxUserName.Location = New System.Drawing.Point(87, 30)
        Me.TextBoxUserName.Name = "TextBoxUserName"
        Me.TextBoxUserName.Size = New System.Drawing.Size(100, 19)
        Me.TextBoxUserName.TabIndex = 3
        '
        'TextBoxSnsUrl
        '
        Me.TextBoxSnsUrl.Location = New System.Drawing.Point(87, 79)
        Me.TextBoxSnsUrl.Name = "TextBoxSnsUrl"
        Me.TextBoxSnsUrl.Size = New System.Drawing.Size(100, 19)
        Me.TextBoxSnsUrl.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(152, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "変換"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBoxLisenceKey
        '
        Me.TextBoxLisenceKey.Location = New System.Drawing.Point(193, 30)
        Me.TextBoxLisenceKey.Name = "TextBoxLisenceKey"
        Me.TextBoxLisenceKey.Size = New System.Drawing.Size(83, 19)
        Me.TextBoxLisenceKey.TabIndex = 6
        '
        'TextBoxLisenceKey4
        '
        Me.TextBoxLisenceKey4.Location = New System.Drawing.Point(193, 55)
        Me.TextBoxLisenceKey4.Name = "TextBoxLisenceKey4"
        Me.TextBoxLisenceKey4.Size = New System.Drawing.Size(83, 19)
        Me.TextBoxLisenceKey4.TabIndex = 7
        '
        'TextBoxLisenceKeySNS
        '
        Me.TextBoxLisenceKeySNS.Location = New System.Drawing.Point(193, 79)
        Me.TextBoxLisenceKeySNS.Name = "TextBoxLisenceKeySNS"
        Me.TextBoxLisenceKeySNS.Size = New System.Drawing.Size(83, 19)
        Me.TextBoxLisenceKeySNS.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(282, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 12)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "先頭4桁で計算"
        '
        'PALicenseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(381, 116)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxLisenceKeySNS)
        Me.Controls.Add(Me.TextBoxLisenceKey4)
        Me.Controls.Add(Me.TextBoxLisenceKey)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBoxSnsUrl)
        Me.Controls.Add(Me.TextBoxUserName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PALicenseForm"
        Me.Text = "PADebugForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSnsUrl As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLisenceKey As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLisenceKey4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLisenceKeySNS As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
