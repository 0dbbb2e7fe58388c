Namespace Global.EvaluationEngine
    ''' <summary>
    ''' lPrcType values of modDBProcedure.ExecProcedure, as its callers pass them (1 profit, 2 detail,
    ''' 29 container, 31 account, 32 invoice, 35/36 MBL, 50-53 checks and overs, 69-73 stock, 80 pay date).
    ''' </summary>
    Public Enum SvcProcedureTypeConstants
        CaculateProfit = 1
        CaculateDetail = 2
        CaculateOBL = 5
        CaculateExcelSchedule = 6
        CaculateAirSchedule = 8
        PrcContainer = 29
        PrcConBill = 30
        PrcMakeAcc = 31
        PrcMakeInvo = 32
        PrcMakeMBL = 35
        PrcMBLAddHBL = 36
        PrcChkMBL = 50
        PrcChkHBL = 51
        PrcOverMBL = 52
        PrcOverHBL = 53
        OPMBL = 54
        PrcChkStkCargoDtl = 69
        PrcChkStkInMain = 70
        PrcChkStkInItem = 71
        PrcChkStkOutMain = 72
        PrcChkStkOutItem = 73
        PrcTrkItem = 74
        PrcTAReady = 80
    End Enum
End Namespace
