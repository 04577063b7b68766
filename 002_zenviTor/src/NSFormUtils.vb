''' <summary>
''' Swaps two controls: toCtrl takes fromCtrl's bounds and anchor only if fromCtrl is enabled and
''' visible, then toCtrl is shown and enabled while fromCtrl is hidden and disabled.
''' </summary>
Public Class NSFormUtils
    Public Shared Sub SwitchControl(ByRef fromCtrl As Control, ByRef toCtrl As Control)
        '両方とも座標と大きさが設定されている前提
        If fromCtrl.Enabled AndAlso fromCtrl.Visible Then
            'fromのプロパティをtoに設定する
            toCtrl.Left = fromCtrl.Left
            toCtrl.Top = fromCtrl.Top
            toCtrl.Width = fromCtrl.Width
            toCtrl.Height = fromCtrl.Height
            toCtrl.Anchor = fromCtrl.Anchor
        End If
        'メインの設定
        toCtrl.Visible = True
        fromCtrl.Visible = False
        toCtrl.Enabled = True
        fromCtrl.Enabled = False
    End Sub
End Class
