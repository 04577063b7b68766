''' <summary>
''' Contract for objects that accept a single text message to display.
''' </summary>
Public Interface NSCanDislay
    Sub DisplayMessage(ByVal message As String)
End Interface
