' Stand-in for the ADODB COM library: the ADO enums the project names, with ADO's documented values.
Public Enum CursorTypeEnum
    adOpenUnspecified = -1
    adOpenForwardOnly = 0
    adOpenKeyset = 1
    adOpenDynamic = 2
    adOpenStatic = 3
End Enum

Public Enum LockTypeEnum
    adLockUnspecified = -1
    adLockReadOnly = 1
    adLockPessimistic = 2
    adLockOptimistic = 3
    adLockBatchOptimistic = 4
End Enum

Public Enum CommandTypeEnum
    adCmdUnspecified = -1
    adCmdText = 1
    adCmdTable = 2
    adCmdStoredProc = 4
    adCmdUnknown = 8
    adCmdTableDirect = 512
End Enum

Public Enum CursorLocationEnum
    adUseNone = 1
    adUseServer = 2
    adUseClient = 3
End Enum

''' <summary>
''' Only adEditNone and adEditInProgress are defined here, and the Recordset stub never reports any
''' other mode. ADO also has adEditAdd (2) and adEditDelete (4).
''' </summary>
Public Enum EditModeEnum
    adEditNone = 0
    adEditInProgress = 1
End Enum

Public Enum ObjectStateEnum
    adStateClosed = 0
    adStateOpen = 1
End Enum

Public Enum ParameterDirectionEnum
    adParamUnknown = 0
    adParamInput = 1
    adParamOutput = 2
    adParamInputOutput = 3
    adParamReturnValue = 4
End Enum

Public Enum StringFormatEnum
    adClipString = 2
End Enum

Public Enum PersistFormatEnum
    adPersistADTG = 0
    adPersistXML = 1
End Enum

Public Enum DataTypeEnum
    adEmpty = 0
    adSmallInt = 2
    adInteger = 3
    adSingle = 4
    adDouble = 5
    adCurrency = 6
    adDate = 7
    adBSTR = 8
    adIDispatch = 9
    adError = 10
    adBoolean = 11
    adVariant = 12
    adIUnknown = 13
    adDecimal = 14
    adTinyInt = 16
    adUnsignedTinyInt = 17
    adUnsignedSmallInt = 18
    adUnsignedInt = 19
    adBigInt = 20
    adUnsignedBigInt = 21
    adGUID = 72
    adBinary = 128
    adChar = 129
    adWChar = 130
    adNumeric = 131
    adUserDefined = 132
    adDBDate = 133
    adDBTime = 134
    adDBTimeStamp = 135
    adChapter = 136
    adVarChar = 200
    adLongVarChar = 201
    adVarWChar = 202
    adLongVarWChar = 203
    adVarBinary = 204
    adLongVarBinary = 205
    adArray = &H2000
End Enum

' Imported by 026 ConMOP.vb.
Public Enum ConnectModeEnum
    adModeUnknown = 0
    adModeRead = 1
    adModeWrite = 2
    adModeReadWrite = 3
End Enum

Public Enum CursorOptionEnum
    adHoldRecords = &H100
    adMovePrevious = &H200
    adBookmark = &H2000
End Enum

Public Enum EventStatusEnum
    adStatusOK = 1
    adStatusErrorsOccurred = 2
    adStatusCantDeny = 3
    adStatusCancel = 4
    adStatusUnwantedEvent = 5
End Enum

Public Enum EventReasonEnum
    adRsnAddNew = 1
    adRsnDelete = 2
    adRsnUpdate = 3
End Enum

Public Enum FieldAttributeEnum
    adFldUnspecified = -1
    adFldUpdatable = 4
    adFldIsNullable = &H20
    adFldMayBeNull = &H40
    adFldLong = &H80
    adFldKeyColumn = &H8000
End Enum

Public Enum IsolationLevelEnum
    adXactUnspecified = -1
    adXactReadUncommitted = 256
    adXactReadCommitted = 4096
    adXactRepeatableRead = 65536
    adXactSerializable = 1048576
End Enum

Public Enum SchemaEnum
    adSchemaColumns = 4
    adSchemaTables = 20
    adSchemaPrimaryKeys = 28
End Enum
