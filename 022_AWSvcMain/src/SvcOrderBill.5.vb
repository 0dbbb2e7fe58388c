' Links house bills to a master order bill on this SvcOrderBill object. MakeHBLToOBL saves a new
' master from one or more house bill IDs; AddHBLToOBL attaches house bills to an existing master
' or detaches them from it. Both paths build batches of Update and Delete statements separated by
' CR LF and run them through G_objService.DB_ExecSelectSQL. Both use AddHBLUpdateDetail to point a
' house bill's dependent rows at lOrderBillID, or at -1 when detaching. Instance fields such as
' lOrderBillID, lObjStatus, lAirSeaType and strErrorMsg are shared state, and the link statements
' read lOrderBillID only after SaveToDB has run. Cost totals and profit are recalculated after
' each change.
Imports CalvoBex
Imports EGSData
Imports CalvoBex.SysBase
Imports CalvoBex.SysConst
Imports EvaluationEngine

Partial Public Class SvcOrderBill
    Inherits SysBaseCargo

#Region "私有变量"

#End Region

#Region "功能：将分单生成主单"

    '----------------------------------------------------------------------------------------------
    '功能:将分单生成主单
    '----------------------------------------------------------------------------------------------

    Public Function MakeHBLToOBL(strHBills As String) As Boolean
        Dim lNo, lHCount As Integer
        Dim bRet As Boolean
        Dim strSQL As String
        Dim lShareBit As Integer
        Dim objHBill As SvcHBill
        Dim objPro As SvcOrderProfit
        Dim strPreBilBSql As String

        ' The result starts as False, so every early exit through MakeToOBLExit reports failure;
        ' it becomes True only once SaveToDB(0) succeeds.
        MakeHBLToOBL = False

        ' Precondition: lObjStatus must be 0, because this method creates the master. AddHBLToOBL
        ' requires the opposite.
        If lObjStatus <> 0 Then
            strErrorMsg = "当前托单状态必须为新增!"
            GoTo MakeToOBLExit
        End If

        ' strHBills is a comma-separated list of house bill IDs, so "12,15" gives a count of 2 and
        ' an empty list stops here with a message.
        lHCount = G_objService.SB_SeperateGetCount(strHBills, ",")

        If lHCount < 1 Then
            strErrorMsg = "应该至少有一个分单ID号!"
            GoTo MakeToOBLExit
        End If

        '检查是否已经有对应主单
        For lNo = 1 To lHCount
            ' Each listed ID is checked before anything is saved. A lookup result above 0 for type
            ' 1048576 counts as an existing master, and one such ID aborts the whole call.
            If G_objService.SV_GetSubOrderBillID(1, Val(G_objService.SB_SeperateGetItem(strHBills, lNo, ",")), 1048576) > 0 Then
                MakeHBLToOBL = False
                strErrorMsg = "分单" & G_objService.SB_SeperateGetItem(strHBills, lNo, ",") & "已经有对应的主单!"
                GoTo MakeToOBLExit
            End If
        Next

        '计算生成主单内容。
        objHBill = New SvcHBill
        objHBill.SetService(G_objService)

        ' When several house bills are combined, a whole-type value of 0 is forced to 1.
        If lHCount > 1 And lWholePartType = 0 Then
            lWholePartType = 1
        End If

        bRet = True
        If bRet Then
            ' lShareBit comes from system value 913 when lAirSeaType is 1, otherwise from 912. Its
            ' bits 64, 16384 and 4096 later decide which per-house records are merged into the
            ' master's.
            If lAirSeaType = 1 Then
                lShareBit = Val(G_objService.DB_GetSystemValue(913))
            Else
                lShareBit = Val(G_objService.DB_GetSystemValue(912))
            End If

            ' Only the first listed house bill is loaded. It feeds PreCheckMakeOBL and supplies
            ' the salesperson when the master has none.
            If objHBill.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))) Then
                PreCheckMakeOBL(lShareBit, objHBill)
                If strSalesNo.Length = 0 Then
                    strSalesNo = objHBill.BLSalesNo
                End If
            End If

            '保存主单
            If SaveToDB(0) = True Then
                ' Success is reported once the master row is saved; the linking batches below do
                ' not change this result.
                MakeHBLToOBL = True

                '主单产生后再处理。因为语句里面需要使用主单的一些信息。
                AftCheckMakeOBL(lShareBit, objHBill, 0)

                ' When system value 10205 is positive, the new profit record gets default exchange
                ' rates based on dtShippingDate.
                If Val(G_objService.DB_GetSystemValue(10205)) > 0 Then
                    objPro = New SvcOrderProfit
                    objPro.SetService(G_objService)
                    objPro.SetDefExchByETD(lOrderProfitID, dtShippingDate)
                End If

                '更新托单的操作
                strSQL = ""

                ' Items with Val of 0 or less are skipped. For each remaining ID, the SvcPreOrder
                ' link is written at once through a parameterized ADODB command, while the
                ' SvcHBill and detail updates are appended to strSQL and run as one batch
                ' afterwards.
                For lNo = 1 To G_objService.SB_SeperateGetCount(strHBills, ",")
                    If Val(G_objService.SB_SeperateGetItem(strHBills, lNo, ",")) > 0 Then
                        strSQL = strSQL & "Update SvcHBill Set OrderBillID=" & lOrderBillID & " Where HBillID=" & CInt(Val(G_objService.SB_SeperateGetItem(strHBills, lNo, ","))) & Chr(13) & Chr(10)
                        Dim cmdPre As New ADODB.Command
                        cmdPre.ActiveConnection = G_objService.DBConnection
                        cmdPre.CommandText = "Update SvcPreOrder Set OrderBillID=? Where HBillID=?"
                        cmdPre.Parameters.Append(cmdPre.CreateParameter("@OrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOrderBillID))
                        cmdPre.Parameters.Append(cmdPre.CreateParameter("@HBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(Val(G_objService.SB_SeperateGetItem(strHBills, lNo, ",")))))
                        cmdPre.Execute()
                        ' AddHBLUpdateDetail(True, ...) re-points the house bill's documents,
                        ' fees, accounts and similar rows to lOrderBillID.
                        strSQL = strSQL & Chr(13) & Chr(10) & AddHBLUpdateDetail(True, Val(G_objService.SB_SeperateGetItem(strHBills, lNo, ",")))
                    End If
                Next

                If strSQL <> "" Then
                    G_objService.DB_ExecSelectSQL(strSQL, False)
                End If

                strSQL = ""
                strPreBilBSql = ""

                '处理靠泊港口
                If (lShareBit And 64) = 0 Then
                    ' When bit 64 is clear, each linked house bill's own port record is deleted,
                    ' except the master's, and the house bill is pointed at lOrderPortID. For
                    ' example, lShareBit 4096 leaves bits 64 and 16384 clear, so ports and voyages
                    ' are merged, while bit 4096 is set, so discharge voyages are kept.
                    strPreBilBSql = strPreBilBSql & "Delete SvcOrderPort From SvcOrderPort,SvcHBill Where SvcHBill.OrderPortID=SvcOrderPort.OrderPortID And SvcHBill.OrderBillID=" & lOrderBillID & " And SvcOrderPort.OrderPortID !=" & lOrderPortID & Chr(13) & Chr(10)
                    strSQL = strSQL & "Update SvcHBill Set OrderPortID=" & lOrderPortID & " Where OrderBillID=" & lOrderBillID & Chr(13) & Chr(10)
                End If

                '处理船次信息
                If (lShareBit And 16384) = 0 Then
                    ' The Delete joins through SvcHBill.OrderVslvoyageID, so it must run before
                    ' the Update below re-points that column; afterwards the join would only find
                    ' the master's own record, which is excluded.
                    strPreBilBSql = strPreBilBSql & "Delete SvcOrderVslvoyage From SvcOrderVslvoyage,SvcHBill Where SvcHBill.OrderVslvoyageID=SvcOrderVslvoyage.OrderVslvoyageID And SvcHBill.OrderBillID=" & lOrderBillID & " And SvcOrderVslvoyage.OrderVslvoyageID !=" & lOrderVslvoyageID & Chr(13) & Chr(10)
                    strSQL = strSQL & "Update SvcHBill Set OrderVslvoyageID=" & lOrderVslvoyageID & " Where OrderBillID=" & lOrderBillID & Chr(13) & Chr(10)
                End If

                '处理卸货船次信息
                If (lShareBit And 4096) = 0 Then
                    strPreBilBSql = strPreBilBSql & "Delete SvcOrderDisVslvoyage From SvcOrderDisVslvoyage,SvcHBill Where SvcHBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID And SvcHBill.OrderBillID=" & lOrderBillID & " And SvcOrderDisVslvoyage.OrderDisVslvoyageID !=" & lOrderDisVslvoyageID & Chr(13) & Chr(10)
                    strSQL = strSQL & "Update SvcHBill Set OrderDisVslvoyageID=" & lOrderDisVslvoyageID & " Where OrderBillID=" & lOrderBillID & Chr(13) & Chr(10)
                End If

                ' Both strings grow under the same bit tests, so checking strSQL covers both. The
                ' delete batch runs first for the reason given above.
                If strSQL <> "" Then
                    '删除靠泊／船次／卸货船次数据
                    G_objService.DB_ExecSelectSQL(strPreBilBSql, False)

                    '更新资料到主单
                    G_objService.DB_ExecSelectSQL(strSQL, False)
                End If

                '计算费用总数。
                strSQL = G_objService.SV_GetHBillTotal(0, lOrderBillID)
                ' SV_GetHBillTotal returns SQL text that recomputes the master's fee totals; an
                ' empty result means there is nothing to run.
                If strSQL <> "" Then
                    G_objService.DB_ExecSelectSQL(strSQL, False)
                End If
            End If
        Else
            If lHCount > 1 Then
                MakeHBLToOBL = False
                strErrorMsg = "如果为整票，则分单ID号只能有一个!"
                GoTo MakeToOBLExit
            End If

            '检查是否已经有对应的主单
            If Val(G_objService.SB_SeperateGetItem(strHBills, 1, ",")) < 1 Then
                MakeHBLToOBL = False
                GoTo MakeToOBLExit
            Else
                If objHBill.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))) Then
                    If objHBill.OrderBillID > 0 Then
                        MakeHBLToOBL = False
                        strErrorMsg = "分单" & objHBill.HBillID & "已经有对应的主单!"
                        GoTo MakeToOBLExit
                    End If

                    lHBillID = objHBill.HBillID
                    If objHBill.BLSalesNo.Length > 0 And strSalesNo.Length = 0 Then
                        strSalesNo = objHBill.BLSalesNo
                    End If

                    If lAirSeaType = 1 Then
                        PreCheckMakeOBL(Val(G_objService.DB_GetSystemValue(911)), objHBill)
                    Else
                        PreCheckMakeOBL(Val(G_objService.DB_GetSystemValue(910)), objHBill)
                    End If
                End If
            End If

            Me.lObjStatus = 0
            '保存主单
            If SaveToDB(0) Then
                If Val(G_objService.DB_GetSystemValue(10205)) > 0 Then
                    objPro = New SvcOrderProfit
                    objPro.SetService(G_objService)
                    objPro.SetDefExchByETD(lOrderProfitID, dtShippingDate)
                End If

                '主单保存之后再处理。因为语句中用到了主单的一些信息。
                If lAirSeaType = 1 Then
                    AftCheckMakeOBL(Val(G_objService.DB_GetSystemValue(911)), objHBill, 1)
                Else
                    AftCheckMakeOBL(Val(G_objService.DB_GetSystemValue(910)), objHBill, 1)
                End If

                MakeHBLToOBL = True
            End If

            strSQL = "Update SvcHBill Set OrderBillID=" & lOrderBillID & " Where HBillID=" & CInt(Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))) & Chr(13) & Chr(10)
            strSQL = strSQL & "Update SvcPreOrder Set OrderBillID=" & lOrderBillID & " Where HBillID=" & CInt(Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))) & Chr(13) & Chr(10)
            strSQL = strSQL & Chr(13) & Chr(10) & AddHBLUpdateDetail(True, lHBillID)
            If strSQL <> "" Then
                G_objService.DB_ExecSelectSQL(strSQL, False)
            End If
        End If

        '更新订单的利润。
        G_objService.SV_UpdateOrderBillProfit(lOrderBillID)

        '生成船期表数据
        If lOrderBillID > 0 Then
            ' Runs only when the master has an ID. It copies header data from the first house
            ' bill, then runs the SetOrderBillCot procedure for the master.
            MakeHBLToOBL_CopyCotents(lOrderBillID, strHBills)
            Call ExecProcedure(G_objService, EnumProcCode.EnumPrc_SetOrderBillCot, 0, lOrderBillID, 0, "", "")
        End If

        If MakeHBLToOBL Then
            ' A log entry might read "MakeHBLToOBL:OBLID-500,1,0,1,HBLIDs=12,15" (master ID,
            ' air/sea, import/export, whole/part, list).
            strSQL = "MakeHBLToOBL:OBLID-" & lOrderBillID & "," & lAirSeaType & "," & lImExType & "," & lWholePartType & ",HBLIDs=" & strHBills
            G_objService.LG_WriteToLog(strSQL, lOrderBillID)
        End If

