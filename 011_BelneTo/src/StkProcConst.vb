' ExecProcedure 的过程号/操作号及登录参数号 (lPrcType/lOPType values of modDBProcedure.ExecProcedure, as StkInMain passes them as numbers)
Friend Enum SysProcedureName
    modDailyTaskInItem = 71
End Enum
Friend Enum SysProcedureStep
    ModDailyTaskAddNewData = 0
    ModifyDataAfterSaveToDB = 1
    DeleteItems = 2
End Enum
Friend Enum ProcStatusConstants
    spdStkOutMainModify = 72
End Enum
Friend Enum ProcFlagConstants
    flagAdd = 0
    flagModify = 1
    flagDelete = 2
End Enum
' LG_GetParaStr 参数号: 101 登录人员编号
Friend Enum SysParameter
    SysParaUserNo = 101
End Enum
