''' <summary>
''' Map whose keys are compared as text, so 1 and "1" name one key. Keys keep the order they were
''' first put in.
''' </summary>
Public Class NSMap
    Private _map As New Dictionary(Of String, Object)

    Public Sub Put(ByVal key As Object, ByVal value As Object)
        _map(key.ToString) = value
    End Sub

    Public Function GetObject(ByVal key As Object) As Object
        Return _map(key.ToString)
    End Function

    ''' <summary>
    ''' A date is given as "yyyy/MM/dd HH:mm:ss"; any other value by its ToString.
    ''' </summary>
    Public Function GetString(ByVal key As Object) As String
        Dim value As Object = GetObject(key)
        If value Is Nothing Then Return Nothing
        If TypeOf value Is DateTime Then Return CType(value, DateTime).ToString("yyyy/MM/dd HH:mm:ss")
        Return value.ToString
    End Function

    Public Function GetInteger(ByVal key As Object) As Integer
        Return CInt(GetObject(key))
    End Function

    Public Function GetBoolean(ByVal key As Object) As Boolean
        Return CBool(GetObject(key))
    End Function

    ''' <summary>
    ''' The stored list itself, not a copy.
    ''' </summary>
    Public Function GetStringList(ByVal key As Object) As List(Of String)
        Return CType(GetObject(key), List(Of String))
    End Function

    Public Function ContainsKey(ByVal key As Object) As Boolean
        Return _map.ContainsKey(key.ToString)
    End Function

    ''' <summary>
    ''' Like ContainsKey, but Nothing gives False instead of an error.
    ''' </summary>
    Public Function ContainsKeySafe(ByVal key As Object) As Boolean
        Return key IsNot Nothing AndAlso ContainsKey(key)
    End Function

    Public Function KeySet() As ICollection(Of String)
        Return _map.Keys
    End Function

    Public Function KeySetAsStringList() As List(Of String)
        Return New List(Of String)(_map.Keys)
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder("{")
        For Each key As String In _map.Keys
            If sb.Length > 1 Then sb.Append(", ")
            sb.Append(key).Append("=").Append(GetString(key))
        Next
        Return sb.Append("}").ToString
    End Function
End Class
