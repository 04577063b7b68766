''' <summary>
''' Delegates a three-integer version check to an external utility method.
''' </summary>
Public Class DLLChk

    Public Shared Function chk(ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer) As Boolean
        Return zenviTor.NSUtils.ChkVer(p1, p2, p3)
    End Function

End Class
