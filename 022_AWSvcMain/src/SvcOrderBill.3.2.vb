' Turns the fields of one order bill into SQL text, resets them to defaults, tracks whether they
' changed, and starts fee accounting for a bill. GetInsertSQL and GetUpdateSQL read the same set
' of private fields that ClearData resets, so a column added to one of them must also be added to
' the other two. ClearData sets the object status to new, and ChangeObjStatus moves an original
' object to modified. MakingAccount picks one of two accounting routines from a system value and
' then runs a procedure for the bill. MakingAccountSingle calls MakingAccount once for each of the
' bill's fee rows that still has no account.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports CalvoBex.SysConst
Imports CalvoBex.SysFunc
Imports CalvoBex.SysTableFields

Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Builds a single UPDATE that writes every mapped column from the current field values, so any
    ''' field left unset overwrites the stored value with its default. Integer fields go in bare
    ''' through CStr. Text fields are quoted and first passed through SB_FormatSQLString. Dates are
    ''' quoted in a fixed format.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderBill Set "
        strSQL = strSQL & "OrderCargoNameID=" & CStr(lOrderCargoNameID) & ","
        strSQL = strSQL & "OrderCustomID=" & CStr(lOrderCustomID) & ","
        strSQL = strSQL & "OrderCustomerID=" & CStr(lOrderCustomerID) & ","
        strSQL = strSQL & "OrderQuantityID=" & CStr(lOrderQuantityID) & ","
        strSQL = strSQL & "OrderSubQtyID=" & CStr(lOrderSubQtyID) & ","
        strSQL = strSQL & "OrderProfitID=" & CStr(lOrderProfitID) & ","
        strSQL = strSQL & "OrderShipperID=" & CStr(lOrderShipperID) & ","
        strSQL = strSQL & "HBillID=" & CStr(lHBillID) & ","
        strSQL = strSQL & "OrderAirID=" & CStr(lOrderAirID) & ","
        strSQL = strSQL & "OrderSeaID=" & CStr(lOrderSeaID) & ","
        strSQL = strSQL & "OrderPortID=" & CStr(lOrderPortID) & ","
        strSQL = strSQL & "TruckBillID=" & CStr(lTruckBillID) & ","
        strSQL = strSQL & "OrderDangerID=" & CStr(lOrderDangerID) & ","
        strSQL = strSQL & "OrderStockID=" & CStr(lOrderStockID) & ","
        strSQL = strSQL & "OrderDisVslvoyageID=" & CStr(lOrderDisVslvoyageID) & ","
        strSQL = strSQL & "AirSeaType=" & CStr(lAirSeaType) & ","
        strSQL = strSQL & "ImExType=" & CStr(lImExType) & ","
        strSQL = strSQL & "WholePartType=" & CStr(lWholePartType) & ","
        strSQL = strSQL & "MBLDeliveryType=" & CStr(lMBLDeliveryType) & ","
        ' Each text value passes through SB_FormatSQLString before it is wrapped in single quotes,
        ' so the quoting of a value inside the literal depends on that helper.
        strSQL = strSQL & "OrderBillCode='" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "SubOrderBillCode='" & G_objService.SB_FormatSQLString(strSubOrderBillCode) & "',"
        strSQL = strSQL & "DRCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        ' Dates are written as yyyy-MM-dd HH:mm:ss. The 1900-01-01 default from ClearData becomes
        ' '1900-01-01 00:00:00' rather than NULL, so such columns are never cleared by this
        ' statement.
        strSQL = strSQL & "MakingDate='" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & VB.Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "TransModeType=" & CStr(lTransModeType) & ","
        strSQL = strSQL & "MstPayModeType=" & CStr(lMstPayModeType) & ","
        strSQL = strSQL & "SubPayModeType=" & CStr(lSubPayModeType) & ","
        strSQL = strSQL & "MstPayModeName='" & G_objService.SB_FormatSQLString(strMstPayModeName) & "',"
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "OpNo='" & G_objService.SB_FormatSQLString(strOPNo) & "',"
        strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & VB.Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate='" & VB.Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "AirCarrierCode='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "StatusOrderBillType=" & CStr(lStatusOrderBillType) & ","
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "OrderBillNote='" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
        strSQL = strSQL & "MBLNote='" & G_objService.SB_FormatSQLString(strMBLNote) & "',"
        strSQL = strSQL & "MBLCloseFlag=" & CStr(lMBLCloseFlag) & ","
        strSQL = strSQL & "MBLCloseDate='" & VB.Format(dtMBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MBLClosePersonNo='" & G_objService.SB_FormatSQLString(strMBLClosePersonNo) & "',"
        strSQL = strSQL & "OverFlag=" & CStr(lOverFlag) & ","
        strSQL = strSQL & "OverDate='" & VB.Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "OBLInnerType=" & CStr(lOBLInnerType) & ","
        strSQL = strSQL & "OrderOperateID=" & CStr(lOrderOperateID) & ","
        strSQL = strSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "VessleCode='" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "PortOverDate='" & VB.Format(dtPortOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OperateType=" & CStr(lOperateType) & ","
        strSQL = strSQL & "OperateResult=" & CStr(lOperateResult) & ","
        strSQL = strSQL & "OrderVslvoyageID=" & CStr(lOrderVslvoyageID) & ","
        strSQL = strSQL & "OverCode='" & G_objService.SB_FormatSQLString(strOverCode) & "',"
        strSQL = strSQL & "TrcRealETADate='" & VB.Format(dtTrcRealETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcIssueNotiDate='" & VB.Format(dtTrcIssueNotiDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcDeVanDate='" & VB.Format(dtTrcDeVanDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcMBadNote='" & G_objService.SB_FormatSQLString(strTrcMBadNote) & "',"
        strSQL = strSQL & "WebMBLFlag=" & CStr(lWebMBLFlag) & ","
        strSQL = strSQL & "WebMBLDate='" & VB.Format(dtWebMBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "WebMBLPersonNo='" & G_objService.SB_FormatSQLString(strWebMBLPersonNo) & "',"
        strSQL = strSQL & "TrcATDDate='" & VB.Format(dtTrcATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LockFeeFlag=" & CStr(lLockFeeFlag) & ","
        strSQL = strSQL & "LockFeeDate='" & VB.Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LockFeePersonNo='" & G_objService.SB_FormatSQLString(strLockFeePersonNo) & "',"
        strSQL = strSQL & "OP1No='" & G_objService.SB_FormatSQLString(strOP1No) & "',"
        strSQL = strSQL & "OP2No='" & G_objService.SB_FormatSQLString(strOP2No) & "',"
        strSQL = strSQL & "OP3No='" & G_objService.SB_FormatSQLString(strOP3No) & "',"
        strSQL = strSQL & "OP4No='" & G_objService.SB_FormatSQLString(strOP4No) & "',"
        strSQL = strSQL & "OP5No='" & G_objService.SB_FormatSQLString(strOP5No) & "',"
        strSQL = strSQL & "SubDepNo='" & G_objService.SB_FormatSQLString(strSubDepNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"

        strSQL = strSQL & "MOut1ID=" & CStr(lMOut1ID) & ","
        strSQL = strSQL & "MOut2ID=" & CStr(lMOut2ID) & ","
        strSQL = strSQL & "MOut3ID=" & CStr(lMOut3ID) & ","

        strSQL = strSQL & "VANType=" & CStr(lVANType) & ","
        strSQL = strSQL & "PreETADate='" & VB.Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' This is the last Set item, so it has no trailing comma because the Where clause follows
        ' directly. A column added after it needs a comma here.
        strSQL = strSQL & "MBarCode='" & G_objService.SB_FormatSQLString(strMBarCode) & "'"

        ' The row is chosen only by lOrderBillID, and that column is never in the Set list. With
        ' the -1 that ClearData assigns, the statement changes only a row whose id is -1.
        strSQL = strSQL & " Where OrderBillID=" & CStr(lOrderBillID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT whose column list leaves out OrderBillID, so this statement never sets that
    ''' column. The order of the column list and the Values list must match item for item, because
    ''' the text pairs them only by position.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderBill ("
        strSQL = strSQL & "OrderCargoNameID,"
        strSQL = strSQL & "OrderCustomID,"
        strSQL = strSQL & "OrderCustomerID,"
        strSQL = strSQL & "OrderQuantityID,"
        strSQL = strSQL & "OrderSubQtyID,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "OrderShipperID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderAirID,"
        strSQL = strSQL & "OrderSeaID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "OrderDangerID,"
        strSQL = strSQL & "OrderStockID,"
        strSQL = strSQL & "OrderDisVslvoyageID,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "MBLDeliveryType,"
        strSQL = strSQL & "OrderBillCode,"
        strSQL = strSQL & "SubOrderBillCode,"
        strSQL = strSQL & "DRCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "TransModeType,"
        strSQL = strSQL & "MstPayModeType,"
        strSQL = strSQL & "SubPayModeType,"
        strSQL = strSQL & "MstPayModeName,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "OpNo,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "AirCarrierCode,"
        strSQL = strSQL & "OrderAgentNo,"
        strSQL = strSQL & "StatusOrderBillType,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "OrderBillNote,"
        strSQL = strSQL & "MBLNote,"
        strSQL = strSQL & "MBLCloseFlag,"
        strSQL = strSQL & "MBLCloseDate,"
        strSQL = strSQL & "MBLClosePersonNo,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "OBLInnerType,"
        strSQL = strSQL & "OrderOperateID,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "VessleCode,"
        strSQL = strSQL & "PortOverDate,"
        strSQL = strSQL & "OperateType,"
        strSQL = strSQL & "OperateResult,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "OverCode,"
        strSQL = strSQL & "TrcRealETADate,"
        strSQL = strSQL & "TrcIssueNotiDate,"
        strSQL = strSQL & "TrcDeVanDate,"
        strSQL = strSQL & "TrcMBadNote,"
        strSQL = strSQL & "WebMBLFlag,"
        strSQL = strSQL & "WebMBLDate,"
        strSQL = strSQL & "WebMBLPersonNo,"
        strSQL = strSQL & "TrcATDDate,"
        strSQL = strSQL & "LockFeeFlag,"
        strSQL = strSQL & "LockFeeDate,"
        strSQL = strSQL & "LockFeePersonNo,"
        strSQL = strSQL & "OP1No,"
        strSQL = strSQL & "OP2No,"
        strSQL = strSQL & "OP3No,"
        strSQL = strSQL & "OP4No,"
        strSQL = strSQL & "OP5No,"
        strSQL = strSQL & "SubDepNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MOut1ID,"
        strSQL = strSQL & "MOut2ID,"
        strSQL = strSQL & "MOut3ID,"
        strSQL = strSQL & "VANType,"
        strSQL = strSQL & "PreETADate,"
        strSQL = strSQL & "MBarCode"

        ' From here each value must line up with the column named at the same position above. For
        ' example, the twentieth value, OrderBillCode, is the first quoted text value.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lOrderCargoNameID) & ","
        strSQL = strSQL & CStr(lOrderCustomID) & ","
        strSQL = strSQL & CStr(lOrderCustomerID) & ","
        strSQL = strSQL & CStr(lOrderQuantityID) & ","
        strSQL = strSQL & CStr(lOrderSubQtyID) & ","
        strSQL = strSQL & CStr(lOrderProfitID) & ","
        strSQL = strSQL & CStr(lOrderShipperID) & ","
        strSQL = strSQL & CStr(lHBillID) & ","
        strSQL = strSQL & CStr(lOrderAirID) & ","
        strSQL = strSQL & CStr(lOrderSeaID) & ","
        strSQL = strSQL & CStr(lOrderPortID) & ","
        strSQL = strSQL & CStr(lTruckBillID) & ","
        strSQL = strSQL & CStr(lOrderDangerID) & ","
        strSQL = strSQL & CStr(lOrderStockID) & ","
        strSQL = strSQL & CStr(lOrderDisVslvoyageID) & ","
        strSQL = strSQL & CStr(lAirSeaType) & ","
        strSQL = strSQL & CStr(lImExType) & ","
        strSQL = strSQL & CStr(lWholePartType) & ","
        strSQL = strSQL & CStr(lMBLDeliveryType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubOrderBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        ' MakingDate comes from the field, which ClearData sets to today's date with a zero time
        ' part.
        strSQL = strSQL & "'" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Unlike the update, LatestDate is not taken from dtLatestDate; it comes from
        ' SB_GetTimeNow at build time. The next value for LatestPersonNo comes from
        ' LG_GetParaStr(101), not from strLatestPersonNo, so these two fields are ignored on
        ' insert.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & CStr(lTransModeType) & ","
        strSQL = strSQL & CStr(lMstPayModeType) & ","
        strSQL = strSQL & CStr(lSubPayModeType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstPayModeName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & VB.Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & VB.Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & CStr(lStatusOrderBillType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLNote) & "',"
        strSQL = strSQL & CStr(lMBLCloseFlag) & ","
        strSQL = strSQL & "'" & VB.Format(dtMBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLClosePersonNo) & "',"
        strSQL = strSQL & CStr(lOverFlag) & ","
        strSQL = strSQL & "'" & VB.Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & CStr(lOBLInnerType) & ","
        strSQL = strSQL & CStr(lOrderOperateID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "'" & VB.Format(dtPortOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lOperateType) & ","
        strSQL = strSQL & CStr(lOperateResult) & ","
        strSQL = strSQL & CStr(lOrderVslvoyageID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCode) & "',"
        strSQL = strSQL & "'" & VB.Format(dtTrcRealETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & VB.Format(dtTrcIssueNotiDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & VB.Format(dtTrcDeVanDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrcMBadNote) & "',"
        strSQL = strSQL & CStr(lWebMBLFlag) & ","
        strSQL = strSQL & "'" & VB.Format(dtWebMBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWebMBLPersonNo) & "',"
        strSQL = strSQL & "'" & VB.Format(dtTrcATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lLockFeeFlag) & ","
        strSQL = strSQL & "'" & VB.Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLockFeePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & CStr(lMOut1ID) & ","
        strSQL = strSQL & CStr(lMOut2ID) & ","
        strSQL = strSQL & CStr(lMOut3ID) & ","
        strSQL = strSQL & CStr(lVANType) & ","
        strSQL = strSQL & "'" & VB.Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The final value has no trailing comma, and the closing parenthesis is added on the next
        ' line. A new column needs a comma here and a matching name at the end of the column list.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBarCode) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the fields to the defaults used for a new bill. When bCopy is True, the block of
    ''' type, pay mode, agent, staff, carrier, class and department fields keeps its current values,
    ''' so a copy keeps that setup while getting new ids, codes, dates and flags.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' Only these fields depend on bCopy. Everything after End If is reset in both cases.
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
        ' Vessel, voyage and port-over data are reset even when copying, so a copy never keeps the
        ' original's sailing details.
        strVessleName = ""
        strVoyage = ""
        ' 1900-01-01 serves as the empty date throughout. The SQL builders write it out literally
        ' as '1900-01-01 00:00:00'.
        dtShippingDate = CDate("1900-01-01")
        dtArriveDate = CDate("1900-01-01")
        strVessleNameC = ""
        lOBLInnerType = 0
        ' OrderOperateID defaults to -1 like the other link ids, while the nearby type and result
        ' values default to 0.
        lOrderOperateID = -1
        strVessleNo = ""
        strVessleCode = ""
        dtPortOverDate = CDate("1900-01-01")
        lOperateType = 0
        lOperateResult = 0

        ' Marking the object new and setting lOrderBillID to -1 means the object no longer points
        ' at any stored row.
        lObjStatus = SysObjStatusConstants.SYS_OBJ_NEW
        ' All link ids, from here down to lOrderVslvoyageID, use -1 as their unset value.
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
        ' MakingDate and LatestDate default to today with no time part, not to the 1900
        ' placeholder. On insert, LatestDate is replaced by SB_GetTimeNow anyway.
        dtMakingDate = VB.DateAndTime.Today
        strMakingPersonNo = ""
        dtLatestDate = VB.DateAndTime.Today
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
        ' strSysFlowAtt is reset here but is written by neither SQL builder in this class.
        strSysFlowAtt = ""

        strOP1No = ""
        strOP2No = ""
        strOP3No = ""
        strOP4No = ""
        strOP5No = ""
        strSubDepNo = ""
        strSectionNo = ""
        ' The three MOut ids use -1 like the other link ids, while VANType below defaults to 0.
        lMOut1ID = -1
        lMOut2ID = -1
        lMOut3ID = -1
        lVANType = 0
        dtPreETADate = CDate("1900-01-01")
        strMBarCode = ""
    End Sub

    ''' <summary>
    ''' New-object defaults are the same as a full reset, with bCopy False, so the copied setup
    ''' fields are cleared too.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only an object in the original state changes, becoming modified. A new object stays new and
    ''' a deleted one stays deleted, so marking a change never turns a pending insert or delete into
    ''' an update.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_OBJ_NEW
            Case SysObjStatusConstants.SYS_OBJ_MODIFIED
            Case SysObjStatusConstants.SYS_OBJ_ORIGNAL
                lObjStatus = SysObjStatusConstants.SYS_OBJ_MODIFIED
            Case SysObjStatusConstants.SYS_OBJ_DELETE
        End Select
    End Sub

    'Making Accounts
    Public Function MakingAccount(Optional ByVal lCurrOrderBillID As Integer = -1, Optional ByVal AttachstrSQL As String = "") As Integer
        ' A missing or non-positive id falls back to this object's own lOrderBillID. For example,
        ' a call with -1 on an object holding 57 works on bill 57.
        If lCurrOrderBillID <= 0 Then
            lCurrOrderBillID = lOrderBillID
        End If
        ' SB_MyVal turns the stored system value into a number so it can be compared with 1 below.
        Dim dCtrlVerify As Double = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10500))
        ' Only an exact 1 selects OrderBillMakingAccountQuareVia. Any other value, including 0,
        ' goes to OrderBillMakingAccount.
        If dCtrlVerify = 1 Then
            MakingAccount = OrderBillMakingAccountQuareVia(lCurrOrderBillID, AttachstrSQL)
        Else
            MakingAccount = OrderBillMakingAccount(lCurrOrderBillID, AttachstrSQL)
        End If
        ' Runs after either accounting routine, whatever that routine returned, with the bill id
        ' that was actually used. Every call to MakingAccount therefore runs this procedure once.
        ExecProcedure(G_objService, 2, 0, lCurrOrderBillID, -1, "", "")
    End Function

    ''' <summary>
    ''' Runs the accounting for each unaccounted fee row separately instead of for the whole bill in
    ''' one call. It returns the result of the last per-fee call, or -1 when the id is invalid or no
    ''' fee row matches.
    ''' </summary>
    Public Function MakingAccountSingle(ByVal lCurrOrderBillID As Integer, ByVal AttachstrSQL As String) As Integer
        ' Unlike MakingAccount, a non-positive id is rejected here and does not fall back to
        ' lOrderBillID. The message is stored in strErrorMsg and -1 is returned.
        If lCurrOrderBillID <= 0 Then
            strErrorMsg = "OrderBillID值错误!"
            Return -1
        End If
        Dim R As ADODB.Recordset
        Dim sNow As String
        Dim iTarget As Integer
        iTarget = -1
        ' Picks this bill's fee rows whose AccountID is below zero. AttachstrSQL is appended after
        ' the closing parenthesis of the Where clause, so it must be a fragment that can follow
        ' it, such as one starting with And. An empty string adds no filter.
        R = G_objService.DB_ExecSelectSQL("Select OrderFeeID " & _
                                "From SvcOrderFee Where SvcOrderFee.AccountID<0 And (SvcOrderFee.OrderBillID=" & CStr(lCurrOrderBillID) & ") " & AttachstrSQL, False)
        Try
        ' For example, if fee rows 11 and 12 match, MakingAccount runs twice, once with " And
        ' SvcOrderFee.OrderFeeID=11" and once with 12. The value of iTarget then comes from the
        ' second call.
        While (R.EOF = False)
            ' Only this one-row filter is passed on, so the caller's AttachstrSQL limits which
            ' fees are picked here but does not reach the accounting call itself.
            sNow = " And SvcOrderFee.OrderFeeID=" & R.Fields("OrderFeeID").Value
            ' Each pass goes through MakingAccount, so the system value is read again and the
            ' follow-up procedure runs once per fee row, not once per bill.
            iTarget = MakingAccount(lCurrOrderBillID, sNow)
            R.MoveNext()
        End While
        Finally
            ' The recordset is closed in Finally, so it is also closed when a per-fee call throws.
            R.Close()
        End Try
        ' Only the last result survives, so an earlier call that failed is not reflected in the
        ' returned value.
        Return iTarget
    End Function
End Class
