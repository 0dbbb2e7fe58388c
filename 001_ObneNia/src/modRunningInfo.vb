''' <summary>
''' Ends the user's session by abandoning it, discarding its stored state.
''' </summary>
Module modRunningInfo
    Public Sub LogOut(ByRef oSession As System.Web.SessionState.HttpSessionState)
        oSession.Abandon()
    End Sub
End Module
