' One diary entry with its date parts, image and category names, body, neighbour links and
' comments. The _F helpers turn stored ids into local file names. The comparers sort entries by
' file_name and comments by seq, both in ascending numeric order.
Imports zenviTor

Public Class PneDiary
    Public file_name As String = ""
    Public title As String = ""
    Public yyyy As String = ""
    Public mo As String = ""
    Public dd As String = ""
    Public hh As String = ""
    Public mi As String = ""
    Public hani As String = ""
    Public img_file_names As List(Of String) = New List(Of String)
    Public cat_names As List(Of String) = New List(Of String)
    Public text As String = ""
    Public pre_url As String = ""
    Public next_url As String = ""
    Public comments As List(Of Comment) = New List(Of Comment)

    Function FileName_F() As String
        Return "f_d_" + file_name + ".html"
    End Function

    Function PreUrl_F() As String
        ' A pre_url of "100" gives "f_d_100.html"; NextUrl_F builds its name the same way from
        ' next_url.
        Return "f_d_" + pre_url + ".html"
    End Function

    Function NextUrl_F() As String
        Return "f_d_" + next_url + ".html"
    End Function

    Public Class Comparer
        Implements IComparer(Of PneDiary)

        Public Function Compare(x As PneDiary, y As PneDiary) As Integer Implements IComparer(Of PneDiary).Compare
            ' Val reads the leading number, and text that is not numeric gives 0. Comparing
            ' numbers rather than strings puts "9" before "12": 9 − 12 is negative.
            Dim a As Integer = Val(x.file_name)
            Dim b As Integer = Val(y.file_name)
            Return a - b
        End Function
    End Class

    Public Class Comment
        Public seq As String = ""
        Public user_name As String = ""
        Public yyyy As String = ""
        Public mo As String = ""
        Public dd As String = ""
        Public hh As String = ""
        Public mi As String = ""
        Public text As String = ""
        Public img_file_names As List(Of String) = New List(Of String)

        Public Class Comparer
            Implements IComparer(Of Comment)

            Function Compare(x As Comment, y As Comment) As Integer Implements IComparer(Of Comment).Compare
                ' Sorts by the same numeric rule as the diary comparer, so comment seq "10"
                ' follows "9".
                Dim a As Integer = Val(x.seq)
                Dim b As Integer = Val(y.seq)
                Return a - b
            End Function
        End Class
    End Class
End Class
