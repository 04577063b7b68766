<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PAScoreViewForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PAScoreViewForm))
        Me.ButtonCalcScore = New System.Windows.Forms.Button()
        Me.LabelCountDiary = New System.Windows.Forms.Label()
        Me.LabelCountMsg = New System.Windows.Forms.Label()
        Me.LabelCountMember = New System.Windows.Forms.Label()
        Me.LabelCountMyIntro = New System.Windows.Forms.Label()
        Me.LabelTotalScore = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelCountAlbum = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.LabelAlbumDesc = New System.Windows.Forms.Label()
        Me.LabelMemberDesc = New System.Windows.Forms.Label()
        Me.LabelMsgDesc = New System.Windows.Forms.Label()
        Me.LabelDiaryDesc = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ButtonCalcScore
        '
        Me.ButtonCalcScore.Location = New System.Drawing.Point(12, 12)
        Me.ButtonCalcScore.Name = "ButtonCalcScore"
        Me.ButtonCalcScore.Size = New System.Drawing.Size(117, 23)
        Me.ButtonCalcScore.TabIndex = 0
        Me.ButtonCalcScore.Text = "スコアけいさん"
        Me.ButtonCalcScore.UseVisualStyleBackColor = True
        '
        'LabelCountDiary
        '
        Me.LabelCountDiary.AutoSize = True
        Me.LabelCountDiary.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCountDiary.Location = New System.Drawing.Point(139, 50)
        Me.LabelCountDiary.Name = "LabelCountDiary"
        Me.LabelCountDiary.Size = New System.Drawing.Size(68, 15)
        Me.LabelCountDiary.TabIndex = 1
        Me.LabelCountDiary.Text = "<未計算>"
        '
        'LabelCountMsg
        '
        Me.LabelCountMsg.AutoSize = True
        Me.LabelCountMsg.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCountMsg.Location = New System.Drawing.Point(139, 80)
        Me.LabelCountMsg.Name = "LabelCountMsg"
        Me.LabelCountMsg.Size = New System.Drawing.Size(68, 15)
        Me.LabelCountMsg.TabIndex = 2
        Me.LabelCountMsg.Text = "<未計算>"
        '
        'LabelCountMember
        '
        Me.LabelCountMember.AutoSize = True
        Me.LabelCountMember.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCountMember.Location = New System.Drawing.Point(139, 140)
        Me.LabelCountMember.Name = "LabelCountMember"
        Me.LabelCountMember.Size = New System.Drawing.Size(68, 15)
        Me.LabelCountMember.TabIndex = 3
        Me.LabelCountMember.Text = "<未計算>"
        '
        'LabelCountMyIntro
        '
        Me.LabelCountMyIntro.AutoSize = True
        Me.LabelCountMyIntro.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCountMyIntro.Location = New System.Drawing.Point(139, 170)
        Me.LabelCountMyIntro.Name = "LabelCountMyIntro"
        Me.LabelCountMyIntro.Size = New System.Drawing.Size(68, 15)
        Me.LabelCountMyIntro.TabIndex = 4
        Me.LabelCountMyIntro.Text = "<未計算>"
        '
        'LabelTotalScore
        '
        Me.LabelTotalScore.AutoSize = True
        Me.LabelTotalScore.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTotalScore.Location = New System.Drawing.Point(139, 200)
        Me.LabelTotalScore.Name = "LabelTotalScore"
        Me.LabelTotalScore.Size = New System.Drawing.Size(73, 15)
        Me.LabelTotalScore.TabIndex = 5
        Me.LabelTotalScore.Text = "<未計算>"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "日記数"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(20, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 15)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "メッセージ数"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(20, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 15)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "フレンド数"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(20, 170)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 15)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "紹介文記入率"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(20, 110)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 15)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "アルバム写真数"
        '
        'LabelCountAlbum
        '
        Me.LabelCountAlbum.AutoSize = True
        Me.LabelCountAlbum.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCountAlbum.Location = New System.Drawing.Point(139, 110)
        Me.LabelCountAlbum.Name = "LabelCountAlbum"
        Me.LabelCountAlbum.Size = New System.Drawing.Size(68, 15)
        Me.LabelCountAlbum.TabIndex = 11
        Me.LabelCountAlbum.Text = "<未計算>"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(20, 200)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 15)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "合計スコア"
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(387, 200)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(117, 23)
        Me.ButtonClose.TabIndex = 13
        Me.ButtonClose.Text = "とじる"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'LabelAlbumDesc
        '
        Me.LabelAlbumDesc.AutoSize = True
        Me.LabelAlbumDesc.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelAlbumDesc.Location = New System.Drawing.Point(273, 110)
        Me.LabelAlbumDesc.Name = "LabelAlbumDesc"
        Me.LabelAlbumDesc.Size = New System.Drawing.Size(21, 20)
        Me.LabelAlbumDesc.TabIndex = 17
        Me.LabelAlbumDesc.Text = "..."
        '
        'LabelMemberDesc
        '
        Me.LabelMemberDesc.AutoSize = True
        Me.LabelMemberDesc.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelMemberDesc.Location = New System.Drawing.Point(273, 140)
        Me.LabelMemberDesc.Name = "LabelMemberDesc"
        Me.LabelMemberDesc.Size = New System.Drawing.Size(21, 20)
        Me.LabelMemberDesc.TabIndex = 16
        Me.LabelMemberDesc.Text = "..."
        '
        'LabelMsgDesc
        '
        Me.LabelMsgDesc.AutoSize = True
        Me.LabelMsgDesc.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelMsgDesc.Location = New System.Drawing.Point(273, 80)
        Me.LabelMsgDesc.Name = "LabelMsgDesc"
        Me.LabelMsgDesc.Size = New System.Drawing.Size(21, 20)
        Me.LabelMsgDesc.TabIndex = 15
        Me.LabelMsgDesc.Text = "..."
        '
        'LabelDiaryDesc
        '
        Me.LabelDiaryDesc.AutoSize = True
        Me.LabelDiaryDesc.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelDiaryDesc.Location = New System.Drawing.Point(273, 50)
        Me.LabelDiaryDesc.Name = "LabelDiaryDesc"
        Me.LabelDiaryDesc.Size = New System.Drawing.Size(21, 20)
        Me.LabelDiaryDesc.TabIndex = 14
        Me.LabelDiaryDesc.Text = "..."
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(156, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(147, 12)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "※ 再構成後のファイルで計算"
        '
        'PAScoreViewForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Honeydew
        Me.ClientSize = New System.Drawing.Size(516, 231)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.LabelAlbumDesc)
        Me.Controls.Add(Me.LabelMemberDesc)
        Me.Controls.Add(Me.LabelMsgDesc)
        Me.Controls.Add(Me.LabelDiaryDesc)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LabelCountAlbum)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelTotalScore)
        Me.Controls.Add(Me.LabelCountMyIntro)
        Me.Controls.Add(Me.LabelCountMember)
        Me.Controls.Add(Me.LabelCountMsg)
        Me.Controls.Add(Me.LabelCountDiary)
        Me.Controls.Add(Me.ButtonCalcScore)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PAScoreViewForm"
        Me.Text = "PAScoreView"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCalcScore As System.Windows.Forms.Button
    Friend WithEvents LabelCountDiary As System.Windows.Forms.Label
    Friend WithEvents LabelCountMsg As System.Windows.Forms.Label
    Friend WithEvents LabelCountMember As System.Windows.Forms.Label
    Friend WithEvents LabelCountMyIntro As System.Windows.Forms.Label
    Friend WithEvents LabelTotalScore As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LabelCountAlbum As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents LabelAlbumDesc As System.Windows.Forms.Label
    Friend WithEvents LabelMemberDesc As System.Windows.Forms.Label
    Friend WithEvents LabelMsgDesc As System.Windows.Forms.Label
    Friend WithEvents LabelDiaryDesc As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
