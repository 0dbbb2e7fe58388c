' Runs checks and bookkeeping for a master order bill and its house bills. It creates per-section
' share objects from a house bill, guards house-bill moves and master-bill deletion, and builds
' SQL text for related tables. The section IDs (cargo name, custom, customer, quantity, shipper,
' air, port, danger, stock, profit, discharge voyage, sub quantity, voyage) are class fields
' shared by every method here. Each section is tied to one bit of a share mask: 1 through 512,
' then 4096, 8192 and 16384. PreCheckMakeOBL fills the fields for sections whose bit is clear and
' AftCheckMakeOBL fills those whose bit is set, while DeleteOrderBill reads the same fields to
' decide which section rows to delete.
Option Strict Off
Option Explicit On

Partial Public Class SvcOrderBill
	Inherits CalvoBex.SysBaseCargo
	
    ''' <summary>
    ''' For each section, creates a house-bill share object only when SV_IsHBLShare accepts the
    ''' section for this house bill's share bits and the matching bit of the system share mask is
    ''' also set. The class's current section ID is passed as the last argument and op type 1 is
    ''' always used. Only objHBill.HBillID is read from the house bill. Example: a system mask of 5
    ''' sets bits 1 and 4, so at most the cargo-name and customer sections are shared.
    ''' </summary>
    Private Sub CheckSingleHBill(ByRef objHBill As SvcHBill)
        Dim lHBillShareBit As Integer
        Dim lObjectShareID As Integer
        Dim lUseHBLShare As Integer

        ' These are the share bits recorded for this house bill. Each section is tested against
        ' them through SV_IsHBLShare rather than masked directly here.
        lHBillShareBit = G_objService.SV_GetHBLShareBitValue(objHBill.HBillID)


        ' The system mask comes from setting 901 when lAirSeaType is 1 and from setting 900
        ' otherwise. Val turns an empty or non-numeric value into 0, which disables every section
        ' below.
        If lAirSeaType = 1 Then
            lUseHBLShare = Val(G_objService.DB_GetSystemValue(901))
        Else
            lUseHBLShare = Val(G_objService.DB_GetSystemValue(900))
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCargoNameID, lHBillShareBit) Then
            ' With Option Strict Off, the Integer result of And is used directly as the condition:
            ' any nonzero value (bit set) counts as True.
            If (lUseHBLShare And 1) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCargoNameID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderCargoNameID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCustomID, lHBillShareBit) Then
            If (lUseHBLShare And 2) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCustomID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderCustomID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCustomerID, lHBillShareBit) Then
            If (lUseHBLShare And 4) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCustomerID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderCustomerID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderQuantityID, lHBillShareBit) Then
            If (lUseHBLShare And 8) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderQuantityID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderQuantityID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderShipperID, lHBillShareBit) Then
            If (lUseHBLShare And 16) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderShipperID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderShipperID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderAirID, lHBillShareBit) Then
            If (lUseHBLShare And 32) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderAirID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderAirID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderPortID, lHBillShareBit) Then
            If (lUseHBLShare And 64) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderPortID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderPortID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderDangerID, lHBillShareBit) Then
            If (lUseHBLShare And 128) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderDangerID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderDangerID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderStockID, lHBillShareBit) Then
            If (lUseHBLShare And 256) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderStockID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderStockID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderProfitID, lHBillShareBit) Then
            If (lUseHBLShare And 512) Then
				lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderProfitID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderProfitID)
            End If
        End If
        ' Bits 1024 and 2048 are not tested. The last three sections use 4096, 8192 and 16384, the
        ' same masks as PreCheckMakeOBL and AftCheckMakeOBL.
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderDisVslvoyageID, lHBillShareBit) Then
            If (lUseHBLShare And 4096) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderDisVslvoyageID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderDisVslvoyageID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderSubQtyID, lHBillShareBit) Then
            If (lUseHBLShare And 8192) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderSubQtyID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderSubQtyID)
            End If
        End If
        If G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderVslvoyageID, lHBillShareBit) Then
            If (lUseHBLShare And 16384) Then
                lObjectShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderVslvoyageID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareHBill, objHBill.HBillID, 1, lOrderVslvoyageID)
            End If
        End If

	End Sub
	
	''' <summary>
	''' Blocks moving a house bill when any of its fee rows has AccountID greater than 1. In that
	''' case it sets strErrorMsg and returns False; otherwise it returns True. The recordset is
	''' closed on both paths.
	''' </summary>
	Private Function CheckRemoveHBill(ByVal lHBillID As Integer) As Boolean
		Dim objRec As ADODB.Recordset
		objRec = G_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where SvcOrderFee.AccountID>1 And SvcOrderFee.HBillID=" & lHBillID, False)
		If objRec.EOF = False Then
			strErrorMsg = "此分单已经有费用生成账单，不可移动!"
			CheckRemoveHBill = False
		Else
			CheckRemoveHBill = True
		End If
		objRec.Close()
		
	End Function
	
	
    ''' <summary>
    ''' Copies the house bill's section IDs into the class fields for each section whose bit is
    ''' clear in lHBillShareBit. Set-bit sections are left for AftCheckMakeOBL. Example: with bits 1
    ''' and 8 set, every listed field except cargo name and quantity is taken from objHBill.
    ''' lOrderSeaID is not touched here.
    ''' </summary>
    Private Sub PreCheckMakeOBL(ByVal lHBillShareBit As CalvoBex.SysConst.SvcHBillShareBitConstants, ByRef objHBill As SvcHBill)
        If (lHBillShareBit And 1) = 0 Then lOrderCargoNameID = objHBill.OrderCargoNameID
        If (lHBillShareBit And 2) = 0 Then lOrderCustomID = objHBill.OrderCustomID
        If (lHBillShareBit And 4) = 0 Then lOrderCustomerID = objHBill.OrderCustomerID
        If (lHBillShareBit And 8) = 0 Then lOrderQuantityID = objHBill.OrderQuantityID
        If (lHBillShareBit And 16) = 0 Then lOrderShipperID = objHBill.OrderShipperID

        If (lHBillShareBit And 32) = 0 Then lOrderAirID = objHBill.OrderAirID

        If (lHBillShareBit And 64) = 0 Then lOrderPortID = objHBill.OrderPortID

        If (lHBillShareBit And 128) = 0 Then lOrderDangerID = objHBill.OrderDangerID
        If (lHBillShareBit And 256) = 0 Then lOrderStockID = objHBill.OrderStockID
        If (lHBillShareBit And 512) = 0 Then lOrderProfitID = objHBill.OrderProfitID
        If (lHBillShareBit And 4096) = 0 Then lOrderDisVslvoyageID = objHBill.OrderDisVslvoyageID
        If (lHBillShareBit And 8192) = 0 Then lOrderSubQtyID = objHBill.OrderSubQtyID
        If (lHBillShareBit And 16384) = 0 Then lOrderVslvoyageID = objHBill.OrderVslvoyageID
    End Sub

    ''' <summary>
    ''' Handles the sections PreCheckMakeOBL skips. For each set bit it creates a master-bill share
    ''' object keyed by lOrderBillID, seeded from the house bill's section ID, and stores the
    ''' returned ID in the class field. lOpType defaults to 1 and is passed through unchanged for
    ''' every section.
    ''' </summary>
    Private Sub AftCheckMakeOBL(ByVal lHBillShareBit As CalvoBex.SysConst.SvcHBillShareBitConstants, ByRef objHBill As SvcHBill, Optional ByVal lOpType As Integer = 1)
        ' The sea section is created unconditionally, with op type 0 and source -1, so lOrderSeaID
        ' is always replaced whatever the mask holds.
        lOrderSeaID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderSeaID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, 0, -1)
        If (lHBillShareBit And 1) Then lOrderCargoNameID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCargoNameID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderCargoNameID)
        If (lHBillShareBit And 2) Then lOrderCustomID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCustomID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderCustomID)
        If (lHBillShareBit And 4) Then lOrderCustomerID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderCustomerID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderCustomerID)
        If (lHBillShareBit And 8) Then lOrderQuantityID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderQuantityID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderQuantityID)
        If (lHBillShareBit And 16) Then lOrderShipperID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderShipperID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderShipperID)
        If (lHBillShareBit And 32) Then lOrderAirID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderAirID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderAirID)
        If (lHBillShareBit And 64) Then lOrderPortID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderPortID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderPortID)
        If (lHBillShareBit And 128) Then lOrderDangerID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderDangerID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderDangerID)
        If (lHBillShareBit And 256) Then lOrderStockID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderStockID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderStockID)
        If (lHBillShareBit And 512) Then lOrderProfitID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderProfitID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderProfitID)
        If (lHBillShareBit And 4096) Then lOrderDisVslvoyageID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderDisVslvoyageID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderDisVslvoyageID)
        If (lHBillShareBit And 8192) Then lOrderSubQtyID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderSubQtyID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderSubQtyID)
        If (lHBillShareBit And 16384) Then lOrderVslvoyageID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.conOrderVslvoyageID, -1, CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID, lOpType, objHBill.OrderVslvoyageID)

    End Sub
	
	''' <summary>
	''' Deletes a master bill and its dependents in stages. It refuses if the bill has any fee rows,
	''' then refuses if MBLCloseFlag or OverFlag is positive. Otherwise it loads the bill, removes
	''' its house bill, and runs one SQL batch of deletes and unlink updates. Any path that skips
	''' the assignment to DeleteOrderBill, including the GoTo to ExitFunc, returns the Boolean
	''' default False. Messages accumulate in strErrorMsg, each ending with a line break.
	''' </summary>
	Private Function DeleteOrderBill(ByVal lKey As Integer) As Boolean
		Dim strSQL As String
		Dim bolOrderFee As Boolean
		Dim objService As SvcHBill
		Dim objRec As ADODB.Recordset
		Dim bolResult As Boolean
		Dim bolResult2 As Boolean
		Dim strExcuteSQL As String
		
		
		strExcuteSQL = ""
		bolResult = True
		strErrorMsg = ""
		strSQL = "Select Count(*) From SvcOrderFee " & " Where OrderBillID= " & lKey & vbCrLf
		objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
		
		' Count(*) always yields exactly one row, so Fields(0) can be read without an EOF test.
		If objRec.Fields(0).Value > 0 Then
			strErrorMsg = strErrorMsg & "此主单已经有费用,不可删除!" & vbCrLf
			objRec.Close()
			bolResult = False
		Else
			
			objRec.Close()
			strSQL = "Select MBLCloseFlag,OverFlag From SvcOrderBill " & " Where OrderBillID= " & lKey & vbCrLf
			objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
			' A missing SvcOrderBill row gives EOF and passes this check. It is then caught when
			' LoadFromDB does not succeed.
			If Not objRec.EOF AndAlso (G_objService.SB_MyVal(objRec.Fields("MBLCloseFlag").Value) > 0 Or G_objService.SB_MyVal(objRec.Fields("OverFlag").Value) > 0) Then
				strErrorMsg = strErrorMsg & "此主单已经签发或者结算,不可删除!" & vbCrLf
				objRec.Close()
				bolResult = False
			Else
				
				objRec.Close()
                    objService = New SvcHBill
				objService.SetService(G_objService)
                    ' The branches below read class fields such as lWholePartType, lHBillID and
                    ' the section IDs, and they run only when this load reports success.
                    If LoadFromDB(lKey) Then
                        If IsPartType(lWholePartType) Then
                            strSQL = "Select HBillID From SvcHBill " & " Where OrderBillID= " & lKey
                            Dim objRec13 As ADODB.Recordset
                            objRec13 = New ADODB.Recordset
                            ' A static, read-only cursor is requested so that RecordCount gives a
                            ' real count for the one-versus-many test below.
                            G_objService.DB_GetRecordSet(objRec13, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
                            ' A part-type bill with more than one house bill is refused. With
                            ' exactly one, that house bill is deleted through SvcHBill when its ID
                            ' is positive; with none, nothing is deleted.
                            If objRec13.RecordCount > 1 Then
                                strErrorMsg = strErrorMsg & "此主单有多个分单,不可删除,请先删除分单!" & vbCrLf
                                objRec13.Close()
                                bolResult = False
                                GoTo ExitFunc
                            ElseIf objRec13.RecordCount = 1 Then
                                If G_objService.SB_MyVal(objRec13.Fields(0).Value) > 0 Then
                                    objService.SetService(G_objService)
                                    objService.Delete(CInt(objRec13.Fields(0).Value))
                                End If


                            End If
                            objRec13.Close()
                        ElseIf lHBillID > 0 Then
                            objService.SetService(G_objService)
                            objService.Delete(lHBillID)
                        End If


					' Every statement is appended with vbCrLf so the whole batch reaches the
					' database in one DB_ExecUpdateSQL call. The house-bill deletion above runs
					' separately through SvcHBill.Delete, before this batch.
					strExcuteSQL = strExcuteSQL & "Delete SvcOrderBill Where OrderBillID= " & lKey & vbCrLf
					
					' Each section row is deleted only when its ID is positive, so values such as
					' 0 or -1 add no statement.
					If lOrderCargoNameID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderCargoName Where OrderCargoNameID= " & lOrderCargoNameID & vbCrLf
					End If
					If lOrderCustomID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderCustom Where OrderCustomID= " & lOrderCustomID & vbCrLf
					End If
					If lOrderCustomerID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderCustomer Where OrderCustomerID= " & lOrderCustomerID & vbCrLf
					End If
					If lOrderQuantityID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderQuantity Where OrderQuantityID= " & lOrderQuantityID & vbCrLf
					End If
					' The sub quantity section is a second row in SvcOrderQuantity, keyed by its
					' own ID.
					If lOrderSubQtyID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderQuantity Where OrderQuantityID= " & lOrderSubQtyID & vbCrLf
					End If
					If lOrderProfitID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderProfit Where OrderProfitID= " & lOrderProfitID & vbCrLf
					End If
					If lOrderShipperID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderShipper Where OrderShipperID= " & lOrderShipperID & vbCrLf
					End If
					If lOrderAirID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderAir Where OrderAirID= " & lOrderAirID & vbCrLf
					End If
					If lOrderSeaID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderSea Where OrderSeaID= " & lOrderSeaID & vbCrLf
					End If
					If lOrderPortID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderPort Where OrderPortID= " & lOrderPortID & vbCrLf
					End If
					If lOrderDangerID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderDanger Where OrderDangerID= " & lOrderDangerID & vbCrLf
					End If
					If lOrderStockID > 0 Then
						strExcuteSQL = strExcuteSQL & "Delete SvcOrderStock Where OrderStockID= " & lOrderStockID & vbCrLf
					End If
                    If lOrderDisVslvoyageID > 0 Then
                        strExcuteSQL = strExcuteSQL & "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID= " & lOrderDisVslvoyageID & vbCrLf
                    End If

                    If lOrderVslvoyageID > 0 Then
                        strExcuteSQL = strExcuteSQL & "Delete SvcOrderVslvoyage Where OrderVslvoyageID= " & lOrderVslvoyageID & vbCrLf
                    End If

					' Linked rows in these tables are not deleted; they are unlinked by setting
					' OrderBillID to -1. PriCustomer rows also get the deleted key appended to
					' PriceNote.
					strExcuteSQL = strExcuteSQL & "Update SvcPreOrder Set OrderBillID=-1 Where OrderBillID= " & lOrderBillID & vbCrLf
					strExcuteSQL = strExcuteSQL & "Update PriCustomer Set OrderBillID=-1,PriceNote=PriceNote+' 对应主单被删除(" & lKey & ")' Where OrderBillID= " & lKey & vbCrLf
					strExcuteSQL = strExcuteSQL & "Update StkCargoDetail Set OrderBillID=-1 Where OrderBillID= " & lOrderBillID & vbCrLf
					strExcuteSQL = strExcuteSQL & "Update B2CExpress Set OrderBillID=-1 Where OrderBillID= " & lOrderBillID & vbCrLf
					' GetOrderDeleteDetailSQL adds further statements for the master-bill share
					' type and this bill's ID.
					strExcuteSQL = strExcuteSQL & GetOrderDeleteDetailSQL(CalvoBex.SysConst.SvcTabShareTypeConstants.conTabShareMBL, lOrderBillID)
					' By this point the batch always holds at least the SvcOrderBill delete, so
					' this test passes whenever execution reaches it.
					If Trim(strExcuteSQL) <> "" Then
                            bolResult = G_objService.DB_ExecUpdateSQL(strExcuteSQL, False)
                            If bolResult = True Then
                                bolResult = True
                            Else
                                ' On failure the accumulated message is replaced rather than
                                ' appended.
                                strErrorMsg = "删除数据错误!"
                                bolResult = False
                            End If
					End If
				Else
					strErrorMsg = strErrorMsg & "主单" & lKey & "装载未成功!" & vbCrLf
					bolResult = False
				End If
				DeleteOrderBill = bolResult
				' The log entry is written only after a successful delete, from the field values
				' loaded before the rows were removed.
				If bolResult Then
					G_objService.LG_WriteToLog(GetLogString, lOrderBillID)
				End If
			End If
		End If
		
		ExitFunc: 
		
	End Function
	
	''' <summary>
	''' Public entry point that passes its arguments to ConvertOrderBillType and returns that result
	''' unchanged.
	''' </summary>
	Public Function ConvertOrderBill(ByVal OrderBillID As Integer, ByVal AirSea As CalvoBex.SysConst.SvcAirSeaTypeConstants, ByVal ImEx As CalvoBex.SysConst.SvcImExTypeConstants, ByVal WholePart As CalvoBex.SysConst.SvcWholePartConstants) As Boolean
		Dim bolResult As Boolean
		
		bolResult = ConvertOrderBillType(OrderBillID, AirSea, ImEx, WholePart)
		ConvertOrderBill = bolResult
		
	End Function
	
	
	''' <summary>
	''' Builds an Update for the SvcPreOrder rows linked to lOrderBillID that sets only the
	''' non-empty fields, doubling single quotes in text values. It returns an empty string when
	''' nothing would be set. Example: with only strVoyage = "V'1", the result is Update SvcPreOrder
	''' Set Voyage='V''1' Where OrderBillID= followed by the ID.
	''' </summary>
	Private Function GetPreOrderString() As String
		Dim strSQL As String
		Dim strField As String
		
		strSQL = ""
		
		
		strField = ""
		
		If strDRCode <> "" Then
			' strDRCode is written to the MBLCode column.
			strSQL = strSQL & "MBLCode='" & Replace(strDRCode, "'", "''") & "',"
		End If
		If strAirCarrierCode <> "" Then
			strSQL = strSQL & "AirCarrierCode='" & Replace(strAirCarrierCode, "'", "''") & "',"
		End If
		If strVoyage <> "" Then
			strSQL = strSQL & "Voyage='" & Replace(strVoyage, "'", "''") & "',"
		End If
		' Shipping dates on or before 1910-01-01 are treated as unset. Set dates are written as
		' yyyy-MM-dd HH:mm:ss.
		If dtShippingDate > "1910-01-01" Then
			strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		End If
		If strAgentNo <> "" Then
			strSQL = strSQL & "AgentNo='" & Replace(strAgentNo, "'", "''") & "',"
		End If
		If strOrderAgentNo <> "" Then
			strSQL = strSQL & "OrderAgentNo='" & Replace(strOrderAgentNo, "'", "''") & "',"
		End If
		If strSQL <> "" Then
            ' Every clause ends with a comma, so the final one is cut off before the Set and Where
            ' parts are wrapped around the list.
            strSQL = Left(strSQL, Len(strSQL) - 1)
            strSQL = "Update SvcPreOrder" & " Set " & strSQL
            strSQL = strSQL & " Where OrderBillID=" & lOrderBillID
            GetPreOrderString = strSQL
        Else
            GetPreOrderString = ""
        End If

    End Function
	
	''' <summary>
	''' Builds the deletion log text. It starts with the bill's section and linked IDs,
	''' comma-separated, then adds pipe-separated groups for type, codes, making info, sales, status
	''' and vessel. It reads only class fields, so it reflects whatever values they hold when
	''' called.
	''' </summary>
	Private Function GetLogString() As String
		Dim strLog As String
		
		strLog = "(Delete OrderBill) -- IDs:" & Trim(lOrderBillID) & "," & Trim(lOrderCargoNameID) & "," & Trim(lOrderCustomID)
		strLog = strLog & "," & Trim(lOrderCustomerID) & "," & Trim(lOrderQuantityID) & "," & Trim(lOrderSubQtyID)
		strLog = strLog & "," & Trim(lOrderProfitID) & "," & Trim(lOrderShipperID) & "," & Trim(lHBillID)
		strLog = strLog & "," & Trim(lOrderAirID) & "," & Trim(lOrderSeaID) & "," & Trim(lOrderPortID)
		strLog = strLog & "," & Trim(lTruckBillID) & "," & Trim(lOrderDangerID) & "," & Trim(lOrderStockID)
		strLog = strLog & "," & Trim(lOrderDisVslvoyageID) & "|"
		strLog = strLog & " AirSeaType=" & Trim(lAirSeaType) & "," & Trim(lImExType) & "," & Trim(lWholePartType) & "|"
		strLog = strLog & " OrderBillCode=" & Trim(strOrderBillCode) & "," & Trim(strDRCode) & "," & Trim(strSubOrderBillCode) & "|"
		strLog = strLog & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
		strLog = strLog & " SalesNo=" & Trim(strSalesNo) & "," & Trim(strDepartmentNo) & "|"
		strLog = strLog & " Status=" & lStatusOrderBillType & "," & Trim(lOverFlag) & "|"
		strLog = strLog & " Vessle=" & Trim(strVessleName) & "," & Trim(strVoyage) & "," & dtShippingDate & "|"
		GetLogString = strLog
		
	End Function
	
End Class
