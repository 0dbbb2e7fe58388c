' Runs allocation work on an outbound pre-plan: automatic allocation of items that still have open
' quantity, cancelling all item allocations, building a new item from one pallet detail and
' allocating it, a delete precondition check, recomputing header totals, and merging duplicate
' items. Each public operation first loads a plan and refuses once an actual outbound record
' exists (OutMainID > 0). Per-item work goes to WMSOutPreItem objects that share G_objService.
' Failures come back as False with the text in strErrorMsg. MakeAllocateAuto ends by calling
' CheckTotal, so header quantity, package, weight and volume sums follow the item rows.
Imports Fennoza.CalvoBex
Imports Fennoza.CalvoBex.SysConst
Imports System.Data.SqlClient

Partial Public Class WMSOutPreMain
    Inherits SysBaseCargo

#Region "Property Variable"

#End Region

    ''' <summary>
    ''' Allocates every item of plan lKeyID that has open quantity; lType and strOrderBy go
    ''' unchanged to WMSOutPreItem.MakeItemAllocateAuto. strAttSQL is extra SQL appended to each
    ''' item's condition. strMatchRule holds comma-separated pairs of column name and item-recordset
    ''' field. Returns True only when every attempted item allocation succeeds; item errors are
    ''' joined with "&lt;BR&gt;".
    ''' </summary>
    Public Function MakeAllocateAuto(lType As Integer, lKeyID As Integer, strAttSQL As String, strOrderBy As String, Optional strMatchRule As String = "") As Boolean
        'lType-fifo-0,lifo-1

        If LoadDataFromDB(lKeyID) = False Then
            ' Stops before any check when the plan cannot be loaded.
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        ' An empty sort order falls back to system value 20908, so callers may pass "" to use the
        ' configured order.
        If strOrderBy.Length = 0 Then strOrderBy = G_objService.DB_GetSystemValue(20908)
        'Step0:Check
        lOutPreMainID = lKeyID
        ' Both the warehouse and the entrusting customer must be set; either one empty rejects the
        ' plan.
        If strWareHouseNo.Length = 0 Or strPreOutCustomerNo.Length = 0 Then
            strErrorMsg = "出库计划仓库和委托客户不能为空，请检查！"
            Return False
        End If
        Dim bOK As Boolean = True
        ' Cleared here so that item errors appended in the loop below start from an empty message.
        strErrorMsg = ""
        'IF OutMainID>0 Then Unable
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可自动配货！"
            Return False
        End If
        'IF Has not item ,Br
        Dim objItemRs As New ADODB.Recordset
        Dim strsql As String
        ' Yields one row per item with its open quantity, OutPreItemQty-ReadyItemQty, plus
        ' MinCount and PCSPerPallet from the material's package. Because WMSMTPackage is
        ' inner-joined, items whose material has no package row are not returned and so are never
        ' allocated here.
        strsql = "Select OutPreItemID,(OutPreItemQty-ReadyItemQty) AS UnAllocQty,PCSPerPallet,MinCount,OutPreItemCargoNo,OutPreItemHSCode" & _
               " From WMSOutPreItem Left Join MTMaterial On WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo" & _
               " Inner Join WMSMTPackage On MTMaterial.WMSPackageID=WMSMTPackage.WMSPackageID" & _
               " And (WMSOutPreItem.OutPreMainID=" & lKeyID & ")"
        ' A static cursor is used because the rows are read twice: once to test for open quantity
        ' and again after MoveFirst to allocate.
        G_objService.DB_GetRecordSet(objItemRs, strsql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        If objItemRs.EOF Then
            strErrorMsg = "该出库计划下没有货物，不可自动配货！"
            Return False
        End If
        'if All allocated then unable
        Dim bAllAllocated As Boolean = True
        ' This first pass only decides whether any open quantity remains. For example, items with
        ' open quantities 0 and 5 let the method continue, while 0 and 0 end it with an error.
        Do Until objItemRs.EOF
            If G_objService.SB_MyVal(objItemRs.Fields("UnAllocQty").Value) > 0 Then bAllAllocated = False
            objItemRs.MoveNext()
        Loop
        If bAllAllocated = True Then
            strErrorMsg = "出库计划都已配货，不可重复操作！"
            Return False
        End If
        'Customer Cargo Control
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21005)) = 1 Then
            'BuildSql
            Dim strSQLKey As String
            ' Customer cargo control applies only when system value 21005 is 1 and the plan's
            ' order bill has section "016". SubMakeCargoControlByCustomer must then accept the
            ' customer and the plan quantity cOutPreMainQuantity.
            strSQLKey = "Select SvcOrderBill.SectionNo From WMSOutPreMain,SvcOrderBill Where WMSOutPreMain.OrderBillID=SvcOrderBill.OrderBillID And WMSOutPreMain.OutPreMainID=" & lOutPreMainID
            Dim strSectionNo As String = ""
            Dim objRs As ADODB.Recordset
            objRs = G_objService.DB_ExecSelectSQL(strSQLKey, False)
            If objRs.EOF = False Then
                strSectionNo = G_objService.SB_MyTrim(objRs.Fields("SectionNo").Value)
                'Del='016'
                If strSectionNo = "016" Then
                    If Not SubMakeCargoControlByCustomer(strPreOutCustomerNo, cOutPreMainQuantity) Then
                        strErrorMsg = "此客户可配量小于安全库存量，不可配货！"
                        Return False
                    End If
                End If
            End If
        End If
        'Make Allocate Auto by Each Item
        Dim lAttribueCount As Integer = 0
        Dim strTemp As String = ""
        Dim arrayAtt() As String
        If strMatchRule.Length > 0 Then
            ' The rule splits into name/field pairs, and lAttribueCount is the number of pairs.
            ' "Lot,OutPreItemCodeNo" gives one pair: column Lot compared with the item's
            ' OutPreItemCodeNo value.
            arrayAtt = strMatchRule.Split(",")
            lAttribueCount = arrayAtt.Length / 2
        End If
        Dim objPreItem As New WMSOutPreItem
        objPreItem.SetService(G_objService)
        Dim cAllocateQty As Decimal = 0
        objItemRs.MoveFirst()
        Do Until objItemRs.EOF
            If G_objService.SB_MyVal(objItemRs.Fields("UnAllocQty").Value) > 0 Then
                'Create Att with Match Condition or without Match Condition(All)
                objPreItem.ClearData(False)
                strTemp = ""
                'For delete ,if Match and has match condition
                For lCol As Integer = 0 To lAttribueCount - 1
                    ' Builds the item's extra condition from each pair, doubling single quotes so
                    ' the value stays a literal. With the pair above and an item value of A1,
                    ' strTemp becomes " And Lot='A1'".
                    strTemp = strTemp & " And " & arrayAtt(lCol * 2) & "='" & Replace(G_objService.SB_MyTrim(objItemRs.Fields(arrayAtt(lCol * 2 + 1)).Value), "'", "''") & "'"
                Next lCol
                'If Find PCSperPallet
                Select Case G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21075))
                    ' System value 21075 picks the allocation unit: 1 uses the package MinCount, 2
                    ' uses PCSPerPallet, and any other value disables unit matching.
                    Case 1
                        cAllocateQty = G_objService.SB_MyVal(objItemRs.Fields("MinCount").Value)
                    Case 2
                        cAllocateQty = G_objService.SB_MyVal(objItemRs.Fields("PCSPerPallet").Value)
                    Case Else
                        cAllocateQty = 0
                End Select
                If cAllocateQty > 0 Then
                    ' Restricts the first attempt to pallet rows whose free quantity is an exact
                    ' multiple of the unit. With a unit of 24, a free quantity of 48 qualifies and
                    ' 30 does not.
                    Dim strPCSSQL As String = " And (WMSPalletDtl.PalletInCount-WMSPalletDtl.AllocateQty)%" & cAllocateQty & "=0"
                    ' The result of the unit-matched attempt is not checked. The same item is then
                    ' allocated again without the multiple condition, and only that second result
                    ' affects bOK.
                    If objPreItem.MakeItemAllocateAuto(lType, objItemRs.Fields("OutPreItemID").Value, strAttSQL & strTemp & strPCSSQL, strOrderBy) = False Then
                        'After For Count/PCSPerPallet=
                    End If
                    If objPreItem.MakeItemAllocateAuto(lType, objItemRs.Fields("OutPreItemID").Value, strAttSQL & strTemp, strOrderBy) = False Then
                        strErrorMsg = strErrorMsg & objPreItem.ErrorMessage & "<BR>"
                        bOK = False
                    End If
                Else
                    ' Without a unit, a single attempt is made using the attribute and match
                    ' conditions only.
                    If objPreItem.MakeItemAllocateAuto(lType, objItemRs.Fields("OutPreItemID").Value, strAttSQL & strTemp, strOrderBy) = False Then
                        strErrorMsg = strErrorMsg & objPreItem.ErrorMessage & "<BR>"
                        bOK = False
                    End If
                End If
            End If
            objItemRs.MoveNext()
        Loop
        ' Header totals are recomputed even when some items failed, so partial allocations are
        ' still reflected.
        CheckTotal(lOutPreMainID)
        Return bOK
    End Function

    ''' <summary>
    ''' Cancels the allocation of every item under the plan. The per-item results are not checked,
    ''' so this returns True whenever the plan loads and has not been shipped.
    ''' </summary>
    Public Function MakeAllocateCancel(lKeyID As Integer) As Boolean
        'Step0:Check
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        lOutPreMainID = lKeyID
        'IF OutMainID>0 Then Unable
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可取消配货！"
            Return False
        End If
        Dim objItem As New WMSOutPreItem
        objItem.SetService(G_objService)
        Dim objRs As ADODB.Recordset
        Dim strsql As String
        strsql = "SELECT OutPreItemID FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        objRs = G_objService.DB_ExecSelectSQL(strsql, False)
        Do Until objRs.EOF
            ' One WMSOutPreItem instance serves all rows, so it is reset before each cancel.
            objItem.ClearData(False)
            objItem.MakeItemAllocateCancel(objRs.Fields("OutPreItemID").Value)
            objRs.MoveNext()
        Loop
        Return True
    End Function

    'Goods--->Pallet
    Public Function MakeAllocatePalletDtlCon(lMyOutPreMainID As Integer, lPalletDtlID As Integer, lQty As Decimal, Optional lFromPlanePltDtlID As Integer = -1) As Boolean
        ' Creates a new item on plan lMyOutPreMainID from pallet detail lPalletDtlID and allocates
        ' lQty from it. A lQty of zero or less means all usable quantity. The plan is loaded into
        ' a separate instance, so this object's own fields are neither read nor changed by the
        ' checks.
        Dim objOutPreMain As New WMSOutPreMain
        Dim bIsExist As Boolean
        objOutPreMain.SetService(G_objService)
        bIsExist = objOutPreMain.LoadFromDB(lMyOutPreMainID)
        If bIsExist Then
            If objOutPreMain.PreOutCustomerNo.Length = 0 Or objOutPreMain.WareHouseNo.Length = 0 Then
                strErrorMsg = "出库计划的客户和仓库不能为空!"
                Return False
            End If
            'IF OutMainID>0 Then Unable
            If objOutPreMain.OutMainID > 0 Then
                strErrorMsg = "出库计划已经出库，不可配货!"
                Return False
            End If
            'GetInItem
            Dim objIn As WMSInItem
            Dim objOutItem As WMSOutPreItem
            Dim objRs As ADODB.Recordset
            Dim strSQL As String
            ' Joins the pallet detail to its inbound item and inbound header to get the owning
            ' customer and warehouse, and computes usable quantity as PalletInCount-AllocateQty.
            strSQL = "Select WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,(WMSPalletDtl.PalletInCount-WMSPalletDtl.AllocateQty) AS PltUsableQty,WMSInItem.* From WMSPalletDtl,WMSInItem,WMSInMain" & _
                    " Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID" & _
                    " And WMSPalletDtl.PalletDtlID=" & lPalletDtlID
            objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
            If objRs.EOF Then
                strErrorMsg = "未找到PalletDtlID=" & lPalletDtlID & "，不可配货!"
                Return False
            End If
            'IF Change !=OutPreMainNo.CustomerNo or WareHouseNo then Error
            If G_objService.SB_MyTrim(objRs.Fields("InCustomerNo").Value) <> objOutPreMain.PreOutCustomerNo Or G_objService.SB_MyTrim(objRs.Fields("WareHouseNo").Value) <> objOutPreMain.WareHouseNo Then
                strErrorMsg = "所属客户或者所属仓库不一致，不可配货!"
                Return False
            End If
            'Check AllocateQty <=PltUsableQty
            If lQty <= 0 Then
                ' With PalletInCount 100 and AllocateQty 30, usable is 70. A lQty of 0 becomes 70,
                ' a lQty of 50 is kept, and a lQty of 80 is rejected below.
                lQty = G_objService.SB_MyVal(objRs.Fields("PltUsableQty").Value)
            ElseIf lQty > G_objService.SB_MyVal(objRs.Fields("PltUsableQty").Value) Then
                strErrorMsg = "配货数量不能大于可配数量(" & lQty & ":" & G_objService.SB_MyVal(objRs.Fields("PltUsableQty").Value) & ")!"
                Return False
            End If
            'From Pallet--Find InItem Info
            objIn = New WMSInItem
            objIn.SetService(G_objService)
            objIn.LoadFromDB(objRs.Fields("InItemID").Value)
            'If Self Sale then Check Main Bill Product Qty
            If objOutPreMain.OutPreMainType = 8 Then
                ' For type 8 plans, the order bill must already hold an item with the same cargo,
                ' style, code, seven match numbers and two match types. Only the first matching
                ' row is checked, and lQty may not exceed that row's OutPreItemQty-ReadyItemQty.
                strSQL = "Select OutPreItemQty,ReadyItemQty From WMSOutPreItem Where "
                strSQL = strSQL & " WMSOutPreItem.OutPreItemCargoNo='" & Replace(objIn.InItemCargoNo, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemStyleNo='" & Replace(objIn.InItemStyleNo, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemCodeNo='" & Replace(objIn.InItemCodeNo, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch1No='" & Replace(objIn.InItemMatch1No, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch2No='" & Replace(objIn.InItemMatch2No, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch3No='" & Replace(objIn.InItemMatch3No, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch4No='" & Replace(objIn.InItemMatch4No, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch5No='" & Replace(objIn.InItemMatch5No, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch6No='" & Replace(objIn.InItemMatch6No, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch7No='" & Replace(objIn.InItemMatch7No, "'", "''") & "'"
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch1Type=" & objIn.InItemMatch1Type
                strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch2Type=" & objIn.InItemMatch2Type
                strSQL = strSQL & " And WMSOutPreItem.OrderBillID = " & objOutPreMain.OrderBillID
                ' objRs is replaced here; the pallet row is no longer needed because the inbound
                ' item is already loaded into objIn.
                objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
                If objRs.EOF Then
                    strErrorMsg = "未在托单中发现对应的货物,不可配货!"
                    Return False
                End If
                If lQty > G_objService.SB_MyVal(objRs.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(objRs.Fields("ReadyItemQty").Value) Then
                    strErrorMsg = "配货数量大于托单货物数量,不可配货!"
                    Return False
                End If
            End If
            ' MakeDefFromMaterial runs after the cargo number is set and before the inbound
            ' attributes are copied, so every property assigned after it takes the inbound item's
            ' value whatever the defaults were.
            objOutItem = New WMSOutPreItem
            objOutItem.SetService(G_objService)
            objOutItem.OutPreMainID = lMyOutPreMainID
            objOutItem.OutPreItemCargoNo = objIn.InItemCargoNo
            objOutItem.MakeDefFromMaterial()
            objOutItem.OutPreItemQty = lQty
            objOutItem.OutPreItemColor = objIn.InItemColor
            objOutItem.OutPreItemCode = objIn.InItemCode
            objOutItem.OutPreItemHSCode = objIn.InItemHSCode
            objOutItem.OutPreItemStyleNo = objIn.InItemStyleNo
            objOutItem.OutPreItemCodeNo = objIn.InItemCodeNo
            objOutItem.OutPreItemMatch1No = objIn.InItemMatch1No
            objOutItem.OutPreItemMatch2No = objIn.InItemMatch2No
            objOutItem.OutPreItemMatch3No = objIn.InItemMatch3No
            objOutItem.OutPreItemMatch4No = objIn.InItemMatch4No
            objOutItem.OutPreItemMatch5No = objIn.InItemMatch5No
            objOutItem.OutPreItemMatch6No = objIn.InItemMatch6No
            objOutItem.OutPreItemMatch7No = objIn.InItemMatch7No
            objOutItem.OutPreItemCargoName = objIn.InItemCargoName
            objOutItem.OutPreQtyPerPackage = objIn.InQtyPerPackage
            objOutItem.OutPreItemLength = objIn.InItemLength
            objOutItem.OutPreItemHeight = objIn.InItemHeight
            objOutItem.OutPreItemWidth = objIn.InItemWidth
            objOutItem.OutPreItemVolumn = objIn.InItemVolumn
            objOutItem.OutPreItemWeight = objIn.InItemWeight
            objOutItem.OutPreQtyPerPackage = objIn.InQtyPerPackage
            objOutItem.OutPreItemPri = objIn.InItemPri
            ' Amount and totals are quantity-based. At price 2.5, quantity 40 and unit volume 0.1,
            ' the amount is 100 and the total volume is 4.
            objOutItem.OutPreItemAmount = objOutItem.OutPreItemPri * objOutItem.OutPreItemQty
            'Add for Volumn and Weight Total Value
            objOutItem.OutPreItemTolVol = objOutItem.OutPreItemVolumn * objOutItem.OutPreItemQty
            objOutItem.OutPreItemTolWt = objOutItem.OutPreItemWeight * objOutItem.OutPreItemQty
            'IF self direct Add
            If objOutPreMain.OutPreMainType = 10 Then
                ' For type 10 plans, the in-stock quantities are set equal to the item's planned
                ' quantity and package quantity.
                objOutItem.InStockItemQty = objOutItem.OutPreItemQty
                objOutItem.InStockPkgQty = objOutItem.OutPrePackageQty
            End If
            'Make Def and Allocate Detail Item
            If objOutItem.SaveToDB Then
                'MakeAllocate
                If objOutItem.MakeItemAllocatePalletDtl(objOutItem.OutPreItemID, lPalletDtlID, lQty, lFromPlanePltDtlID, -1, True) Then
                    ' The item is saved first so it has an OutPreItemID. The allocation call then
                    ' receives the source pallet detail, the quantity and lFromPlanePltDtlID.
                    Return True
                Else
                    strErrorMsg = objOutItem.ErrorMessage
                    Return False
                End If
            Else
                ' If the save fails, no allocation is attempted and the item's own error message
                ' is passed on.
                strErrorMsg = objOutItem.ErrorMessage
                Return False
            End If
        Else
            strErrorMsg = "装载OutPreItem或者OutPreMain数据错误!"
            Return False
        End If
    End Function


    ''' <summary>
    ''' Deletion is allowed only when no actual outbound and no dispatch bill exist, and no
    ''' SvcOrderFee row references plan lKey. The first two checks read this instance's loaded
    ''' fields rather than lKey.
    ''' </summary>
    Private Function SubCheckDelete(lKey As Integer) As Boolean
        If lOutMainID > 0 Then
            strErrorMsg = "已经生成实际出库，不可删除!"
            Return False
        End If
        If lHBillID > 0 Then
            strErrorMsg = "已经生派车单，不可删除!"
            Return False
        End If
        Dim strsql As String
        Dim objRs As ADODB.Recordset
        strsql = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where (SvcOrderFee.OutPreMainID=" & lKey & ")"
        objRs = G_objService.DB_ExecSelectSQL(strsql, False)
        If objRs.EOF = False Then
            objRs.Close()
            strErrorMsg = "此出库计划信息有费用记录,不能删除!"
            Return False
        End If
        objRs.Close()
        Return True
    End Function

    ''' <summary>
    ''' The plan is loaded into a separate instance only to confirm it exists and to read
    ''' OrderBillID. One UPDATE then recomputes quantity, package, weight and volume from the item
    ''' rows, using ISNULL so a plan with no items gets 0, and counts the B2CExpress rows into
    ''' BillCount.
    ''' </summary>
    Public Sub CheckTotal(lKeyID As Integer)
        Dim objOutPreMain As New WMSOutPreMain
        objOutPreMain.SetService(G_objService)
        If objOutPreMain.LoadFromDB(lKeyID) = True Then
            Dim strsql As String
            strsql = "Update WMSOutPreMain Set OutPreMainQuantity=(Select ISNULL(SUM(OutPreItemQty), 0) From WMSOutPreItem Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID),"
            strsql = strsql & "OutPreMainPkgQty=(Select ISNULL(SUM(OutPrePackageQty), 0) From WMSOutPreItem Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID),"
            strsql = strsql & "OutPreMainWT=(Select ISNULL(SUM(OutPreItemTolWT), 0) From WMSOutPreItem Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID),"
            strsql = strsql & "OutPreMainVol=(Select ISNULL(SUM(OutPreItemTolVol), 0) From WMSOutPreItem Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID),"
            strsql = strsql & "BillCount=(Select ISNULL(Count(*), 0) From B2CExpress Where B2CExpress.OutPreMainID=" & lKeyID & ")"
            strsql = strsql & " Where WMSOutPreMain.OutPreMainID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strsql, False)
            'Total
            If objOutPreMain.OrderBillID > 0 Then
                Dim objFun As WMSFunMain
                objFun = New WMSFunMain
                objFun.SetService(G_objService)
                ' When the plan belongs to an order bill, that bill's totals are recomputed as
                ' well, after the plan totals have been updated.
                objFun.MakeOBLTotalQty(False, objOutPreMain.OrderBillID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges items with the same cargo, style and code into one row. It is refused once any item
    ''' has an allocated quantity. Rows are sorted so duplicates are adjacent, and objItem holds the
    ''' first row of the current group. Only quantity, package quantity and amount are added, so
    ''' rows A(10), A(5), B(3) become A(15) and B(3).
    ''' </summary>
    Public Function MakeCombineItem(lMyOutPreMainID As Integer) As Boolean
        Dim objItem As WMSOutPreItem
        Dim objMain As WMSOutPreMain
        objItem = New WMSOutPreItem
        objItem.SetService(G_objService)
        'Check MainID
        objMain = New WMSOutPreMain
        objMain.SetService(G_objService)
        If objMain.LoadFromDB(lMyOutPreMainID) Then
            If objMain.OutMainID > 0 Then
                strErrorMsg = "该订单已实际出库，不可操作！"
                Return False
            End If
            Dim objRs As ADODB.Recordset
            Dim strsql As String
            strsql = "Select * From WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID & " Order By OutPreItemCargoNo,OutPreItemStyleNo,OutPreItemCodeNo"
            objRs = New ADODB.Recordset
            G_objService.DB_GetRecordSet(objRs, strsql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            ' A plan with no items has nothing to merge and succeeds.
            If objRs.EOF Then Return True
            'If <ReadyItemQty>0 then error
            Do Until objRs.EOF
                ' The whole set is checked before any change, so a single allocated row stops the
                ' merge with nothing altered.
                If G_objService.SB_MyTrim(objRs.Fields("ReadyItemQty").Value) > 0 Then
                    strErrorMsg = "此订单货物已配货，不可操作！"
                    Return False
                End If
                objRs.MoveNext()
            Loop
            'Combine Item
            objRs.MoveFirst()
            Do Until objRs.EOF
                ' A row whose three keys equal the held item is folded into it, saved, and then
                ' deleted and logged. Any other row is loaded and becomes the new held item.
                If G_objService.SB_MyTrim(objRs.Fields("OutPreItemCargoNo").Value) = objItem.OutPreItemCargoNo And G_objService.SB_MyTrim(objRs.Fields("OutPreItemStyleNo").Value) = objItem.OutPreItemStyleNo And G_objService.SB_MyTrim(objRs.Fields("OutPreItemCodeNo").Value) = objItem.OutPreItemCodeNo Then
                    objItem.OutPreItemQty = objItem.OutPreItemQty + G_objService.SB_MyTrim(objRs.Fields("OutPreItemQty").Value)
                    objItem.OutPrePackageQty = objItem.OutPrePackageQty + G_objService.SB_MyTrim(objRs.Fields("OutPrePackageQty").Value)
                    objItem.OutPreItemAmount = objItem.OutPreItemAmount + G_objService.SB_MyTrim(objRs.Fields("OutPreItemAmount").Value)
                    'Save
                    objItem.SaveToDB()
                    'Delete
                    strsql = "Delete From WMSOutPreItem Where OutPreItemID=" & G_objService.SB_MyTrim(objRs.Fields("OutPreItemID").Value) & vbCrLf
                    G_objService.DB_ExecUpdateSQL(strsql, False)
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "出库计划货物信息(OutPreItem)合并！" & "品名：" & objItem.OutPreItemCargoNo & " 型号：" & objItem.OutPreItemStyleNo & " 批号：" & objItem.OutPreItemCodeNo & " 数量：" & G_objService.SB_MyTrim(objRs.Fields("OutPreItemQty").Value), -1, -1, -1, lMyOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
                Else
                    ' Loading the new group's first row discards nothing, because the held item
                    ' was already saved after each merge.
                    objItem.LoadFromDB(objRs.Fields("OutPreItemID").Value)
                End If
                objRs.MoveNext()
            Loop
            ' A final save is made when the held item's status is no longer Original.
            If objItem.ObjStatus <> SysObjStatusConstants.ObjStatus_Original Then objItem.SaveToDB()
            Return True
        Else
            strErrorMsg = "数据装载错误！"
            Return False
        End If
    End Function

End Class
