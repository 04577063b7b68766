<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PAMkMtForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PAMkMtForm))
        Me.TBX_title = New System.Windows.Forms.TextBox()
        Me.TBX_contents = New System.Windows.Forms.TextBox()
        Me.TXB_out = New System.Windows.Forms.TextBox()
        Me.TBX_meta = New System.Windows.Forms.TextBox()
        Me.TBX_yyyy_MM_dd = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TBX_tags = New System.Windows.Forms.TextBox()
        Me.Buttonクリア = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TBX_title
        '
        Me.TBX_title.Location = New System.Drawing.Point(24, 32)
        Me.TBX_title.Name = "TBX_title"
        Me.TBX_title.Size = New System.Drawing.Size(400, 19)
        Me.TBX_title.TabIndex = 0
        '
        'TBX_contents
        '
        Me.TBX_contents.Location = New System.Drawing.Point(24, 82)
        Me.TBX_contents.Multiline = True
        Me.TBX_contents.Name = "TBX_contents"
        Me.TBX_contents.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TBX_contents.Size = New System.Drawing.Size(400, 183)
        Me.TBX_contents.TabIndex = 3
        '
        'TXB_out
        '
        Me.TXB_out.Location = New System.Drawing.Point(430, 32)
        Me.TXB_out.Multiline = True
        Me.TXB_out.Name = "TXB_out"
        Me.TXB_out.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXB_out.Size = New System.Drawing.Size(343, 422)
        Me.TXB_out.TabIndex = 4
        '
        'TBX_meta
        '
        Me.TBX_meta.Location = New System.Drawing.Point(24, 271)
        Me.TBX_meta.Multiline = True
        Me.TBX_meta.Name = "TBX_meta"
        Me.TBX_meta.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TBX_meta.Size = New System.Drawing.Size(400, 183)
        Me.TBX_meta.TabIndex = 5
        Me.TBX_meta.Text = resources.GetString("TBX_meta.Text")
        '
        'TBX_yyyy_MM_dd
        '
        Me.TBX_yyyy_MM_dd.Location = New System.Drawing.Point(24, 57)
        Me.TBX_yyyy_MM_dd.Name = "TBX_yyyy_MM_dd"
        Me.TBX_yyyy_MM_dd.Size = New System.Drawing.Size(200, 19)
        Me.TBX_yyyy_MM_dd.TabIndex = 6
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(24, 460)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(134, 26)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "作成"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TBX_tags
        '
        Me.TBX_tags.Location = New System.Drawing.Point(230, 57)
        Me.TBX_tags.Name = "TBX_tags"
        Me.TBX_tags.Size = New System.Drawing.Size(194, 19)
        Me.TBX_tags.TabIndex = 8
        '
        'Buttonクリア
        '
        Me.Buttonクリア.Location = New System.Drawing.Point(164, 460)
        Me.Buttonクリア.Name = "Buttonクリア"
        Me.Buttonクリア.Size = New System.Drawing.Size(134, 26)
        Me.Buttonクリア.TabIndex = 9
        Me.Buttonクリア.Text = "クリア"
        Me.Buttonクリア.UseVisualStyleBackColor = True
        '
        'PAMkMtForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(796, 546)
        Me.Controls.Add(Me.Buttonクリア)
        Me.Controls.Add(Me.TBX_tags)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TBX_yyyy_MM_dd)
        Me.Controls.Add(Me.TBX_meta)
        Me.Controls.Add(Me.TXB_out)
        Me.Controls.Add(Me.TBX_contents)
        Me.Controls.Add(Me.TBX_title)
        Me.Name = "PAMkMtForm"
        Me.Text = "PAMkMt"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TBX_title As System.Windows.Forms.TextBox
    Friend WithEvents TBX_contents As System.Windows.Forms.TextBox
    Friend WithEvents TXB_out As System.Windows.Forms.TextBox
    Friend WithEvents TBX_meta As System.Windows.Forms.TextBox
    Friend WithEvents TBX_yyyy_MM_dd As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TBX_tags As System.Windows.Forms.TextBox
    Friend WithEvents Buttonクリア As System.Windows.Forms.Button
End Class
