''' <summary>
''' lPrcType codes of modDBProcedure.ExecProcedure, the numbers the other parts' ExecProcedure callers pass
''' (1 profit, 5-8 OBL/truck/schedule, 30-36 bills, 50-73 checks, 200-271 WMS/MMS). 280 is the yard's in/out.
''' </summary>
Module modPrcConst
    ''' <summary>
    ''' Const values are copied into each caller when it is compiled, so changing a number here only
    ''' reaches code that is rebuilt against this module.
    ''' </summary>
    Public Const SYS_PRC_CALCULATEPROFIT As Integer = 1
    Public Const SYS_PRC_CALCULATEOBLPROFIT As Integer = 5
    Public Const SYS_PRC_CALCULATETRUCKPROFIT As Integer = 6
    Public Const SYS_PRC_CALCULATEVSLSCHEDULE As Integer = 8
    ''' <summary>
    ''' 30, 31, 35 and 36 have the same numbers as PrcConBill, PrcMakeAcc, PrcMakeMBL and
    ''' PrcMBLAddHBL in SvcProcedureTypeConstants; 32 has no constant here.
    ''' </summary>
    Public Const SYS_PRC_PRCCONBILL As Integer = 30
    Public Const SYS_PRC_PRCMAKEACC As Integer = 31
    Public Const SYS_PRC_PRCMAKEMBL As Integer = 35
    Public Const SYS_PRC_PRCMBLADDHBL As Integer = 36
    ''' <summary>
    ''' 50 to 53 equal PrcChkMBL, PrcChkHBL, PrcOverMBL and PrcOverHBL there, in the same order,
    ''' just as 69 to 73 equal that enum's stock-check members.
    ''' </summary>
    Public Const SYS_PRC_SVCCHKMBL As Integer = 50
    Public Const SYS_PRC_SVCCHKHBL As Integer = 51
    Public Const SYS_PRC_SVCOVERMBL As Integer = 52
    Public Const SYS_PRC_SVCOVERHBL As Integer = 53
    Public Const SYS_PRC_SVCCHKSTKCARGODTL As Integer = 69
    Public Const SYS_PRC_SVCCHKSTKINMAIN As Integer = 70
    Public Const SYS_PRC_SVCCHKSTKINITEM As Integer = 71
    Public Const SYS_PRC_SVCCHKSTKOUTMAIN As Integer = 72
    Public Const SYS_PRC_SVCCHKSTKOUTITEM As Integer = 73
    Public Const SYS_PRC_WMSINMAIN As Integer = 200
    Public Const SYS_PRC_WMSINITEM As Integer = 201
    Public Const SYS_PRC_WMSOUTMAIN As Integer = 205
    Public Const SYS_PRC_WMSOUTITEM As Integer = 206
    Public Const SYS_PRC_WMSPALLET As Integer = 210
    Public Const SYS_PRC_WMSPALLETDTL As Integer = 211
    Public Const SYS_PRC_WMSOUTPREITEM As Integer = 215
    Public Const SYS_PRC_WMSINPREITEM As Integer = 220
    Public Const SYS_PRC_WMSOUTPREITEMDTL As Integer = 225
    ''' <summary>
    ''' Each MMS code sits 50 above its WMS partner (200 to 250, 206 to 256, 215 to 265, 220 to
    ''' 270); 210, 211 and 225 have no MMS partner.
    ''' </summary>
    Public Const SYS_PRC_MMSINMAIN As Integer = 250
    Public Const SYS_PRC_MMSINITEM As Integer = 251
    Public Const SYS_PRC_MMSOUTMAIN As Integer = 255
    Public Const SYS_PRC_MMSOUTITEM As Integer = 256
    Public Const SYS_PRC_MMSOUTPREITEM As Integer = 265
    Public Const SYS_PRC_MMSINPREITEM As Integer = 270
    Public Const SYS_PRC_PRCCONYINOUT As Integer = 280
End Module