' Target of every GoTo in this method; the function returns whatever MakeHBLToOBL holds at this
' point.
MakeToOBLExit:
    End Function

    ''' <summary>
    ''' Copies header details from the first listed house bill only onto the new master, then saves
    ''' the master. A first ID of 0 or less copies nothing.
    ''' </summary>
    Private Function MakeHBLToOBL_CopyCotents(lOrderBillID As Integer, strHBills As String) As Boolean
        ' Val of a non-numeric or missing first item yields 0, which skips all copying.
        Dim lHBillID As Integer = Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))
        If lHBillID > 0 Then
            Dim objPartBill As New SvcCBPartBill()
            Dim objWholeBill As New SvcCBWholeBill()
            objPartBill.SetService(G_objService)
            objWholeBill.SetService(G_objService)

            ' And, unlike AndAlso, evaluates both sides, so both LoadFromDB calls always run;
            ' fields are copied only if both succeed.
            If objPartBill.LoadFromDB(lHBillID) And _
            objWholeBill.LoadFromDB(lOrderBillID) Then

                '订单信息
                objWholeBill.Obj_OrderBill.CarrierNo = objPartBill.Obj_Vslvoyage.CarrierNo
                objWholeBill.Obj_OrderBill.AgentNo = objPartBill.Obj_Vslvoyage.AgentNo
                objWholeBill.Obj_OrderBill.AirCarrierCode = objPartBill.Obj_Vslvoyage.AirCarrierCode
                objWholeBill.Obj_OrderBill.ArriveDate = objPartBill.Obj_Vslvoyage.ArriveDate
                objWholeBill.Obj_OrderBill.ShippingDate = objPartBill.Obj_Vslvoyage.ShippingDate

                objWholeBill.Obj_OrderBill.LinerNo = objPartBill.Obj_Vslvoyage.LinerNo
                ' The master's DRCode takes the house voyage's MBLCode.
                objWholeBill.Obj_OrderBill.DRCode = objPartBill.Obj_Vslvoyage.MBLCode
                objWholeBill.Obj_OrderBill.OrderAgentNo = objPartBill.Obj_Vslvoyage.OrderAgentNo
                objWholeBill.Obj_OrderBill.VessleCode = objPartBill.Obj_Vslvoyage.VessleCode
                objWholeBill.Obj_OrderBill.VessleName = objPartBill.Obj_Vslvoyage.VessleName
                objWholeBill.Obj_OrderBill.VessleNameC = objPartBill.Obj_Vslvoyage.VessleNameC
                objWholeBill.Obj_OrderBill.VessleNo = objPartBill.Obj_Vslvoyage.VessleNo
                objWholeBill.Obj_OrderBill.Voyage = objPartBill.Obj_Vslvoyage.Voyage

                ' OPNo is always overwritten from parameter 101, while SalesNo is filled from the
                ' house bill only when the master has none.
                objWholeBill.Obj_OrderBill.OPNo = G_objService.LG_GetParaStr(101)
                If objWholeBill.Obj_OrderBill.SalesNo.Length = 0 Then
                    objWholeBill.Obj_OrderBill.SalesNo = objPartBill.Obj_HBill.BLSalesNo
                End If

                '客户信息
                objWholeBill.Obj_Customer.CustomerNo = objPartBill.Obj_Customer.CustomerNo

                '港口信息
                objWholeBill.Obj_Port.LoadingPortNo = objPartBill.Obj_Port.LoadingPortNo
                objWholeBill.Obj_Port.LoadingPortName = objPartBill.Obj_Port.LoadingPortName
                objWholeBill.Obj_Port.MiddlePortNo = objPartBill.Obj_Port.MiddlePortNo
                objWholeBill.Obj_Port.MiddlePortName = objPartBill.Obj_Port.MiddlePortName
                objWholeBill.Obj_Port.DeliveryPortNo = objPartBill.Obj_Port.DeliveryPortNo
                objWholeBill.Obj_Port.DeliveryPortName = objPartBill.Obj_Port.DeliveryPortName
                objWholeBill.Obj_Port.CargoSource = objPartBill.Obj_Port.CargoSource
                ' Destination comes from the house bill's HBLDestination, not from its port
                ' record.
                objWholeBill.Obj_Port.Destination = objPartBill.Obj_HBill.HBLDestination

                '卸货港口信息
                objWholeBill.Obj_DisVslvoyage.DischargePortNo = objPartBill.Obj_DisVslvoyage.DischargePortNo
                objWholeBill.Obj_DisVslvoyage.DischargePortName = objPartBill.Obj_DisVslvoyage.DischargePortName

                '会计信息
                objWholeBill.Obj_OrderBill.MstPayModeType = objPartBill.Obj_HBill.HMstPayModeType
                objWholeBill.Obj_OrderBill.MstPayModeName = objPartBill.Obj_HBill.HMstPayModeName


                '数量信息
                objWholeBill.Obj_Quantity.Package = objPartBill.Obj_Quantity.Package
                objWholeBill.Obj_Quantity.PackageNo = objPartBill.Obj_Quantity.PackageNo


                '获得发货人和收货人信息
                objWholeBill.Obj_Shipper.Shipper = GetDefShipper(G_objService)
                objWholeBill.Obj_Shipper.Notifier = G_objService.DB_GetSystemValue(10019)

                ' Saves the master together with all sub-objects that were changed above.
                objWholeBill.SaveToDB()
            End If
        End If
    End Function
