Imports zenviTor

''' <summary>
'''  スコア表示をするフォームです
''' </summary>
Public Class PAScoreViewForm

    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' 大きさ変更はできない
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
    End Sub

    Private Sub ButtonCalcScore_Click(sender As Object, e As EventArgs) Handles ButtonCalcScore.Click

        ' 初期処理
        ' アクションオブジェクトの作成  
        Dim action_vo As New PAAction.PAInVo
        ' Owner is Nothing unless this form was shown with an owner.
        action_vo._paform = Owner
        action_vo._showFinPop = False
        action_vo._paScoreViewForm = Me

        ' 特定のアクションを行う
        Dim action As NSAction = Nothing
        ' リフレクションで動的にインスタンスを取得する
        Dim actionType As Type = Type.GetType(ScoreView.getActionId())
        ' Type.GetType returns Nothing for an unknown name, and a name outside this assembly and
        ' mscorlib must be assembly-qualified.
        If actionType Is Nothing Then
            Throw New Exception(ScoreView.getActionId() & "のインスタンス化に失敗")
        End If
        ' CreateInstance needs a public parameterless constructor on the action type.
        action = System.Activator.CreateInstance(actionType)

        ' voオブジェクトを抽象化された関数に渡す
        ' 出力オブジェクト(具象クラス)取得
        Dim out_vo As ScoreView.SVOutVo = DirectCast(NSActionControl.ActionInvoker(action, action_vo), ScoreView.SVOutVo)

        LabelCountDiary.Text = out_vo.count_diary
        LabelCountMsg.Text = out_vo.count_msg
        LabelCountAlbum.Text = out_vo.count_album
        LabelCountMember.Text = out_vo.count_member
        LabelCountMyIntro.Text = out_vo.count_my_intro
        LabelTotalScore.Text = out_vo.total_score
        LabelDiaryDesc.Text = out_vo.count_diary_desc
        LabelMsgDesc.Text = out_vo.count_msg_desc
        LabelAlbumDesc.Text = out_vo.count_album_desc
        LabelMemberDesc.Text = out_vo.count_member_desc

        ' ビーッという音でお知らせする
        Media.SystemSounds.Asterisk.Play()

    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        ' Closing ends ShowDialog and gives the owner back its input; a form shown with ShowDialog
        ' is hidden, not disposed, so this instance and the results on its labels stay.
        Me.Close()
    End Sub
End Class
