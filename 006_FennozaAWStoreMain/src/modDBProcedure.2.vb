Imports CalvoBex.modDBProcedure


''' <summary>
''' Empty module; the imported CalvoBex.modDBProcedure members are what this namespace uses.
''' </summary>
Module modDBProcedure

End Module
