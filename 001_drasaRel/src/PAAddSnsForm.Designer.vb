<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PAAddSnsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PAAddSnsForm))
        Me.LabelSnsId = New System.Windows.Forms.Label()
        Me.LabelSnsUrl = New System.Windows.Forms.Label()
        Me.TextBoxSnsId = New System.Windows.Forms.TextBox()
        Me.TextBoxSnsUrl = New System.Windows.Forms.TextBox()
        Me.ButtonAdd = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelSnsId
        '
        Me.LabelSnsId.AutoSize = True
        Me.LabelSnsId.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSnsId.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelSnsId.Location = New System.Drawing.Point(12, 23)
        Me.LabelSnsId.Name = "LabelSnsId"
        Me.LabelSnsId.Size = New System.Drawing.Size(67, 12)
        Me.LabelSnsId.TabIndex = 0
        Me.LabelSnsId.Text = "SNS ID (ﾒﾓ)"
        '
        'LabelSnsUrl
        '
        Me.LabelSnsUrl.AutoSize = True
        Me.LabelSnsUrl.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSnsUrl.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelSnsUrl.Location = New System.Drawing.Point(51, 48)
        Me.LabelSnsUrl.Name = "LabelSnsUrl"
        Me.LabelSnsUrl.Size = New System.Drawing.Size(27, 12)
        Me.LabelSnsUrl.TabIndex = 1
        Me.LabelSnsUrl.Text = "URL"
        '
        'TextBoxSnsId
        '
        Me.TextBoxSnsId.Location = New System.Drawing.Point(84, 20)
        Me.TextBoxSnsId.Name = "TextBoxSnsId"
        Me.TextBoxSnsId.Size = New System.Drawing.Size(153, 19)
        Me.TextBoxSnsId.TabIndex = 2
        '
        'TextBoxSnsUrl
        '
        Me.TextBoxSnsUrl.Location = New System.Drawing.Point(84, 45)
        Me.TextBoxSnsUrl.Name = "TextBoxSnsUrl"
        Me.TextBoxSnsUrl.Size = New System.Drawing.Size(153, 19)
        Me.TextBoxSnsUrl.TabIndex = 3
        Me.TextBoxSnsUrl.Text = "http://"
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Location = New System.Drawing.Point(84, 74)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(71, 24)
        Me.ButtonAdd.TabIndex = 4
        Me.ButtonAdd.Text = "登録"
        Me.ButtonAdd.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(166, 74)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(71, 24)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'PAAddSnsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 122)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.TextBoxSnsUrl)
        Me.Controls.Add(Me.TextBoxSnsId)
        Me.Controls.Add(Me.LabelSnsUrl)
        Me.Controls.Add(Me.LabelSnsId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PAAddSnsForm"
        Me.Text = "登録してください"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelSnsId As System.Windows.Forms.Label
    Friend WithEvents LabelSnsUrl As System.Windows.Forms.Label
    Friend WithEvents TextBoxSnsId As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSnsUrl As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
