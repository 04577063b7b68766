<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PAInputForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PAInputForm))
        Me.maintext = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Buttonクリア = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'maintext
        '
        Me.maintext.Location = New System.Drawing.Point(24, 12)
        Me.maintext.Multiline = True
        Me.maintext.Name = "maintext"
        Me.maintext.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.maintext.Size = New System.Drawing.Size(742, 442)
        Me.maintext.TabIndex = 5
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
        'Buttonクリア
        '
        Me.Buttonクリア.Location = New System.Drawing.Point(164, 460)
        Me.Buttonクリア.Name = "Buttonクリア"
        Me.Buttonクリア.Size = New System.Drawing.Size(134, 26)
        Me.Buttonクリア.TabIndex = 9
        Me.Buttonクリア.Text = "クリア"
        Me.Buttonクリア.UseVisualStyleBackColor = True
        '
        'PAInputForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(796, 546)
        Me.Controls.Add(Me.Buttonクリア)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.maintext)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PAInputForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents maintext As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Buttonクリア As Button
End Class
