''' <summary>
''' An action run by NSActionControl: it reads inVo, sets outVo and collects messages for the
''' caller.
''' </summary>
Public MustInherit Class NSAction
    ''' <summary>
    ''' Empty marker interface: NSActionControl.ActionInvoker accepts any implementation of it as an
    ''' action's input.
    ''' </summary>
    Public Interface I_InVo
    End Interface

    Public Interface I_OutVo
    End Interface

    ''' <summary>
    ''' Friend access lets NSActionControl.ActionInvoker set inVo just before calling execute and
    ''' read outVo once it returns, so execute can rely on inVo being set when it is run that way.
    ''' </summary>
    Protected Friend inVo As I_InVo
    Protected Friend outVo As I_OutVo

    Private _errorMessages As New List(Of String)
    Private _warnMessages As New List(Of String)
    Private _infoMessages As New List(Of String)

    Public MustOverride Sub execute()

    Public MustOverride Function getActionDesc() As String

    Public Sub AddErrorMessage(ByVal message As String)
        _errorMessages.Add(message)
    End Sub

    Public Sub AddWarnMessage(ByVal message As String)
        _warnMessages.Add(message)
    End Sub

    Public Sub AddInfoMessage(ByVal message As String)
        _infoMessages.Add(message)
    End Sub

    ''' <summary>
    ''' Returns the list object itself, not a copy, so anything a caller adds or removes shows up in
    ''' the action too.
    ''' </summary>
    Public Function GetErrorMessages() As List(Of String)
        Return _errorMessages
    End Function

    Public Function GetWarnMessages() As List(Of String)
        Return _warnMessages
    End Function

    Public Function GetInfoMessages() As List(Of String)
        Return _infoMessages
    End Function
End Class
