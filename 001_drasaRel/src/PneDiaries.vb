' Groups a user's diaries together with their category names.
Imports zenviTor
Public Class PneDiaries
    Public user_name As String = ""
    Public cat_names As List(Of String) = New List(Of String)
    Public diaries As List(Of PneDiary) = New List(Of PneDiary)
End Class
