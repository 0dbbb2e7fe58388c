''' <summary>
''' Constants here are reachable across AlraVio without naming the module.
''' </summary>
Module modConst

    '20040303 - DI 4.2.1
    Public Const ConEDICompany = "SHTDNB"           ' SHT - Shutdown, NB - from 20040219

End Module
