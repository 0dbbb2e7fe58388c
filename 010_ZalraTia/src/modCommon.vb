''' <summary>
''' Holds the shared SysServer service, Nothing until set, that other modules call.
''' </summary>
Module modCommon

    Public G_objService As CalvoBex.SysServer = Nothing

End Module
