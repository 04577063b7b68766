''' <summary>
''' Parses CSV text once, in the constructor, into rows of field strings, and the accessors hand out
''' that parsed list. Execute scans one character at a time and looks one character ahead, so that a
''' doubled quote inside quotes and a CR+LF pair are each read as one two-character token. A flag
''' tracks whether the scan is inside quotes: there, commas and line breaks become part of the
''' value. Unbalanced quotes raise IllegalFormatException, but only after the whole text has been
''' scanned.
''' </summary>
Public Class NSCSV
    Private Const LINE_SEPARATOR As String = vbCrLf
    Private Const DOUBLEQUOTES As String = """"
    Private _csv As List(Of List(Of String))
    Public Sub New(ByVal text As String)
        _csv = Execute(text)
    End Sub
    ''' <summary>
    ''' The constructor keeps the text only in the public _message field and does not pass it to the
    ''' base Exception, so callers must read _message.
    ''' </summary>
    Public Class IllegalFormatException
        Inherits Exception
        Public _message As String
        Public Sub New(ByVal message As String)
            Me._message = message
        End Sub
    End Class
    Public Function GetRowCount() As Integer
        Return _csv.Count
    End Function
    ''' <summary>
    ''' Returns the parsed list itself rather than a copy, so a caller's changes alter this object's
    ''' rows.
    ''' </summary>
    Public Function GetRows() As List(Of List(Of String))
        Return _csv
    End Function
    Public Function GetRow(ByVal index As Integer) As List(Of String)
        Return _csv(index)
    End Function
    Private Shared Sub test()
        Dim csvText As String = NSUtils.ReadText("C:\tmp\test.csv", System.Text.Encoding.UTF8)
        Dim tcsv As List(Of List(Of String)) = NSCSV.Execute(csvText)
        Dim s As New System.Text.StringBuilder
        For Each lineList As List(Of String) In tcsv
            For Each value As String In lineList
                s.Append(value.Replace(vbCrLf, "<改行>")).Append("|")
            Next
            s.Append(vbCrLf)
        Next
        MsgBox(s.ToString())
    End Sub
    ''' <summary>
    ''' Only CR+LF ends a row, and a lone CR or LF stays in the value. Example: a,"b""c" CR+LF d
    ''' gives [[a, b"c], [d]].
    ''' </summary>
    Private Shared Function Execute(ByVal csvText As String) As List(Of List(Of String))
        csvText = csvText.Trim(vbCrLf)
        Dim result As New List(Of List(Of String))
        Dim line As New List(Of String)
        Dim value As New System.Text.StringBuilder
        Dim textLen As Integer = csvText.Length
        Dim isInDoubleQuote As Boolean = False

        For idx As Integer = 0 To textLen - 1
            Dim cur As String = csvText.Substring(idx, 1)
            If idx < textLen - 1 Then
                Dim cs As String = csvText.Substring(idx, 2)
                If isInDoubleQuote AndAlso cs.Equals(DOUBLEQUOTES & DOUBLEQUOTES) Then
                    cur = cs
                End If
                If cs.Equals(LINE_SEPARATOR) Then
                    cur = cs
                End If
            End If

            ' A single quote only toggles the flag and is never stored, so a quote in the middle
            ' of an unquoted field also turns quoting on.
            If cur.Equals(DOUBLEQUOTES) Then
                If isInDoubleQuote Then
                    isInDoubleQuote = False
                Else
                    isInDoubleQuote = True
                End If
            ElseIf cur.Equals(DOUBLEQUOTES & DOUBLEQUOTES) Then
                If isInDoubleQuote Then
                    value.Append(DOUBLEQUOTES)
                Else
                    Throw New Exception("不正な分岐")
                End If
            ElseIf cur.Equals(",") Then
                If isInDoubleQuote Then
                    value.Append(",")
                Else
                    line.Add(value.ToString)
                    value = New System.Text.StringBuilder
                End If
            ElseIf cur.Equals(LINE_SEPARATOR) Then
                If isInDoubleQuote Then
                    value.Append(LINE_SEPARATOR)
                Else
                    line.Add(value.ToString)
                    value = New System.Text.StringBuilder
                    result.Add(line)
                    line = New List(Of String)
                End If
            Else
                value.Append(cur)
            End If

            '１文字分にとどまらず、読み飛ばす
            idx = idx + cur.Length - 1
        Next

        ' Text that ends right after a row break leaves both of these empty, so no empty trailing
        ' row is added, and empty input gives zero rows. A last line of x, still keeps its empty
        ' final field.
        If value.Length > 0 OrElse line.Count > 0 Then
            'VALUEか項目が残っている場合
            line.Add(value.ToString)
            result.Add(line)
        End If
        If isInDoubleQuote Then
            Throw New NSCSV.IllegalFormatException("ダブルクォートの数が不正です。")
        End If
        Return result
    End Function
End Class
