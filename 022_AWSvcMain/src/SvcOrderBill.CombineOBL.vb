' Prepares and reorganises master order bills: it fills default fields before saving, groups
' unbilled fees into accounts, merges several master bills into one new bill, spreads house-bill
' quantities over containers, and confirms WMS receipt. CombineOBL drives the largest flow. It
' checks the source IDs, detaches each source's house bills through RemoveHBL, creates a new
' SvcCBWholeBill, moves the sources' master-level rows to it and deletes the sources, then
' attaches the collected house bills. Failures are reported through strErrorMsg. Methods that load
' records into Me reuse the instance, so its loaded fields change as a side effect.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex.SysConst

Partial Public Class SvcOrderBill
	Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Fills empty fields with values from lookups. The vessel code and name come from the vessel
    ''' record found by strVessleNo. If that lookup fails, the code and name keep their old values.
    ''' </summary>
    Private Sub CheckOBLData()
        If strVessleNo.Length > 0 Then
            Dim objMainTain As New MTMaintain
            objMainTain.SetService(G_objService)
            objMainTain.MaintainType = MaintainTypeConstants.MttVessle
            If objMainTain.LoadFromDB(strVessleNo) Then
                strVessleCode = objMainTain.StandarCode
                strVessleName = objMainTain.MainName
            End If
        End If
        ' Each default applies only when the field is empty, so values the caller already set are
        ' kept.
        If strSalesNo.Length = 0 Then strSalesNo = G_objService.DB_GetSystemValue(6150)
        If strDepartmentNo.Length = 0 Then strDepartmentNo = G_objService.LG_GetParaStr(100)
        If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)
        ' Runs last, after the vessel and default fields. It acts only when a carrier number is
        ' still missing.
        SetCarrierByAirCarrierCode()
    End Sub

    ''' <summary>
    ''' Groups the fees of one order bill that have no account yet (AccountID &lt; 0) into
    ''' SvcAccount records. Each run of adjacent rows that share AccountType and FeeObjectNo gets
    ''' one account. Returns the AccountID of the last account handled, or 0 after an error.
    ''' </summary>
    Private Function OrderBillMakingAccountQuareVia(Optional ByVal lCurrOrderBillID As Int32 = -1, Optional ByVal AttachstrSQL As String = "") As Int32
        Dim ObjRs As ADODB.Recordset
        Dim intI As Integer
        Dim lHBillID As Integer
        Dim objSvcAccount As SvcAccount
        Dim objOrderFee As SvcOrderFee

        objSvcAccount = New SvcAccount
        objOrderFee = New SvcOrderFee
        On Error GoTo errHandle
        lHBillID = -1
        ' The *= operator is the old SQL Server outer join, so fees with no matching MTObject row
        ' still appear, with a null name. The sort must start with AccountType and FeeObjectNo so
        ' that fees of one group are adjacent. The account's tax rate comes from the first fee of
        ' each group.
        Dim strSqlMTObject As String = "Select SvcOrderFee.OrderFeeID,SvcOrderFee.AccountType,SvcOrderFee.FeeObjectNo," & _
                                        "SvcOrderFee.HBillID,MTObject.ObjectNameC,SvcOrderFee.TaxAmount " & _
                                        "From SvcOrderFee,MTObject " & _
                                        "Where (SvcOrderFee.OrderBillID=" & CStr(lCurrOrderBillID) & ") " & _
                                        "And (AccountID < 0) And SvcOrderFee.FeeObjectNo *= MTObject.ObjectNo " & _
                                        "Order By AccountType,FeeObjectNo,CurrencyType,TaxAmount"
        ' The caller's extra condition is merged into the query by the service helper before it
        ' runs.
        If AttachstrSQL <> "" Then
            strSqlMTObject = G_objService.SB_AddSQLString(strSqlMTObject, AttachstrSQL)
        End If
        ObjRs = G_objService.DB_ExecSelectSQL(strSqlMTObject, False)

        objSvcAccount.SetService(G_objService)
        objOrderFee.SetService(G_objService)
        ' Seeding AccountType with -5 makes the first row differ from the empty account, so it
        ' opens a group unless a fee itself has type -5.
        objSvcAccount.AccountType = -5
        intI = 0
        lHBillID = -1
        Do Until ObjRs.EOF
            ' The HBillID of the first fee is kept for the whole call. Every account that is
            ' closed with a different HBillID is later updated to this one.
            If lHBillID < 0 Then lHBillID = G_objService.SB_MyVal(ObjRs.Fields("HBillID").Value)
            ' A new group starts when either the type or the object changes. Example: rows
            ' (1,A),(1,A),(1,B),(2,B) give three accounts.
            If Val(ObjRs.Fields("AccountType").Value) <> objSvcAccount.AccountType Or G_objService.SB_MyTrim(ObjRs.Fields("FeeObjectNo").Value) <> objSvcAccount.AccountObjectNo Then
                ' Before the object is reused, the previous account is closed: its HBillID is
                ' aligned with the first fee's and its totals are rechecked.
                If objSvcAccount.ObjStatus <> SysObjStatusConstants.ObjStatusEmpty And objSvcAccount.HBillID <> lHBillID Then
                    G_objService.DB_ExecSelectSQL("Update SvcAccount Set HBillID=" & CStr(lHBillID) & " Where AccountID=" & CStr(objSvcAccount.AccountID), False)
                End If
                If objSvcAccount.ObjStatus <> SysObjStatusConstants.ObjStatusEmpty Then
                    objSvcAccount.CheckAccountTotalFee(objSvcAccount.AccountID)
                End If
                objSvcAccount.ClearData(False)
                objSvcAccount.OrderBillID = lCurrOrderBillID
                objSvcAccount.HBillID = G_objService.SB_MyVal(ObjRs.Fields("HBillID").Value)
                objSvcAccount.AccountType = G_objService.SB_MyVal(ObjRs.Fields("AccountType").Value)
                objSvcAccount.AccountObjectNo = G_objService.SB_MyTrim(ObjRs.Fields("FeeObjectNo").Value)
                objSvcAccount.ObjectName = G_objService.SB_MyTrim(ObjRs.Fields("ObjectNameC").Value)
                objSvcAccount.TaxRate = CDec(G_objService.SB_MyTrim(ObjRs.Fields("TaxAmount").Value))
                objSvcAccount.MakingDate = Today
                objSvcAccount.MakingPersonNo = G_objService.LG_GetParaStr(101)
                objSvcAccount.LatestDate = Today
                objSvcAccount.LatestPersonNo = G_objService.LG_GetParaStr(101)
                objSvcAccount.DepartmentNo = G_objService.LG_GetParaStr(100)
                ' AccountType 1 gets currency type 1 and every other type gets 0. The fees below
                ' are converted to this currency.
                If objSvcAccount.AccountType = 1 Then
                    objSvcAccount.CurrencyType = 1
                Else
                    objSvcAccount.CurrencyType = 0
                End If
                ' Saving here provides the AccountID that the fees of this group are linked to
                ' below.
                objSvcAccount.SaveToDB()
            End If
            ' This runs for every row, not only for the row that opens a group, so each fee is
            ' converted and linked to the account that is currently open.
            objOrderFee.ConvertCurrency(objSvcAccount.CurrencyType, G_objService.SB_MyVal(ObjRs.Fields("OrderFeeID").Value))
            objOrderFee.AccountID = objSvcAccount.AccountID
            objOrderFee.SaveToDB()
            ObjRs.MoveNext()
        Loop

        ' The loop only closes an account when the next group starts, so the final account is
        ' closed here the same way.
        If objSvcAccount.ObjStatus <> SysObjStatusConstants.ObjStatusEmpty And objSvcAccount.HBillID <> lHBillID Then
            Dim cmdUpd As New ADODB.Command
            cmdUpd.ActiveConnection = G_objService.DBConnection
            cmdUpd.CommandText = "Update SvcAccount Set HBillID=? Where AccountID=?"
            cmdUpd.Parameters.Append(cmdUpd.CreateParameter("@HBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lHBillID))
            cmdUpd.Parameters.Append(cmdUpd.CreateParameter("@AccountID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objSvcAccount.AccountID))
            cmdUpd.Execute()
        End If
        If objSvcAccount.ObjStatus <> SysObjStatusConstants.ObjStatusEmpty Then
            objSvcAccount.CheckAccountTotalFee(objSvcAccount.AccountID)
        End If
        Return objSvcAccount.AccountID
' On any runtime error the message is stored and the function returns 0.
errHandle:
        strErrorMsg = ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Only when lAirSeaType is 1, strAirCarrierCode is set and no carrier number exists, the
    ''' carrier is looked up in MTObject by StandarCode. The first matching row is used, and the
    ''' voyage is filled from RemberCode only if it is empty. Single quotes in the code are doubled
    ''' before it goes into the SQL.
    ''' </summary>
    Private Sub SetCarrierByAirCarrierCode()

        Dim strSQL As String
        Dim ObjRs As Recordset

        If Len(strAirCarrierCode) > 0 And Len(strCarrierNo) = 0 And lAirSeaType = 1 Then
            strSQL = "Select * From MTObject Where StandarCode='" & Replace(Me.strAirCarrierCode, "'", "''") & "'"
            ObjRs = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not ObjRs.EOF Then
                Me.strCarrierNo = G_objService.SB_MyTrim(ObjRs.Fields("ObjectNo").Value)
                If Len(strVoyage) = 0 Then Me.Voyage = G_objService.SB_MyTrim(ObjRs.Fields("RemberCode").Value)
            End If
        End If
    End Sub

    Private Function AutoFix(ByVal lFixType As Integer) As Boolean
    End Function

    '合并主单
	Public Function CombineOBL(ByVal strOBLIDs As String) As Integer
		Dim lOBLID As Integer
		Dim lResult As Integer
		Dim strNewHBillIDs As String
		Dim strsql As String
		Dim ObjRs As ADODB.Recordset
		Dim ObjMF As SvcCBWholeBill
		Dim strOBLIDs_Sub As String
		Dim intOBLNum As Integer
		Dim intI As Integer
		Dim intImExType, intWholePartType As Integer
		Dim strDoneIDs As String = ""
		' The function returns -1 on every failure path. It returns the new bill's OrderBillID
		' only when all house bills are attached.
		CombineOBL = -1
		' Counts the comma-separated items. An empty list gives fewer than one item and is
		' rejected.
		intOBLNum = G_objService.SB_SeperateGetCount(strOBLIDs, ",")
		If intOBLNum < 1 Then
			strErrorMsg = "应该至少有一个主单ID号!"
			Exit Function
		End If
		' Only digits, commas, spaces and minus signs are accepted, because the list is pasted
		' directly into the IN (...) clauses below.
		If strOBLIDs IsNot Nothing Then
			For Each chID As Char In strOBLIDs
				If Not (Char.IsDigit(chID) OrElse chID = ","c OrElse chID = " "c OrElse chID = "-"c) Then
					strErrorMsg = "主单ID号格式错误！"
					Exit Function
				End If
			Next
		End If
		' Grouping gives one row per distinct pair of transport and import/export type. More than
		' one row means the sources are mixed.
		ObjRs = G_objService.DB_ExecSelectSQL("Select AirSeaType,ImExType from SvcOrderBill Where OrderBillID in (" & strOBLIDs & ") Group By AirSeaType,ImExType", False)
		If Not ObjRs.EOF Then
			If ObjRs.RecordCount > 1 Then
				strErrorMsg = "部分主单的运输方式、进出口方式不同，不能合并！"
				Exit Function
			End If
		End If
		'检查只有关闭的主单集合能够合成一个新主单
		ObjRs = G_objService.DB_ExecSelectSQL("Select AccountID from SvcAccount Where OrderBillID in (" & strOBLIDs & ")", False)
		' If any source already has an account row, the merge is refused.
		If Not ObjRs.EOF Then
			strErrorMsg = "主单已开票，不能合并！"
			Exit Function
		End If
		' Sources with OverFlag=1 block the merge. The message names the first one returned.
		ObjRs = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OverFlag=1 And OrderBillID in (" & strOBLIDs & ")", False)
		If Not ObjRs.EOF Then
			strErrorMsg = "主单" & G_objService.SB_MyTrim(ObjRs.Fields("OrderBillCode").Value) & "已结算，不能合并！"
			Exit Function
		End If
		strNewHBillIDs = ""
		' For each source, its house bill IDs are gathered as a comma-terminated list, for example
		' "12,15,". The lists are concatenated for the later attach.
		For intI = 1 To intOBLNum
			lOBLID = G_objService.SB_SeperateGetItem(strOBLIDs, intI, ",")
			strOBLIDs_Sub = ""
			ObjRs = G_objService.DB_ExecSelectSQL("Select HBillID from SvcHBill Where OrderBillID=" & CStr(lOBLID), False)
			Do Until ObjRs.EOF
				strOBLIDs_Sub = strOBLIDs_Sub & ObjRs.Fields("HBillID").Value & ","
				ObjRs.MoveNext()
			Loop
			' Me serves as a loader for each source in turn, so the data of the previous source is
			' cleared first.
			Me.ClearData(False)
			If Me.LoadFromDB(lOBLID) Then
				' Transport and import/export type come from the first listed ID only. The
				' grouping check above has already required all sources to share them.
				If intI = 1 Then
					intWholePartType = Me.lAirSeaType
					intImExType = Me.lImExType
				End If

				' Before detaching, each house bill of this source gets the source's DRCode as its
				' MBLCode.
				If Me.DRCode <> "" Then G_objService.DB_ExecUpdateSQL("Update SvcHBill Set MBLCode='" & Replace(Me.DRCode, "'", "''") & "' Where OrderBillID=" & CStr(lOBLID), False)
				' Only a source whose house bills were removed is recorded as done. Sources where
				' this fails are later neither moved nor deleted, and their house bills are not
				' attached.
				If RemoveHBL(strOBLIDs_Sub) Then
					If Not IsPartType(Me.lWholePartType) Then
						'不是拼柜则整单的hblid设置为-1
						G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set HBillID=-1 Where OrderBillID=" & CStr(lOBLID), False)
					End If
					strNewHBillIDs = strNewHBillIDs & strOBLIDs_Sub
					strDoneIDs = strDoneIDs & CStr(lOBLID) & ","
				End If
			End If
		Next
		' Clears the last source from Me so that the instance no longer holds a bill that is about
		' to be deleted.
		Me.ClearData(False)
		'创建新主单，并把后边分票加入到新主单
		ObjMF = New SvcCBWholeBill
		ObjMF.SetService(G_objService)
		ObjMF.Obj_OrderBill.AirSeaType = intWholePartType
		ObjMF.Obj_OrderBill.ImExType = intImExType
		' The new bill always gets WholePartType 1, whatever the sources had.
		ObjMF.Obj_OrderBill.WholePartType = 1

		ObjMF.Obj_OrderBill.MakingDate = G_objService.SB_GetTimeNow()
		ObjMF.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
		ObjMF.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
		If ObjMF.SaveToDB() Then
			For intI = 1 To intOBLNum
				lOBLID = G_objService.SB_SeperateGetItem(strOBLIDs, intI, ",")
				' The leading comma makes the search match whole IDs only. Example: strDoneIDs
				' "12,3," becomes ",12,3,", and searching it for ",2," finds nothing.
				If InStr("," & strDoneIDs, "," & CStr(lOBLID) & ",") = 0 Then Continue For
				'把其他主单的内容合并到合并后的主单中
				'字体分单中的单证、自由箱名单、TruckBill,按柜子和HBLID区分ConDetail
				strsql = "Update SvcOrderCustomDoc Set OrderBillID=" & CStr(ObjMF.Obj_OrderBill.OrderBillID) & " Where HBillID=-1 And OrderBillID=" & CStr(lOBLID) & vbCrLf
				' Documents, truck, customs and container rows move only when they are not tied to
				' a house bill (HBillID=-1). Fees move only when they are also unbilled. Container
				' bills and container details move regardless.
				strsql = strsql & "Update SvcConBill Set OrderBillID=" & CStr(ObjMF.Obj_OrderBill.OrderBillID) & " Where OrderBillID=" & CStr(lOBLID) & vbCrLf
				strsql = strsql & "Update SvcConDetail Set OrderBillID=" & CStr(ObjMF.Obj_OrderBill.OrderBillID) & " Where OrderBillID=" & CStr(lOBLID) & vbCrLf
				strsql = strsql & "Update SvcOrderFee Set OrderBillID=" & CStr(ObjMF.Obj_OrderBill.OrderBillID) & " Where HBillID=-1 And AccountID=-1 And OrderBillID=" & CStr(lOBLID) & vbCrLf
				strsql = strsql & "Update SvcTruckBill Set OrderBillID=" & CStr(ObjMF.Obj_OrderBill.OrderBillID) & " Where HBillID=-1 And OrderBillID=" & CStr(lOBLID) & vbCrLf
				strsql = strsql & "Update SvcCusBill Set OrderBillID=" & CStr(ObjMF.Obj_OrderBill.OrderBillID) & " Where HBillID=-1 And OrderBillID=" & CStr(lOBLID) & vbCrLf
				strsql = strsql & "Update SvcOrderContainer Set OrderBillID=" & CStr(ObjMF.Obj_OrderBill.OrderBillID) & " Where HBillID=-1 And OrderBillID=" & CStr(lOBLID) & vbCrLf

				' The statements are joined by CRLF and sent in one call. The source is deleted
				' only after its rows have been moved.
				G_objService.DB_ExecUpdateSQL(strsql, False)
				Me.Delete(lOBLID)
			Next
			' All collected house bills are attached in one call. If this fails, the error message
			' is copied, but the sources are already deleted at this point.
			If ObjMF.Obj_OrderBill.AddHBLToOBL(True, strNewHBillIDs) Then CombineOBL = ObjMF.Obj_OrderBill.OrderBillID Else strErrorMsg = ObjMF.Obj_OrderBill.ErrorMessage
		End If
		Exit Function
    End Function

    '主单自动分摊车箱费用
    Public Function CWVanAuto(ByVal lOBillID As Int32) As Int32
        Dim vl_noreturn As Boolean = False
        Dim decConQty As Decimal = 0
        Dim decLastConQty As Decimal = 0
        Dim decPrevConQty As Decimal
        Dim decConWt As Decimal = 0
        Dim decConVol As Decimal = 0
        Dim lngHbill, i As Integer
        Dim decConTotal As Decimal = 0
        Dim lngCount1 As Integer

        On Error GoTo errHandle

        ' Spreads each house bill's quantity, weight and volume over the master bill's container
        ' bills in proportion to each container type's EqualToCount. An ID of zero or less returns
        ' 0 without doing anything. A completed run returns -1, and an error returns 0 with the
        ' message stored.
        If lOBillID <= 0 Then
            Return 0
        End If
        Dim RecordsetOderBill As ADODB.Recordset
        RecordsetOderBill = G_objService.DB_ExecSelectSQL("Select * from SvcOrderBill,SvcHBill where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID and SvcOrderBill.OrderBillID=" & CStr(lOBillID), False)

        Dim RecordsetOrderCon As ADODB.Recordset
        RecordsetOrderCon = G_objService.DB_ExecSelectSQL("Select * from SvcOrderBill,MTContainerType,SvcOrderContainer where  SvcOrderContainer.ContainerTypeNo = MTContainerType.ContainerTypeNo and SvcOrderContainer.OrderBillID=SvcOrderBill.OrderBillID and SvcOrderBill.OrderBillID=" & CStr(lOBillID), False)

        ' decConTotal is the sum of EqualToCount over all order containers of the bill. It is the
        ' denominator of every share below.
        If RecordsetOrderCon.EOF = False Then
            For i = 1 To RecordsetOrderCon.RecordCount
                decConTotal = decConTotal + RecordsetOrderCon.Fields("EqualToCount").Value
                RecordsetOrderCon.MoveNext()
            Next i
        End If

        If RecordsetOderBill.EOF Then
            Return 0
        End If

        ' The join yields one row per house bill of the master bill. The house bill's HBillID
        ' selects its quantity record.
        For lngHbill = 1 To RecordsetOderBill.RecordCount        '循环出主单下所有的分单

            Dim RecordsetCon As ADODB.Recordset
            RecordsetCon = G_objService.DB_ExecSelectSQL("Select SvcOrderQuantity.QuantityCount,SvcOrderQuantity.WeightCount,SvcOrderQuantity.VolumnCount,SvcOrderStock.StockCode,SvcHBill.BLCode, SvcOrderQuantity.PackageNo,SvcOrderCargoName.CargoName,SvcHBill.HBillNote,SvcOrderCargoName.Mark From SvcHBill,SvcOrderQuantity,SvcOrderStock,SvcOrderCargoName Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID and SvcHBill.OrderCargoNameID = SvcOrderCargoName.OrderCargoNameID and SvcHBill.OrderStockID = SvcOrderStock.OrderStockID  And SvcHBill.HBillID=" & RecordsetOderBill.Fields("HBillID").Value, False)


            Dim ordercon As ADODB.Recordset
            ordercon = G_objService.DB_ExecSelectSQL("Select * from SvcOrderBill,SvcConBill where SvcConBill.OrderBillID=SvcOrderBill.OrderBillID and SvcOrderBill.OrderBillID=" & CStr(lOBillID), False)


            ' decPrevConQty is the running sum of the rounded quantity shares for the current
            ' house bill. It restarts for each house bill.
            decPrevConQty = 0
            If ordercon.EOF = False Then
                For i = 1 To ordercon.RecordCount          '循环出所有的柜佷h

                    If lngHbill = 1 Then                                        '当有一柜多票的时候，只有一票的ConDetail信息
                        ' Only while the first house bill is processed, the existing details of
                        ' each container are deleted. Later house bills then add their details to
                        ' this rebuilt set.
                        G_objService.DB_ExecUpdateSQL("Delete from SvcConDetail where ConBillID = " & ordercon.Fields("ConBillID").Value, False)

                    End If

                    Dim tempequal As ADODB.Recordset
                    tempequal = G_objService.DB_ExecSelectSQL("Select MTContainerType.EqualToCount From MTContainerType,SvcConBill where MTContainerType.ContainerTypeNo = SvcConBill.ContainerTypeNo and SvcConBill.ConBillID =" & ordercon.Fields("ConBillID").Value, False)
                    ' Each share equals the amount times EqualToCount divided by decConTotal,
                    ' rounded to two decimals.
                    decConQty = Format(RecordsetCon.Fields("QuantityCount").Value * (tempequal.Fields("EqualToCount").Value / decConTotal), "0.00")

                    ' This is computed before the current share is added, so on the last container
                    ' it is the quantity minus all earlier shares. Example: 10 over three
                    ' containers of weight 1 gives 3.33, 3.33, then 10 - 6.66 = 3.34.
                    decLastConQty = RecordsetCon.Fields("QuantityCount").Value - decPrevConQty
                    decPrevConQty = decPrevConQty + decConQty

                    ' Weight and volume shares are only rounded. They get no remainder correction,
                    ' so their parts may not add back to the total.
                    decConWt = Format(RecordsetCon.Fields("WeightCount").Value * (tempequal.Fields("EqualToCount").Value / decConTotal), "0.00")


                    decConVol = Format(RecordsetCon.Fields("VolumnCount").Value * (tempequal.Fields("EqualToCount").Value / decConTotal), "0.00")

                    Dim objConDetail As SvcConDetail
                    objConDetail = New SvcConDetail
                    objConDetail.SetService(G_objService)
                    objConDetail.ConBLCode = RecordsetCon.Fields("BLCode").Value
                    objConDetail.PackageNo = RecordsetCon.Fields("PackageNo").Value
                    objConDetail.CargoNameC = RecordsetCon.Fields("CargoName").Value
                    objConDetail.ConDetailNote = RecordsetCon.Fields("HBillNote").Value
                    objConDetail.Mark = RecordsetCon.Fields("Mark").Value
                    objConDetail.ConStockCode = RecordsetCon.Fields("StockCode").Value
                    objConDetail.OrderBillID = lOBillID
                    objConDetail.HBillID = CInt(RecordsetOderBill.Fields("HBillID").Value)


                    objConDetail.SaveToDB()
                    If objConDetail.SaveToDB() Then
                        ' After saving, the detail is reloaded to obtain its ConDetailID. A raw
                        ' update then sets the container link and the amounts, and the last
                        ' container receives the remainder quantity.
                        If objConDetail.LoadFromDB(objConDetail.ConDetailID) Then
                            If i = ordercon.RecordCount Then
                                G_objService.DB_ExecUpdateSQL("Update SvcConDetail Set ConBillID = " & ordercon.Fields("ConBillID").Value & ",ConQty=" & decLastConQty & ",ConWt=" & decConWt & ",ConVol=" & decConVol & " where ConDetailID= " & objConDetail.ConDetailID, False)
                                G_objService.Sys_WriteDebug("11", objConDetail.ConDetailID)
                            Else
                                G_objService.DB_ExecUpdateSQL("Update SvcConDetail Set ConBillID = " & ordercon.Fields("ConBillID").Value & ",ConQty=" & decConQty & ",ConWt=" & decConWt & ",ConVol=" & decConVol & " where ConDetailID= " & objConDetail.ConDetailID, False)

                            End If

                        End If

                    End If



                    ' From the second house bill on, the container's totals are recomputed from
                    ' all of its details. For the first house bill, the totals are simply that
                    ' bill's own share.
                    If lngHbill >= 2 Then                                           '当有一柜多票的时候，ConBill中的TotalQty值和TotalVol值（分单中的cfs量-->柜佷ottalQty、TotalVol），TotalWt值（分单中的重量-->柜佷ottalWt）
                        Dim decTotalQty As Decimal = 0
                        Dim decTotalWt1 As Decimal = 0
                        Dim decTotalVol1 As Decimal = 0

                        Dim recordsetConBill1 As ADODB.Recordset
                        recordsetConBill1 = G_objService.DB_ExecSelectSQL("Select SvcConDetail.ConQty,SvcConDetail.ConWt,SvcConDetail.ConVol from SvcConDetail,SvcConBill where SvcConDetail.ConBillID=SvcConBill.ConBillID and SvcConBill.ConBillID=" & ordercon.Fields("ConBillID").Value, False)

                        If recordsetConBill1.EOF = False Then
                            For lngCount1 = 1 To recordsetConBill1.RecordCount
                                decTotalQty = decTotalQty + recordsetConBill1.Fields("ConQty").Value
                                decTotalWt1 = decTotalWt1 + recordsetConBill1.Fields("ConWt").Value
                                decTotalVol1 = decTotalVol1 + recordsetConBill1.Fields("ConVol").Value
                                recordsetConBill1.MoveNext()
                            Next lngCount1
                        End If

                        G_objService.DB_ExecUpdateSQL("Update SvcConBill Set TotalQty=" & decTotalQty & ",TotalWt=" & decTotalWt1 & ",TotalVol=" & decTotalVol1 & " where ConBillID= " & ordercon.Fields("ConBillID").Value, False)

                    Else
                        ' IIf picks the remainder quantity on the last container, so that the
                        ' container totals agree with the detail rows written above.
                        G_objService.DB_ExecUpdateSQL("Update SvcConBill Set TotalQty=" & IIf(i = ordercon.RecordCount, decLastConQty, decConQty) & ",TotalWt=" & decConWt & ",TotalVol=" & decConVol & " where ConBillID= " & ordercon.Fields("ConBillID").Value, False)
                    End If


                    ordercon.MoveNext()
                Next i
            End If
            RecordsetOderBill.MoveNext()
        Next lngHbill

        Return -1
errHandle:
        strErrorMsg = ErrorToString()
    End Function

    '功能：手工操作-----WMS入库发完成提单
    '参数：提单ID（WMS主单）
    '日期：2007-10-23 15:40
    '状态：完成
    Public Function MakeWMSInConfirm(ByVal lMyOrderBillID As Integer) As Boolean
        ' IDs below 1 are rejected, and the function returns False with a message.
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Exit Function
        End If
        Dim objOBL As SvcCBWholeBill
        Dim strDate As String
        objOBL = New SvcCBWholeBill

        objOBL.SetService(G_objService)
        ' Confirmation requires that the loaded bill has a non-empty To1 on its air part and an
        ' MBLCloseFlag of 0. Otherwise the function returns False with a message.
        If objOBL.LoadFromDB(lMyOrderBillID) Then
            If objOBL.Obj_Air.To1 = "" Then
                strErrorMsg = "费用模板未输入！"
                Exit Function
            End If
            If objOBL.Obj_OrderBill.MBLCloseFlag > 0 Then
                strErrorMsg = "已审核，不可重复操作！"
                Exit Function
            End If
            strDate = "1900-01-01"
            ' Delegates to OverOBL with fixed arguments. On failure, the order bill's error
            ' message is passed through.
            If objOBL.Obj_OrderBill.OverOBL(1, 1, lMyOrderBillID, strDate) Then
                Return True
            Else
                strErrorMsg = objOBL.Obj_OrderBill.ErrorMessage
                Exit Function
            End If
        Else
            strErrorMsg = objOBL.ErrorMessage
            Exit Function
        End If
    End Function

    '功能：手工操作-----WMS取消入库发完成提单
    '参数：提单ID（WMS主单）
    '日期：2007-10-23 15:40
    '状态：完成
    Public Function MakeWMSInConfirmCancel(ByVal lMyOrderBillID As Integer) As Boolean
        ' IDs below 1 are rejected, and the function returns False with a message.
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Exit Function
        End If
        Dim objOBL As SvcOrderBill
        objOBL = New SvcOrderBill
        objOBL.SetService(G_objService)
        If objOBL.LoadFromDB(lMyOrderBillID) Then

        End If
        Return True
    End Function
End Class
