Public Class NSActionControl
    ''' <summary>
    ''' Hands inVo to the action, runs it and returns what it left in outVo.
    ''' </summary>
    Public Shared Function ActionInvoker(ByVal action As NSAction, ByVal inVo As NSAction.I_InVo) As NSAction.I_OutVo
        action.inVo = inVo
        action.execute()
        Return action.outVo
    End Function
End Class
