' 会话参数号/系统参数号/对象状态及跟踪日志 (names MyAccount, MySalary and MyJobFile use that stand in no other file)
Friend Enum Parameter
    strDepNo = 100      '登录部门编号
    lngUserNo = 101     '登录人员编号
End Enum

Friend Enum SysValue
    lgDelNoFee = 270    '空帐单自动删除
End Enum

Module modAlleVelConst
    ' MySalary 用的对象状态 (the status names MySalary uses unqualified)
    Public Const SysObjStatusNewEmpty As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusInitial
    Public Const SysObjStatusLoad As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusSaved
    Public Const SysObjStatusChanged As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusModified
    Public Const SysObjStatusInvalid As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusDeleted

    Public Sub SysLogTrace(ByVal strTrace As String)
        G_objService.Sys_WriteDebug("AlleVel", strTrace)
    End Sub
End Module
