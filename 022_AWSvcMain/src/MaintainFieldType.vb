''' <summary>
''' Field index passed to SysServer.MT_GetMaintainFieldName for a maintenance type (the SysMT columns):
''' 0 table, 1 key number, 2 sub number, 3 main name, 4 sub name.
''' </summary>
Public Enum MaintainFieldType
    MainDBName = 0
    MainNo = 1
    SubNo = 2
    MainName = 3
    SubName = 4
End Enum

''' <summary>
''' The same field indexes as MTLiner names them: the key field (0) and the index field (1).
''' </summary>
Public Enum MaintainFieldConstants
    MT_PkField = 0
    MT_IndexField = 1
End Enum
