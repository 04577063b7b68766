' Developer test unit that checks the NSUtils helpers and the NSKeyValue and NSMap containers by
' passing expected and actual values to the inherited assert, which records each outcome for
' ExecuteTest to summarise. TestAll runs the utility tests first, then the container tests. The
' utility tests use the real file system under a fixed temporary folder and fetch a web page. They
' add random numbers from 0 to 99 to file names, so repeated runs write new files. Later steps
' reuse files and folders made by earlier ones, so their order matters.
Imports System.IO
Imports System.Text

Public Class NSTest
    Inherits NSTestBase

    Public Overrides Function TestUnitName() As String
        Return "NSTest"
    End Function

    Public Overrides Sub TestAll()
        TestNSUtils()
        TestNSContainer()
    End Sub

#Region "dev tests for NSUtils"
    Public Sub TestNSUtils()
        ' 正規表現パターンマッチ関数テストコード
        assert(True, NSUtils.IsMatchPattern("テストABC123文字列", "^テスト[a-zA-Z0-9]+文字列$"))
        ' Without anchors the pattern matches anywhere, so trailing text still matches; the next
        ' case fails because the anchored pattern cannot skip the leading text.
        assert(True, NSUtils.IsMatchPattern("テストABC123文字列zzz", "テストABC123文字列"))
        assert(False, NSUtils.IsMatchPattern("aaaテストABC123文字列zzz", "^テストABC123文字列$"))

        ' 正規表現による置換テストコード
        assert("I am cat.", NSUtils.RegexRplace("I am <b>cat</b>.", "<(""[^""]*""|'[^']*'|[^'"">])*>", ""))
        assert("JOHN SMITH", NSUtils.RegexRplace("147:JOHN SMITH", "^[0-9]+:", ""))
        ' The ^ anchor requires the digits to begin the string, so nothing is removed here.
        assert("abc147:JOHN SMITH", NSUtils.RegexRplace("abc147:JOHN SMITH", "^[0-9]+:", ""))

        ' 正規表現による文字列抽出テストコード
        assert("taro", NSUtils.PickoutText("id='1' name='taro' age='10' ;", "name='(.*?)'"))
        assert("", NSUtils.PickoutText("id='1' age='10' ;", "name='(.*?)'"))
        assert("taro", NSUtils.PickoutTexts("id='1' name='taro' age='10' ;", "name='(.*?)'")(0))
        assert(0, NSUtils.PickoutTexts("id='1' age='10' ;", "name='(.*?)'").Count)

        assert("1", NSUtils.PickoutTexts("id='1' name='taro' age='10' ;", "'(.*?)'")(0))
        assert("taro", NSUtils.PickoutTexts("id='1' name='taro' age='10' ;", "'(.*?)'")(1))
        assert("10", NSUtils.PickoutTexts("id='1' name='taro' age='10' ;", "'(.*?)'")(2))

        ' PickoutGroup results are read back by group number given as a string key, 1 to 3 here.
        assert("1", NSUtils.PickoutGroup("id='1' name='taro' age='10' ;", "id='([0-9]+)' name='([a-z]+)' age='([0-9]+)'").GetString("1"))
        assert("taro", NSUtils.PickoutGroup("id='1' name='taro' age='10' ;", "id='([0-9]+)' name='([a-z]+)' age='([0-9]+)'").GetString("2"))
        assert("10", NSUtils.PickoutGroup("id='1' name='taro' age='10' ;", "id='([0-9]+)' name='([a-z]+)' age='([0-9]+)'").GetString("3"))

        ' 文字列区切り関数テストコード
        assert("text.php", NSUtils.PickoutBefore("text.php?param1=abc&param2=def", "?"))
        assert("", NSUtils.PickoutBefore("abc", "?"))
        assert("param1=abc&param2=def", NSUtils.PickoutAfter("text.php?param1=abc&param2=def", "?"))
        assert("", NSUtils.PickoutAfter("abc", "?"))
        assert("param1=abc", NSUtils.PickoutMidWithoutEscape("text.php?param1=abc&param2=def", ".php?", "&"))
        assert("", NSUtils.PickoutMidWithoutEscape("abc", "?", "&"))

        ' A multi-character separator is expected to yield exactly two pieces, the name before it
        ' and the query string after it.
        assert(2, NSUtils.Separate("text.php?param1=abc&param2=def", ".php?").Length)
        assert("text", NSUtils.Separate("text.php?param1=abc&param2=def", ".php?")(0))
        assert("param1=abc&param2=def", NSUtils.Separate("text.php?param1=abc&param2=def", ".php?")(1))
        assert(2, NSUtils.Separate("text.php?param1=abc&param2=def", ".php?").Length)

        ' ディレクトリの再帰的作成
        Dim newDirectory As String
        ' MkDirAll is expected to create every missing level, so each parent is checked as well as
        ' the leaf.
        newDirectory = "C:\tmp\NSUtilsTest\sub1\sub2\" & randomObject.Next(100)
        NSUtils.MkDirAll(newDirectory)
        assert(True, System.IO.Directory.Exists(newDirectory))
        assert(True, System.IO.Directory.Exists("C:\tmp\NSUtilsTest"))
        assert(True, System.IO.Directory.Exists("C:\tmp\NSUtilsTest\sub1"))
        assert(True, System.IO.Directory.Exists("C:\tmp\NSUtilsTest\sub1\sub2"))

        ' テキストファイル操作テスト

        ' 文字列をエンコードをつけてテキストファイルに書き込み・読み込みするテスト
        Dim toWriteStr As String
        ' A random suffix makes the content differ between runs, so content left in an older file
        ' would not pass the read-back check.
        toWriteStr = "亜弌♪①髙彅﨑∩∵￢㈱ヰヱヵヶ你〜‐￡‑£～" & randomObject.Next(100)
        Dim writeTextFilePath As String
        writeTextFilePath = "C:\tmp\NSUtilsTest\SampleText" & randomObject.Next(100) & ".txt"
        NSUtils.WriteText(writeTextFilePath, toWriteStr, System.Text.Encoding.UTF8)
        assert(toWriteStr, NSUtils.ReadText(writeTextFilePath, System.Text.Encoding.UTF8))

        ' 空白のテキストファイルを作成して、追記して書き込みして読み込みするテスト
        Dim toWriteAdd As String
        toWriteAdd = "abcd"
        ' Appends to the file written just above, so the expected content is the earlier string
        ' followed by abcd.
        NSUtils.WriteAddText(writeTextFilePath, toWriteAdd, Encoding.UTF8)
        assert(toWriteStr & toWriteAdd, NSUtils.ReadText(writeTextFilePath, Encoding.UTF8))

        ' プロパティファイルのテスト
        Dim objStr As New StringBuilder
        ' Expected parsing: only the first = splits, so key3 keeps value3=value4. Lines starting
        ' with # and lines without = are skipped, and a blank line adds nothing. key4= gives an
        ' empty value. That leaves exactly three keys.
        objStr.Append("key1=value1" & vbCrLf)
        objStr.Append("#key2=value2" & vbCrLf)
        objStr.Append("key2.value2" & vbCrLf)
        objStr.Append(vbCrLf) ' 空行を誤って空データと認識しないこと
        objStr.Append("key3=value3=value4" & vbCrLf)
        objStr.Append("key4=" & vbCrLf) ' 空データを空データと認識すること
        NSUtils.WriteText("C:\tmp\NSUtilsTest\sampleProp.txt", objStr.ToString, Encoding.UTF8)
        Dim props As Hashtable = NSUtils.ReadProperties("C:\tmp\NSUtilsTest\sampleProp.txt")
        assert("value1", props("key1"))
        assert("value3=value4", props("key3"))
        assert("", props("key4"))
        assert(3, props.Count)

        ' テキストファイルを再帰的に探索してファイル一覧を取得するテスト
        Dim writeTextFilePath2 As String
        Dim writeTextFilePath3 As String
        writeTextFilePath2 = "C:\tmp\NSUtilsTest\" & randomObject.Next(100) & ".txt"
        writeTextFilePath3 = "C:\tmp\NSUtilsTest\sub1\" & randomObject.Next(100) & ".txt"
        NSUtils.WriteText(writeTextFilePath2, "testABC", Encoding.UTF8)
        NSUtils.WriteText(writeTextFilePath3, "testABC", Encoding.UTF8)

        Dim gotInfos As New System.Collections.Generic.List(Of System.IO.FileInfo)
        ' The search must descend into sub1 to find the second file. Matches are counted instead
        ' of checking the list length because earlier steps and runs leave other files there.
        ' FullName is compared as an exact string, so the built paths must use the same form.
        NSUtils.GetFileInfoAll("C:\tmp\NSUtilsTest\", gotInfos)
        Dim count As Integer
        count = 0
        For Each gotInfo As System.IO.FileInfo In gotInfos
            If writeTextFilePath2.Equals(gotInfo.FullName) Then
                count = count + 1
            End If
            If writeTextFilePath3.Equals(gotInfo.FullName) Then
                count = count + 1
            End If
        Next
        assert(2, count)

        ' シリアライズ可能なクラスのシリアライズテスト
        Dim filePath As String = "C:\tmp\NSUtilsTest\SampleStrObject" & randomObject.Next(100) & ".xml"
        Dim filePath2 As String = "C:\tmp\NSUtilsTest\SampleObject" & randomObject.Next(100) & ".xml"
        Dim toWrite As String = toWriteStr

        ' A plain string and a Sample are written to separate XML files and read back with their
        ' types; Sample's own Equals makes the second assert compare field by field instead of by
        ' reference.
        Dim toWriteObj As New Sample
        toWriteObj.SetDefaultValues(toWriteStr)
        NSUtils.WriteObject(filePath, toWrite)
        NSUtils.WriteObject(filePath2, toWriteObj)

        Dim objOut As String = CType(NSUtils.ReadObject(filePath, GetType(String)), String)
        Dim objOut2 As Sample = CType(NSUtils.ReadObject(filePath2, GetType(Sample)), Sample)
        assert(toWrite, objOut)
        assert(toWriteObj, objOut2)


        ' シンプルなGETによるWEBコンテンツ取得
        Dim gotHtml As String
        ' Needs network access; passes only if the page, decoded as UTF-8, contains the expected
        ' keyword text.
        gotHtml = NSUtils.HttpGetHtml("http://jalrarix.example", System.Text.Encoding.UTF8, Nothing, 10000)
        assert(True, gotHtml.Contains("Second Life,ブログ,Blog,"))
    End Sub

    ''' <summary>
    ''' Sample with public fields of several kinds, including a nested list, used to check that
    ''' WriteObject and ReadObject round-trip such a value.
    ''' </summary>
    Public Class Sample
        Public StrValue As String
        Public IntValue As Integer
        Public DateValue As DateTime
        Public ListValue As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        Public Sub New()
            ' デフォルトではnullになるだけで問題はないが、シリアライズするときにリストが複数の要素に分解されてしまうため
            ' 予めリストの要素を持たせて初期化するのがよいと思われる
        End Sub

        Sub SetDefaultValues(ByVal dummy As String)
            StrValue = dummy
            IntValue = 123
            DateValue = #6/12/2012 11:25:10 AM#
            ' Two inner lists of two strings each give the nested list a known shape for the
            ' comparison after reading back.
            ListValue = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
            Dim tempList1 As New System.Collections.Generic.List(Of String)
            tempList1.Add("123")
            tempList1.Add("456")
            Dim tempList2 As New System.Collections.Generic.List(Of String)
            tempList2.Add("abc")
            tempList2.Add("def")
            ListValue.Add(tempList1)
            ListValue.Add(tempList2)
        End Sub

        ''' <summary>
        ''' Compares type, the scalar fields and each inner list element by index. Because obj is
        ''' typed Object, the field reads on it are resolved at run time. The loops are bounded by
        ''' this instance's list sizes.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then Return False
            If Not Me.GetType.Equals(obj.GetType) Then Return False
            If Not Me.StrValue.Equals(obj.StrValue) Then Return False
            If Not Me.IntValue.Equals(obj.IntValue) Then Return False
            If Not Me.DateValue.Equals(obj.DateValue) Then Return False
            For i As Integer = 0 To Me.ListValue.Count - 1
                For j As Integer = 0 To Me.ListValue(i).Count - 1
                    If Not Me.ListValue(i)(j).Equals(obj.ListValue(i)(j)) Then Return False
                Next
            Next
            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Only IntValue is hashed, which still gives equal instances equal hashes because
            ' Equals also requires matching IntValue.
            Return Me.IntValue
        End Function
    End Class
#End Region

#Region "dev test"
    Private Sub TestNSContainer()
        ' ToString is expected to put the key in square brackets, then a space and the value.
        Dim kv As New NSKeyValue
        kv.key = "識別子"
        kv.value = "値"
        assert("[識別子] 値", kv.ToString)

        Dim map As New NSMap

        ' Six entries are put, including both a string key 1 and an integer key 1; the key-list
        ' check further down expects five strings.
        map.Put("key", "a")
        map.Put("1", "1")
        map.Put(1, 2)
        map.Put("date", New DateTime(2012, 7, 5, 11, 55, 1, 234))
        map.Put("obj", New Object)
        Dim list As New List(Of String)
        list.Add("abc")
        list.Add("def")
        list.Add("ghi")
        map.Put("list", list)
        Debug(map.ToString)

        assert(True, TypeOf (map.GetObject("date")) Is DateTime)
        ' GetString is expected to format the date without milliseconds, and to show a plain
        ' Object as its type name.
        assert("2012/07/05 11:55:01", map.GetString("date"))
        assert("System.Object", map.GetString("obj"))
        assert(2, map.GetInteger(1))
        assert("2", map.GetString(1))
        Dim listGot As List(Of String)
        listGot = map.GetStringList("list")
        assert("def", listGot(1))

        assert(True, map.ContainsKeySafe("key"))
        ' Key lookup is expected to be case-sensitive.
        assert(False, map.ContainsKeySafe("Key"))
        assert(True, map.ContainsKeySafe("1"))
        assert(True, map.ContainsKeySafe(1))
        assert(True, map.ContainsKeySafe("date"))
        assert(True, map.ContainsKeySafe("obj"))
        assert(True, map.ContainsKeySafe("list"))

        Dim strings As List(Of String)
        strings = map.KeySetAsStringList()
        assert(True, strings.Contains("key"))
        assert(True, strings.Contains("1"))
        assert(True, strings.Contains("date"))
        assert(True, strings.Contains("obj"))
        assert(True, strings.Contains("list"))
        assert(5, strings.Count)

        ' 中のリストと直にリンクしています
        listGot.Add("jkl")
        assert(4, map.GetStringList("list").Count)
    End Sub

    Private Sub Debug(ByVal str As String)
        Console.WriteLine(str)
    End Sub
#End Region
End Class
