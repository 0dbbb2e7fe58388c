''' <summary>
''' 对象状态常量 g_stt_*, used unqualified by SysPrvAllItemSub and SysPrvHardWare: new (insert on save),
''' object (loaded, nothing to save), object modified (update on save), no object (cannot be saved).
''' </summary>
Module modObjStatus
    Public Const g_stt_New As CalvoBex.SysConst.SysObjStatusConstants = 0
    Public Const g_stt_Object As CalvoBex.SysConst.SysObjStatusConstants = 1
    Public Const g_stt_ObjectModified As CalvoBex.SysConst.SysObjStatusConstants = 2
    Public Const g_stt_NoObject As CalvoBex.SysConst.SysObjStatusConstants = 3
End Module
