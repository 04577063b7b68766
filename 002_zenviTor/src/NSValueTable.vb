''' <summary>
''' Holds a table as an ordered list of column names plus rows, each row an NSMap keyed by those
''' names. The 2D-list constructors treat the first inner list as the header and add each later list
''' as a row. Every AddRow form funnels into the List(Of Object) overload, which requires one value
''' per column. ToString renders a text grid through ToStringSupport.
''' </summary>
Public Class NSValueTable
    ''' <summary>
    ''' Friend, so ToStringSupport reads these fields directly; GetColumnNames and GetRows return
    ''' these same lists rather than copies.
    ''' </summary>
    Friend ColumnNames As New List(Of String)
    Friend Rows As New List(Of NSMap)   'データ

    Public Function GetColumnNames() As List(Of String)
        Return Me.ColumnNames
    End Function
    Public Function GetRows() As List(Of NSMap)
        Return Me.Rows
    End Function
    Public Sub New()
        'NOP
    End Sub
    Public Sub New(ByRef list2d As List(Of List(Of Object)))
        createInstance(list2d)
    End Sub
    ''' <summary>
    ''' Copies each string into an object list so that both constructors share createInstance; a
    ''' string grid such as a parsed NSCSV's rows fits this overload.
    ''' </summary>
    Public Sub New(ByRef strList2d As List(Of List(Of String)))
        Dim objList2d As New List(Of List(Of Object))
        For Each strList As List(Of String) In strList2d
            Dim row As New List(Of Object)
            For Each value As String In strList
                row.Add(value)
            Next
            objList2d.Add(row)
        Next
        createInstance(objList2d)
    End Sub
    ''' <summary>
    ''' list2d(0) throws ArgumentOutOfRangeException on an empty list. A row whose length differs
    ''' from the header throws, but rows added before that one stay in the table. Existing rows are
    ''' not cleared.
    ''' </summary>
    Public Sub createInstance(ByVal list2d As List(Of List(Of Object)))
        Dim colNames As New List(Of String)
        For Each value As Object In list2d(0)
            '先頭行は見出し
            colNames.Add(value)
        Next
        ' Must run before AddRow, because AddRow checks counts against and keys values by the new
        ' names.
        SetColNames(colNames)
        For lineCount As Integer = 1 To list2d.Count - 1
            Dim values As List(Of Object) = list2d(lineCount)
            If colNames.Count <> values.Count Then
                Throw New Exception("データの数が見出しの数と一致しません。")
            End If
            AddRow(values)
        Next
    End Sub
    ''' <summary>
    ''' Replaces the column list with the given reference, while the array overload below appends to
    ''' the current list instead.
    ''' </summary>
    Public Sub SetColNames(ByVal colNames As List(Of String))
        Me.ColumnNames = colNames
    End Sub
    Public Sub SetColNames(ByVal colNames As String())
        For Each colName As String In colNames
            ColumnNames.Add(colName)
        Next
    End Sub
    Public Function Count() As Integer
        Return Rows.Count
    End Function
    ''' <summary>
    ''' Pairs names with values by position and returns the new row's index. Example: columns [id,
    ''' name] and values [1, "a"] give a map with id 1 and name "a", and the first row returns 0.
    ''' </summary>
    Public Function AddRow(ByRef values As List(Of Object)) As Integer
        If ColumnNames.Count <> values.Count Then
            Throw New Exception("データの数が見出しの数と一致しません。")
        End If
        Dim m As New NSMap
        Dim colIndex As Integer = 0
        For Each colName As String In ColumnNames
            m.Put(colName, values(colIndex))
            colIndex += 1
        Next
        Rows.Add(m)
        Return Rows.Count - 1
    End Function
    Public Function AddRow(ByRef strValues As List(Of String)) As Integer
        Dim values As New List(Of Object)
        For Each value As String In strValues
            values.Add(value)
        Next
        Return AddRow(values)
    End Function
    Public Function AddRow(ByRef values() As Object) As Integer
        Dim o As New List(Of Object)
        For Each value As Object In values
            o.Add(value)
        Next
        Return AddRow(o)
    End Function
    ''' <summary>
    ''' Adds a row with Nothing under every column and returns its index, for filling in later with
    ''' SetValue.
    ''' </summary>
    Public Function AddRow() As Integer
        Dim m As New NSMap
        For Each colName As String In ColumnNames
            m.Put(colName, Nothing)
        Next
        Rows.Add(m)
        Return Rows.Count - 1
    End Function
    ''' <summary>
    ''' colName goes straight to the row map and is not checked against ColumnNames.
    ''' </summary>
    Public Sub SetValue(ByVal rowIndex As Integer, ByVal colName As String, ByVal value As Object)
        Rows(rowIndex).Put(colName, value)
    End Sub
    Public Function GetValue(ByVal index As Integer, ByVal colName As String) As Object
        Return Rows(index).GetObject(colName)
    End Function
    Public Function GetValueAsString(ByVal index As Integer, ByVal colName As String) As String
        Return Rows(index).GetString(colName)
    End Function
    Public Function GetValueAsInteger(ByVal index As Integer, ByVal colName As String) As Integer
        Return Rows(index).GetInteger(colName)
    End Function
    ''' <summary>
    ''' Values come out in ColumnNames order, not map order.
    ''' </summary>
    Public Function GetValuesAsList(ByVal index As Integer) As List(Of Object)
        Dim l As New List(Of Object)
        For Each colName As String In ColumnNames
            l.Add(Rows(index).GetObject(colName))
        Next
        Return l
    End Function
    Public Function GetValuesAsListString(ByVal index As Integer) As List(Of String)
        Dim l As New List(Of String)
        For Each colName As String In ColumnNames
            l.Add(Rows(index).GetString(colName))
        Next
        Return l
    End Function
    ''' <summary>
    ''' The first element is the ColumnNames list itself, so editing it edits the table's header.
    ''' </summary>
    Public Function GetValuesAsListStringListWithHeader() As List(Of List(Of String))
        Dim l As New List(Of List(Of String))
        l.Add(ColumnNames)
        For i As Integer = 0 To Count() - 1
            l.Add(GetValuesAsListString(i))
        Next
        Return l
    End Function
    Private Class ToStringSupport   'ToStringデバッグ用クラス
        Private _colNames As List(Of String)
        Private _rows As List(Of NSMap)
        Private _vt As NSValueTable
        Public Sub New(ByRef vt As NSValueTable)
            _colNames = vt.ColumnNames
            _rows = vt.Rows
            _vt = vt
        End Sub
        ''' <summary>
        ''' Measures in two passes, then draws. Each column's width is the largest byte count of its
        ''' header and its values. A header block is drawn before rows 0, 10, 20 and so on. With no
        ''' rows, only the closing rule is output and no header appears.
        ''' </summary>
        Public Function GetDebugString() As String
            Dim sbR As New System.Text.StringBuilder
            Dim colWidths As New NSMap

            '幅情報をなめる 見出し
            For Each colName As String In _colNames
                colWidths.Put(colName, GetWidthForDebug(colName))
            Next
            '幅情報をなめる 値
            For rowCur As Integer = 0 To _rows.Count - 1
                For Each colName As String In _colNames
                    Dim value As Object = _vt.GetValue(rowCur, colName)
                    Dim width As Integer = GetWidthForDebug(value)
                    Dim colWidth As Integer = colWidths.GetInteger(colName)
                    ' Example: header name (4 bytes) with values abc and abcdef gives a width of
                    ' 6.
                    colWidths.Put(colName, Math.Max(width, colWidth))
                Next
            Next

            '見出し追記
            For rowCur As Integer = 0 To _rows.Count - 1
                If rowCur Mod 10 = 0 Then
                    AppendHeaderForDebug(sbR, colWidths)
                End If
                sbR.Append("|")
                ' The No. column is fixed at 3 wide; row numbers of four or more digits just run
                ' past it.
                AppendPadForDebug(sbR, rowCur & "", 3)
                For Each colName As String In _colNames
                    Dim width As Integer = colWidths.GetInteger(colName)
                    sbR.Append("|")
                    AppendPadForDebug(sbR, _vt.GetValue(rowCur, colName), width)
                Next
                sbR.Append("|")
                sbR.Append(vbCrLf)
            Next
            AppendHrForDebug(sbR, colWidths)
            sbR.Append(vbCrLf)
            Return sbR.ToString
        End Function
        Private Function GetWidthForDebug(ByVal value As Object) As Integer
            ' Shift_JIS byte counts count double-byte characters as two, which keeps Japanese text
            ' aligned in a monospaced font. The width is taken on the converted text, so Nothing
            ' measures as <Nothing>.
            Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(ConvertStringForDebug(value))
        End Function
        Private Sub AppendHeaderForDebug(ByRef sbR As System.Text.StringBuilder, ByVal colWidths As NSMap)
            AppendHrForDebug(sbR, colWidths)
            sbR.Append(vbCrLf)
            sbR.Append("|No.|")
            For i As Integer = 0 To _colNames.Count - 1
                Dim colName As String = _colNames(i)
                Dim colWidth As Integer = colWidths.GetInteger(colName)
                AppendPadForDebug(sbR, colName, colWidth)
                sbR.Append("|")
            Next
            sbR.Append(vbCrLf)
            AppendHrForDebug(sbR, colWidths)
            sbR.Append(vbCrLf)
        End Sub
        Private Sub AppendPadForDebug(ByRef sbR As System.Text.StringBuilder, ByVal value As Object, ByVal width As Integer)
            sbR.Append(ConvertStringForDebug(value))
            Dim dataWidth As Integer = GetWidthForDebug(value)
            ' When the data is as wide as the column or wider, the loop does not run and no
            ' padding is added.
            For i As Integer = 0 To width - 1 - dataWidth
                sbR.Append(" ")
            Next
        End Sub
        Private Sub AppendHrForDebug(ByRef sbR As System.Text.StringBuilder, ByVal colWidths As NSMap)
            sbR.Append("+---+")
            For i As Integer = 0 To _colNames.Count - 1
                Dim colName As String = _colNames(i)
                Dim width As Integer = colWidths.GetInteger(colName)
                For j As Integer = 0 To width - 1
                    sbR.Append("-")
                Next
                sbR.Append("+")
            Next
        End Sub
        ''' <summary>
        ''' Nothing and empty strings get visible markers, so that blank cells can be told apart in
        ''' the grid.
        ''' </summary>
        Private Function ConvertStringForDebug(ByVal value As Object) As Object
            If value Is Nothing Then
                Return "<Nothing>"
            End If
            Dim vString As String = value.ToString
            If vString.Length = 0 Then
                Return ("<empty>")
            End If
            Return vString
        End Function
    End Class
    Public Overrides Function ToString() As String
        Return New ToStringSupport(Me).GetDebugString
    End Function
End Class
