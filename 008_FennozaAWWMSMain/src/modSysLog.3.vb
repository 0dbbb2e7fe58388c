' Numeric log type codes for the AccLogType field of SysAccLog, grouped in ranges: 100s and 200s
' for account and invoice actions, 1100 to 2500 for master data and warehouse, 3000 for B2C and
' 4000s for MMS.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports CalvoBex
Imports Fennoza.AWSysPrevlige


#Region " Support Module for user defined types and enumerators "

Partial Module modSysLog

    Public Enum SysLogType
        '-----------------------------------------------
        Log_NVOCC_AccCheck = 100
        Log_NVOCC_AccReceive = 101
        Log_NVOCC_AccPrint = 103
        Log_NVOCC_AccOver = 102
        Log_NVOCC_AccCanCel = 104
        Log_NVOCC_AccUpdate = 105
        Log_NVOCC_AccAddFee = 106
        Log_NVOCC_AccEditFlag = 107

        Log_NVOCC_InvoCheck = 200
        Log_NVOCC_InvoReceive = 201
        Log_NVOCC_InvoPrint = 203
        Log_NVOCC_InvoOver = 202
        Log_NVOCC_InvoCanCel = 204
        '-----------------------------------------------
        Log_MT_Maintain = 1100   '数据维护操作日志
        ''' <summary>
        ''' Shares the value 1100 with Log_MT_Maintain, so a stored 1100 cannot tell the two apart.
        ''' </summary>
        Log_WMS_InPreMain = 1100
        Log_WMS_InMain = 1200
        Log_WMS_OutPreMain = 1300
        Log_WMS_OutMain = 1400
        Log_WMS_Handle = 1500
        Log_WMS_OutSale = 1600
        Log_WMS_Pallet = 1700
        Log_WMS_MovePallet = 1800
        ''' <summary>
        ''' Shares 1800 with Log_WMS_MovePallet, so the two compare equal.
        ''' </summary>
        Log_WMS_Inventory = 1800
        Log_WMS_Process = 1900
        Log_WMS_StkFeeMake = 2000
        Log_WMS_Mortgage = 2100
        Log_WMS_MortRelease = 2101
        Log_WMS_Location = 2500
        '-----------------------------------------------
        Log_MMS_InMain = 4000
        Log_MMS_OutPreMain = 4010
        Log_MMS_OutMain = 4020
        '-----------------------------------------------
        Log_B2C_Express = 3000
        '-----------------------------------------------
    End Enum

End Module


#End Region
