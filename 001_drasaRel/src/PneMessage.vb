' Represents one message with its sender, timestamp parts, body and neighbour IDs. It turns its
' type and IDs into labels and f_msg_ page names, and Comparer sorts messages by numeric ID.
Imports System.Collections.Generic

''' <summary>
''' メール1件を扱うクラス
''' </summary>
Public Class PneMessage
    Public id As String = ""
    Public type As Integer = 0
    Public user_id As String = ""
    Public user_name As String = ""
    Public yyyy As String = ""
    Public mon As String = ""
    Public dd As String = ""
    Public hh As String = ""
    Public min As String = ""
    Public title As String = ""
    Public text As String = ""
    Public pre_id As String = ""
    Public next_id As String = ""
    Public img_ids As List(Of String) = New List(Of String)

    Public Function Type_F() As String
        ' 1 means received and 2 means sent; any other value is shown as unknown.
        If type = 1 Then
            Return "受信"
        ElseIf type = 2 Then
            Return "送信済み"
        Else
            Return "不明"
        End If
    End Function

    Public Function FileName_F() As String
        Return "f_msg_" + id + ".html"
    End Function

    Public Function PreUrl_F() As String
        ' An empty pre_id still yields f_msg_.html.
        Return "f_msg_" + pre_id + ".html"
    End Function

    Public Function NextUrl_F() As String
        Return "f_msg_" + next_id + ".html"
    End Function

    Class Comparer
        Implements IComparer(Of PneMessage)
        Public Function Compare(ByVal x As PneMessage, ByVal y As PneMessage) As Integer Implements IComparer(Of PneMessage).Compare
            ' Val reads the leading number, so "9" sorts before "10" and a non-numeric id counts
            ' as 0.
            Dim wX As Integer = Val(x.id)
            Dim wY As Integer = Val(y.id)
            Return wX - wY
        End Function
    End Class
End Class
