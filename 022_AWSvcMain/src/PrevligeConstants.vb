''' <summary>
''' User parameters read through SysServer.LG_GetParaStr: ParaClassNo is the logged-in user's class number (106).
''' </summary>
Public Enum PrevligeConstants
    ParaClassNo = 106
End Enum
