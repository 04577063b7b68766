''' <summary>
''' Walks month by month from the given month up to and including the current month.
''' </summary>
Public Class NSCalendarCursor
    Private _month As DateTime
    Private _started As Boolean = False

    Public Sub New(ByVal year As Integer, ByVal month As Integer)
        _month = New DateTime(year, month, 1)
    End Sub

    ''' <summary>
    ''' The first call stands on the given month; each later call steps one month. False once past
    ''' the current month.
    ''' </summary>
    Public Function moveNext() As Boolean
        If _started Then _month = _month.AddMonths(1)
        _started = True
        Return _month <= New DateTime(DateTime.Now.Year, DateTime.Now.Month, 1)
    End Function

    Public Function GetIndexY() As Integer
        Return _month.Year
    End Function

    Public Function GetIndexM() As Integer
        Return _month.Month
    End Function
End Class
