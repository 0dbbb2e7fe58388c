''' <summary>
''' Declares the modStoreFeeProcess module, which contains no members.
''' </summary>
Module modStoreFeeProcess

End Module
