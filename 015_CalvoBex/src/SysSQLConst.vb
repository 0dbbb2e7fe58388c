' 002's query controls: the operator and condition codes of a query field (see modCtlCommon.ConvertQryOperator).
Public Enum SysSQLOperate
    SQLOp_Begin = 1
    SQLOp_CheckBoxFalse = 6
    SQLOp_NoBegin = 7
End Enum
Public Enum SysSQLOPConstants
    SQL_OP_NONE = 0
End Enum
Public Enum SysSQLCondition
    SQLCon_And = 0
End Enum
