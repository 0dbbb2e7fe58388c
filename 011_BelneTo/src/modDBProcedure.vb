' Runs one of a fixed set of stored procedures chosen by a numeric code, binding integer input
' parameters from the caller's keys and executing on the shared connection. ExecProcedure returns
' True only when the code matched a case and Execute returned without raising; an unknown code
' returns False without touching the database. G_objService must be set beforehand, because its
' DBConnection becomes the command's connection. No result set is read, so callers see only the
' procedures' effects on the data.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Module modDBProcedure

    ''' <summary>
    ''' lKey is the main record ID in every case, lKey1 supplies the operation type only for code
    ''' 30, and lOPType only for codes 70 to 73. Parameters are appended in a fixed order per case;
    ''' with ADO's default positional binding that order, not the @ names, decides which procedure
    ''' argument each value fills.
    ''' </summary>
    Public Function ExecProcedure(ByVal lPrcType As Integer, ByVal lOPType As Integer, ByVal lKey As Integer, ByVal lKey1 As Integer, ByVal strPara As String, ByVal strPara1 As String) As Boolean
        Dim mCMD As New ADODB.Command
        Dim mPara As New ADODB.Parameter
        ExecProcedure = False

        Dim strPrc As String = ""
        Dim strTxt As String

        Select Case lPrcType
            Case 1
                ' Every case passes the bare procedure name.
                ' All of them run as adCmdStoredProc.
                strPrc = "App_CaculateProfit"
                mCMD.Parameters.Append(mCMD.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 5
                strPrc = "App_CaculateOBLSea"
                mCMD.Parameters.Append(mCMD.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 8
                strPrc = "App_CaculateVslSchedule"
                strTxt = CStr(lKey)
                mPara = mCMD.CreateParameter("@lScheduleIndex", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, strTxt)
                mCMD.Parameters.Append(mPara)
            Case 30
                strPrc = "App_PrcConBill"
                ' Code 30 takes the operation type from lKey1 rather than lOPType and sends it
                ' before the main ID.
                mCMD.Parameters.Append(mCMD.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey1))
                mCMD.Parameters.Append(mCMD.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 50
                strPrc = "AW_SvcChkMBL"
                mCMD.Parameters.Append(mCMD.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 51
                strPrc = "AW_SvcChkHBL"
                mCMD.Parameters.Append(mCMD.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 70
                strPrc = "AW_SvcChkStkInMain"
                ' Codes 70 to 73 share one parameter shape, operation type then main ID, and
                ' differ only in the procedure name.
                mCMD.Parameters.Append(mCMD.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                mCMD.Parameters.Append(mCMD.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 71
                strPrc = "AW_SvcChkStkInItem"
                mCMD.Parameters.Append(mCMD.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                mCMD.Parameters.Append(mCMD.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 72
                strPrc = "AW_SvcChkStkOutMain"
                mCMD.Parameters.Append(mCMD.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                mCMD.Parameters.Append(mCMD.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 73
                strPrc = "AW_SvcChkStkOutItem"
                mCMD.Parameters.Append(mCMD.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                mCMD.Parameters.Append(mCMD.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
        End Select

        ' An empty name means no case matched, so nothing runs and the result stays False. Errors
        ' from Execute are not caught here and reach the caller instead of producing False.
        If Len(strPrc) > 0 Then
            mCMD.ActiveConnection = G_objService.DBConnection
            mCMD.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            mCMD.CommandText = strPrc
            mCMD.Execute()
            ExecProcedure = True
        End If

    End Function

End Module
