''' <summary>
''' Checks how NSMap stores keys and values and how NSCalendarCursor walks months. Keys given as
''' numbers and as text share one entry, while lookups are case-sensitive and reject Nothing. The
''' cursor steps month by month from its start to the current month.
''' </summary>
Public Class ZenviTorContainerTests
    <Fact>
    Public Sub MapKeysAreTextAndValuesComeBackAsStored()
        Dim map As New NSMap
        map.Put("1", "1")
        ' The integer 1 lands on the same entry as "1", so GetInteger returns 2 and the key list
        ' holds "1" only once. A stored DateTime reads back as text without its milliseconds.
        map.Put(1, 2)
        map.Put("date", New DateTime(2012, 7, 5, 11, 55, 1, 234))
        Dim list As New List(Of String) From {"abc", "def"}
        map.Put("list", list)
        Assert.Equal(2, map.GetInteger("1"))
        Assert.Equal("2012/07/05 11:55:01", map.GetString("date"))
        Assert.Same(list, map.GetStringList("list"))
        Assert.Equal({"1", "date", "list"}, map.KeySetAsStringList())
        Assert.True(map.ContainsKeySafe(1))
        Assert.False(map.ContainsKeySafe("Date"))
        Assert.False(map.ContainsKeySafe(Nothing))
        Assert.Equal("[識別子] 値", New NSKeyValue With {.key = "識別子", .value = "値"}.ToString())
    End Sub

    <Fact>
    Public Sub CalendarCursorWalksOverTheYearEndUpToTheCurrentMonth()
        ' The start is November of last year, so the walk goes November, December, then January
        ' and on to the current month. The count is 2 plus the current month number: in March, 2 +
        ' 3 = 5 steps.
        Dim start As DateTime = New DateTime(DateTime.Now.Year - 1, 11, 1)
        Dim cursor As New NSCalendarCursor(start.Year, start.Month)
        Dim months As New List(Of String)
        While cursor.moveNext()
            months.Add(cursor.GetIndexY() & "/" & cursor.GetIndexM())
        End While
        Assert.Equal({start.Year & "/11", start.Year & "/12", DateTime.Now.Year & "/1"}, months.Take(3))
        Assert.Equal(DateTime.Now.Year & "/" & DateTime.Now.Month, months.Last())
        Assert.Equal(2 + DateTime.Now.Month, months.Count)
        ' A start after the current month yields no step at all.
        Assert.False(New NSCalendarCursor(DateTime.Now.Year + 1, 1).moveNext())
    End Sub
End Class
