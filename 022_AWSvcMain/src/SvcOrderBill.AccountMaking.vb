' Turns an order bill's fee rows into account records, and also handles the work done after an
' order bill's attachments are inserted, bill numbering, and moving HBills into a new master order
' bill. OrderBillMakingAccount groups the fees that have no account yet and builds one SvcAccount
' insert per group. For receivable groups it calls GetInvoHead to choose the title, then inserts
' the accounts and writes their IDs back onto the fees. AftInsertAttach and SetFlowNo read and
' fill fields of the current SvcOrderBill instance. MakeHBLToNewOBL checks the HBills, attaches
' them to this bill, builds a new SvcOrderBill from them and, on success, points this instance at
' it. All database work goes through the shared G_objService, and failures are reported through
' strErrorMsg.
Imports ADODB
Imports CalvoBex.BaseFunc
Imports CalvoBex.SysConst
Imports CalvoBex.InterfaceMTPara
Imports CalvoBex.InterfaceTsMT
Imports CalvoBex.InterfaceSvcI

Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo

#Region " 私有函数和子过程 "

    '共享对象（需要自动传播性的部分数据）        
    '货名的ID号

#End Region

    '创建应收帐 
    Private Function OrderBillMakingAccount(Optional ByVal lCurrOrderBillID As Integer = -1, Optional ByVal AttachstrSQL As String = "") As Integer
        ' Works in two passes. The first pass reads the fees with AccountID < 0 and prepares, per
        ' group of equal AccountType, FeeObjectNo, CurrencyType and TaxAmount, one account insert
        ' and one batch of fee updates. The second pass runs each insert and applies its updates
        ' with the new ID. It returns the value DB_GetInsertID gave for the last group, or 0 when
        ' there were no fees or an error occurred.
        Dim strSQL As String

        Dim rsMyData As New Recordset
        Dim lMyHbillID As Integer
        Dim lAccountType As Integer
        Dim lCurrencyType As Integer
        Dim lFeeObjectNo As String
        Dim MyBef As Decimal '应收的FEE总金额
        Dim MyAft As Decimal '应付的FEE总金额
        Dim strFeeObjectName As String
        Dim strExchRate As String
        Dim lTaxAmount As Double
        Dim I As Integer, I2 As Integer
        Dim MyAccCount As Integer

        ' strUpFee(k) and strAddSql(k) belong to the same group k. The fee updates hold the
        ' placeholder MyAccountID until the insert yields a real account ID.
        Dim strUpFee() As String '数组记录所有的订单FEE

        Dim strAddSql() As String '数组记录所有的SQL语句
        Dim oAccount As SvcAccount

        oAccount = New SvcAccount

        On Error GoTo Error_Handle
        lMyHbillID = -1

        ' The *= is SQL Server's old outer join, so a fee whose FeeObjectNo has no MTObject row is
        ' kept with an empty name. The ORDER BY must match the four fields compared in the inner
        ' loop, otherwise one key would be split into several accounts.
        strSQL = "Select SvcOrderFee.*,MTObject.ObjectNameC From SvcOrderFee,MTObject" & " Where (SvcOrderFee.OrderBillID=" & lCurrOrderBillID & ") And (AccountID < 0) And SvcOrderFee.FeeObjectNo *= MTObject.ObjectNo Order By AccountType,FeeObjectNo,CurrencyType,TaxAmount"

        ' Extra conditions from the caller are merged into the query by SB_AddSQLString.
        If AttachstrSQL <> "" Then
            strSQL = G_objService.SB_AddSQLString(strSQL, AttachstrSQL)
        End If

        oAccount.SetService(G_objService)

        rsMyData = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsMyData.EOF = False Then
            I = 1
            ReDim Preserve strAddSql(0)
            ReDim Preserve strUpFee(0)
        Else
            I = 0
        End If

        ' One pass of this loop per group. The key is taken from the group's first row.
        While rsMyData.EOF = False '提取FEE

            lAccountType = G_objService.SB_MyVal(rsMyData.Fields("AccountType").Value)
            lCurrencyType = G_objService.SB_MyVal(rsMyData.Fields("CurrencyType").Value)
            lFeeObjectNo = G_objService.SB_MyTrim(rsMyData.Fields("FeeObjectNo").Value)
            strFeeObjectName = G_objService.SB_MyTrim(rsMyData.Fields("ObjectNameC").Value)
            lTaxAmount = G_objService.SB_MyVal(rsMyData.Fields("TaxAmount").Value)
            strExchRate = G_objService.SB_MyTrim(rsMyData.Fields("ExchangeRate").Value)

            '循环查看是否有，点总的金额！！！
            While rsMyData.EOF = False

                If Val(rsMyData.Fields("AccountType").Value) <> lAccountType _
                Or G_objService.SB_MyTrim(rsMyData.Fields("FeeObjectNo").Value) <> lFeeObjectNo _
                Or Val(rsMyData.Fields("CurrencyType").Value) <> lCurrencyType _
                Or Val(rsMyData.Fields("TaxAmount").Value) <> lTaxAmount Then

                    I = I + 1

                    ReDim Preserve strAddSql(I - 1)
                    ReDim Preserve strUpFee(I - 1)

                    strAddSql(I - 1) = ""
                    strUpFee(I - 1) = ""

                    oAccount.ClearData(False)
                    oAccount.SetService(G_objService)

                    Exit While
                Else
                    ' Each matching fee adds one update line. The lines run together later as one
                    ' batch.
                    strUpFee(I - 1) = strUpFee(I - 1) & " " & _
                                      "Update SvcOrderFee Set AccountID= MyAccountID " & _
                                      "Where OrderFeeID =" & Val(rsMyData.Fields("OrderFeeID").Value) & vbCrLf


                    ' CreditDebitType 0 adds to MyBef; any other value adds to MyAft.
                    If G_objService.SB_MyVal(rsMyData.Fields("CreditDebitType").Value) = 0 Then
                        MyBef = MyBef + G_objService.SB_MyVal(rsMyData.Fields("FeeAmount").Value)
                    Else
                        MyAft = MyAft + G_objService.SB_MyVal(rsMyData.Fields("FeeAmount").Value)
                    End If


                    ' The account takes the first positive HBillID found in the group, or stays -1
                    ' if there is none.
                    If lMyHbillID < 0 Then
                        If G_objService.SB_MyVal(rsMyData.Fields("HBillID").Value) > 0 Then lMyHbillID = G_objService.SB_MyVal(rsMyData.Fields("HBillID").Value)
                    End If
                End If

                rsMyData.MoveNext()
            End While

            oAccount.ObjStatus = 0
            oAccount.AccountCode = ""
            oAccount.OrderBillID = lCurrOrderBillID
            oAccount.HBillID = lMyHbillID
            oAccount.AccountType = lAccountType
            oAccount.CurrencyType = lCurrencyType
            oAccount.AccountObjectNo = lFeeObjectNo
            oAccount.TitleObjectNo = lFeeObjectNo
            oAccount.ObjectName = strFeeObjectName
            oAccount.TaxRate = lTaxAmount
            ' Currency type 0 uses a rate of 1. Any other currency uses the newest TsExchRate row
            ' by ExchDate.
            If oAccount.CurrencyType = 0 Then
                strExchRate = "1"
                oAccount.AccExchRate = CDec(strExchRate)
            Else
                Dim rsMyData2 As Recordset
                rsMyData2 = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where CurrTo=' " & lCurrencyType & " ' Order By ExchDate Desc", False)
                strExchRate = G_objService.SB_MyVal(rsMyData2.Fields("ExchRate").Value)
                rsMyData2.Close()
                oAccount.AccExchRate = CDec(strExchRate)
            End If

            '大的工具类型，如果是应该，就取客户开票，否则就不取之
            If lAccountType = 0 Then
                GetInvoHead(oAccount, oAccount.OrderBillID, oAccount.HBillID, oAccount.ObjectName)
            End If

            oAccount.OverFeeAmount = 0

            oAccount.DepartmentNo = G_objService.LG_GetParaStr(100)

            ' The account holds the net of the two sums. Example: MyBef 300 and MyAft 100 give 200
            ' as debit (0). MyBef 200 and MyAft 500 give 300 as credit (1). Equal sums give 0 as
            ' debit.
            If (MyAft - MyBef) > 0 Then
                oAccount.TotalFeeAmount = MyAft - MyBef
                oAccount.CreditDebitType = 1    '贷方
            Else
                oAccount.TotalFeeAmount = MyBef - MyAft
                oAccount.CreditDebitType = 0    '借方
            End If
            oAccount.EstimatePayDate = oAccount.CacuEstimatePayDay(lCurrOrderBillID, oAccount.AccountObjectNo)
            oAccount.MakingDate = Today
            oAccount.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oAccount.LatestDate = Today
            oAccount.LatestPersonNo = G_objService.LG_GetParaStr(101)

            If rsMyData.EOF = False Then
                strAddSql(I - 2) = oAccount.GetInsertSQL()
            Else
                strAddSql(I - 1) = oAccount.GetInsertSQL()
            End If

            ' Clears the per-group totals and HBill so the next group starts from zero.
            lMyHbillID = -1
            MyBef = 0
            MyAft = 0

        End While

        rsMyData.Close()

        ' Second pass: each prepared insert is run in group order.
        For I2 = 0 To I - 1

            MyAccCount = -1

            ' A positive ID means the account row was inserted. Only then are the group's fees
            ' pointed at it, the account total rechecked and procedure 31 run for that account.
            MyAccCount = G_objService.DB_GetInsertID(strAddSql(I2), False)

            If MyAccCount > 0 Then
                strSQL = Replace(strUpFee(I2), "MyAccountID", Trim(MyAccCount))
                G_objService.DB_ExecUpdateSQL(strSQL, False)

                oAccount.ClearData(False)
                oAccount.CheckAccountTotalFee(MyAccCount)

                '形成该账的时候，不生成共享的关联
                Call ExecProcedure(G_objService, 31, 0, MyAccCount, 0, "", "")
            End If
        Next

        ' The normal path returns here so the error block below is not run.
        Return MyAccCount

