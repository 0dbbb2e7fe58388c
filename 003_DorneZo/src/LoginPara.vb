''' <summary>
''' Login parameter indexes the classes pass to G_objService.LG_GetParaStr / LG_GetParaInt (101
''' the signed-in employee number, 100 the language), and the values read with them.
''' </summary>
Module LoginPara
    Public Const MyLoginParaIndex存储登录号stLoginNo As Integer = 101   '登录号
End Module

Public Enum EPara
    LanguageType = 100
    Employee_ID = 101
End Enum

Public Enum ParaStr
    emGetUserIDNo = 101
End Enum

Public Enum ELanguageType
    Name_CH = 0
    Name_EN = 1
End Enum

''' <summary>
''' OverFlag of a customs document: 0 open, 1 done, 2 refunded (退单).
''' </summary>
Public Enum enumOverFlag
    Refund = 2
End Enum
