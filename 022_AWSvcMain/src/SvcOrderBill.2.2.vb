' Reads, copies, saves and deletes one SvcOrderBill record through the shared G_objService
' connection, with lObjStatus deciding what each call may do. CopyFromDB makes an unsaved copy of
' a record by clearing lOrderBillID to -1 and setting the SysCopy status. SaveToDB acts only on
' the create, load and modified states and moves the object to SysDataModified on success. Delete
' removes a record by key and then clears the fields, and LoadDataFromDB fills every field from
' one table row. Every method reports failure by returning False and adding the reason to
' strErrorMsg.
Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.SysUtil
Imports AWSysScript


Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo

    ''****************************************************************************
    ''函数名称：CopyFromDB()
    ''功能：拷贝数据, lKey是要读取的对象码
    ''返回：成功返回true，失败返回false 
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '拷贝数据，如果已经存在，则改变状态
        If (lKey < 0) Then
            ' A negative argument means the object's own ID is used instead; if that is also
            ' negative, for example -1 after a copy, there is nothing to read and False is
            ' returned.
            lKey = lOrderBillID
        End If
        If (lKey < 0) Then
            CopyFromDB = False
            Exit Function
        End If
        
        '拷贝数据，如果已经存在，则改变状态
        If (lKey = lOrderBillID And lObjStatus = SysObjStatusConstants.SysDataModified) Then
            lOrderBillID = -1
            lObjStatus = SysObjStatusConstants.SysCopy
            CopyFromDB = True
            Exit Function
        End If
        
        '下面开始读取数据
        If (LoadFromDB(lKey) = True) Then
            lOrderBillID = -1
            lObjStatus = SysObjStatusConstants.SysCopy
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''****************************************************************************
    ''函数名称：SaveToDB()
    ''功能：保存任务单数据
    ''      如果设置或更新数据不符合要求，返回一个错误信息
    ''返回：成功返回true，失败返回false 
    Public Function SaveToDB(Optional ByVal lOrderBillIDsBitCount As Integer = -1) As Boolean
        ' The optional argument is used only on the create path, where it is passed to
        ' AftInsertAttach.
        Dim blnResult As Boolean
        blnResult = False

        ' Runtime errors and every explicit failure below both end in ErrHandle, which adds
        ' ErrorToString to the message and returns False.
        On Error GoTo ErrHandle

        If (G_objService.DB_IsConnect() = True) Then
            Select Case lObjStatus
            Case SysObjStatusConstants.SysDataCreate
                ' The steps run in order: check the data, set the flow number, then build the
                ' INSERT, so the generated SQL already holds the new flow number.
                CheckOBLData()
                SetFlowNo() '设置流水号
                Dim strSQL As String
                strSQL = GetInsertSQL()
                ' DB_GetInsertID runs the INSERT and returns the new key; only a value above zero
                ' counts as success, and the failing SQL is put into the message for diagnosis.
                lOrderBillID = G_objService.DB_GetInsertID(strSQL, False)
                If lOrderBillID > 0 Then
                    ' The new ID and status are set before the follow-up steps, so
                    ' AftInsertAttach, InsertOrderOperate and UpdateToVslvoyage all work with the
                    ' new key.
                    lObjStatus = SysObjStatusConstants.SysDataModified
                    AftInsertAttach(lOrderBillIDsBitCount)


                    InsertOrderOperate(lOrderBillID) '新建任务单需要生成相应的事务
                    UpdateToVslvoyage(lOrderBillID)

                    blnResult = True
                Else
                    strErrorMsg = "新增数据错误!" & strSQL
                End If

            Case SysObjStatusConstants.SysDataLoad
                Dim strSQL As String

                ' A loaded record is checked and passed to AutoFix(0) before the UPDATE is built,
                ' and the result of AutoFix is ignored on this path.
                CheckOBLData()
                AutoFix(0)


                ' The UPDATE, the text from GetPreOrderString and the optional log insert are
                ' joined with newlines and sent as one batch in a single DB_ExecUpdateSQL call.
                strSQL = GetUpdateSQL() & vbNewLine
                strSQL = strSQL & GetPreOrderString()

                ' The log SQL is added only when strOBLChangeLog holds text; an empty change log
                ' adds nothing.
                If strOBLChangeLog.Length > 0 Then
                    strSQL = strSQL & vbNewLine & _
                            modSysLog.GetAccLogSQL(G_objService, lOrderBillID, SysLogOperateTypeConstants.SysLogOperateModify, strOBLChangeLog, "", "", "", "", 0D, 0, "", "")
                End If

                If (G_objService.DB_ExecUpdateSQL(strSQL, False) = True) Then
                    lObjStatus = SysObjStatusConstants.SysDataModified
                    blnResult = True
                    ' The log entry is written only after the batch succeeds.
                    If strOBLChangeLog.Length > 0 Then
                        G_objService.LG_WriteToLog(strOBLChangeLog, lOrderBillID)
                    End If

                    ' UpdateToVslvoyage runs only after the batch succeeds, as it does on the
                    ' create path.
                    UpdateToVslvoyage(lOrderBillID)
                Else
                    strErrorMsg = "更新数据错误!" & strSQL
                    ' Jumping to ErrHandle also adds ErrorToString, so the message holds both the
                    ' failing SQL and the last error text.
                    GoTo ErrHandle
                End If
            Case SysObjStatusConstants.SysDataModified

                ' An already saved object is written again only when AutoFix(0) returns True; when
                ' it returns False no SQL runs.
                If AutoFix(0) = True Then
                    Dim strSQL As String
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        blnResult = True
                    Else
                        strErrorMsg = "更新数据错误!" & strSQL
                        GoTo ErrHandle
                    End If
                End If
                ' This line sets the result to True on every path of this case that does not jump
                ' to ErrHandle, including the one where AutoFix returned False.
                blnResult = True
            ' Any other status, such as SysCopy from CopyFromDB, is rejected as a state error.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo ErrHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' The explicit Return keeps the normal path from falling through into the handler below.
        Return blnResult