' On error the message is kept in strErrorMsg, the fee recordset is closed if open and the error
' is logged. The function then returns 0.
Error_Handle:
        strErrorMsg = ErrorToString()
        If Not rsMyData Is Nothing AndAlso rsMyData.State <> ObjectStateEnum.adStateClosed Then rsMyData.Close()
        G_objService.Sys_WriteDebug("OrderBillMakingAccount", strErrorMsg)

    End Function

    '增加INVO HEAD的取得方法
    Private Sub GetInvoHead(ByRef oAcc As SvcAccount, ByVal lOBLID As Integer, ByVal lHBLID As Integer, ByVal strObjName As String)
        ' The order customer is found through the HBill when an HBill ID is given, otherwise
        ' through the order bill. MTObject is outer-joined, so ObjectNameC may be empty.
        Dim rsTempData As Recordset

        If lHBLID > 0 Then
            rsTempData = G_objService.DB_ExecSelectSQL("Select SvcOrderCustomer.InvoHead,SvcOrderCustomer.InvoHeadNo,ObjectNameC From SvcHBill,SvcOrderCustomer,MTObject Where SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderCustomer.InvoHeadNo*=MTObject.ObjectNo And (SvcHBill.HBillID=" & lHBLID & ")", False)
        Else
            rsTempData = G_objService.DB_ExecSelectSQL("Select SvcOrderCustomer.InvoHead,SvcOrderCustomer.InvoHeadNo,ObjectNameC From SvcOrderBill,SvcOrderCustomer,MTObject Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderCustomer.InvoHeadNo*=MTObject.ObjectNo And (SvcOrderBill.OrderBillID=" & lOBLID & ")", False)
        End If

        If rsTempData.EOF = False Then
            ' A non-empty InvoHead sets both the name and the title number. Otherwise the MTObject
            ' name and InvoHeadNo are each used only when non-empty. With no row found the account
            ' keeps its fee object values.
            If Len(G_objService.SB_MyTrim(rsTempData.Fields("InvoHead").Value)) > 0 Then
                oAcc.ObjectName = G_objService.SB_MyTrim(rsTempData.Fields("InvoHead").Value)
                oAcc.TitleObjectNo = G_objService.SB_MyTrim(rsTempData.Fields("InvoHeadNo").Value)
            Else
                If Len(G_objService.SB_MyTrim(rsTempData.Fields("ObjectNameC").Value)) > 0 Then oAcc.ObjectName = G_objService.SB_MyTrim(rsTempData.Fields("ObjectNameC").Value)
                If G_objService.SB_MyTrim(rsTempData.Fields("InvoHeadNo").Value).Length > 0 Then oAcc.TitleObjectNo = G_objService.SB_MyTrim(rsTempData.Fields("InvoHeadNo").Value)
            End If
        End If
        rsTempData.Close()

    End Sub

    '在插入附属信息（费用、客户、中转运输）之后，进行的操作。
    Private Sub AftInsertAttach(Optional ByVal lOrderBillIDsBitCount As Integer = -1)
        ' Creates a shared object for each attached category of this order bill and keeps each
        ' positive ID in the matching field. The VslvoyageID object is created only when system
        ' value 221 is positive.
        Dim lShareID As Integer

        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.CargoNameID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderCargoNameID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.CustomID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderCustomID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.CustomerID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderCustomerID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.QuantityID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderQuantityID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.ShipperID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderShipperID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.AirID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderAirID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.PortID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderPortID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.DangerID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderDangerID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.StockID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderStockID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.ProfitID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderProfitID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.SeaID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderSeaID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.DisVslvoyageID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderDisVslvoyageID = lShareID
        lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.SubQtyID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
        If lShareID > 0 Then Me.lOrderSubQtyID = lShareID
        If Val(G_objService.DB_GetSystemValue(221)) > 0 Then
            lShareID = CreateShareObject(G_objService, SvcIDOrderBillConstants.VslvoyageID, lOrderBillIDsBitCount, SvcTabShareTypeConstants.OrderBill, Me.lOrderBillID, 0, -1)
            If lShareID > 0 Then Me.lOrderVslvoyageID = lShareID
        End If

        '如果不是拼货【自动生成一张】
        If lHBillID < 0 Then
            If Not IsPartType(lWholePartType) Then
                Dim oHBill As SvcHBill
                Dim bRet As Boolean
                Dim strSQL As String
                Dim lHBLSysValue As Integer

                oHBill = New SvcHBill
                oHBill.SetService(G_objService)
                oHBill.ObjStatus = SysObjStatusConstants.AppendObj
                oHBill.OrderBillID = lOrderBillID
                oHBill.MakingDate = Today
                oHBill.MakingPersonNo = strMakingPersonNo
                oHBill.HDepNo = strDepartmentNo

                If lAirSeaType = 1 Then
                    lHBLSysValue = Val(G_objService.DB_GetSystemValue(911))
                Else
                    lHBLSysValue = Val(G_objService.DB_GetSystemValue(910))
                End If

                bRet = oHBill.SaveToDB(lHBLSysValue)

                If bRet Then
                    lHBillID = oHBill.HBillID

                    strSQL = "Update SvcOrderBill Set HBillID=" & lHBillID & " Where OrderBillID=" & Me.lOrderBillID
                    If oHBill.OrderVslvoyageID > 0 And oHBill.OrderVslvoyageID <> lOrderVslvoyageID Then strSQL = strSQL & "Update SvcOrderVslvoyage Set AirSeaType=" & lAirSeaType & ",WholePartType=" & lWholePartType & " Where OrderVslvoyageID=" & oHBill.OrderVslvoyageID & vbCrLf

                    G_objService.DB_ExecSelectSQL(strSQL, False)
                End If
            End If
        End If

        '创建中转运输doc
        If bInitAddTruckBill Then
            Dim oTruck As SvcTruckBill

            oTruck = New SvcTruckBill
            oTruck.SetService(G_objService)
            If bInitTruckWithOBLID Then
                oTruck.OrderBillID = Me.lOrderBillID
                oTruck.HBillID = Me.lHBillID
            End If

            If oTruck.SaveToDB(0, Me.lOrderBillID) Then Me.lTruckBillID = oTruck.TruckBillID
        End If
    End Sub

    ''' <summary>
    ''' strMBarCode always gets a new FL_GenerateFlowNo(501) value, and it is copied to
    ''' strSubOrderBillCode when system value 12000 is positive. The order bill code is generated
    ''' only while it is still empty.
    ''' </summary>
    Private Sub SetFlowNo()
        '获取中包编号,如果当前拆分成功并成子单
        strMBarCode = G_objService.FL_GenerateFlowNo(501, "")
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(12000)) > 0 Then strSubOrderBillCode = strMBarCode
        If strOrderBillCode.Length = 0 Then
            Dim strFlowAtt As String

            strFlowAtt = ""
            ' System value 39 equal to 2 selects GetBillFlowNoNext, which is driven by
            ' dtShippingDate. Otherwise GetBillFlowNo uses the bill's department, or login
            ' parameter 100 when none is set. An empty result leaves strOrderBillCode unchanged.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(39)) <> 2 Then
                If strDepartmentNo.Length > 0 Then
                    strFlowAtt = modOrderBill.GetBillFlowNo(G_objService, strDepartmentNo, 0, lAirSeaType, lImExType, lWholePartType, strSysFlowAtt)
                Else
                    strFlowAtt = modOrderBill.GetBillFlowNo(G_objService, G_objService.LG_GetParaStr(100), 0, lAirSeaType, lImExType, lWholePartType, strSysFlowAtt)
                End If
            Else
                '根据屏上的起运期来产生流水号。
                strFlowAtt = modOrderBill.GetBillFlowNoNext(G_objService, strDepartmentNo, 0, lAirSeaType, lImExType, dtShippingDate)
            End If
            If strFlowAtt.Length > 0 Then strOrderBillCode = strFlowAtt
        End If
    End Sub


    '/\**********************************************************
    '
    '   Function       : MakeHBLToNewOBL    '将单个或者多个分单转换成主单
    '   Description    : 在屏幕上输入多个要转换的分单ID
    '   Input & Output : strHBills,分单号，用逗号（,）分隔
    '2004//06/27
    Public Function MakeHBLToNewOBL(ByVal strHBills As String) As Boolean
        ' Requires a bill that is not new and at least one comma-separated HBill ID. Every ID must
        ' pass CheckRemoveHBill, and the first failure returns False before anything is changed.
        Dim bRet As Boolean
        Dim lMybillCount As Integer
        Dim I As Integer

        If lObjStatus = SysObjStatusConstants.AppendObj Then
            strErrorMsg = "当前托单状态不能为新增!"
            Return False
        End If
        lMybillCount = G_objService.SB_SeperateGetCount(strHBills, ",")
        If lMybillCount < 1 Then
            strErrorMsg = "应该至少有一个分单ID号!"
            Return False
        End If

        For I = 1 To lMybillCount
            '检测分单是否能被拆分

            If CheckRemoveHBill(Val(G_objService.SB_SeperateGetItem(strHBills, I, ","))) = False Then
                Return False
            End If

        Next

        '原来的分单自动加入主单
        Call AddHBLToOBL(False, strHBills)

        '生成主单
        Dim oOBL As New SvcOrderBill

        ' The new order bill gets WholePartType 1101, login parameter 101 as making person and OP,
        ' parameter 100 as department and this bill's section. MakeHBLToOBL then builds it from
        ' the same HBill list already added to this bill.
        oOBL.SetService(G_objService)
        oOBL.WholePartType = 1101
        oOBL.MakingDate = Now
        oOBL.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oOBL.DepartmentNo = G_objService.LG_GetParaStr(100)
        oOBL.OPNo = G_objService.LG_GetParaStr(101)
        oOBL.SectionNo = strSectionNo
        bRet = oOBL.MakeHBLToOBL(strHBills)
        ' On success this instance is cleared and takes the new bill's ID, so later calls act on
        ' the new bill. On failure this bill keeps its current data.
        If bRet Then
            ClearData(False)
            Me.OrderBillID = oOBL.OrderBillID
            MakeHBLToNewOBL = True
        Else
            MakeHBLToNewOBL = False
        End If
    End Function

End Class
