' Builds the SQL text that saves one SvcOrderBill row, resets the object's fields, and triggers
' fee accounting for a bill. GetUpdateSQL and GetInsertSQL read the same member fields that
' ClearData resets, so a field added to the record has to be handled in all three. ClearData puts
' the fields into an unsaved state: IDs at -1, types and flags at 0, strings empty and tracking
' dates at 1900-01-01. SetDefaultNew applies the full reset, and ChangeObjStatus moves a Normal
' object to ReadyNew. MakingAccount picks one of two accounting routines from a system setting and
' then calls modDBProcedure.ExecProcedure, and MakingAccountSingle drives MakingAccount once for
' each fee that has no account yet.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ADODB
Imports CalvoBex.AWComDB
Imports CalvoBex.SysUserGrant
Imports CalvoBex.SysConst

Imports EvaluationEngine.EvaluationEngine

Imports AWSysPrevlige.SysFuncPrevlige
Imports Fennoza.AWSysScript

Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Builds one UPDATE statement that writes every persisted field back to the row whose
    ''' OrderBillID equals lOrderBillID. Each value is inlined as literal text. Integers are
    ''' appended as they are, strings are passed through SB_FormatSQLString and wrapped in single
    ''' quotes, and dates are formatted as quoted text. The statement depends on lOrderBillID
    ''' holding the saved row's ID. After ClearData it is -1, so the WHERE clause would read
    ''' OrderBillID=-1.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strUpdateSQL As String
        strUpdateSQL = "Update SvcOrderBill Set "
        ' Integer fields are concatenated without quotes, so the -1 that ClearData leaves in an
        ' unset ID is written as the literal -1 rather than NULL.
        strUpdateSQL = strUpdateSQL & "OrderCargoNameID=" & lOrderCargoNameID & ","
        strUpdateSQL = strUpdateSQL & "OMSLSOrderID=" & lOMSLSOrderID & ","
        strUpdateSQL = strUpdateSQL & "OrderCustomID=" & lOrderCustomID & ","
        strUpdateSQL = strUpdateSQL & "OrderCustomerID=" & lOrderCustomerID & ","
        strUpdateSQL = strUpdateSQL & "OrderQuantityID=" & lOrderQuantityID & ","
        strUpdateSQL = strUpdateSQL & "OrderSubQtyID=" & lOrderSubQtyID & ","
        strUpdateSQL = strUpdateSQL & "OrderProfitID=" & lOrderProfitID & ","
        strUpdateSQL = strUpdateSQL & "OrderShipperID=" & lOrderShipperID & ","
        strUpdateSQL = strUpdateSQL & "HBillID=" & lHBillID & ","
        strUpdateSQL = strUpdateSQL & "OrderAirID=" & lOrderAirID & ","
        strUpdateSQL = strUpdateSQL & "OrderSeaID=" & lOrderSeaID & ","
        strUpdateSQL = strUpdateSQL & "OrderPortID=" & lOrderPortID & ","
        strUpdateSQL = strUpdateSQL & "TruckBillID=" & lTruckBillID & ","
        strUpdateSQL = strUpdateSQL & "OrderDangerID=" & lOrderDangerID & ","
        strUpdateSQL = strUpdateSQL & "OrderStockID=" & lOrderStockID & ","
        strUpdateSQL = strUpdateSQL & "OrderDisVslvoyageID=" & lOrderDisVslvoyageID & ","
        strUpdateSQL = strUpdateSQL & "AirSeaType=" & lAirSeaType & ","
        strUpdateSQL = strUpdateSQL & "ImExType=" & lImExType & ","
        strUpdateSQL = strUpdateSQL & "WholePartType=" & lWholePartType & ","
        strUpdateSQL = strUpdateSQL & "MBLDeliveryType=" & lMBLDeliveryType & ","
        ' Every text column gets the same treatment: SB_FormatSQLString first, then enclosing
        ' single quotes. A new string column should follow this pattern so its value stays inside
        ' the quotes.
        strUpdateSQL = strUpdateSQL & "OrderBillCode='" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strUpdateSQL = strUpdateSQL & "SubOrderBillCode='" & G_objService.SB_FormatSQLString(strSubOrderBillCode) & "',"
        strUpdateSQL = strUpdateSQL & "DRCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        ' Dates use a 24-hour pattern, so a date reset by ClearData is written as '1900-01-01
        ' 00:00:00', and a date set to Today is written with a 00:00:00 time.
        strUpdateSQL = strUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' On update, LatestDate and LatestPersonNo come from the fields dtLatestDate and
        ' strLatestPersonNo. GetInsertSQL fills the same two columns from the current time and a
        ' parameter instead.
        strUpdateSQL = strUpdateSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "TransModeType=" & lTransModeType & ","
        strUpdateSQL = strUpdateSQL & "MstPayModeType=" & lMstPayModeType & ","
        strUpdateSQL = strUpdateSQL & "SubPayModeType=" & lSubPayModeType & ","
        strUpdateSQL = strUpdateSQL & "MstPayModeName='" & G_objService.SB_FormatSQLString(strMstPayModeName) & "',"
        strUpdateSQL = strUpdateSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strUpdateSQL = strUpdateSQL & "OpNo='" & G_objService.SB_FormatSQLString(strOPNo) & "',"
        strUpdateSQL = strUpdateSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strUpdateSQL = strUpdateSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strUpdateSQL = strUpdateSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strUpdateSQL = strUpdateSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strUpdateSQL = strUpdateSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strUpdateSQL = strUpdateSQL & "AirCarrierCode='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strUpdateSQL = strUpdateSQL & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strUpdateSQL = strUpdateSQL & "StatusOrderBillType=" & lStatusOrderBillType & ","
        strUpdateSQL = strUpdateSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strUpdateSQL = strUpdateSQL & "OrderBillNote='" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
        strUpdateSQL = strUpdateSQL & "MBLNote='" & G_objService.SB_FormatSQLString(strMBLNote) & "',"
        strUpdateSQL = strUpdateSQL & "MBLCloseFlag=" & lMBLCloseFlag & ","
        strUpdateSQL = strUpdateSQL & "MBLCloseDate='" & Format(dtMBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "MBLClosePersonNo='" & G_objService.SB_FormatSQLString(strMBLClosePersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "OverFlag=" & lOverFlag & ","
        strUpdateSQL = strUpdateSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strUpdateSQL = strUpdateSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strUpdateSQL = strUpdateSQL & "OBLInnerType=" & lOBLInnerType & ","
        strUpdateSQL = strUpdateSQL & "OrderOperateID=" & lOrderOperateID & ","
        strUpdateSQL = strUpdateSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strUpdateSQL = strUpdateSQL & "VessleCode='" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strUpdateSQL = strUpdateSQL & "PortOverDate='" & Format(dtPortOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "OperateType=" & lOperateType & ","
        strUpdateSQL = strUpdateSQL & "OperateResult=" & lOperateResult & ","
        strUpdateSQL = strUpdateSQL & "OrderVslvoyageID=" & lOrderVslvoyageID & ","
        strUpdateSQL = strUpdateSQL & "OverCode='" & G_objService.SB_FormatSQLString(strOverCode) & "',"
        strUpdateSQL = strUpdateSQL & "TrcRealETADate='" & Format(dtTrcRealETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "TrcIssueNotiDate='" & Format(dtTrcIssueNotiDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "TrcDeVanDate='" & Format(dtTrcDeVanDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "TrcMBadNote='" & G_objService.SB_FormatSQLString(strTrcMBadNote) & "',"
        strUpdateSQL = strUpdateSQL & "WebMBLFlag=" & lWebMBLFlag & ","
        strUpdateSQL = strUpdateSQL & "WebMBLDate='" & Format(dtWebMBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "WebMBLPersonNo='" & G_objService.SB_FormatSQLString(strWebMBLPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "TrcATDDate='" & Format(dtTrcATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "LockFeeFlag=" & lLockFeeFlag & ","
        strUpdateSQL = strUpdateSQL & "LockFeeDate='" & Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "LockFeePersonNo='" & G_objService.SB_FormatSQLString(strLockFeePersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "OP1No='" & G_objService.SB_FormatSQLString(strOP1No) & "',"
        strUpdateSQL = strUpdateSQL & "OP2No='" & G_objService.SB_FormatSQLString(strOP2No) & "',"
        strUpdateSQL = strUpdateSQL & "OP3No='" & G_objService.SB_FormatSQLString(strOP3No) & "',"
        strUpdateSQL = strUpdateSQL & "OP4No='" & G_objService.SB_FormatSQLString(strOP4No) & "',"
        strUpdateSQL = strUpdateSQL & "OP5No='" & G_objService.SB_FormatSQLString(strOP5No) & "',"
        strUpdateSQL = strUpdateSQL & "SubDepNo='" & G_objService.SB_FormatSQLString(strSubDepNo) & "',"
        strUpdateSQL = strUpdateSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strUpdateSQL = strUpdateSQL & "MOut1ID=" & lMOut1ID & ","
        strUpdateSQL = strUpdateSQL & "MOut2ID=" & lMOut2ID & ","
        strUpdateSQL = strUpdateSQL & "MOut3ID=" & lMOut3ID & ","
        strUpdateSQL = strUpdateSQL & "VANType=" & lVANType & ","
        strUpdateSQL = strUpdateSQL & "PreETADate='" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "SingleType=" & lSingleType & ","
        strUpdateSQL = strUpdateSQL & "CusAgentNo='" & G_objService.SB_FormatSQLString(strCusAgentNo) & "',"
        ' The last SET item has no trailing comma, because the WHERE clause follows directly. A
        ' column appended after it needs a comma added here.
        strUpdateSQL = strUpdateSQL & "MBarCode='" & G_objService.SB_FormatSQLString(strMBarCode) & "'"
        ' OrderBillID is only used as the key and never appears in the SET list, so an update
        ' cannot change a row's ID.
        strUpdateSQL = strUpdateSQL & " Where OrderBillID=" & lOrderBillID

        GetUpdateSQL = strUpdateSQL
    End Function
    ''' <summary>
    ''' Builds an INSERT statement as two separate lists, the column names and then the values,
    ''' which are matched purely by position. A column added to one list needs its value at the same
    ''' position in the other. OrderBillID is not among the columns, so the statement supplies no
    ''' value for it, and lOrderBillID is ignored here.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strInsertSQL As String
        strInsertSQL = "Insert Into SvcOrderBill ("
        ' The insert column order starts with OMSLSOrderID and then OrderCargoNameID, which is the
        ' reverse of the first two SET items in GetUpdateSQL. Align additions against this list,
        ' not against the update builder.
        strInsertSQL = strInsertSQL & "OMSLSOrderID,"
        strInsertSQL = strInsertSQL & "OrderCargoNameID,"
        strInsertSQL = strInsertSQL & "OrderCustomID,"
        strInsertSQL = strInsertSQL & "OrderCustomerID,"
        strInsertSQL = strInsertSQL & "OrderQuantityID,"
        strInsertSQL = strInsertSQL & "OrderSubQtyID,"
        strInsertSQL = strInsertSQL & "OrderProfitID,"
        strInsertSQL = strInsertSQL & "OrderShipperID,"
        strInsertSQL = strInsertSQL & "HBillID,"
        strInsertSQL = strInsertSQL & "OrderAirID,"
        strInsertSQL = strInsertSQL & "OrderSeaID,"
        strInsertSQL = strInsertSQL & "OrderPortID,"
        strInsertSQL = strInsertSQL & "TruckBillID,"
        strInsertSQL = strInsertSQL & "OrderDangerID,"
        strInsertSQL = strInsertSQL & "OrderStockID,"
        strInsertSQL = strInsertSQL & "OrderDisVslvoyageID,"
        strInsertSQL = strInsertSQL & "AirSeaType,"
        strInsertSQL = strInsertSQL & "ImExType,"
        strInsertSQL = strInsertSQL & "WholePartType,"
        strInsertSQL = strInsertSQL & "MBLDeliveryType,"
        strInsertSQL = strInsertSQL & "OrderBillCode,"
        strInsertSQL = strInsertSQL & "SubOrderBillCode,"
        strInsertSQL = strInsertSQL & "DRCode,"
        strInsertSQL = strInsertSQL & "MakingDate,"
        strInsertSQL = strInsertSQL & "MakingPersonNo,"
        strInsertSQL = strInsertSQL & "LatestDate,"
        strInsertSQL = strInsertSQL & "LatestPersonNo,"
        strInsertSQL = strInsertSQL & "TransModeType,"
        strInsertSQL = strInsertSQL & "MstPayModeType,"
        strInsertSQL = strInsertSQL & "SubPayModeType,"
        strInsertSQL = strInsertSQL & "MstPayModeName,"
        strInsertSQL = strInsertSQL & "AgentNo,"
        strInsertSQL = strInsertSQL & "OpNo,"
        strInsertSQL = strInsertSQL & "SalesNo,"
        strInsertSQL = strInsertSQL & "VessleName,"
        strInsertSQL = strInsertSQL & "Voyage,"
        strInsertSQL = strInsertSQL & "ShippingDate,"
        strInsertSQL = strInsertSQL & "ArriveDate,"
        strInsertSQL = strInsertSQL & "LinerNo,"
        strInsertSQL = strInsertSQL & "CarrierNo,"
        strInsertSQL = strInsertSQL & "AirCarrierCode,"
        strInsertSQL = strInsertSQL & "OrderAgentNo,"
        strInsertSQL = strInsertSQL & "StatusOrderBillType,"
        strInsertSQL = strInsertSQL & "DepartmentNo,"
        strInsertSQL = strInsertSQL & "OrderBillNote,"
        strInsertSQL = strInsertSQL & "MBLNote,"
        strInsertSQL = strInsertSQL & "MBLCloseFlag,"
        strInsertSQL = strInsertSQL & "MBLCloseDate,"
        strInsertSQL = strInsertSQL & "MBLClosePersonNo,"
        strInsertSQL = strInsertSQL & "OverFlag,"
        strInsertSQL = strInsertSQL & "OverDate,"
        strInsertSQL = strInsertSQL & "OverPersonNo,"
        strInsertSQL = strInsertSQL & "ClassNo,"
        strInsertSQL = strInsertSQL & "VessleNameC,"
        strInsertSQL = strInsertSQL & "OBLInnerType,"
        strInsertSQL = strInsertSQL & "OrderOperateID,"
        strInsertSQL = strInsertSQL & "VessleNo,"
        strInsertSQL = strInsertSQL & "VessleCode,"
        strInsertSQL = strInsertSQL & "PortOverDate,"
        strInsertSQL = strInsertSQL & "OperateType,"
        strInsertSQL = strInsertSQL & "OperateResult,"
        strInsertSQL = strInsertSQL & "OrderVslvoyageID,"
        strInsertSQL = strInsertSQL & "OverCode,"
        strInsertSQL = strInsertSQL & "TrcRealETADate,"
        strInsertSQL = strInsertSQL & "TrcIssueNotiDate,"
        strInsertSQL = strInsertSQL & "TrcDeVanDate,"
        strInsertSQL = strInsertSQL & "TrcMBadNote,"
        strInsertSQL = strInsertSQL & "WebMBLFlag,"
        strInsertSQL = strInsertSQL & "WebMBLDate,"
        strInsertSQL = strInsertSQL & "WebMBLPersonNo,"
        strInsertSQL = strInsertSQL & "TrcATDDate,"
        strInsertSQL = strInsertSQL & "LockFeeFlag,"
        strInsertSQL = strInsertSQL & "LockFeeDate,"
        strInsertSQL = strInsertSQL & "LockFeePersonNo,"
        strInsertSQL = strInsertSQL & "OP1No,"
        strInsertSQL = strInsertSQL & "OP2No,"
        strInsertSQL = strInsertSQL & "OP3No,"
        strInsertSQL = strInsertSQL & "OP4No,"
        strInsertSQL = strInsertSQL & "OP5No,"
        strInsertSQL = strInsertSQL & "SubDepNo,"
        strInsertSQL = strInsertSQL & "SectionNo,"
        strInsertSQL = strInsertSQL & "MOut1ID,"
        strInsertSQL = strInsertSQL & "MOut2ID,"
        strInsertSQL = strInsertSQL & "MOut3ID,"
        strInsertSQL = strInsertSQL & "VANType,"
        strInsertSQL = strInsertSQL & "PreETADate,"
        strInsertSQL = strInsertSQL & "SingleType,"
        strInsertSQL = strInsertSQL & "CusAgentNo,"
        ' The final column name has no trailing comma, since the closing parenthesis and the
        ' Values keyword come next.
        strInsertSQL = strInsertSQL & "MBarCode"
        ' From here each value must sit at the same position as its column above. For example, the
        ' 21st value is the quoted OrderBillCode, matching the 21st column name.
        strInsertSQL = strInsertSQL & ") Values("
        ' The values follow the insert column order, so lOMSLSOrderID comes first and
        ' lOrderCargoNameID second.
        strInsertSQL = strInsertSQL & lOMSLSOrderID & ","
        strInsertSQL = strInsertSQL & lOrderCargoNameID & ","
        strInsertSQL = strInsertSQL & lOrderCustomID & ","
        strInsertSQL = strInsertSQL & lOrderCustomerID & ","
        strInsertSQL = strInsertSQL & lOrderQuantityID & ","
        strInsertSQL = strInsertSQL & lOrderSubQtyID & ","
        strInsertSQL = strInsertSQL & lOrderProfitID & ","
        strInsertSQL = strInsertSQL & lOrderShipperID & ","
        strInsertSQL = strInsertSQL & lHBillID & ","
        strInsertSQL = strInsertSQL & lOrderAirID & ","
        strInsertSQL = strInsertSQL & lOrderSeaID & ","
        strInsertSQL = strInsertSQL & lOrderPortID & ","
        strInsertSQL = strInsertSQL & lTruckBillID & ","
        strInsertSQL = strInsertSQL & lOrderDangerID & ","
        strInsertSQL = strInsertSQL & lOrderStockID & ","
        strInsertSQL = strInsertSQL & lOrderDisVslvoyageID & ","
        strInsertSQL = strInsertSQL & lAirSeaType & ","
        strInsertSQL = strInsertSQL & lImExType & ","
        strInsertSQL = strInsertSQL & lWholePartType & ","
        strInsertSQL = strInsertSQL & lMBLDeliveryType & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSubOrderBillCode) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate is taken from SB_GetTimeNow and LatestPersonNo from LG_GetParaStr(101), not
        ' from dtLatestDate or strLatestPersonNo. Neither value passes through SB_FormatSQLString;
        ' each is only wrapped in quotes.
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strInsertSQL = strInsertSQL & lTransModeType & ","
        strInsertSQL = strInsertSQL & lMstPayModeType & ","
        strInsertSQL = strInsertSQL & lSubPayModeType & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strMstPayModeName) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOPNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        ' Status, flag and type fields among the values are unquoted integers, in the same way as
        ' the leading ID columns.
        strInsertSQL = strInsertSQL & lStatusOrderBillType & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strMBLNote) & "',"
        strInsertSQL = strInsertSQL & lMBLCloseFlag & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtMBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strMBLClosePersonNo) & "',"
        strInsertSQL = strInsertSQL & lOverFlag & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strInsertSQL = strInsertSQL & lOBLInnerType & ","
        strInsertSQL = strInsertSQL & lOrderOperateID & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtPortOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & lOperateType & ","
        strInsertSQL = strInsertSQL & lOperateResult & ","
        strInsertSQL = strInsertSQL & lOrderVslvoyageID & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOverCode) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtTrcRealETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtTrcIssueNotiDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtTrcDeVanDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strTrcMBadNote) & "',"
        strInsertSQL = strInsertSQL & lWebMBLFlag & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtWebMBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strWebMBLPersonNo) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtTrcATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & lLockFeeFlag & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strLockFeePersonNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOP1No) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOP2No) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOP3No) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOP4No) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOP5No) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSubDepNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strInsertSQL = strInsertSQL & lMOut1ID & ","
        strInsertSQL = strInsertSQL & lMOut2ID & ","
        strInsertSQL = strInsertSQL & lMOut3ID & ","
        strInsertSQL = strInsertSQL & lVANType & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & lSingleType & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCusAgentNo) & "',"
        ' The last value has no trailing comma, and the closing parenthesis is appended next to
        ' finish the Values list.
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strMBarCode) & "'"
        strInsertSQL = strInsertSQL & ")"
        GetInsertSQL = strInsertSQL
    End Function


    ''' <summary>
    ''' Resets the object to an unsaved state. IDs become -1, types and flags 0, strings empty and
    ''' tracking dates 1900-01-01. MakingDate and LatestDate become Today, and the status becomes
    ''' Standby. When bCopy is True, the first block is skipped, so the transport, payment, agent,
    ''' operator, sales, carrier, class and department settings survive while all IDs, codes, vessel
    ''' data and dates are reset. bCopy is never assigned here, even though it is ByRef.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        ' Only a full clear (bCopy False, the default) resets these classification and party
        ' fields. A copy keeps them.
        If bCopy = False Then
            lAirSeaType = 0
            lImExType = 0
            lWholePartType = 0
            lTransModeType = 0
            lMstPayModeType = 0
            lSubPayModeType = 0
            strMstPayModeName = ""
            lMBLDeliveryType = 0
            strAgentNo = ""
            strOPNo = ""
            strSalesNo = ""
            strLinerNo = ""
            strCarrierNo = ""
            strAirCarrierCode = ""
            strOrderAgentNo = ""
            strClassNo = ""
            strDepartmentNo = ""
        End If

        ' Everything from here on is reset whatever bCopy is, including vessel, voyage and the
        ' shipping and arrival dates.
        strVessleName = ""
        strVoyage = ""
        dtShippingDate = CDate("1900-01-01")
        dtArriveDate = CDate("1900-01-01")
        strVessleNameC = ""
        lOBLInnerType = 0
        ' ID-style fields use -1 as their empty value, as lOrderOperateID does here, while type
        ' and result fields such as lOBLInnerType and lOperateType use 0.
        lOrderOperateID = -1
        strVessleNo = ""
        strVessleCode = ""
        dtPortOverDate = CDate("1900-01-01")
        lOperateType = 0
        lOperateResult = 0

        ' Standby is one of the states that ChangeObjStatus leaves alone, so a cleared object is
        ' not moved to ReadyNew by it.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Standby
        lOMSLSOrderID = -1
        ' With lOrderBillID at -1, GetUpdateSQL would target OrderBillID=-1, and MakingAccount
        ' called without an argument would fall back to -1.
        lOrderBillID = -1

        lOrderCargoNameID = -1
        lOrderCustomID = -1
        lOrderCustomerID = -1
        lOrderQuantityID = -1
        lOrderSubQtyID = -1
        lOrderProfitID = -1
        lOrderShipperID = -1

        lHBillID = -1
        lOrderAirID = -1
        lOrderSeaID = -1
        lOrderPortID = -1

        lTruckBillID = -1
        lOrderDangerID = -1
        lOrderStockID = -1
        lOrderDisVslvoyageID = -1

        lOrderVslvoyageID = -1

        strOrderBillCode = ""
        strSubOrderBillCode = ""
        strDRCode = ""
        ' MakingDate and LatestDate get today's date at midnight rather than the 1900-01-01 value
        ' used for the tracking dates. A freshly cleared object therefore saves today's date in
        ' those columns.
        dtMakingDate = Today
        strMakingPersonNo = ""
        dtLatestDate = Today
        strLatestPersonNo = ""

        lStatusOrderBillType = 0
        strOrderBillNote = ""
        strMBLNote = ""

        lMBLCloseFlag = 0
        dtMBLCloseDate = CDate("1900-01-01")
        strMBLClosePersonNo = ""

        lOverFlag = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        strOverCode = ""

        ' The tracking dates TrcRealETADate, TrcIssueNotiDate and TrcDeVanDate share the
        ' 1900-01-01 empty value, and it is written to the database as a real date.
        dtTrcRealETADate = CDate("1900-01-01")
        dtTrcIssueNotiDate = CDate("1900-01-01")
        dtTrcDeVanDate = CDate("1900-01-01")
        strTrcMBadNote = ""

        lWebMBLFlag = 0
        dtWebMBLDate = CDate("1900-01-01")
        strWebMBLPersonNo = ""

        dtTrcATDDate = CDate("1900-01-01")
        lLockFeeFlag = 0
        dtLockFeeDate = CDate("1900-01-01")
        strLockFeePersonNo = ""

        ' strSysFlowAtt is cleared here but is read by neither SQL builder in this class.
        strSysFlowAtt = ""

        strOP1No = ""
        strOP2No = ""
        strOP3No = ""
        strOP4No = ""
        strOP5No = ""

        strSubDepNo = ""
        strSectionNo = ""
        ' The three MOut IDs follow the -1 rule for IDs, while the SubDepNo and SectionNo strings
        ' become empty.
        lMOut1ID = -1
        lMOut2ID = -1
        lMOut3ID = -1

        lVANType = 0
        dtPreETADate = CDate("1900-01-01")
        strMBarCode = ""
        lSingleType = 0
        strCusAgentNo = ""

    End Sub

    ''' <summary>
    ''' Performs a full reset, because ClearData is called without bCopy and so takes its False
    ''' default.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only a Normal object changes state, moving to ReadyNew. Standby, ReadyNew and Delete exit
    ''' unchanged. Any other value matches no Case and is also left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_Standby
                Exit Sub
            Case SysObjStatusConstants.SysObjStatus_ReadyNew
                Exit Sub
            Case SysObjStatusConstants.SysObjStatus_Normal
                lObjStatus = SysObjStatusConstants.SysObjStatus_ReadyNew
            Case SysObjStatusConstants.SysObjStatus_Delete
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Chooses between two accounting routines for one bill, returns the chosen routine's result,
    ''' and then always calls modDBProcedure.ExecProcedure for the same bill, whatever that result
    ''' was. AttachstrSQL is passed through unchanged as an extra filter for the routine.
    ''' MakingAccountSingle uses it to restrict the work to a single fee.
    ''' </summary>
    Public Function MakingAccount(Optional ByVal lCurrOrderBillID As Integer = -1, _
                                  Optional ByVal AttachstrSQL As String = "") As Integer

        ' A zero or negative argument, including the default -1, falls back to this object's
        ' lOrderBillID. For example, MakingAccount() on an object holding bill 123 works on bill
        ' 123.
        If lCurrOrderBillID <= 0 Then lCurrOrderBillID = lOrderBillID
        ' SB_MyVal turns the stored setting into a number. Only exactly 1 picks the QuareVia
        ' routine, and any other value, including an empty or missing setting that yields 0, takes
        ' the default routine.
        Dim dblValue As Double = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10500))
        If (dblValue = 1) Then
            MakingAccount = OrderBillMakingAccountQuareVia(lCurrOrderBillID, AttachstrSQL)
        Else
            MakingAccount = OrderBillMakingAccount(lCurrOrderBillID, AttachstrSQL)
        End If
        ' Runs after either routine, and its own outcome does not affect the returned value. When
        ' called from MakingAccountSingle, it runs once per fee.
        modDBProcedure.ExecProcedure(G_objService, 2, 0, lCurrOrderBillID, -1, "", "")

    End Function


    ''' <summary>
    ''' Accounts the fees of one bill one at a time. It selects the SvcOrderFee rows of the bill
    ''' whose AccountID is negative, then calls MakingAccount for each with a filter that narrows
    ''' the work to that fee's OrderFeeID. Each fee therefore goes through the system-setting choice
    ''' and the ExecProcedure call separately.
    ''' </summary>
    Public Function MakingAccountSingle(ByVal lCurrOrderBillID As Integer, _
                                        ByVal AttachstrSQL As String) As Integer
        ' Unlike MakingAccount, there is no fallback to lOrderBillID. A non-positive ID is
        ' rejected with -1, and strErrorMsg is set.
        If lCurrOrderBillID <= 0 Then
            strErrorMsg = "OrderBillID值错误!"
            MakingAccountSingle = -1
            Exit Function
        End If

        Dim rsTemp As Recordset
        Dim strSQL As String
        Dim lResult As Integer
        Dim Temp As String
        Dim lFailResult As Integer = 0
        ' Starting at -1 means that a bill with no unaccounted fees, where the loop never runs,
        ' returns -1 rather than a success value.
        lResult = -1
        ' AttachstrSQL is appended after the closing parenthesis of the bill condition, so a
        ' non-empty value must begin with a connective such as And to keep the WHERE clause valid.
        ' It only limits which fees are selected here.
        strSQL = "Select OrderFeeID From SvcOrderFee Where SvcOrderFee.AccountID<0 And " _
                    & "(SvcOrderFee.OrderBillID=" & lCurrOrderBillID & ") " & AttachstrSQL
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do Until rsTemp.EOF
            ' Only this per-fee condition is passed to MakingAccount. The caller's AttachstrSQL is
            ' not passed on, so it affects the selection query and not the accounting call.
            Temp = " And SvcOrderFee.OrderFeeID=" & rsTemp.Fields("OrderFeeID").Value
            lResult = MakingAccount(lCurrOrderBillID, Temp)
            ' Only the first failure is remembered. For example, fee results of 1, -2, -3 and 1
            ' leave lFailResult at -2, so -2 is returned, and the loop still continues through the
            ' remaining fees after a failure.
            If lResult < 0 And lFailResult = 0 Then lFailResult = lResult
            rsTemp.MoveNext()
        Loop
        ' The recordset is closed once every selected fee has been processed.
        rsTemp.Close()
        ' The first negative fee result is returned if any fee failed; otherwise the result of
        ' the last fee is returned.
        If lFailResult < 0 Then lResult = lFailResult
        ' With no failures, the returned value is the last fee's result. Results of 1 and then 1
        ' return 1.
        MakingAccountSingle = lResult

    End Function


End Class
