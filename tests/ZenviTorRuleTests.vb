Imports System.Reflection

''' <summary>
''' Checks the helper library piece by piece: CSV parsing, value tables, text splitting, property
''' and XML files, HTTP with cookies, version checks, the stopwatch and a few form helpers.
''' </summary>
Public Class ZenviTorRuleTests
    <Fact>
    Public Sub TheProgramsOwnContainerTestHoldsEveryAssertion()
        Dim test As New NSTest()
        ' TestNSContainer is private, so it is called through reflection. Each assertion it makes
        ' is recorded in NSTestBase's private resultList, and each record's public Result field
        ' tells whether it held. The count of 21 pins how many assertions that method makes.
        GetType(NSTest).GetMethod("TestNSContainer", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(test, Nothing)
        Dim results As IEnumerable = CType(GetType(NSTestBase).GetField("resultList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(test), IEnumerable)
        Dim outcomes As List(Of Boolean) = results.Cast(Of Object).Select(Function(r) CBool(r.GetType().GetField("Result").GetValue(r))).ToList()
        Assert.Equal(21, outcomes.Count)
        Assert.All(outcomes, Sub(ok) Assert.True(ok))
    End Sub

    <Fact>
    Public Sub CsvReadsQuotesDoubledQuotesAndCrLfRecords()
        ' This input holds two records. The first has a quoted comma and doubled quotes. The
        ' second keeps a quoted CR LF and an unquoted bare LF inside its fields, and ends with an
        ' empty field before the final CR LF.
        Dim csv As New NSCSV("a,""b,c"",""say """"hi""""""" & vbCrLf & """line" & vbCrLf & "two"",x" & vbLf & "y," & vbCrLf)
        Assert.Equal(2, csv.GetRowCount())
        Assert.Equal({"a", "b,c", "say ""hi"""}, csv.GetRow(0))
        Assert.Equal({"line" & vbCrLf & "two", "x" & vbLf & "y", ""}, csv.GetRow(1))
        ' An unclosed quote throws IllegalFormatException. Empty input gives no rows, and a
        ' trailing comma yields an empty last field.
        Assert.Throws(Of NSCSV.IllegalFormatException)(Function() New NSCSV("a,""b" & vbCrLf & "c"))
        Assert.Equal(0, New NSCSV("").GetRowCount())
        Assert.Equal({"c", ""}, New NSCSV("a,b" & vbCrLf & "c,").GetRow(1))
    End Sub

    <Fact>
    Public Sub ValueTableTakesCsvRowsAndPrintsThemAligned()
        ' The first CSV row becomes the header, so two data rows remain. The empty name cell
        ' prints as <empty>.
        Dim table As New NSValueTable(New NSCSV("name,age" & vbCrLf & "太郎,20" & vbCrLf & ",7").GetRows())
        Assert.Equal(2, table.Count())
        Assert.Equal("20", table.GetValueAsString(0, "age"))
        Assert.Equal({"", "7"}, table.GetValuesAsListString(1))
        Dim lines As String() = table.ToString().Split({vbCrLf}, StringSplitOptions.None)
        ' Each column is padded to its widest cell, and the two CJK characters take four columns.
        ' That is why the name column is 7 wide, the width of <empty>.
        Assert.Equal({"+---+-------+---+", "|No.|name   |age|", "+---+-------+---+", "|0  |太郎   |20 |", "|1  |<empty>|7  |", "+---+-------+---+", ""}, lines)
        ' A data row shorter than the header is refused.
        Assert.ThrowsAny(Of Exception)(Function() New NSValueTable(New NSCSV("a,b" & vbCrLf & "1").GetRows()))
    End Sub

    <Fact>
    Public Sub TextHelpersSplitAtTheRightOccurrence()
        ' PickoutBefore cuts at the first separator and PickoutAfter at the last.
        ' PickoutMidWithoutEscape takes the last bracketed part and gives an empty string when
        ' there is none.
        Assert.Equal("a", NSUtils.PickoutBefore("a=b=c", "="))
        Assert.Equal("c", NSUtils.PickoutAfter("a=b=c", "="))
        Assert.Equal("d", NSUtils.PickoutMidWithoutEscape("a[b]c[d]e", "[", "]"))
        Assert.Equal("", NSUtils.PickoutMidWithoutEscape("abc", "[", "]"))
        ' Separate splits at the first separator only, and it throws when the separator is absent.
        Assert.Equal({"k", "v=w"}, NSUtils.Separate("k=v=w", "="))
        Assert.ThrowsAny(Of Exception)(Function() NSUtils.Separate("kv", "="))
        ' PickoutTexts matches case-insensitively and returns group 1 of each match. In
        ' RegexRplace the dot also matches the line feed inside the first tag.
        Assert.Equal({"1", "22"}, NSUtils.PickoutTexts("<b>1</b><B>22</B>", "<b>(.*?)</b>"))
        Assert.Equal("x", NSUtils.RegexRplace("<p" & vbLf & ">x</P>", "<.*?>", ""))
        ' PickoutGroup keys groups by their number as text. It throws when the pattern matches
        ' twice or not at all.
        Assert.Equal("taro", NSUtils.PickoutGroup("id=1 name=taro", "id=([0-9]+) name=([a-z]+)").GetString("2"))
        Assert.ThrowsAny(Of Exception)(Function() NSUtils.PickoutGroup("a1 a2", "a([0-9])"))
        Assert.ThrowsAny(Of Exception)(Function() NSUtils.PickoutGroup("b", "a([0-9])"))
    End Sub

    <Fact>
    Public Sub PropertiesFilesAndXmlObjectsRoundTrip()
        Using w As New Work()
            NSUtils.MkDirAll(Path.Combine(w.Dir, "a", "b"))
            Dim props As String = Path.Combine(w.Dir, "a", "b", "p.txt")
            ' Comment lines, lines without "=" and blank lines are skipped. Only the first "="
            ' splits, so the key keeps its trailing space and the value its leading space. "k4="
            ' gives an empty value, which leaves 3 keys.
            NSUtils.WriteText(props, "k1=v1" & vbCrLf & "#k2=v2" & vbCrLf & "no equals" & vbCrLf & vbCrLf & "k3 = x=y" & vbCrLf, Text.Encoding.UTF8)
            NSUtils.WriteAddText(props, "k4=" & vbCrLf, Text.Encoding.UTF8)
            Dim table As Hashtable = NSUtils.ReadProperties(props)
            Assert.Equal(3, table.Count)
            Assert.Equal(" x=y", table("k3 "))
            Assert.Equal("", table("k4"))
            ' A repeated key makes ReadProperties throw.
            NSUtils.WriteAddText(props, "k1=again" & vbCrLf, Text.Encoding.UTF8)
            Assert.ThrowsAny(Of Exception)(Function() NSUtils.ReadProperties(props))
            Dim xml As String = Path.Combine(w.Dir, "a", "o.xml")
            Dim kv As New NSKeyValue With {.key = "k", .value = "値"}
            ' WriteObject and ReadObject round-trip an object through XML. Writing Nothing throws
            ' but leaves the earlier file readable, and a missing file reads as Nothing.
            NSUtils.WriteObject(xml, kv)
            Assert.Equal("[k] 値", NSUtils.ReadObject(xml, GetType(NSKeyValue)).ToString())
            Assert.ThrowsAny(Of Exception)(Sub() NSUtils.WriteObject(xml, Nothing))
            Assert.NotNull(NSUtils.ReadObject(xml, GetType(NSKeyValue)))
            Assert.Null(NSUtils.ReadObject(xml & ".none", GetType(NSKeyValue)))
            Dim files As New List(Of FileInfo)
            ' GetFileInfoAll collects files from subfolders as well, here o.xml from a and p.txt
            ' from a\b.
            NSUtils.GetFileInfoAll(Path.Combine(w.Dir, "a"), files)
            Assert.Equal({"o.xml", "p.txt"}, files.Select(Function(f) f.Name))
            ' The read-only file is still removed. ClearDirAll empties the folder, subfolders
            ' included, but keeps the folder itself.
            File.SetAttributes(props, FileAttributes.ReadOnly)
            NSUtils.ClearDirAll(Path.Combine(w.Dir, "a"))
            Assert.True(Directory.Exists(Path.Combine(w.Dir, "a")))
            Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(w.Dir, "a")))
        End Using
    End Sub

    <Fact>
    Public Sub HttpHelpersKeepTheSessionInTheCookieContainer()
        Using site As New Site()
            ' The POST login stores the session in the cookie container. The profile page opens
            ' with that container and fails with WebException without it.
            Assert.Contains("name=""username""", NSUtils.HttpGetHtml(site.Url, Text.Encoding.UTF8))
            Dim cookie As New Net.CookieContainer()
            Dim login As New Hashtable From {{"m", "pc"}, {"a", "do_o_login"}, {"username", "taro"}, {"password", "taro-pass"}}
            Assert.Contains("do_inc_page_header_logout", NSUtils.HttpPost(site.Url, Text.Encoding.UTF8, login, cookie))
            Assert.Contains("<h3>プロフィール</h3>", NSUtils.HttpGetHtml(site.Url & "?m=pc&a=page_h_prof", Text.Encoding.UTF8, cookie))
            Assert.Throws(Of Net.WebException)(Function() NSUtils.HttpGetHtml(site.Url & "?m=pc&a=page_h_prof", Text.Encoding.UTF8))
        End Using
    End Sub

    <Fact>
    Public Sub VersionCheckAcceptsOnlyTheSameOrOlder()
        ' DLLChk accepts 1.1.5 and 1.2.0 but refuses 1.2.1. ChkVer accepts 0.9.9 and refuses
        ' 2.0.0.
        Assert.True(DLLChk.chk(1, 1, 5))
        Assert.True(DLLChk.chk(1, 2, 0))
        Assert.False(DLLChk.chk(1, 2, 1))
        Assert.False(NSUtils.ChkVer(2, 0, 0))
        Assert.True(NSUtils.ChkVer(0, 9, 9))
    End Sub

    <Fact>
    Public Sub StopwatchAddsTimePerKeyOnlyWhenEnabled()
        Dim out As New StringWriter()
        Dim old As TextWriter = Console.Out
        Console.SetOut(out)
        Try
            ' While disabled, s and f print nothing. Once enabled, the key is printed padded to 20
            ' characters, then a colon and three two-digit time fields.
            NSSw.s("idle")
            NSSw.f()
            Assert.Equal("", out.ToString())
            NSSw._enable = True
            NSSw.s("work")
            NSSw.p("work")
            NSSw.f()
            Assert.Matches("(?m)^work {16}:\d\d:\d\d:\d\d", out.ToString())
        Finally
            ' _enable is shared state, so it is reset here together with Console.Out, keeping
            ' later tests quiet.
            NSSw._enable = False
            Console.SetOut(old)
        End Try
    End Sub

    <Fact>
    Public Sub SwitchControlMovesOnlyFromAVisibleControl()
        Using host As New Form()
            Dim a As New Button With {.Left = 10, .Top = 20, .Width = 30, .Height = 40}
            Dim b As New Button With {.Left = 0, .Top = 0}
            host.Controls.AddRange({a, b})
            host.Show()
            ' SwitchControl gives b the bounds of a and hides a. The second call leaves b alone
            ' because a is no longer visible.
            NSFormUtils.SwitchControl(a, b)
            Assert.Equal({10, 20, 30, 40}, {b.Left, b.Top, b.Width, b.Height})
            Assert.False(a.Visible)
            b.Left = 99
            NSFormUtils.SwitchControl(a, b)
            Assert.Equal(99, b.Left)
        End Using
    End Sub

    <Fact>
    Public Sub RichInputBoxKeepsTheTextOnlyOnRegisterAndToastClosesItself()
        Using a As New Answerer()
            For Each register As Boolean In {False, True}
                ' Cancel keeps InputText as given. Only the register button takes the typed text
                ' and sets DoneRegisterButton.
                Dim box As New NSRichInputBox With {.InputText = "given"}
                a.OnDialog = Function(f)
                                 If f IsNot box Then Return False
                                 box.BeginInvoke(Sub()
                                                     box.TextBoxInput.Text = "typed"
                                                     If register Then box.ButtonReg.PerformClick() Else box.ButtonCancel.PerformClick()
                                                 End Sub)
                                 Return True
                             End Function
                box.ShowDialog()
                Assert.Equal(register, box.DoneRegisterButton)
                Assert.Equal(If(register, "typed", "given"), box.InputText)
            Next
            ' The toast opens without blocking and must close itself within three seconds.
            ' DoEvents keeps the form's messages running while the loop waits.
            NSToastDialog.ShowTemporary("完了")
            Assert.Single(Application.OpenForms.OfType(Of NSToastDialog))
            Dim until As DateTime = DateTime.Now.AddSeconds(3)
            While DateTime.Now < until AndAlso Application.OpenForms.OfType(Of NSToastDialog).Any()
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.Empty(Application.OpenForms.OfType(Of NSToastDialog))
        End Using
    End Sub
End Class
