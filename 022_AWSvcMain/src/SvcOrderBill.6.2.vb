' Helpers of the order bill (master bill) for sharing detail records with house bills, deleting an
' order bill, and building pre-order update and delete-log text. The class fields lOrder…ID hold
' the IDs of the order bill's detail records (cargo name, customs, customer, quantity,
' sub-quantity, shipper, air, sea, port, danger, stock, profit, voyage and discharge voyage);
' every method here reads or rewrites them, and errors are reported through strErrorMsg.
' PreCheckMakeOBL and AftCheckMakeOBL split the detail kinds by a share-bit mask: clear bits reuse
' the house bill's record ID, and set bits get a new record from CreateShareObject.
' DeleteOrderBill refuses deletion when fees or close flags exist, loads the bill, deletes its
' house bill, then runs one batched SQL string and logs it with GetLogString.
Imports System.Data.SqlTypes
Imports System.Runtime.InteropServices
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst


Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo
#Region "Declarations"
#Region "从数据库映射过来的字段的声明"





#End Region
#End Region
#Region "Additional Method"
    ''' <summary>
    ''' For each of the 13 detail kinds, creates a HBillShare link from the given house bill to the
    ''' order bill's current detail ID. A kind is linked only when two tests pass: the house bill's
    ''' share bits mark it as shared, and the system attribute mask also has that kind's bit. The
    ''' return values go to lShare, which is overwritten each time and never read.
    ''' </summary>
    Private Sub CheckSingleHBill(ByRef objHBill As SvcHBill)
        Dim lShare As Integer
        Dim lShareType As Integer
        Dim lHBillID As Integer
        Dim lAttrID As Integer

        ' This local holds the house bill's share-bit value, not an ID, and it shadows the class
        ' field lHBillID inside this method.
        lHBillID = G_objService.SV_GetHBLShareBitValue(objHBill.HBillID)
        ' The attribute mask comes from system value 901 for air and 900 for any other type. Val
        ' turns non-numeric text into 0, which clears every bit, so nothing is linked.
        If lAirSeaType = SysConst.SvcAirSeaTypeConstants.AirType Then
            lAttrID = Val(G_objService.DB_GetSystemValue(901))
        Else
            lAttrID = Val(G_objService.DB_GetSystemValue(900))
        End If
        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderCargoNameID, lHBillID) Then
            ' A nonzero And result converts to True. With a mask of 6 and a bit of 4, 6 And 4 = 4,
            ' so the link is created; with a bit of 8 the result is 0 and the kind is skipped.
            If CType((lAttrID And SvcHBillShareBitConstants.OrderCargoNameID), Boolean) Then
                ' The arguments are the object kind, the HBillShare table type, the house bill as
                ' owner, the InCome constant, and lOrderCargoNameID as the existing record to
                ' share.
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderCargoNameID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderCargoNameID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderCustomID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderCustomID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderCustomID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderCustomID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderCustomerID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderCustomerID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderCustomerID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderCustomerID)
            End If
        End If


        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderQuantityID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderQuantityID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderQuantityID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderQuantityID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderShipperID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderShipperID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderShipperID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderShipperID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderAirID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderAirID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderAirID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderAirID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderPortID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderPortID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderPortID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderPortID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderDangerID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderDangerID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderDangerID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderDangerID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderStockID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderStockID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderStockID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderStockID)
            End If
        End If


        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderProfitID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderProfitID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderProfitID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderProfitID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderDisVslvoyageID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderDisVslvoyageID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderDisVslvoyageID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderDisVslvoyageID)
            End If
        End If
        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderSubQtyID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderSubQtyID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderSubQtyID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderSubQtyID)
            End If
        End If
        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.OrderVslvoyageID, lHBillID) Then
            If CType((lAttrID And SvcHBillShareBitConstants.OrderVslvoyageID), Boolean) Then
                lShare = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderVslvoyageID, -1, SvcTabShareTypeConstants.HBillShare, objHBill.HBillID, SvcInComeConstants.InCome, lOrderVslvoyageID)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns True when the house bill may be moved. Any fee row of that house bill with AccountID
    ''' &gt; 1 blocks the move and sets strErrorMsg. The recordset is closed on both paths.
    ''' </summary>
    Private Function CheckRemoveHBill(ByVal lHBillID As Integer) As Boolean
        Dim rsTmp As ADODB.Recordset
        ' lHBillID is an Integer, so concatenating it yields a plain numeric literal in the WHERE
        ' clause.
        rsTmp = G_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where SvcOrderFee.AccountID>1 And SvcOrderFee.HBillID=" & lHBillID, False)

        If rsTmp.EOF = False Then
            rsTmp.Close()
            strErrorMsg = "此分单已经有费用生成账单，不可移动!"
            Return False
        End If
        rsTmp.Close()
        Return True
    End Function
    ''' <summary>
    ''' For every detail kind whose bit is clear in lHBillShareBit, the order bill takes over the
    ''' house bill's existing record ID. Kinds with the bit set are left alone for AftCheckMakeOBL.
    ''' For example, if only the OrderPortID bit is set, all kinds except lOrderPortID are copied.
    ''' Each of the 13 kinds is handled by exactly one of the two methods for a given mask.
    ''' </summary>
    Private Sub PreCheckMakeOBL(ByVal lHBillShareBit As SvcHBillShareBitConstants, ByRef objHBill As SvcHBill)
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderCargoNameID) = 0) Then lOrderCargoNameID = objHBill.OrderCargoNameID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderCustomID) = 0) Then lOrderCustomID = objHBill.OrderCustomID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderCustomerID) = 0) Then lOrderCustomerID = objHBill.OrderCustomerID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderQuantityID) = 0) Then lOrderQuantityID = objHBill.OrderQuantityID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderShipperID) = 0) Then lOrderShipperID = objHBill.OrderShipperID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderAirID) = 0) Then lOrderAirID = objHBill.OrderAirID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderPortID) = 0) Then lOrderPortID = objHBill.OrderPortID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderDangerID) = 0) Then lOrderDangerID = objHBill.OrderDangerID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderStockID) = 0) Then lOrderStockID = objHBill.OrderStockID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderProfitID) = 0) Then lOrderProfitID = objHBill.OrderProfitID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderDisVslvoyageID) = 0) Then lOrderDisVslvoyageID = objHBill.OrderDisVslvoyageID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderSubQtyID) = 0) Then lOrderSubQtyID = objHBill.OrderSubQtyID
        If ((lHBillShareBit And SvcHBillShareBitConstants.OrderVslvoyageID) = 0) Then lOrderVslvoyageID = objHBill.OrderVslvoyageID
    End Sub
    ''' <summary>
    ''' Handles the kinds whose bit is set: each gets a new OrderShare object owned by lOrderBillID,
    ''' built from the house bill's record. The result replaces the order bill's field, so
    ''' lOrderBillID must already hold the owning bill's ID.
    ''' </summary>
    Private Sub AftCheckMakeOBL(ByVal lHBillShareBit As SvcHBillShareBitConstants, ByRef objHBill As SvcHBill, Optional ByVal lOpType As Integer = 1)

        ' The sea record is created for every mask, with operation type 0 and source -1, and
        ' always replaces lOrderSeaID.
        lOrderSeaID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderSeaID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, 0, -1)
        ' lOpType defaults to 1 and is passed through unchanged to every CreateShareObject call
        ' below.
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderCargoNameID) = 0) Then lOrderCargoNameID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderCargoNameID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderCargoNameID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderCustomID) = 0) Then lOrderCustomID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderCustomID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderCustomID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderCustomerID) = 0) Then lOrderCustomerID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderCustomerID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderCustomerID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderQuantityID) = 0) Then lOrderQuantityID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderQuantityID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderQuantityID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderShipperID) = 0) Then lOrderShipperID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderShipperID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderShipperID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderAirID) = 0) Then lOrderAirID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderAirID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderAirID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderPortID) = 0) Then lOrderPortID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderPortID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderPortID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderDangerID) = 0) Then lOrderDangerID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderDangerID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderDangerID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderStockID) = 0) Then lOrderStockID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderStockID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderStockID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderProfitID) = 0) Then lOrderProfitID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderProfitID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderProfitID)

        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderDisVslvoyageID) = 0) Then lOrderDisVslvoyageID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderDisVslvoyageID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderDisVslvoyageID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderSubQtyID) = 0) Then lOrderSubQtyID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderSubQtyID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderSubQtyID)
        If Not ((lHBillShareBit And SvcHBillShareBitConstants.OrderVslvoyageID) = 0) Then lOrderVslvoyageID = CreateShareObject(G_objService, SvcIDOrderBillConstants.OrderVslvoyageID, -1, SvcTabShareTypeConstants.OrderShare, lOrderBillID, lOpType, objHBill.OrderVslvoyageID)
    End Sub


    ''' <summary>
    ''' Every Exit Function below leaves the return value at its default False, with the reason
    ''' appended to strErrorMsg. Only after all checks pass and the bill loads is the combined SQL
    ''' executed.
    ''' </summary>
    Private Function DeleteOrderBill(ByVal lKey As Integer) As Boolean
        Dim strSQL As String = ""
        Dim bFlag As Boolean = True
        strErrorMsg = ""

        Dim strSql2 As String

        ' Any fee row of this order bill blocks deletion, whatever its AccountID. This is stricter
        ' than CheckRemoveHBill, which counts only AccountID > 1.
        strSql2 = "Select Count(*) From SvcOrderFee  Where OrderBillID= " & lKey & vbCrLf
        Dim rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL(strSql2, False)
        If rsTmp.Fields(0).Value > 0 Then
            strErrorMsg &= "此主单已经有费用,不可删除!" & vbCrLf
            bFlag = False
            rsTmp.Close()
            Exit Function
        End If

        rsTmp.Close()

        strSql2 = "Select MBLCloseFlag,OverFlag From SvcOrderBill  Where OrderBillID= " & lKey & vbCrLf
        rsTmp = G_objService.DB_ExecSelectSQL(strSql2, False)
        ' A missing row passes this check, and LoadFromDB then decides. A value above 0 in either
        ' MBLCloseFlag or OverFlag blocks deletion, because the bill has been issued or settled.
        If Not rsTmp.EOF AndAlso ((G_objService.SB_MyVal(rsTmp.Fields("MBLCloseFlag").Value()) > 0) Or (G_objService.SB_MyVal(rsTmp.Fields("OverFlag").Value()) > 0)) Then
            strErrorMsg &= "此主单已经签发或者结算,不可删除!" & vbCrLf
            bFlag = False
            rsTmp.Close()
            Exit Function
        End If

        rsTmp.Close()
        Dim objHBill As SvcHBill
        objHBill = New SvcHBill
        objHBill.SetService(G_objService)
        ' The house-bill and detail deletes below use the field values present once
        ' LoadFromDB(lKey) returns True. If it returns False, nothing is deleted and a
        ' load-failure message is appended.
        If LoadFromDB(lKey) Then


            ' For a part type, house bills are found by OrderBillID. More than one blocks
            ' deletion, and exactly one with a positive ID is deleted. The static cursor lets
            ' RecordCount report the real row count.
            If IsPartType(lWholePartType) Then
                strSql2 = "Select HBillID From SvcHBill  Where OrderBillID= " & lKey
                Dim rsHBill As New Recordset
                G_objService.DB_GetRecordSet(rsHBill, strSql2, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
                If rsHBill.RecordCount > 1 Then
                    strErrorMsg &= "此主单有多个分单,不可删除,请先删除分单!" & vbCrLf
                    bFlag = False
                    rsHBill.Close()
                    Exit Function
                End If

                If rsHBill.RecordCount = 1 Then
                    If G_objService.SB_MyVal(rsHBill.Fields(0).Value) > 0 Then
                        objHBill.SetService(G_objService)
                        ' The house bill is deleted at once through SvcHBill.Delete, separately
                        ' from the batch executed later.
                        objHBill.Delete(rsHBill.Fields(0).Value)

                    End If
                End If
                rsHBill.Close()
            Else
                ' For a whole type, only the single house bill referenced by the loaded lHBillID
                ' is deleted, and only when it is positive.
                If lHBillID > 0 Then
                    objHBill.SetService(G_objService)
                    objHBill.Delete(lHBillID)

                End If
            End If
            ' Statements are joined with vbCrLf into one string and sent in a single
            ' DB_ExecUpdateSQL call. Each detail delete is added only for an ID > 0, so unset IDs
            ' such as -1 or 0 are skipped.
            strSQL = strSQL & "Delete SvcOrderBill Where OrderBillID= " & lKey & vbCrLf

            If lOrderCargoNameID > 0 Then strSQL = strSQL & "Delete SvcOrderCargoName Where OrderCargoNameID= " & lOrderCargoNameID & vbCrLf
            If lOrderCustomID > 0 Then strSQL = strSQL & "Delete SvcOrderCustom Where OrderCustomID= " & lOrderCustomID & vbCrLf
            If lOrderCustomerID > 0 Then strSQL = strSQL & "Delete SvcOrderCustomer Where OrderCustomerID= " & lOrderCustomerID & vbCrLf
            If lOrderQuantityID > 0 Then strSQL = strSQL & "Delete SvcOrderQuantity Where OrderQuantityID= " & lOrderQuantityID & vbCrLf
            ' The sub-quantity record lives in the same SvcOrderQuantity table as the main
            ' quantity record.
            If lOrderSubQtyID > 0 Then strSQL = strSQL & "Delete SvcOrderQuantity Where OrderQuantityID= " & lOrderSubQtyID & vbCrLf
            If lOrderProfitID > 0 Then strSQL = strSQL & "Delete SvcOrderProfit Where OrderProfitID= " & lOrderProfitID & vbCrLf
            If lOrderShipperID > 0 Then strSQL = strSQL & "Delete SvcOrderShipper Where OrderShipperID= " & lOrderShipperID & vbCrLf
            If lOrderAirID > 0 Then strSQL = strSQL & "Delete SvcOrderAir Where OrderAirID= " & lOrderAirID & vbCrLf
            If lOrderSeaID > 0 Then strSQL = strSQL & "Delete SvcOrderSea Where OrderSeaID= " & lOrderSeaID & vbCrLf
            If lOrderPortID > 0 Then strSQL = strSQL & "Delete SvcOrderPort Where OrderPortID= " & lOrderPortID & vbCrLf
            If lOrderDangerID > 0 Then strSQL = strSQL & "Delete SvcOrderDanger Where OrderDangerID= " & lOrderDangerID & vbCrLf
            If lOrderStockID > 0 Then strSQL = strSQL & "Delete SvcOrderStock Where OrderStockID= " & lOrderStockID & vbCrLf
            If lOrderDisVslvoyageID > 0 Then strSQL = strSQL & "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID= " & lOrderDisVslvoyageID & vbCrLf
            If lOrderVslvoyageID > 0 Then strSQL = strSQL & "Delete SvcOrderVslvoyage Where OrderVslvoyageID= " & lOrderVslvoyageID & vbCrLf
            If lTruckBillID > 0 Then
            End If

            ' Rows that point at this bill are unlinked by setting OrderBillID to -1, not deleted.
            ' PriCustomer also gets a note with the key appended: key 1234 adds ' 对应主单被删除(1234)'
            ' to PriceNote. This line and the stock and express lines match on the loaded
            ' lOrderBillID, while the PriCustomer line matches on lKey.
            strSQL = strSQL & "Update SvcPreOrder Set OrderBillID=-1 Where OrderBillID= " & lOrderBillID & vbCrLf
            strSQL += "Update PriCustomer Set OrderBillID=-1,PriceNote=PriceNote+' 对应主单被删除(" & lKey & ")' Where OrderBillID= " & lKey & vbCrLf
            strSQL = strSQL & "Update StkCargoDetail Set OrderBillID=-1 Where OrderBillID= " & lOrderBillID & vbCrLf
            strSQL = strSQL & "Update B2CExpress Set OrderBillID=-1 Where OrderBillID= " & lOrderBillID & vbCrLf

            ' Appends whatever statements GetOrderDeleteDetailSQL returns for this bill as
            ' OrderShare owner.
            strSQL = strSQL & GetOrderDeleteDetailSQL(SvcTabShareTypeConstants.OrderShare, lOrderBillID)

            ' This is always true here, because the SvcOrderBill delete was appended above.
            If Trim(strSQL) <> "" Then

                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    bFlag = True
                Else
                    ' On failure the message replaces, rather than extends, strErrorMsg.
                    strErrorMsg = "删除数据错误!"
                    bFlag = False
                End If
            End If
        Else
            strErrorMsg = strErrorMsg & "主单" & lKey & "装载未成功!" & vbCrLf
            bFlag = False
        End If
        DeleteOrderBill = bFlag
        ' The log is written only after a successful delete. It records the field values as
        ' loaded, including the detail IDs just deleted.
        If bFlag Then G_objService.LG_WriteToLog(GetLogString, lOrderBillID)
    End Function
#Region "在OrderBill中尽量少使用公共函数，拆分到OrderModule中，方便拆分"


    ''' <summary>
    ''' Public entry that passes its four arguments in the same order to ConvertOrderBillType and
    ''' returns that result.
    ''' </summary>
    Public Function ConvertOrderBill(ByVal OrderBillID As Integer, ByVal AirSea As SysConst.SvcAirSeaTypeConstants, ByVal ImEx As SysConst.SvcImExTypeConstants, ByVal WholePart As SvcWholePartConstants) As Boolean
        Return ConvertOrderBillType(OrderBillID, AirSea, ImEx, WholePart)
    End Function

#End Region
    ''' <summary>
    ''' Builds an UPDATE of SvcPreOrder from the order bill's nonblank values, doubling single
    ''' quotes inside each value. For example, strDRCode = "AB'1" and strVoyage = "V2", with all
    ''' other fields blank, give "Update SvcPreOrder Set MBLCode='AB''1',Voyage='V2' Where
    ''' OrderBillID=" plus the ID. It returns "" when no value is set.
    ''' </summary>
    Private Function GetPreOrderString() As String
        Dim strSQL As String
        strSQL = ""
        If strDRCode <> "" Then strSQL = strSQL & "MBLCode='" & Replace(strDRCode, "'", "''") & "',"
        If strAirCarrierCode <> "" Then strSQL = strSQL & "AirCarrierCode='" & Replace(strAirCarrierCode, "'", "''") & "',"
        If strVoyage <> "" Then strSQL = strSQL & "Voyage='" & Replace(strVoyage, "'", "''") & "',"

        ' The date is written only when it is later than 1910-01-01, so an unset Date is skipped.
        ' It uses a fixed yyyy-MM-dd HH:mm:ss format, independent of culture.
        If dtShippingDate > CDate("1910-01-01") Then strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        If strAgentNo <> "" Then strSQL = strSQL & "AgentNo='" & Replace(strAgentNo, "'", "''") & "',"
        If strOrderAgentNo <> "" Then strSQL = strSQL & "OrderAgentNo='" & Replace(strOrderAgentNo, "'", "''") & "',"

        If strSQL <> "" Then
            ' Every piece ends with a comma, so the last character is dropped before SET and WHERE
            ' are added.
            strSQL = Left(strSQL, Len(strSQL) - 1)
            strSQL = "Update SvcPreOrder Set " & strSQL
            strSQL = strSQL & " Where OrderBillID=" & lOrderBillID
            Return strSQL
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Builds one log line. The first group is the comma-separated IDs in a fixed order (order
    ''' bill, cargo name, custom, customer, quantity, sub-quantity, profit, shipper, house bill,
    ''' air, sea, port, truck bill, danger, stock, discharge voyage). Then come groups for type,
    ''' codes, maker, sales, status and vessel, separated by "|". Trim converts the numbers to text.
    ''' It starts like "(Delete OrderBill) -- IDs:12,34,…".
    ''' </summary>
    Private Function GetLogString() As String
        Dim strLog As String


        strLog = "(Delete OrderBill) -- IDs:" & Trim(lOrderBillID) & "," & _
                                               Trim(lOrderCargoNameID) & "," & _
                                               Trim(lOrderCustomID)
        strLog = strLog & "," & _
        Trim(lOrderCustomerID) & "," & _
        Trim(lOrderQuantityID) & "," & _
        Trim(lOrderSubQtyID)

        strLog = strLog & "," & _
        Trim(lOrderProfitID) & "," & _
                                    Trim(lOrderShipperID) & "," & _
                                    Trim(lHBillID)

        strLog = strLog & "," & _
                              Trim(lOrderAirID) & "," & _
                              Trim(lOrderSeaID) & "," & _
                              Trim(lOrderPortID)


        strLog = strLog & "," & _
                       Trim(lTruckBillID) & "," & _
                       Trim(lOrderDangerID) & "," & _
                       Trim(lOrderStockID)

        strLog = strLog & "," & _
                             Trim(lOrderDisVslvoyageID) & "|"
        strLog = strLog & " AirSeaType=" & Trim(lAirSeaType) & "," & _
                       Trim(lImExType) & "," & _
                       Trim(lWholePartType) & "|"
        strLog = strLog & " OrderBillCode=" & Trim(strOrderBillCode) & "," & _
                          Trim(strDRCode) & "," & _
                          Trim(strSubOrderBillCode) & "|"
        ' Dates here are joined with &, so they use the current culture's default format rather
        ' than the fixed format of GetPreOrderString.
        strLog = strLog & " MakingDate=" & dtMakingDate & "," & _
                          Trim(strMakingPersonNo) & "|"
        strLog = strLog & " SalesNo=" & Trim(strSalesNo) & "," & _
                          Trim(strDepartmentNo) & "|"
        strLog = strLog & " Status=" & lStatusOrderBillType & "," & _
                        Trim(lOverFlag) & "|"
        strLog = strLog & " Vessle=" & Trim(strVessleName) & "," & _
               Trim(strVoyage) & "," & dtShippingDate & "|"
        Return strLog
    End Function
#End Region


#Region "Additional  Property"

#End Region

#Region "MoveTo Else place"

#End Region

End Class
