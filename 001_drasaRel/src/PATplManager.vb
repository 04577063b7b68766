' Loads text templates by name and caches each result for the life of the process. A plain name is
' read through PAUtils.ReadResource. A name such as "page.html/row" loads "page.html" first, which
' is cached too, and then keeps only the block between "{[row--]}" and "{[--row]}".
Imports zenviTor

Public Class PATplManager
    ''' <summary>
    ''' Shared by every caller, with one entry per requested name, including nested names.
    ''' </summary>
    Private Shared tpl_cache As New Hashtable

    Public Overloads Shared Function GetTpl(ByVal resource_name As String) As String
        Dim tpl As String = tpl_cache.Item(resource_name)
        If tpl Is Nothing Then
            ' The recursive call resolves and caches the parent before the child block is cut out
            ' of it.
            If resource_name.Contains("/") Then
                Dim resource_name_Parent As String = NSUtils.PickoutBefore(resource_name, "/")
                Dim resource_name_Child As String = NSUtils.PickoutAfter(resource_name, "/")
                Dim bigTpl = GetTpl(resource_name_Parent)
                Dim smallTpl = NSUtils.PickoutMidWithoutEscape(bigTpl, "{[" & resource_name_Child & "--]}", "{[--" & resource_name_Child & "]}")
                tpl = smallTpl
            Else
                tpl = PAUtils.ReadResource(resource_name)
            End If

            tpl_cache.Add(resource_name, tpl)
        End If

        Return tpl
    End Function
    ''' <summary>
    ''' Removes the whole marked block for tag, both markers included, and puts newword in its
    ''' place.
    ''' </summary>
    Public Shared Function ReplaceInner(ByVal text As String, ByVal tag As String, ByVal newword As String) As String
        Dim inner As String = NSUtils.PickoutMidWithoutEscape(text, "{[" & tag & "--]}", "{[--" & tag & "]}")
        Return text.Replace("{[" & tag & "--]}" & inner & "{[--" & tag & "]}", newword)
    End Function
End Class