#End Region

#Region "操作主单中分单信息"

    '改分单人数,添加新的分单或是移除分单
    Public Function AddHBLToOBL(bAdd As Boolean, strHBills As String) As Boolean
        Dim lHCount As Integer
        Dim bRet As Boolean
        Dim strSQL As String

        AddHBLToOBL = False

        ' Precondition: the master must already exist (lObjStatus other than 0), because house
        ' bills are attached to or detached from lOrderBillID.
        If lObjStatus = 0 Then
            strErrorMsg = "当前托单状态不能为新增!"
            GoTo AddHBLExit
        End If

        lHCount = G_objService.SB_SeperateGetCount(strHBills, ",")

        If lHCount < 1 Then
            strErrorMsg = "应该至少有一个分单ID号!"
            GoTo AddHBLExit
        End If

        ' bAdd chooses the direction; both helpers queue and run their own batches.
        If bAdd Then
            bRet = AddHBL(strHBills)
        Else
            bRet = RemoveHBL(strHBills)
        End If

        '重新计算费用总数。
        strSQL = G_objService.SV_GetHBillTotal(0, lOrderBillID)

        '重新计算SvcOrderBill中的成本金额和收入金额
        G_objService.SV_UpdateOrderBillProfit(lOrderBillID)

        ' Totals and profit are recalculated even when the helper reports that nothing was
        ' changed.
        If strSQL <> "" Then
            G_objService.DB_ExecSelectSQL(strSQL, False)
        End If

        ' Returns the helper's result: True if at least one house bill was processed.
        AddHBLToOBL = bRet


