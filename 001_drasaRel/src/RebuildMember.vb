' Rebuilds member profile pages from the saved profile HTML in the member work folder. A first
' pass parses each m_prof_*.html and its matching m_intro_*.html into a PneMember. It keeps only
' the configured profile rows and collects the friend introductions. A second pass sorts the
' members, fills tpl_member.txt for each one and writes the page back through
' PALocalFileManager.executeRebuild and PAUtils.WriteTextPA. It then writes member.xml with the
' count of members who have their own intro, and clears the shared nickname cache.
Imports System.IO
Imports System.Text
Imports zenviTor.NSUtils
Imports zenviTor

Public Class RebuildMember : Inherits PAAction

	''' <summary>
	''' Shared between runs; it is passed to PAUtils.NicknameWithLink for every friend row and set
	''' back to Nothing at the end of executeMain.
	''' </summary>
	Private Shared nicknameWithLinkCache As NSMap = Nothing

	Public Shared Function getActionId() As String
		Return GetType(RebuildMember).FullName
	End Function

	Public Overrides Function MustSettings() As Boolean
		Return True
	End Function

	Public Overrides Function getActionDesc() As String
		Return "メンバー再構成"
	End Function

	Public Overrides Sub executeMain(ByRef form As PAForm)

		' A missing work folder is not an error: only an info message is added, and nothing else
		' is touched.
		If Not Directory.Exists(PACfg.PathMemberWork()) Then
			AddInfoMessage("再構成するメンバープロフィールがありませんでした。")
			Return
		End If

		' メンバープロフィールファイルの一覧を取得
		Dim list As String() = Directory.GetFiles(PACfg.PathMemberWork())
		Dim filelist As New List(Of String)
		For Each filepath As String In list
			Dim info As New FileInfo(filepath)
			' Only m_prof_*.html counts as a profile; the m_intro_*.html file for each member is
			' read later by member id.
			If info.Extension <> ".html" Then Continue For
			If info.Name.StartsWith("m_prof_") = False Then Continue For
			filelist.Add(filepath)
		Next

		' プロフィールに読み込むタグを取得
		Dim profItemList As New List(Of String)
		If File.Exists(PACfg.PathProfItems()) Then
			' このタイミングではすでにユーザーの変更反映があるはず
			Dim configText As String = PAUtils.ReadTextPA(PACfg.PathProfItems())
			' Each line is trimmed and blank lines are dropped, so stray whitespace or trailing
			' line breaks never become item names.
			For Each profItem As String In configText.Split(vbCrLf)
				If profItem.Trim() <> "" Then profItemList.Add(profItem.Trim())
			Next
		Else
			' Without the config file, the default item list from PAUtils.getProfItems is used.
			For Each profItem As String In PAUtils.getProfItems()
				profItemList.Add(profItem)
			Next
		End If

		Dim cnt As Integer = 0
		form.ProgressBar.Minimum = 0
		' The bar counts only the filtered profile files, not every file in the folder.
		form.ProgressBar.Maximum = filelist.Count

		' ファイルを１件ずつ処理
		Dim listPneMember As New List(Of PneMember)
		For Each filepath As String In filelist
			Dim friendFilename As String = New FileInfo(filepath).Name

			cnt = cnt + 1
			form.ProgressBar.Value = cnt
			form.DisplayMessage("仮保存したメンバーファイルの読み込み中：" & filepath)

			Dim html As String = PAUtils.ReadTextPA(filepath)
			' なんの前処理も必要なし
			If Not PneMember.IsMemberProfFormat(html) Then Throw New PAException("TYPE_INVALIDATE_FORMAT", "メンバープロフィール " & friendFilename)
			' Every marker and regex here comes from PACfg.GetExtensions under a key, with the
			' shown literal passed as the default.
			Dim html_inner_prof As String = PickoutMidWithoutEscape(html, PACfg.GetExtensions("RebuildMember.1", "<div id=""Center"">"), PACfg.GetExtensions("RebuildMember.2", "</div><!-- Center -->"))

			Dim member As New PneMember
			listPneMember.Add(member)

			' Replace removes every occurrence, so m_prof_123.html gives member id 123.
			Dim member_id As String = friendFilename
			member_id = member_id.Replace(".html", "")
			member_id = member_id.Replace("m_prof_", "")
			member.MemberId = member_id
			' The photo name is searched in the whole page, not only in the Center block.
			member.MemberImgName = PickoutText(html, PACfg.GetExtensions("RebuildMember.3", "<img src=""\.\/img\.php\?filename=(.*?)\&amp;w=[0-9]+\&amp;h=[0-9]+\&amp;m=pc"" class=""pict"" alt=""プロフィール写真"" />"))

			member.Nickname = PickoutText(html_inner_prof, PACfg.GetExtensions("RebuildMember.4", "<tr><th>ニックネーム</th><td>(.*?)</td></tr>"))

			' プロフィール項目
			' 行ごとに繰り返し処理する
			Dim profItemRows As List(Of String) = PickoutTexts(html_inner_prof, PACfg.GetExtensions("RebuildMember.5", "(<tr>.*?</tr>)"))
			' Rows are checked in page order; a row whose header is not in profItemList is
			' dropped, and a repeated header adds one entry per row.
			For Each row As String In profItemRows

				' 一行から項目名と値を取得する
				Dim keyName As String = PickoutText(row, PACfg.GetExtensions("RebuildMember.6", "<tr><th>([^<]+)</th><td>.*?</td></tr>"))

				' PA特有。12.05にて大文字の歳が小文字に自動変換されるPA_BUG
				Dim ageAlt As String = PACfg.GetExtensions("RebuildMember.6.age", "")
				' An empty setting turns the remap off; when set, a header equal to it is renamed
				' to 年齢 before the profItemList check, so it can match that item.
				If ageAlt <> "" Then
					If keyName = ageAlt Then
						keyName = "年齢"
					End If
				End If

				Dim keyValue As String = PickoutText(row, PACfg.GetExtensions("RebuildMember.7", "<tr><th>[^<]+</th><td>(.*?)</td></tr>"))

				' 取得すべきタグのかチェックする
				If profItemList.Contains(keyName) Then
					Dim kv As New NSKeyValue
					kv.key = keyName
					kv.value = keyValue
					member.ProfItems.Add(kv)
				End If

			Next

			' 自己紹介の読み込み
			Dim html_intro As String = PAUtils.ReadTextPA(PACfg.PathMemberWork() & "m_intro_" & member.MemberId & ".html")
			If PARegex.IsMemberIntroFormat(html_intro) = False Then Throw New PAException("TYPE_INVALIDATE_FORMAT", "メンバー紹介文" & friendFilename)

			Dim html_inner_intro As String = PickoutMidWithoutEscape(html_intro, PACfg.GetExtensions("RebuildMember.8", "<div id=""Center"">"), PACfg.GetExtensions("RebuildMember.9", "</div><!-- Center -->"))
			Dim tableRows As List(Of String) = PickoutTexts(html_inner_intro, PACfg.GetExtensions("RebuildMember.10", "<tr>\n*<th>(.*?)</td>\n*</tr>"))

			' Seq stores the 0-based page position before the list is sorted.
			For i As Integer = 0 To tableRows.Count - 1
				Dim friendIntroRow As String = tableRows(i)

				Dim introEntry As New PneMember.FriendIntro
				member.FriendIntroList.Add(introEntry)

				introEntry.Seq = i
				introEntry.Intro = PickoutText(friendIntroRow, PACfg.GetExtensions("RebuildMember.11", "<td><p class=""text"">(.*?)</p>"))

				Dim friendMember As New PneMember
				introEntry.FriendMember = friendMember

				friendMember.MemberId = PickoutText(friendIntroRow, PACfg.GetExtensions("RebuildMember.12", "<a href=""\./\?m=pc\&amp;a=page_f_home\&amp;target_c_member_id=([0-9]+)"">"))
				friendMember.Nickname = PickoutText(friendIntroRow, PACfg.GetExtensions("RebuildMember.13", "<br />(.*?)</a></th>"))

				' 自分の自己紹介
				If friendMember.MemberId = form.TextBoxMemberId.Text Then
					member.MyIntro = introEntry.Intro
				End If
			Next

			member.FriendIntroList.Sort(New PneMember.FriendIntro.FriendIntroComparer())
		Next

		' Sorting happens only after every member is parsed, so the write order follows the
		' comparer and not the file order.
		listPneMember.Sort(New PneMember.MemberComparer())

		cnt = 0
		form.ProgressBar.Minimum = 0
		form.ProgressBar.Maximum = listPneMember.Count

		' ファイル毎に書き出し
		For Each member As PneMember In listPneMember
			cnt = cnt + 1
			form.ProgressBar.Value = cnt
			form.DisplayMessage("プロフィールファイルの再構成＆書き出し中：" & member.Nickname)

			Dim tpl_mem As String = PATplManager.GetTpl("tpl_member.txt")

			' Index 0 is used as the width and index 1 as the height, with 180 passed as the size
			' argument.
			Dim size As Integer() = PneImgAreaInfo.CalcImgWidthHeight(PACfg.PathMemberWork(), member.MemberImgName, 180)

			tpl_mem = tpl_mem.Replace("{[SNS_NAME]}", PACfg.SnsName())
			tpl_mem = tpl_mem.Replace("{[CSS_NAME]}", PACfg.CssName())
			tpl_mem = tpl_mem.Replace("{[MemberHtmlNameF]}", member.MemberHtmlNameF())
			tpl_mem = tpl_mem.Replace("{[MemberImgName]}", member.MemberImgName)
			tpl_mem = tpl_mem.Replace("{[MemberImgWidth]}", CStr(size(0)))
			tpl_mem = tpl_mem.Replace("{[MemberImgHeight]}", CStr(size(1)))
			tpl_mem = tpl_mem.Replace("{[Nickname]}", member.Nickname)

			' プロフィール項目
			' <tr><th>居住地</th><td><a href="./?m=pc&a=page_h_prof_list&type=hometown">東京都</a> </td></tr>
			Dim TPL_PROF_ROW As String = "<tr><th>{[key]}</th><td>{[value]} </td></tr>" & vbCrLf
			Dim html_profitems As New StringBuilder
			For Each kv As NSKeyValue In member.ProfItems
				Dim html_profitem As String = TPL_PROF_ROW
				html_profitem = html_profitem.Replace("{[key]}", kv.key)
				html_profitem = html_profitem.Replace("{[value]}", kv.value)
				html_profitems.Append(html_profitem)
			Next
			tpl_mem = tpl_mem.Replace("{[ProfItems_Html]}", html_profitems.ToString())

			tpl_mem = tpl_mem.Replace("{[MyIntro]}", member.MyIntro)

			Dim html_friendIntro As New StringBuilder
			For Each fi As PneMember.FriendIntro In member.FriendIntroList
				' The row fragment is fetched fresh for each friend; the joined rows replace the
				' FriendIntro block through ReplaceInner.
				Dim row As String = PATplManager.GetTpl("tpl_member.txt/FriendIntro")
				row = row.Replace("{[FriendIntro.FriendID_Nickname]}", PAUtils.NicknameWithLink(nicknameWithLinkCache, fi.FriendMember.Nickname, fi.FriendMember.MemberId))
				row = row.Replace("{[FriendIntro.Intro]}", fi.Intro)
				html_friendIntro.Append(row)
			Next
			tpl_mem = PATplManager.ReplaceInner(tpl_mem, "FriendIntro", html_friendIntro.ToString())
			' executeRebuild gets the target path and the new content before WriteTextPA
			' overwrites the file.
			PALocalFileManager.executeRebuild(PACfg.PathMemberWork() & member.MemberHtmlNameF(), tpl_mem)
			PAUtils.WriteTextPA(PACfg.PathMemberWork() & member.MemberHtmlNameF(), tpl_mem)
		Next

		' 自己紹介があるメンバー数を数える
		Dim cntMyIntro As Integer = 0
		For Each member As PneMember In listPneMember
			' Only members whose trimmed MyIntro is non-empty are counted.
			If Not (member.MyIntro.Trim() Is Nothing) And member.MyIntro.Trim() <> "" Then
				cntMyIntro += 1
			End If
		Next
		Dim xml As String = "<CountMyIntro>" & CStr(cntMyIntro) & "</CountMyIntro>"
		PAUtils.WriteTextPA(Path.Combine(PACfg.PathMemberWork(), "member.xml"), xml)
		' Clearing the cache makes the next run start empty.
		nicknameWithLinkCache = Nothing
	End Sub


End Class