ErrHandle:
        ' The handler adds the last error text to any message already set, so the context given
        ' above is kept.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''****************************************************************************
    ''函数名称：Delete()
    ''功能：删除任务单数据
    ''      如果设置或更新数据不符合要求，返回一个错误信息
    ''返回：成功返回true，失败返回false
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim blnResult As Boolean

        On Error GoTo ErrHandle

        If (lKey < 0) Then
            ' As in CopyFromDB, a negative argument falls back to the object's own ID.
            lKey = lOrderBillID
        End If

        ' Keys below 1 are rejected, so 0 fails here too; for example, Delete() on a copy with ID
        ' -1 fails with the prompt for a number and makes no database call.
        If (lKey < 1) Then
            Delete = False
            strErrorMsg = "请输入编号!"
        Else
            blnResult = False

            If (G_objService.DB_IsConnect() = True) Then
                '删除数据库主记录
                blnResult = DeleteOrderBill(lKey) '删除任务单
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrHandle
            End If

            ' ClearData(False) runs whatever DeleteOrderBill returned, so the fields are cleared
            ' even when the delete did not succeed.
            ClearData(False)
            Delete = blnResult

        End If

        ' The exit keeps the success path out of the handler, which would otherwise set the result
        ' to False.
        Exit Function
ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''****************************************************************************
    ''函数名称：LoadDataFromDB()
    ''功能：读取任务单数据
    ''返回：成功返回true，失败返回false 
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim lResult As Boolean
        On Error GoTo ErrHandle

        Dim strSQL As String
        Dim pRecordset As Recordset

        ' The integer key is joined straight into the SELECT, so exactly one row is expected for
        ' one OrderBillID.
        strSQL = "Select * From SvcOrderBill Where OrderBillID = " & lKey
        pRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When no row is found, the recordset is closed and False is returned with all fields
        ' unchanged and no error message set.
        If pRecordset.EOF = True Then
            pRecordset.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        lResult = True

        ' Numeric columns pass through SB_MyVal and then CInt, text columns through SB_MyTrim, and
        ' date columns through DB_MyDate, so each column is converted before it is stored in its
        ' field.
        lOrderCargoNameID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderCargoNameID").Value))
        lOrderCustomID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderCustomID").Value))
        lOrderCustomerID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderCustomerID").Value))
        lOrderQuantityID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderQuantityID").Value))
        lOrderSubQtyID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderSubQtyID").Value))
        lOrderProfitID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderProfitID").Value))
        lOrderShipperID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderShipperID").Value))
        lHBillID = CInt(G_objService.SB_MyVal(pRecordset.Fields("HBillID").Value))
        lOrderAirID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderAirID").Value))
        lOrderSeaID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderSeaID").Value))
        lOrderPortID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderPortID").Value))
        lTruckBillID = CInt(G_objService.SB_MyVal(pRecordset.Fields("TruckBillID").Value))
        lOrderDangerID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderDangerID").Value))
        lOrderStockID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderStockID").Value))
        lOrderDisVslvoyageID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderDisVslvoyageID").Value))
        lAirSeaType = CInt(G_objService.SB_MyVal(pRecordset.Fields("AirSeaType").Value))
        lImExType = CInt(G_objService.SB_MyVal(pRecordset.Fields("ImExType").Value))
        lWholePartType = CInt(G_objService.SB_MyVal(pRecordset.Fields("WholePartType").Value))
        lMBLDeliveryType = CInt(G_objService.SB_MyVal(pRecordset.Fields("MBLDeliveryType").Value))
        strOrderBillCode = G_objService.SB_MyTrim(pRecordset.Fields("OrderBillCode").Value)
        strSubOrderBillCode = G_objService.SB_MyTrim(pRecordset.Fields("SubOrderBillCode").Value)
        strDRCode = G_objService.SB_MyTrim(pRecordset.Fields("DRCode").Value)
        dtMakingDate = G_objService.DB_MyDate(pRecordset.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(pRecordset.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(pRecordset.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(pRecordset.Fields("LatestPersonNo").Value)
        lTransModeType = CInt(G_objService.SB_MyVal(pRecordset.Fields("TransModeType").Value))
        lMstPayModeType = CInt(G_objService.SB_MyVal(pRecordset.Fields("MstPayModeType").Value))
        lSubPayModeType = CInt(G_objService.SB_MyVal(pRecordset.Fields("SubPayModeType").Value))
        strMstPayModeName = G_objService.SB_MyTrim(pRecordset.Fields("MstPayModeName").Value)
        strAgentNo = G_objService.SB_MyTrim(pRecordset.Fields("AgentNo").Value)
        strOPNo = G_objService.SB_MyTrim(pRecordset.Fields("OPNo").Value)
        strSalesNo = G_objService.SB_MyTrim(pRecordset.Fields("SalesNo").Value)
        strVessleName = G_objService.SB_MyTrim(pRecordset.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(pRecordset.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(pRecordset.Fields("ShippingDate").Value)
        dtArriveDate = G_objService.DB_MyDate(pRecordset.Fields("ArriveDate").Value)
        strLinerNo = G_objService.SB_MyTrim(pRecordset.Fields("LinerNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(pRecordset.Fields("CarrierNo").Value)
        strAirCarrierCode = G_objService.SB_MyTrim(pRecordset.Fields("AirCarrierCode").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(pRecordset.Fields("OrderAgentNo").Value)
        lStatusOrderBillType = CInt(G_objService.SB_MyVal(pRecordset.Fields("StatusOrderBillType").Value))
        strDepartmentNo = G_objService.SB_MyTrim(pRecordset.Fields("DepartmentNo").Value)
        strOrderBillNote = G_objService.SB_MyTrim(pRecordset.Fields("OrderBillNote").Value)
        strMBLNote = G_objService.SB_MyTrim(pRecordset.Fields("MBLNote").Value)
        lMBLCloseFlag = CInt(G_objService.SB_MyVal(pRecordset.Fields("MBLCloseFlag").Value))
        dtMBLCloseDate = G_objService.DB_MyDate(pRecordset.Fields("MBLCloseDate").Value)
        strMBLClosePersonNo = G_objService.SB_MyTrim(pRecordset.Fields("MBLClosePersonNo").Value)
        lOverFlag = CInt(G_objService.SB_MyVal(pRecordset.Fields("OverFlag").Value))
        dtOverDate = G_objService.DB_MyDate(pRecordset.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(pRecordset.Fields("OverPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(pRecordset.Fields("ClassNo").Value)
        strVessleNameC = G_objService.SB_MyTrim(pRecordset.Fields("VessleNameC").Value)
        lOBLInnerType = CInt(G_objService.SB_MyVal(pRecordset.Fields("OBLInnerType").Value))
        lOrderOperateID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderOperateID").Value))
        strVessleNo = G_objService.SB_MyTrim(pRecordset.Fields("VessleNo").Value)
        strVessleCode = G_objService.SB_MyTrim(pRecordset.Fields("VessleCode").Value)
        dtPortOverDate = G_objService.DB_MyDate(pRecordset.Fields("PortOverDate").Value)
        lOperateType = CInt(G_objService.SB_MyVal(pRecordset.Fields("OperateType").Value))
        lOperateResult = CInt(G_objService.SB_MyVal(pRecordset.Fields("OperateResult").Value))
        lOrderVslvoyageID = CInt(G_objService.SB_MyVal(pRecordset.Fields("OrderVslvoyageID").Value))
        strOverCode = G_objService.SB_MyTrim(pRecordset.Fields("OverCode").Value)
        dtTrcRealETADate = G_objService.DB_MyDate(pRecordset.Fields("TrcRealETADate").Value)
        dtTrcIssueNotiDate = G_objService.DB_MyDate(pRecordset.Fields("TrcIssueNotiDate").Value)
        dtTrcDeVanDate = G_objService.DB_MyDate(pRecordset.Fields("TrcDeVanDate").Value)
        strTrcMBadNote = G_objService.SB_MyTrim(pRecordset.Fields("TrcMBadNote").Value)
        lWebMBLFlag = CInt(G_objService.SB_MyVal(pRecordset.Fields("WebMBLFlag").Value))
        dtWebMBLDate = G_objService.DB_MyDate(pRecordset.Fields("WebMBLDate").Value)
        strWebMBLPersonNo = G_objService.SB_MyTrim(pRecordset.Fields("WebMBLPersonNo").Value)
        dtTrcATDDate = G_objService.DB_MyDate(pRecordset.Fields("TrcATDDate").Value)
        lLockFeeFlag = CInt(G_objService.SB_MyVal(pRecordset.Fields("LockFeeFlag").Value))
        dtLockFeeDate = G_objService.DB_MyDate(pRecordset.Fields("LockFeeDate").Value)
        strLockFeePersonNo = G_objService.SB_MyTrim(pRecordset.Fields("LockFeePersonNo").Value)
        strOP1No = G_objService.SB_MyTrim(pRecordset.Fields("OP1No").Value)
        strOP2No = G_objService.SB_MyTrim(pRecordset.Fields("OP2No").Value)
        strOP3No = G_objService.SB_MyTrim(pRecordset.Fields("OP3No").Value)
        strOP4No = G_objService.SB_MyTrim(pRecordset.Fields("OP4No").Value)
        strOP5No = G_objService.SB_MyTrim(pRecordset.Fields("OP5No").Value)
        strSubDepNo = G_objService.SB_MyTrim(pRecordset.Fields("SubDepNo").Value)
        strSectionNo = G_objService.SB_MyTrim(pRecordset.Fields("SectionNo").Value)
        lMOut1ID = CInt(G_objService.SB_MyVal(pRecordset.Fields("MOut1ID").Value))
        lMOut2ID = CInt(G_objService.SB_MyVal(pRecordset.Fields("MOut2ID").Value))
        lMOut3ID = CInt(G_objService.SB_MyVal(pRecordset.Fields("MOut3ID").Value))
        lVANType = CInt(G_objService.SB_MyVal(pRecordset.Fields("VANType").Value))
        dtPreETADate = G_objService.DB_MyDate(pRecordset.Fields("PreETADate").Value)
        strMBarCode = G_objService.SB_MyTrim(pRecordset.Fields("MBarCode").Value)
        ' The recordset is closed here and on the no-row path, but not on the error path.
        pRecordset.Close()
        ' lResult was set to True only after a row was found, so reaching this line means every
        ' field was assigned.
        Return lResult

ErrHandle:
        ' A failure while reading a field, such as a missing column or a value CInt cannot
        ' convert, ends here, and the fields read before it keep their new values.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False

    End Function

End Class