AddHBLExit:
    End Function

    Private Function RemoveHBL(strHBills As String) As Boolean
        Dim lNo, lHBillID As Integer
        Dim strSQL As String
        Dim objHBill As SvcHBill
        Dim strPreBilBSql As String

        strSQL = ""
        strPreBilBSql = ""
        objHBill = New SvcHBill
        RemoveHBL = False
        objHBill.SetService(G_objService)

        ' Each positive ID is loaded and unlinked. IDs whose load fails still run the SetHBillCot
        ' procedure but get no unlink statements.
        For lNo = 1 To G_objService.SB_SeperateGetCount(strHBills, ",")
            lHBillID = Val(G_objService.SB_SeperateGetItem(strHBills, lNo, ","))

            If lHBillID > 0 Then
                '释放分单中船期、港口数据
                If objHBill.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strHBills, lNo, ","))) Then
                    ' CheckSingleHBill runs before the unlink statements are queued, while the
                    ' house bill still carries its master links.
                    CheckSingleHBill(objHBill)

                    ' -1 marks a house bill and its pre-order as not belonging to any master.
                    strSQL = strSQL & "Update SvcHBill Set OrderBillID= -1 Where HBillID=" & lHBillID & Chr(13) & Chr(10)
                    strSQL = strSQL & "Update SvcPreOrder Set OrderBillID= -1 Where HBillID=" & lHBillID & Chr(13) & Chr(10)
                    strSQL = strSQL & AddHBLUpdateDetail(False, lHBillID)
                End If

                If lHBillID > 0 Then
                    ' Mode 1 of SetHBillCot is used on removal; AddHBL uses 0 on attach.
                    Call ExecProcedure(G_objService, EnumProcCode.EnumPrc_SetHBillCot, 1, lHBillID, 0, "", "")
                End If

                ' Set for any positive ID, whether or not its load succeeded.
                RemoveHBL = True
            End If
        Next

        ' Nothing is executed or logged when no house bill could be loaded.
        If strSQL <> "" Then
            G_objService.DB_ExecSelectSQL(strSQL, False)

            strSQL = "RemoveHBLFmOBL:OBLID-" & lOrderBillID & ",HBLIDs=" & strHBills
            G_objService.LG_WriteToLog(strSQL, lOrderBillID)
        End If
    End Function

    Private Function AddHBL(strHBills As String) As Boolean
        Dim lNo, lHBillID As Integer
        Dim bRet As Boolean
        Dim strSQL As String

        strSQL = ""
        bRet = False
        For lNo = 1 To G_objService.SB_SeperateGetCount(strHBills, ",")
            lHBillID = Val(G_objService.SB_SeperateGetItem(strHBills, lNo, ","))
            If lHBillID > 0 Then
                '检查分单信息
                If G_objService.SV_GetSubOrderBillID(1, lHBillID, 1048576) < 0 Then
                    '加入分单到主单中
                    If lAirSeaType = 1 Then
                        ' Reached only when the master lookup returned a negative value; a result
                        ' of 0 or more goes to the else branch and appends a message instead.
                        strSQL = strSQL & "Update SvcHBill Set OrderBillID=" & lOrderBillID & " Where HBillID=" & lHBillID & Chr(13) & Chr(10)
                        strSQL = strSQL & "Update SvcPreOrder Set OrderBillID=" & lOrderBillID & " Where HBillID=" & lHBillID & Chr(13) & Chr(10)

                        '处理靠泊港口
                        If (Val(G_objService.DB_GetSystemValue(913)) And 64) = 0 Then
                            ' When bit 64 of the air (913) or sea (912) setting is clear, the
                            ' house bill takes the master's port and discharge voyage. The
                            ' SV_GetSubOrderBillID calls run while the string is built, before the
                            ' batch executes, so they return the house bill's old record IDs for
                            ' deletion.
                            strSQL = strSQL & "Update SvcHBill Set OrderPortID=" & lOrderPortID & ",OrderDisVslvoyageID=" & lOrderDisVslvoyageID & " Where HBillID=" & lHBillID & Chr(13) & Chr(10)
                            strSQL = strSQL & "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID=" & G_objService.SV_GetSubOrderBillID(1, lHBillID, 4096) & Chr(13) & Chr(10)
                            strSQL = strSQL & "Delete SvcOrderPort Where OrderPortID=" & G_objService.SV_GetSubOrderBillID(1, lHBillID, 64) & Chr(13) & Chr(10)
                        End If
                    Else
                        strSQL = strSQL & "Update SvcHBill Set OrderBillID=" & lOrderBillID & " Where HBillID=" & lHBillID & Chr(13) & Chr(10)
                        strSQL = strSQL & "Update SvcPreOrder Set OrderBillID=" & lOrderBillID & " Where HBillID=" & lHBillID & Chr(13) & Chr(10)

                        '处理靠泊港口
                        If (Val(G_objService.DB_GetSystemValue(912)) And 64) = 0 Then
                            strSQL = strSQL & "Update SvcHBill Set OrderPortID=" & lOrderPortID & ",OrderDisVslvoyageID=" & lOrderDisVslvoyageID & " Where HBillID=" & lHBillID & Chr(13) & Chr(10)
                            strSQL = strSQL & "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID=" & G_objService.SV_GetSubOrderBillID(1, lHBillID, 4096) & Chr(13) & Chr(10)
                            strSQL = strSQL & "Delete SvcOrderPort Where OrderPortID=" & G_objService.SV_GetSubOrderBillID(1, lHBillID, 64) & Chr(13) & Chr(10)
                        End If
                    End If

                    ' Detail rows follow the house bill to the master in the same batch.
                    strSQL = strSQL & AddHBLUpdateDetail(True, lHBillID)

                    If lHBillID > 0 Then
                        ' Runs immediately for each attached house bill, before the queued batch
                        ' executes.
                        Call ExecProcedure(G_objService, EnumProcCode.EnumPrc_SetHBillCot, 0, lHBillID, 0, "", "")
                    End If

                    bRet = True
                Else
                    ' Messages accumulate one per rejected ID, separated by CR LF, and strErrorMsg
                    ' is not cleared first.
                    strErrorMsg = strErrorMsg & "分单" & lHBillID & "已有对应的主单!" & Chr(13) & Chr(10)
                End If
            End If
        Next


        If strSQL <> "" Then
            G_objService.DB_ExecSelectSQL(strSQL, False)

            strSQL = "AddHBLToOBL:OBLID-" & lOrderBillID & ",HBLIDs=" & strHBills
            G_objService.LG_WriteToLog(strSQL, lOrderBillID)
        End If


        ' True if any ID was attached, even when others were rejected.
        AddHBL = bRet
    End Function
