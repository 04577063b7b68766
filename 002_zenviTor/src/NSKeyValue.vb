''' <summary>
''' A key and its value; combo boxes show it as "[key] value".
''' </summary>
Public Class NSKeyValue
    Public key As String
    Public value As String

    Public Overrides Function ToString() As String
        Return "[" & key & "] " & value
    End Function
End Class
