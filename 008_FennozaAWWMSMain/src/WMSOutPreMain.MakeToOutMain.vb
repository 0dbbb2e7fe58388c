' Builds and resets the outbound plan record held in WMSOutPreMain's fields, and turns a confirmed
' plan into a saved WMSOutMain shipment. GetInsertSQL, ClearData, SubSetFlowNo and ChangeObjStatus
' all work on the same set of fields. MakeToOutMain first reloads the plan from the database and
' checks it, then copies its header fields into a new WMSOutMain and saves it. After the save it
' writes the new shipment ID back to the plan, builds the detail lines and runs the follow-up
' steps that are switched on by settings. SubMakeLogDelete and SubMakeLogUpdate write audit text
' through G_MakeLogWMS using the same fields.
Imports CalvoBex.SysConst
Imports ADODB
Imports System.Data.SqlClient

Partial Public Class WMSOutPreMain
    Inherits CalvoBex.SysBaseCargo

    '==================================================
    '[生成新增数据的SQL语句]
    '创建时间:2005-3-10
    '==================================================
    Friend Function GetInsertSQL() As String
        ' Builds the INSERT text by joining literal values, with no parameters. OutPreMainID is
        ' not among the columns, so the new row's ID never comes from this object. The column list
        ' and the value list are matched by position only, so adding, removing or moving a column
        ' means changing both lists in the same place.
        Dim strSQL As String

        ' Columns run from OrderBillID to OutCostGrpNo. Each column except the last ends in a
        ' comma, so a column added at the end must put a comma on OutCostGrpNo.
        strSQL = "Insert Into WMSOutPreMain ("
        '--
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutPreMainType,"
        strSQL = strSQL & "OutPreMainCode,"
        strSQL = strSQL & "OutPreMainDate,"
        strSQL = strSQL & "OutPreMainTime,"
        strSQL = strSQL & "OutPreMainQuantity,"
        strSQL = strSQL & "OutPreMainStatus,"
        strSQL = strSQL & "OutPreMainNote,"
        strSQL = strSQL & "OutPrePersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "PreCommitFlag,"
        strSQL = strSQL & "PreCommitDate,"
        strSQL = strSQL & "PreCommitPersonNo,"
        strSQL = strSQL & "PreConfirmFlag,"
        strSQL = strSQL & "PreConfirmDate,"
        strSQL = strSQL & "PreConfirmPersonNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "PreBuyerNo,"
        strSQL = strSQL & "PreOutCustomerNo,"
        strSQL = strSQL & "FeeObjectNo,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "OutPreMainFlowNo,"
        strSQL = strSQL & "OutPreMainPkgQty,"
        strSQL = strSQL & "OutPreMainWT,"
        strSQL = strSQL & "OutPreMainVol,"
        strSQL = strSQL & "OrderOutDate,"
        strSQL = strSQL & "PreSendAddr,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OutPreContractCode,"
        strSQL = strSQL & "PreVenderNo,"
        strSQL = strSQL & "VenderContactor,"
        strSQL = strSQL & "VenderTel,"
        strSQL = strSQL & "VenderFax,"
        strSQL = strSQL & "VenderEmail,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "BuyAgentNo,"
        strSQL = strSQL & "BuyAgentContactor,"
        strSQL = strSQL & "BuyAgentTel,"
        strSQL = strSQL & "BuyAgentFax,"
        strSQL = strSQL & "BuyAgentEmail,"
        strSQL = strSQL & "PreBuyerName,"
        strSQL = strSQL & "VenderContactorName,"
        strSQL = strSQL & "BuyAgentName,"
        strSQL = strSQL & "BuyAgentContactorName,"
        strSQL = strSQL & "TruckCompanyName,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "TransportCode,"
        strSQL = strSQL & "OutPreMainOrder,"
        strSQL = strSQL & "OutPreBarCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "PickingFlag,"
        strSQL = strSQL & "PickingDate,"
        strSQL = strSQL & "PickingPerson,"
        strSQL = strSQL & "WMSInnerType,"
        strSQL = strSQL & "OutPreMainFeeWT,"
        strSQL = strSQL & "OutPreMainPalletCount,"
        strSQL = strSQL & "OutFeeGrpNo,"
        strSQL = strSQL & "BillCount,"
        strSQL = strSQL & "MaxBillCount,"
        strSQL = strSQL & "SelectBillStatus,"
        strSQL = strSQL & "OutFeePayType,"
        strSQL = strSQL & "OutPreMainCarType,"
        strSQL = strSQL & "OutPreMainCarNum,"
        strSQL = strSQL & "OutPreMainDriverName,"
        strSQL = strSQL & "OutPreMainDriverTel,"
        strSQL = strSQL & "OutCostGrpNo"

        ' The value list below must have the same count and order as the columns above, or values
        ' will land in the wrong columns or the statement will fail.
        strSQL = strSQL & ") Values("
        '--
        strSQL = strSQL & Me.lOrderBillID & ","
        strSQL = strSQL & Me.lHBillID & ","
        strSQL = strSQL & Me.lOutPreMainType & ","
        ' String fields are passed through SB_FormatSQLString and wrapped in single quotes, so
        ' that the stored text lands inside a SQL string literal.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreMainCode) & "',"
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form. A field left at the
        ' ClearData placeholder is stored as that placeholder date, not as NULL.
        strSQL = strSQL & "'" & Format(Me.dtOutPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreMainTime) & "',"
        strSQL = strSQL & Me.cOutPreMainQuantity & ","
        strSQL = strSQL & Me.lOutPreMainStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreMainNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPrePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strSQL = strSQL & Me.lPreCommitFlag & ","
        strSQL = strSQL & "'" & Format(Me.dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strPreCommitPersonNo) & "',"
        strSQL = strSQL & Me.lPreConfirmFlag & ","
        strSQL = strSQL & "'" & Format(Me.dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strPreConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strPreBuyerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strPreOutCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strFeeObjectNo) & "',"
        strSQL = strSQL & Me.lOutMainID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreMainFlowNo) & "',"
        strSQL = strSQL & Me.cOutPreMainPkgQty & ","
        strSQL = strSQL & Me.cOutPreMainWT & ","
        strSQL = strSQL & Me.cOutPreMainVol & ","
        strSQL = strSQL & "'" & Format(Me.dtOrderOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strPreSendAddr) & "',"
        strSQL = strSQL & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strPreVenderNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strVenderContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strVenderTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strVenderFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strVenderEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCustomerEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strBuyAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strBuyAgentContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strBuyAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strBuyAgentFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strBuyAgentEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strPreBuyerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strVenderContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strBuyAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strBuyAgentContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strTruckCompanyName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strTransportCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreMainOrder) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strInvoiceCode) & "',"
        strSQL = strSQL & Me.lPickingFlag & ","
        strSQL = strSQL & "'" & Format(Me.dtPickingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strPickingPerson) & "',"
        strSQL = strSQL & Me.lWMSInnerType & ","
        strSQL = strSQL & Me.cOutPreMainFeeWT & ","
        strSQL = strSQL & Me.lOutPreMainPalletCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutFeeGrpNo) & "',"
        strSQL = strSQL & Me.lBillCount & ","
        strSQL = strSQL & Me.lMaxBillCount & ","
        strSQL = strSQL & Me.lSelectBillStatus & ","
        strSQL = strSQL & Me.lOutFeePayType & ","
        strSQL = strSQL & Me.lOutPreMainCarType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreMainCarNum) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreMainDriverName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutPreMainDriverTel) & "',"
        ' The last value has no trailing comma, because the closing parenthesis follows it
        ' directly.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOutCostGrpNo) & "'"
        '--
        strSQL = strSQL & ")"

        ' The result is only returned here. Running it is up to the caller.
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Puts the object back into the unsaved, original state with every field at its empty value:
    ''' IDs at -1, numbers at 0, strings empty and dates at one placeholder date. Callers can rely
    ''' on string fields never being Nothing after this, which SubSetFlowNo's Length checks depend
    ''' on.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the status to Original, so ChangeObjStatus will not mark the object as changed
        ' until it is saved again.
        lObjStatus = SysObjStatusConstants.Sys_ObjStatus_Original
        '--
        lOrderBillID = -1
        lHBillID = -1
        lOutPreMainID = -1
        '--
        lOutPreMainType = 0
        strOutPreMainCode = ""
        ' Every date field uses the same placeholder, so code that compares dates sees a cleared
        ' date as earlier than any real one.
        dtOutPreMainDate = CDate("1900-01-01")
        strOutPreMainTime = ""
        cOutPreMainQuantity = 0
        lOutPreMainStatus = 0
        strOutPreMainNote = ""
        strOutPrePersonNo = ""
        strDepartmentNo = ""
        lPreCommitFlag = 0
        dtPreCommitDate = CDate("1900-01-01")
        strPreCommitPersonNo = ""
        lPreConfirmFlag = 0
        dtPreConfirmDate = CDate("1900-01-01")
        strPreConfirmPersonNo = ""
        strWareHouseNo = ""
        strPreBuyerNo = ""
        strPreOutCustomerNo = ""
        strFeeObjectNo = ""
        ' With lOutMainID at -1, MakeToOutMain's "> 0" check treats the plan as not yet shipped.
        lOutMainID = -1
        strOutPreMainFlowNo = ""
        cOutPreMainPkgQty = 0
        cOutPreMainWT = 0
        cOutPreMainVol = 0
        dtOrderOutDate = CDate("1900-01-01")
        strPreSendAddr = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strOutPreContractCode = ""
        strPreVenderNo = ""
        strVenderContactor = ""
        strVenderTel = ""
        strVenderFax = ""
        strVenderEmail = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        strBuyAgentNo = ""
        strBuyAgentContactor = ""
        strBuyAgentTel = ""
        strBuyAgentFax = ""
        strBuyAgentEmail = ""
        strPreBuyerName = ""
        strVenderContactorName = ""
        strBuyAgentName = ""
        strBuyAgentContactorName = ""
        strTruckCompanyName = ""
        strCustomerCode = ""
        strTransportCode = ""
        strOutPreMainOrder = ""
        strOutPreBarCode = ""
        strInvoiceCode = ""
        lPickingFlag = 0
        dtPickingDate = CDate("1900-01-01")
        strPickingPerson = ""
        lWMSInnerType = 0
        cOutPreMainFeeWT = 0
        lOutPreMainPalletCount = 0
        strOutFeeGrpNo = ""
        lBillCount = 0
        lMaxBillCount = 0
        lSelectBillStatus = 0
        lOutFeePayType = 0
        lOutPreMainCarType = 0
        strOutPreMainCarNum = ""
        strOutPreMainDriverName = ""
        strOutPreMainDriverTel = ""
        strOutCostGrpNo = ""
    End Sub
    ''' <summary>
    ''' A new object simply starts from the cleared state that ClearData produces.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData() '--Add 2007-2-10
    End Sub
    ''' <summary>
    ''' Changes the status only when it is Saved, and then moves it to ChangeNoSave. For example, a
    ''' Saved object that is edited becomes ChangeNoSave, while Original, ChangeNoSave and Deleted
    ''' stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus

            Case SysObjStatusConstants.Sys_ObjStatus_Original
                Exit Sub

            Case SysObjStatusConstants.Sys_ObjStatus_ChangeNoSave
                Exit Sub

            Case SysObjStatusConstants.Sys_ObjStatus_Saved
                lObjStatus = SysObjStatusConstants.Sys_ObjStatus_ChangeNoSave
                Exit Sub

            Case SysObjStatusConstants.Sys_ObjStatus_Deleted
                Exit Sub

        End Select
    End Sub
    '==================================================
    '[流水号生成]
    '创建时间:2007-10-22
    '==================================================
    Private Sub SubSetFlowNo()
        ' Fills each of the three numbers only when it is empty, so numbers set by hand or loaded
        ' from the database are never replaced. Each number comes from FL_GenerateFlowNo with its
        ' own sequence code, which keeps the flow number, bar code and order number on separate
        ' sequences.
        If strOutPreMainFlowNo.Length = 0 Then
            strOutPreMainFlowNo = G_objService.FL_GenerateFlowNo(1003, "")
        End If
        If strOutPreBarCode.Length = 0 Then
            strOutPreBarCode = G_objService.FL_GenerateFlowNo(1013, "")
        End If
        If strOutPreMainOrder.Length = 0 Then
            strOutPreMainOrder = G_objService.FL_GenerateFlowNo(1007, "")
        End If
    End Sub
    '==================================================
    '[转生成出库]
    '创建时间:2008-07-25
    '==================================================
    Public Function MakeToOutMain(ByVal lMyOutPreMainID As Integer) As Boolean
        ' Returns True only when the shipment header was saved and its detail lines were built.
        ' Each early failure sets strErrorMsg and returns False before any write is made. After
        ' SaveToDB succeeds, the shipment and the plan's link to it stay in the database even when
        ' a later step fails.
        Dim objOutMain As WMSOutMain
        Dim bRet As Boolean = True, bSpeicalCorp As Boolean, strSQL As String, objTmpRec As Recordset
        Dim dtInMainDate As Date
        Dim objWMSFunMain As WMSFunMain
        Dim bIsShowCost As Boolean
        Dim bIncludeDraftBill As Boolean

        ' The readiness check runs before LoadFromDB, and LoadFromDB then replaces every field in
        ' memory with the stored plan. Unsaved edits on this object are therefore not used for the
        ' shipment.
        If Not SubCheckReadyOutMain(lMyOutPreMainID) Then Return False

        If Not LoadFromDB(lMyOutPreMainID) Then Return False

        ' Or evaluates both sides, which is harmless here because the string fields are never
        ' Nothing after a load.
        If strPreOutCustomerNo.Length = 0 Or strWareHouseNo.Length = 0 Then
            strErrorMsg = "委托客户和所属仓库不能为空!"
            Return False
        End If

        ' A positive lOutMainID means a shipment was already made from this plan, so running this
        ' twice cannot create a second shipment.
        If Me.lOutMainID > 0 Then
            strErrorMsg = "此定单已出库，不可进行出库处理!"
            Return False
        End If
        ' Only plans whose confirm flag is nonzero may be shipped.
        If Me.lPreConfirmFlag = 0 Then
            strErrorMsg = "该订单未出库审核，不可进行出库处理！"
            Return False
        End If

        '特殊化处理：商品入库日期不可晚于出库日期
        If lMyOutPreMainID > 0 Then
            ' Reads SectionNo from the order bill linked to this plan. If no order bill row joins,
            ' the inbound-date check below is skipped entirely.
            strSQL = "Select SvcOrderBill.SectionNo From WMSOutPreMain,SvcOrderBill Where WMSOutPreMain.OrderBillID=SvcOrderBill.OrderBillID And WMSOutPreMain.OutPreMainID=" & lMyOutPreMainID
            objTmpRec = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not objTmpRec.EOF Then
                ' bSpeicalCorp is True for every SectionNo except "016", after trimming, so only
                ' "016" is exempt from the date check.
                bSpeicalCorp = (G_objService.SB_MyTrim(objTmpRec.Fields("SectionNo").Value) <> "016")
                If bSpeicalCorp Then
                    ' Walks from the plan's items through their detail rows to the inbound lines
                    ' and inbound headers, and sorts by InMainDate descending. TOP 1 therefore
                    ' gives the newest inbound date among the goods this plan picks. With no
                    ' detail rows, nothing is returned and the check passes.
                    strSQL = "Select TOP 1 InMainDate,InItemCargoName From WMSOutPreItemDtl,WMSOutPreItem,WMSInItem,WMSInMain "
                    strSQL = strSQL & vbCrLf & "Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.InItemID=WMSInItem.InItemID"
                    strSQL = strSQL & vbCrLf & "And WMSInItem.InMainID=WMSInMain.InMainID And WMSOutPreItem.OutPreMainID =" & lMyOutPreMainID
                    strSQL = strSQL & vbCrLf & "Order by WMSInMain.InMainDate Desc"
                    objTmpRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If Not objTmpRec.EOF Then
                        dtInMainDate = G_objService.DB_MyDate(objTmpRec.Fields("InMainDate").Value)
                        ' The comparison includes the time of day. If the newest inbound date is
                        ' even one hour after dtOutPreMainDate, the plan is refused and the
                        ' message names that row's cargo.
                        bSpeicalCorp = (dtInMainDate > Me.dtOutPreMainDate)
                        If bSpeicalCorp Then
                            Me.strErrorMsg = G_objService.SB_MyTrim(objTmpRec.Fields("InItemCargoName").Value) & "的入库日期大于出库日期，不可进行出库处理！"
                            Return False
                        End If
                    End If
                End If
            End If
        End If

        ' The new shipment shares the same service object, so its database calls use the same
        ' G_objService as this object.
        objOutMain = New WMSOutMain
        Call objOutMain.SetService(G_objService)
        '--
        objOutMain.OrderBillID = Me.lOrderBillID
        objOutMain.OutMainType = Me.lOutPreMainType
        ' When setting 21077 reads as 0, the shipment date is the current time. Any other value
        ' copies the plan date instead.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21077)) = 0 Then    '出库日期默认为当天
            objOutMain.OutMainDate = Now()
        Else
            objOutMain.OutMainDate = Me.dtOutPreMainDate
        End If
        objOutMain.OutMainCode = Me.strOutPreMainCode
        objOutMain.OutPersonNo = G_objService.LG_GetParaStr(101)
        ' The shipment always starts with status 1, whatever lOutPreMainStatus is on the plan.
        objOutMain.OutMainStatus = 1
        objOutMain.DepartmentNo = Me.strDepartmentNo
        objOutMain.BuyerNo = Me.strPreBuyerNo
        objOutMain.OutCustomerNo = Me.strPreOutCustomerNo
        objOutMain.WareHouseNo = Me.strWareHouseNo
        objOutMain.MakingDate = Now()
        objOutMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        '--Add 2008-07-25
        objOutMain.BuyAgentContactor = Me.strBuyAgentContactor
        objOutMain.BuyAgentEmail = Me.strBuyAgentEmail
        objOutMain.BuyAgentFax = Me.strBuyAgentFax
        objOutMain.BuyAgentNo = Me.strBuyAgentNo
        objOutMain.BuyAgentTel = Me.strBuyAgentTel
        objOutMain.BuyerName = Me.strPreBuyerName        '--Add 2008-08-16
        objOutMain.VenderContactorName = Me.strVenderContactorName
        objOutMain.BuyAgentName = Me.strBuyAgentName                '--Add 2008-08-13
        objOutMain.BuyAgentContactorName = Me.strBuyAgentContactorName    '--Add 2008-08-13
        objOutMain.TruckCompanyName = Me.strTruckCompanyName        '--Add 2008-08-13
        objOutMain.CustomerCode = Me.strCustomerCode
        objOutMain.TransportCode = Me.strTransportCode
        objOutMain.OutMainOrder = Me.strOutPreMainOrder
        objOutMain.OutBarCode = Me.strOutPreBarCode
        objOutMain.InvoiceCode = Me.strInvoiceCode
        objOutMain.OutMainTime = Me.strOutPreMainTime
        objOutMain.OutMainNote = Me.strOutPreMainNote '--Add 2017-3-28
        objOutMain.SendAddr = Me.strPreSendAddr
        objOutMain.OutContractCode = Me.strOutPreContractCode
        objOutMain.VenderTel = Me.strVenderTel
        objOutMain.VenderFax = Me.strVenderFax
        objOutMain.VenderEmail = Me.strVenderEmail
        objOutMain.CustomerContactor = Me.strCustomerContactor
        objOutMain.CustomerTel = Me.strCustomerTel
        objOutMain.CustomerFax = Me.strCustomerFax
        objOutMain.CustomerEmail = Me.strCustomerEmail
        ' WMSInnerType is fixed at 10 on the shipment and is not copied from the plan's
        ' lWMSInnerType.
        objOutMain.WMSInnerType = 10
        '计费信息
        objOutMain.OutFeeGrpNo = Me.strOutFeeGrpNo
        objOutMain.OutFeePayType = Me.lOutFeePayType
        objOutMain.OutMainCarNum = Me.strOutPreMainCarNum
        objOutMain.OutMainCarType = Me.lOutPreMainCarType
        objOutMain.OutMainDriveName = Me.strOutPreMainDriverName
        objOutMain.OutMainDriveTel = Me.strOutPreMainDriverTel
        objOutMain.OutMainPalletCount = Me.lOutPreMainPalletCount
        ' Every step below runs only after the header is saved, because each of them needs
        ' objOutMain.OutMainID.
        If objOutMain.SaveToDB Then  'Add 2007-10-26
            ' Setting the ID in memory as well as in the database keeps this object consistent
            ' with the row, so the "> 0" check blocks a second call on the same object.
            Me.lOutMainID = objOutMain.OutMainID '--Add 2008-07-25
            ' Links the plan to the shipment straight through SQL instead of through a full save
            ' of this object. The other plan fields in the database are left as they are.
            strSQL = "Update WMSOutPreMain Set OutMainID=" & objOutMain.OutMainID.ToString & " Where OutPreMainID=" & lMyOutPreMainID
            Call G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' The detail lines are built from the plan's items. A failure is recorded in bRet and
            ' strErrorMsg, but the steps after it still run.
            bRet = SubMakeOutPreItemToOutItem(lMyOutPreMainID, objOutMain.OutMainID)
            If Not bRet Then strErrorMsg = "生成出库明细错误!"
            ' These two calls run whether or not the detail lines were built. Script 98110
            ' receives the plan ID and the shipment ID, and passes -1 for its last argument.
            Call SubCacuAftMakeOutMain(lMyOutPreMainID, objOutMain.OutMainID)
            Call SubExecScript(G_objService, 98110, lMyOutPreMainID, objOutMain.OutMainID, -1)
            ' The order bill check runs only when the shipment is linked to an order bill, since
            ' OrderBillID keeps -1 or 0 when there is none.
            If objOutMain.OrderBillID > 0 Then
                '--Add 2017-3-20
                objWMSFunMain = New WMSFunMain
                Call objWMSFunMain.SetService(G_objService)
                Call objWMSFunMain.MakeCheckOBLOut(0, objOutMain.OrderBillID)
            End If

            ' Billing runs only when setting 21062 is positive. Setting 21065 decides bIsShowCost,
            ' and the plan's lSelectBillStatus decides bIncludeDraftBill, so a value of 2 there
            ' counts the same as 1.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21062)) > 0 Then     '出库时，草拟账单不锁定商品
                bIsShowCost = False
                If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21065)) > 0 Then '出库BOM的商品编号
                    bIsShowCost = True
                End If
                bIncludeDraftBill = False
                If Me.lSelectBillStatus > 0 Then    '是否包含草拟账单
                    bIncludeDraftBill = True
                End If
                ' MakeFee receives both the shipment ID and the plan ID, along with the plan's
                ' cost group code.
                Call objOutMain.MakeFee(objOutMain.OutMainID, lMyOutPreMainID, bIsShowCost, bIncludeDraftBill, Me.strOutCostGrpNo) '生成账单和明细 Edit 2010-06-01
            End If
            ' The average price is worked out only when setting 21041 is positive.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21041)) > 0 Then '仓储费计提出库时计算商品均价  Add 2017-1-18
                Call SubCacuAvgPri(lMyOutPreMainID)
            End If
            ' Plans of type 5 send no push message. For every other type, a failed push is only
            ' written to the debug log.
            If lOutPreMainType <> 5 Then    '微信推送 Add 2016-12-29
                ' Any exception from the push is caught and logged here, so a push problem never
                ' changes the return value or stops the B2C log step that follows.
                Try
                    Dim objWXPush As WMSWeChatMsgPush = New WMSWeChatMsgPush
                    Call objWXPush.SetService(G_objService)
                    If Not objWXPush.MakeOutOrderOverPush(lMyOutPreMainID, 5) Then
                        G_objService.Sys_WriteDebug("WXPushErr--已发车", "微信推送失败," & objWXPush.ErrorMessage)
                    End If
                Catch ex As Exception
                    G_objService.Sys_WriteDebug("WXPush--已发车", ex.Message)
                End Try
            End If
            ' Runs on both outcomes of the detail-line step, so the log entry is made even when
            ' bRet is False.
            Call SubMakeB2COutLog(lMyOutPreMainID) 'Add 2018-1-3 B2C数据库历史数据记录生成
            ' This can be False after a successful header save, which means the shipment exists
            ' but its detail lines are incomplete.
            Return bRet
        Else
            ' If the header save fails, the plan is left unlinked and none of the follow-up steps
            ' run.
            Return False
        End If
    End Function
    '==================================================
    '[生成日志]
    '创建时间:2007-03-14
    '说明:删除出库计划日志
    '==================================================
    Private Sub SubMakeLogDelete()
        ' Reads the fields currently in memory, so it must be called while the plan's values are
        ' still loaded and before anything clears them.
        Dim strTmp As String
        '--
        strTmp = "删除出库计划(Delete WMSOutPreMain) -- ID=" & Trim(Me.lOutPreMainID) & "|"
        ' Each group is separated by "|". Trim on the numeric and string fields turns them into
        ' plain text with no padding.
        strTmp = strTmp & " 客户订单号=" & Trim(Me.strCustomerCode) & "," & Trim(Me.strTransportCode) & "|"
        strTmp = strTmp & " 出库计划流水=" & Trim(Me.strOutPreMainCode) & "," & Trim(Me.strBuyAgentNo) & "," & Trim(Me.strBuyAgentName) & "|"
        strTmp = strTmp & " 采购商信息=" & Trim(Me.strPreBuyerNo) & "," & Trim(Me.strPreBuyerName) & "," & Trim(Me.strTruckCompanyName) & "|"
        strTmp = strTmp & " 制单日期=" & Me.dtMakingDate & "," & Trim(Me.strMakingPersonNo) & "|"
        strTmp = strTmp & " 仓库=" & Trim(Me.strWareHouseNo) & ",客户=" & Trim(Me.strPreOutCustomerNo) & "|"
        strTmp = strTmp & " 件数=" & Me.cOutPreMainQuantity & "|"
        '--写日志
        Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, strTmp, Me.lOrderBillID, -1, -1, Me.lOutPreMainID, Me.lOutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
    End Sub
    ''' <summary>
    ''' Writes a change log by comparing this object with a fresh copy loaded from the database,
    ''' field by field.
    ''' </summary>
    Private Sub SubMakeLogUpdate()
        Dim objTmp As WMSOutPreMain, strTmp As String, strTmp1 As String
        '--
        If Me.lOutPreMainID > 0 And Me.bContentChange Then
            ' A separate WMSOutPreMain is used so that loading the stored row does not overwrite
            ' the edited values in this object.
            objTmp = New WMSOutPreMain
            Call objTmp.SetService(G_objService)
            ' The comparison is only meaningful before the edits are saved. After a save, the
            ' loaded copy matches memory and no field differences would appear.
            Call objTmp.LoadFromDB(Me.lOutPreMainID)
            '--
            strTmp = " ID=" & Me.lOutPreMainID.ToString
            ' Only differing fields are added, so when none of the ten differ the log still gets
            ' written with just the ID.
            If objTmp.OutPreMainCode <> Me.strOutPreMainCode Then strTmp = strTmp & "订单编号:" & objTmp.OutPreMainCode & "—>" & Me.strOutPreMainCode
            If objTmp.OutPreMainDate <> Me.dtOutPreMainDate Then strTmp = strTmp & " 订单日期:" & objTmp.OutPreMainDate & "—>" & Me.dtOutPreMainDate
            If objTmp.OutPreMainQuantity <> Me.cOutPreMainQuantity Then strTmp = strTmp & " 合计PCS:" & objTmp.OutPreMainQuantity & "—>" & Me.cOutPreMainQuantity
            If objTmp.WareHouseNo <> Me.strWareHouseNo Then strTmp = strTmp & " 操作仓库:" & objTmp.WareHouseNo & "—>" & Me.strWareHouseNo
            If objTmp.PreOutCustomerNo <> Me.strPreOutCustomerNo Then strTmp = strTmp & " 委托客户:" & objTmp.PreOutCustomerNo & "—>" & Me.strPreOutCustomerNo
            If objTmp.BuyAgentName <> Me.strBuyAgentName Then strTmp = strTmp & " 送货单位:" & objTmp.BuyAgentName & "—>" & Me.strBuyAgentName
            If objTmp.TruckCompanyName <> Me.strTruckCompanyName Then strTmp = strTmp & " 运输公司:" & objTmp.TruckCompanyName & "—>" & Me.strTruckCompanyName
            If objTmp.OutPreMainCarNum <> Me.strOutPreMainCarNum Then strTmp = strTmp & " 车号:" & objTmp.OutPreMainCarNum & "—>" & Me.strOutPreMainCarNum
            If objTmp.TransportCode <> Me.strTransportCode Then strTmp = strTmp & " 运单号:" & objTmp.TransportCode & "—>" & Me.strTransportCode
            If objTmp.CustomerCode <> Me.strCustomerCode Then strTmp = strTmp & " 客户订单号:" & objTmp.CustomerCode & "—>" & Me.strCustomerCode
            '--写日志
            strTmp1 = "出库计划修改记录:" & strTmp
            ' Logs under the same log type and with the same IDs as SubMakeLogDelete, so update
            ' and delete entries for one plan can be found together.
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, strTmp1, Me.lOrderBillID, -1, -1, Me.lOutPreMainID, Me.lOutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
        End If
    End Sub
End Class