#End Region

#Region "功能：更新分单信息"

    '--------------------------------------------------------------------------------------
    '更新分单信息
    '--------------------------------------------------------------------------------------
    Private Function AddHBLUpdateDetail(bAdd As Boolean, lNewHBillID As Integer) As String
        Dim strVal As String
        Dim strSQL As String

        ' With lOrderBillID 500, bAdd True produces "OrderBillID=500"; bAdd False always produces
        ' "OrderBillID=-1".
        If bAdd Then
            strVal = "OrderBillID=" & lOrderBillID
        Else
            strVal = "OrderBillID=-1"
        End If

        ' Only builds text; the callers append it to their own batch and run it. Each statement
        ' ends in CR LF so that they can be concatenated.
        strSQL = "Update SvcOrderCustomDoc Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcOrderProcess Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcOrderFee Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update StkCargoDetail Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcAccount Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcTruckBill Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcCusBill Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcOrderContainer Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcInvoice Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcOrderArrive Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcOrderPic Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        strSQL = strSQL & "Update SvcOrderStock Set " & strVal & " Where HBillID=" & lNewHBillID & Chr(13) & Chr(10)
        ' Also re-points fee rows reached through the house bill's accounts, including rows whose
        ' own HBillID differs.
        strSQL = strSQL & "Update SvcOrderFee Set " & strVal & " Where AccountID In (Select AccountID From SvcAccount Where HBillID=" & lNewHBillID & ")" & Chr(13) & Chr(10)

        AddHBLUpdateDetail = strSQL
    End Function

#End Region

End Class
