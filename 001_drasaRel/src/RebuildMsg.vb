' Rebuilds message pages from the saved msg_*.html files in the message work folder. A first pass
' parses each page into a PneMessage: direction, counterpart id and name, date parts, title, body,
' previous and next ids, and attached image ids. The list is then sorted. A second pass fills a
' copy of the shared TPL_MSG for each message, adds a sidebar list that is built once from the
' sorted list, and writes each page back. Any format mismatch throws during parsing, before any
' file is written.
Imports System.IO
Imports System.Text
Imports zenviTor.NSUtils
Imports zenviTor

Public Class RebuildMsg : Inherits PAAction

	''' <summary>
	''' Loaded once when the class is first used; each message works on its own copy via Replace.
	''' </summary>
	Private Shared TPL_MSG As String = PAUtils.ReadResource("tpl_msg.txt")
	''' <summary>
	''' {[接頭]} gets a direction mark plus a running number, and {[アンカー]} gets the shortened title.
	''' </summary>
	Private Shared TPL_MSG_LIST As String = "{[接頭]} <a href=""{[ファイル名]}"">{[アンカー]}</a><br />"

	Public Shared Function getActionId() As String
		Return GetType(RebuildMsg).FullName
	End Function

	Public Overrides Function MustSettings() As Boolean
		Return True
	End Function

	Public Overrides Function getActionDesc() As String
		Return "メッセージ再構成"
	End Function

	Public Overrides Sub executeMain(ByRef form As PAForm)
		If Not Directory.Exists(PACfg.PathMsgWork()) Then
			AddInfoMessage("再構成するメッセージがありませんでした。")
			Return
		End If

		' 一覧を取得します
		Dim list As String() = Directory.GetFiles(PACfg.PathMsgWork())
		Dim cnt As Integer = 0
		form.ProgressBar.Minimum = 0
		' The maximum is every file in the folder, so skipped files still advance the bar.
		form.ProgressBar.Maximum = list.Count
		Dim listPneMessage As New List(Of PneMessage)

		' ファイルを１件ずつ処理します
		For Each filepath As String In list
			cnt = cnt + 1
			form.ProgressBar.Value = cnt
			Dim info As New FileInfo(filepath)

			' 全ての場合
			If info.Extension <> ".html" Then Continue For
			If info.Name.StartsWith("msg_") = False Then Continue For
			' msg_list_ files also start with msg_, so they must be excluded separately.
			If info.Name.StartsWith("msg_list_") = True Then Continue For

			form.DisplayMessage("仮保存したメッセージファイルの読み込み中：" & filepath)
			' msg_42.html gives id 42; Replace removes every occurrence of each part.
			Dim id As String = info.Name
			id = id.Replace(".html", "")
			id = id.Replace("msg_", "")

			Dim html As String = PAUtils.ReadTextPA(filepath)
			' A missing detail heading throws and aborts the run before any page is rewritten.
			If Not html.Contains(PACfg.GetExtensions("RebuildMsg.1", "<div class=""partsHeading""><h3>メッセージの詳細</h3></div>")) Then Throw New PAException("TYPE_INVALIDATE_FORMAT", "メッセージ " & info.Name)

			Dim pneMsg As New PneMessage
			listPneMessage.Add(pneMsg)
			Dim msg_center_html As String = PickoutMidWithoutEscape(html, PACfg.GetExtensions("RebuildMsg.2.1", "<div id=""Center"">"), PACfg.GetExtensions("RebuildMsg.2.2", "</div><!-- Center -->"))
			If msg_center_html = "" Then Throw New PAException("TYPE_INVALIDATE_FORMAT", "メッセージ内 msg_center_html")

			pneMsg.id = id

			' 受信メッセージ
			If IsMatchPattern(msg_center_html, PACfg.GetExtensions("RebuildMsg.3", "<th>差出人</th>")) Then
				pneMsg.type = 1
			ElseIf IsMatchPattern(msg_center_html, PACfg.GetExtensions("RebuildMsg.4", "<th>宛 先</th>")) Then
				pneMsg.type = 2
			Else
				pneMsg.type = 0
				Throw New Exception("想定外の分岐")
			End If

			Dim html_target_point As String
			' The counterpart link lies between the user header and the 日付 header.
			If pneMsg.type = 1 Then
				html_target_point = PickoutMidWithoutEscape(msg_center_html, PACfg.GetExtensions("RebuildMsg.5", "<th>差出人</th>"), PACfg.GetExtensions("RebuildMsg.6", "<th>日付</th>"))
			ElseIf pneMsg.type = 2 Then
				html_target_point = PickoutMidWithoutEscape(msg_center_html, PACfg.GetExtensions("RebuildMsg.7", "<th>宛 先</th>"), PACfg.GetExtensions("RebuildMsg.8", "<th>日付</th>"))
			Else
				html_target_point = PickoutMidWithoutEscape(msg_center_html, "</th>", "<th>日付</th>")
			End If
			Dim userIdName As List(Of String) = PAUtils.PickupUserIdName(html_target_point)
			' When no id and name are found, user_id and user_name keep their defaults.
			If Not userIdName Is Nothing Then
				pneMsg.user_id = userIdName(0)
				pneMsg.user_name = userIdName(1)
			End If

			' 日付
			' <td>2011年11月05日 05:19</td>
			pneMsg.yyyy = PickoutText(msg_center_html, PACfg.GetExtensions("RebuildMsg.9", "<td>([0-9]{4})年[0-9]{2}月[0-9]{2}日 [0-9]{2}:[0-9]{2}</td>"))
			' Each part has its own regex with one capture group; the sample above gives yyyy
			' 2011, mon 11, dd 05, hh 05, min 19.
			pneMsg.mon = PickoutText(msg_center_html, PACfg.GetExtensions("RebuildMsg.10", "<td>[0-9]{4}年([0-9]{2})月[0-9]{2}日 [0-9]{2}:[0-9]{2}</td>"))
			pneMsg.dd = PickoutText(msg_center_html, PACfg.GetExtensions("RebuildMsg.11", "<td>[0-9]{4}年[0-9]{2}月([0-9]{2})日 [0-9]{2}:[0-9]{2}</td>"))
			pneMsg.hh = PickoutText(msg_center_html, PACfg.GetExtensions("RebuildMsg.12", "<td>[0-9]{4}年[0-9]{2}月[0-9]{2}日 ([0-9]{2}):[0-9]{2}</td>"))
			pneMsg.min = PickoutText(msg_center_html, PACfg.GetExtensions("RebuildMsg.13", "<td>[0-9]{4}年[0-9]{2}月[0-9]{2}日 [0-9]{2}:([0-9]{2})</td>"))
			' The title pattern expects a line break between the th and td tags.
			pneMsg.title = PickoutText(msg_center_html, PACfg.GetExtensions("RebuildMsg.14", "<th>件名</th>\n<td>(.*?)</td>"))

			pneMsg.text = PickoutText(msg_center_html, PACfg.GetExtensions("RebuildMsg.15", "<p class=""text"">(.*?)</p>"))

			' 前メール、次メール
			Dim html_prevnext As String = PickoutText(msg_center_html, PACfg.GetExtensions("RebuildMsg.16", "<div class=""block prevNextLinkLine"">(.*?)</div>"))
			' When a prev or next link is absent, the extracted id stays empty.
			Dim pre_html As String = PickoutText(html_prevnext, PACfg.GetExtensions("RebuildMsg.17", "<p class=""prev"">(.*?)</p>"))
			Dim next_html As String = PickoutText(html_prevnext, PACfg.GetExtensions("RebuildMsg.18", "<p class=""next"">(.*?)</p>"))
			pneMsg.pre_id = PickoutText(pre_html, PACfg.GetExtensions("RebuildMsg.19", "message_id=([0-9]*?)&amp;"))
			pneMsg.next_id = PickoutText(next_html, PACfg.GetExtensions("RebuildMsg.20", "message_id=([0-9]*?)&amp;"))

			' 本文に貼付けられた画像一覧を取得
			pneMsg.img_ids = PAUtils.GetImgIdListFromPhotoUL(msg_center_html)
		Next

		' ソート処理
		listPneMessage.Sort(New PneMessage.Comparer())

		' Writing starts only after sorting, so sidebar numbering follows the sorted order.
		cnt = 0
		form.ProgressBar.Minimum = 0
		form.ProgressBar.Maximum = listPneMessage.Count
		' 再構成後のhtmlを書き出し
		Dim listMsgDiv As StringBuilder = Nothing

		For Each fm As PneMessage In listPneMessage
			cnt = cnt + 1
			form.ProgressBar.Value = cnt
			form.DisplayMessage("メッセージファイルの再構成＆書き出し中：" & fm.title)
			Dim tpl_msg As String = RebuildMsg.TPL_MSG
			tpl_msg = tpl_msg.Replace("{[SNS名]}", PACfg.SnsName())
			tpl_msg = tpl_msg.Replace("{[CSS_NAME]}", PACfg.CssName())
			tpl_msg = tpl_msg.Replace("{[ファイル名]}", fm.FileName_F())
			' メッセージ一覧、メッセージタイルによってListは書き替わってしまう。
			' なので一度準備したらそれを保持する
			If listMsgDiv Is Nothing Then
				listMsgDiv = New StringBuilder
				' サイドバーに列挙するリストを作成
				Dim cntMsg As Integer = 0
				' Numbering starts at 1 and runs over the whole sorted list, so every page shows
				' the same sidebar.
				For Each msg As PneMessage In listPneMessage
					cntMsg += 1
					Dim listMsgDivRow As String = TPL_MSG_LIST
					Dim msgTitle As String = msg.title
					' A title longer than 13 characters is cut to its first 12 plus "...", while a
					' title of exactly 13 characters stays whole.
					If msgTitle.Length > 13 Then
						msgTitle = msgTitle.Substring(0, 12) & "..."
					End If
					Dim prefix As String
					' Type 1 is marked 受 and any other type 送; for example, the third message, if
					' received, shows 受3.
					If msg.type = 1 Then
						prefix = "受"
					Else
						prefix = "送"
					End If
					listMsgDivRow = listMsgDivRow.Replace("{[接頭]}", prefix & CStr(cntMsg))
					listMsgDivRow = listMsgDivRow.Replace("{[ファイル名]}", msg.FileName_F())
					listMsgDivRow = listMsgDivRow.Replace("{[アンカー]}", msgTitle)
					listMsgDiv.Append(listMsgDivRow)
				Next
			End If
			tpl_msg = tpl_msg.Replace("{[メッセージ一覧]}", listMsgDiv.ToString)

			tpl_msg = tpl_msg.Replace("{[前メッセージファイル名]}", fm.PreUrl_F())
			tpl_msg = tpl_msg.Replace("{[次メッセージファイル名]}", fm.NextUrl_F())
			tpl_msg = tpl_msg.Replace("{[種別]}", fm.Type_F())
			' Only types 1 and 2 get here, because any other type throws during parsing.
			If fm.type = 1 Then
				tpl_msg = tpl_msg.Replace("{[ユーザ区分]}", "差出人")
			ElseIf fm.type = 2 Then
				tpl_msg = tpl_msg.Replace("{[ユーザ区分]}", "宛 先")
			End If
			tpl_msg = tpl_msg.Replace("{[ユーザ名]}", fm.user_name)
			tpl_msg = tpl_msg.Replace("{[ユーザID]}", fm.user_id)
			tpl_msg = tpl_msg.Replace("{[年]}", fm.yyyy)
			tpl_msg = tpl_msg.Replace("{[月]}", fm.mon)
			tpl_msg = tpl_msg.Replace("{[日]}", fm.dd)
			tpl_msg = tpl_msg.Replace("{[時]}", fm.hh)
			tpl_msg = tpl_msg.Replace("{[分]}", fm.min)
			tpl_msg = tpl_msg.Replace("{[件名]}", fm.title)
			Dim listImgList As New StringBuilder
			' Each attached image becomes a list item whose img tag is built with size argument
			' 120.
			For Each aImgID As String In fm.img_ids
				listImgList.Append("<li>" & PneImgAreaInfo.CreateImgTag(PACfg.PathMsgWork(), aImgID, 120) & "</li>")
			Next
			tpl_msg = tpl_msg.Replace("{[写真一覧]}", listImgList.ToString)
			tpl_msg = tpl_msg.Replace("{[本文]}", fm.text)
			' executeRebuild gets the path and content before WriteTextPA overwrites the page.
			PALocalFileManager.executeRebuild(PACfg.PathMsgWork() & fm.FileName_F(), tpl_msg)
			PAUtils.WriteTextPA(PACfg.PathMsgWork() & fm.FileName_F(), tpl_msg)
		Next
	End Sub

End Class
