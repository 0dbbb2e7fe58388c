' Each test drives the business objects of AWSvcMain (and two of CalraTix) against a live database
' through the service that TestDB.Service() returns and that every object is bound to with
' SetService. Rows are seeded with raw SQL through DB_GetInsertID or DB_ExecUpdateSQL, the object
' under test is called, and results are read straight back with DB_ExecSelectSQLTable or
' DB_ExecSelectSQL rather than trusted from the object's fields. Where a save is checked, a
' second, fresh object usually loads the row, so the assertions see stored values and not state
' left in memory. Keys and codes carry an Environment.TickCount suffix so a run seldom meets rows
' with the same key from an earlier one.
Imports Xunit

' 022 AWSvcMain: an order bill saved and loaded, a fee made from a fee-group rule with variables, an MT maintenance record saved and found.
Public Class AWSvcMainTests
    <Fact>
    Public Sub OrderBillSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oBill As New AWSvcMain.SvcOrderBill
        Assert.True(oBill.SetService(o))
        ' The bill is marked new before its first save; the assertion after SaveToDB expects that
        ' save to have assigned a positive OrderBillID, which the reload below then uses.
        oBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        oBill.AirSeaType = 1
        oBill.ImExType = 0
        oBill.VessleName = "COSCO ASIA"
        oBill.Voyage = "V.018E"
        oBill.OrderBillNote = "测试订单"
        ' ErrorMessage is passed as the assertion message, so a False from SaveToDB reports the
        ' object's own error text; the same pattern is used throughout.
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        Assert.True(oBill.OrderBillID > 0)

        ' A second object loads the row, so the three checks read what the database holds rather
        ' than the fields still set on oBill; the note is non-ASCII, so Unicode text must also
        ' survive the round trip.
        Dim oLoad As New AWSvcMain.SvcOrderBill
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oBill.OrderBillID), oLoad.ErrorMessage)
        Assert.Equal("COSCO ASIA", oLoad.VessleName)
        Assert.Equal("V.018E", oLoad.Voyage)
        Assert.Equal("测试订单", oLoad.OrderBillNote)
    End Sub

    <Fact>
    Public Sub FeeGroupRuleComputesAmountFromWeight()
        Dim o = TestDB.Service()
        ' The TickCount suffix gives a group number not shared with older rows, so
        ' LoadFromFeeGroup finds only the single rule inserted here, and the count of 1 below
        ' holds.
        Dim strGroup As String = "FG-T" & Environment.TickCount
        ' FeeRule is a three-line script joined by vbLf: the unit is the weight divided by 1000,
        ' raised to 1 when below it, and the unit price is set to 12.5, overriding the row's
        ' UnitPrice of 10.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into TsInputFee (FeeTypeNo,FeeGroupNo,UnitPrice,Discount,FeeRule) Values ('OF','" & strGroup & "',10,0,'@Ret_Unit = @WT / 1000" & vbLf & "IF @Ret_Unit < 1 THEN @Ret_Unit = 1" & vbLf & "@Ret_UnitPrice = 12.5')"))
        Dim oMake As New AWSvcMain.FunMakeFee
        Assert.True(oMake.SetService(o))
        ' Traced: 3400 / 1000 gives Unit 3.4, not below 1, so the IF line leaves it; FeeAmount is
        ' 3.4 × 12.5 = 42.5, whereas the stored UnitPrice of 10 would have given 34.
        oMake.cWeight = 3400D
        Assert.True(oMake.LoadFromFeeGroup(strGroup, CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType08HBill, 0))
        Assert.Equal(1, oMake.PriceFeeItems.Count)
        Assert.Equal("OF", oMake.PriceFeeItems(0).FeeTypeNo)
        Assert.Equal(3.4D, oMake.PriceFeeItems(0).Unit)
        Assert.Equal(42.5D, oMake.PriceFeeItems(0).FeeAmount)
    End Sub

    <Fact>
    Public Sub MaintenanceObjectSavesAndIsFoundAgain()
        Dim o = TestDB.Service()
        ' Mod 100000000 keeps the number below 100000000 in magnitude, so the key is "T" followed
        ' by at most eight digits (and a minus sign when TickCount is negative); LoadFromDB then
        ' finds the object by this text key, not by a numeric ID.
        Dim strNo As String = "T" & (Environment.TickCount Mod 100000000).ToString
        Dim oObj As New AWSvcMain.MTObject
        Assert.True(oObj.SetService(o))
        oObj.ObjectNo = strNo
        oObj.ObjectNameC = "上海测试物流"
        oObj.ObjectNameE = "SH TEST LOGISTICS"
        Assert.True(oObj.SaveToDB(), oObj.ErrorMessage)

        Dim oLoad As New AWSvcMain.MTObject
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(strNo), oLoad.ErrorMessage)
        Assert.Equal("上海测试物流", oLoad.ObjectNameC)
        Assert.Equal("SH TEST LOGISTICS", oLoad.ObjectNameE)
    End Sub

    ' A trucking price copied from another record and saved gets linked rows of its own, not the source's.
    <Fact>
    Public Sub TruckPriceCopyGetsItsOwnLinkedRows()
        Dim o = TestDB.Service()
        Dim oSrc As New CalraTix.PriTrkTrans
        Assert.True(oSrc.SetService(o))
        oSrc.LinerNo = "L1"
        Assert.True(oSrc.SaveToDB(), oSrc.ErrorMessage)
        ' The source is reloaded so that PriTrkMainID and PriTrkDetailID hold the linked keys as
        ' written to the database; these are what the copy's linked keys are compared against.
        Dim oLoad As New CalraTix.PriTrkTrans
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oSrc.PriTrkTransID), oLoad.ErrorMessage)

        Dim oCopy As New CalraTix.PriTrkTrans
        oCopy.SetService(o)
        ' CopyFromDB takes the source key and the save that follows has to insert; the three
        ' NotEqual checks require a new record key and also new linked main and detail keys, so
        ' the copy shares no linked row with its source.
        Assert.True(oCopy.CopyFromDB(oSrc.PriTrkTransID))
        Assert.True(oCopy.SaveToDB(), oCopy.ErrorMessage)
        Assert.NotEqual(oSrc.PriTrkTransID, oCopy.PriTrkTransID)
        Assert.NotEqual(oLoad.PriTrkMainID, oCopy.PriTrkMainID)
        Assert.NotEqual(oLoad.PriTrkDetailID, oCopy.PriTrkDetailID)
    End Sub

    ' A new contact keeps the note it was saved with.
    <Fact>
    Public Sub NewContactKeepsItsNote()
        Dim o = TestDB.Service()
        Dim oContact As New CalraTix.MTContact
        Assert.True(oContact.SetService(o))
        oContact.ContactNameC = "李四"
        oContact.Note = "周末不接电话"
        ' ContactNo is never set by the test, so the save has to assign it; LoadFromDB then looks
        ' the contact up by that assigned number.
        Assert.True(oContact.SaveToDB(), oContact.ErrorMessage)

        Dim oLoad As New CalraTix.MTContact
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oContact.ContactNo), oLoad.ErrorMessage)
        Assert.Equal("周末不接电话", oLoad.Note)
    End Sub

    ' An out order with two out items gets the fee group's lines for each item, not only the last one.
    <Fact>
    Public Sub WMSFeeGroupKeepsFeesOfEveryOutItem()
        Dim o = TestDB.Service()
        Dim strGroup As String = "FG-W" & Environment.TickCount
        ' Mod 90000 keeps the remainder under 90000 in magnitude, so the out order key lands
        ' within 90000 of 900000, a range the test treats as free of real out orders.
        Dim lOutMain As Integer = 900000 + (Environment.TickCount Mod 90000)
        ' One fee line in the group and two out items on the same OutMainID: the expected count of
        ' 2 is 1 line × 2 items, where keeping only the last item's lines would give 1.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into TsInputFee (FeeTypeNo,FeeGroupNo,UnitPrice,Discount) Values ('WH','" & strGroup & "',10,0)"))
        Assert.True(o.DB_ExecUpdateSQL("Insert Into WMSOutItem (OutMainID) Values (" & lOutMain & ")"))
        Assert.True(o.DB_ExecUpdateSQL("Insert Into WMSOutItem (OutMainID) Values (" & lOutMain & ")"))
        Dim oMake As New AWSvcMain.FunMakeFee
        Assert.True(oMake.SetService(o))
        Assert.True(oMake.LoadFromWMSFeeGroup(strGroup, CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType06WMSOutItem, lOutMain))
        Assert.Equal(2, oMake.PriceFeeItems.Count)
    End Sub

    ' A voucher line moved to another voucher leaves the first voucher's totals without it.
    <Fact>
    Public Sub VoucherFeeMovedToAnotherVoucherUpdatesBothTotals()
        Dim o = TestDB.Service()
        ' A and B use different prefixes, so their voucher codes differ even when both inserts
        ' read the same TickCount.
        Dim lVouA As Integer = o.DB_GetInsertID("Insert Into FinVoucher (VoucherCode,VCdtDbtType) Values ('TA" & Environment.TickCount & "',0)", False)
        Dim lVouB As Integer = o.DB_GetInsertID("Insert Into FinVoucher (VoucherCode,VCdtDbtType) Values ('TB" & Environment.TickCount & "',0)", False)
        Assert.True(lVouA > 0 And lVouB > 0)
        Dim oFee As New AWSvcMain.FinVoucherFee
        oFee.SetService(o)
        oFee.VoucherID = lVouA
        oFee.VouDebitFee = 100D
        Assert.True(oFee.SaveToDB(), oFee.ErrorMessage)
        ' Saving a 100 debit line on voucher A brings A's VPayMakeAmount to 100, so the fee's
        ' SaveToDB keeps the voucher total in step with its lines.
        Assert.Equal(100D, CDec(o.DB_ExecSelectSQLTable("Select VPayMakeAmount From FinVoucher Where VoucherID=" & lVouA, False).Rows(0)(0)))

        Dim oMove As New AWSvcMain.FinVoucherFee
        oMove.SetService(o)
        Assert.True(oMove.LoadFromDB(oFee.VoucherFeeID), oMove.ErrorMessage)
        ' Only VoucherID changes on the reloaded line, so its save must add the 100 to B and take
        ' it off A in the same call.
        oMove.VoucherID = lVouB
        Assert.True(oMove.SaveToDB(), oMove.ErrorMessage)
        Assert.Equal(100D, CDec(o.DB_ExecSelectSQLTable("Select VPayMakeAmount From FinVoucher Where VoucherID=" & lVouB, False).Rows(0)(0)))
        ' CDec alone throws on DBNull, so A's total, which the move may leave empty, goes through
        ' SB_MyVal first; the test expects it to read as 0.
        Assert.Equal(0D, CDec(o.SB_MyVal(o.DB_ExecSelectSQLTable("Select VPayMakeAmount From FinVoucher Where VoucherID=" & lVouA, False).Rows(0)(0))))
    End Sub

    ' An oil card saved with its number loads back by that number (its insert wrote no OilCardNo).
    <Fact>
    Public Sub OilCardSavesWithItsNumberAndLoadsBack()
        Dim o = TestDB.Service()
        Dim strNo As String = "OC" & (Environment.TickCount Mod 100000000).ToString
        Dim oCard As New AWSvcMain.MTOilCard
        Assert.True(oCard.SetService(o))
        oCard.OilCardNo = strNo
        oCard.OilCardNameC = "中石化加油卡"
        Assert.True(oCard.SaveToDB(), oCard.ErrorMessage)
        Dim oLoad As New AWSvcMain.MTOilCard
        oLoad.SetService(o)
        ' Loading by the text number rather than by an ID is what proves the insert wrote
        ' OilCardNo; the name read back confirms the same row was found.
        Assert.True(oLoad.LoadFromDB(strNo), oLoad.ErrorMessage)
        Assert.Equal("中石化加油卡", oLoad.OilCardNameC)
    End Sub

    ' A container type copies from a stored row by its text key (CopyFromDB put the key through CDbl first).
    <Fact>
    Public Sub ContainerTypeCopiesFromTextKey()
        Dim o = TestDB.Service()
        ' The key starts with letters, so it cannot be read as a number; the row is inserted by
        ' SQL, making CopyFromDB the only code that reads it.
        Dim strNo As String = "CT" & (Environment.TickCount Mod 100000000).ToString
        Assert.True(o.DB_ExecUpdateSQL("Insert Into MTContainerType (ContainerTypeNo,ContainerTypeNameC,ValidFlag) Values ('" & strNo & "','二十尺柜',1)"))
        Dim oCopy As New AWSvcMain.MTContainerType
        Assert.True(oCopy.SetService(o))
        Assert.True(oCopy.CopyFromDB(strNo), oCopy.ErrorMessage)
        Assert.Equal("二十尺柜", oCopy.ContainerTypeNameC)
    End Sub

    ' A copied attachment is saved with the file content of its source.
    <Fact>
    Public Sub DocAttachmentCopyKeepsFileContent()
        Dim o = TestDB.Service()
        Dim oAtt As New AWSvcMain.OADocAtt
        Assert.True(oAtt.SetService(o))
        oAtt.FileName = "b.txt"
        oAtt.FileData = New Byte() {4, 5, 6}
        Assert.True(oAtt.SaveToDB(), oAtt.ErrorMessage)
        Dim oCopy As New AWSvcMain.OADocAtt
        oCopy.SetService(o)
        Assert.True(oCopy.CopyFromDB(oAtt.FileAttachID))
        Assert.True(oCopy.SaveToDB(), oCopy.ErrorMessage)
        ' FileData is read straight from DocFileAttach by the copy's key, so the bytes checked are
        ' those the copy's own SaveToDB wrote.
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select FileData From DocFileAttach Where FileAttachID=" & oCopy.FileAttachID)
        ' xUnit compares the two arrays element by element, so length and order must both match
        ' {4, 5, 6}.
        Assert.Equal(New Byte() {4, 5, 6}, CType(dt.Rows(0)(0), Byte()))
    End Sub

    ' Deleting a copied truck price entry, or a key with no row, leaves the fee rule its source still links to.
    <Fact>
    Public Sub TruckPriceMainDeleteKeepsFeeRuleOfOtherEntry()
        Dim o = TestDB.Service()
        Dim oSrc As New AWSvcMain.PriTrkMain
        Assert.True(oSrc.SetService(o))
        oSrc.MainAddr = "上海浦东"
        Assert.True(oSrc.SaveToDB(), oSrc.ErrorMessage)
        ' Saving a new entry creates its fee-rule row; this key is what both deletes below must
        ' leave, counted as 1 after each.
        Assert.True(oSrc.PriTrkFeeOPID > 0)
        Dim oCopy As New AWSvcMain.PriTrkMain
        oCopy.SetService(o)
        Assert.True(oCopy.CopyFromDB(oSrc.PriTrkMainID))
        Assert.True(oCopy.SaveToDB(), oCopy.ErrorMessage)
        ' The copy is saved as its own entry before it is deleted, so Delete here removes a stored
        ' row, not an unsaved one.
        Assert.True(oCopy.Delete(), oCopy.ErrorMessage)
        ' Count(*) comes back through the recordset's first field and SB_MyVal, and is compared
        ' with 1.0.
        Assert.Equal(1.0, o.SB_MyVal(o.DB_ExecSelectSQL("Select Count(*) From PriTrkFeeOP Where PriTrkFeeOPID=" & oSrc.PriTrkFeeOPID).Fields(0).Value))

        Dim oLoad As New AWSvcMain.PriTrkMain
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oSrc.PriTrkMainID), oLoad.ErrorMessage)
        ' The loaded object holds the source's fee-rule key, but Delete is given a key with no
        ' row; nothing may be removed on its behalf, and its return value is not checked.
        oLoad.Delete(999999999)
        Assert.Equal(1.0, o.SB_MyVal(o.DB_ExecSelectSQL("Select Count(*) From PriTrkFeeOP Where PriTrkFeeOPID=" & oSrc.PriTrkFeeOPID).Fields(0).Value))
    End Sub

    ' A recipient copied from the loaded record, then deleted without a key, leaves the source row.
    <Fact>
    Public Sub MessageRecipientCopyDeleteKeepsSource()
        Dim o = TestDB.Service()
        Dim oTo As New AWSvcMain.OAMsgTo
        Assert.True(oTo.SetService(o))
        oTo.ToPersonNo = "U01"
        Assert.True(oTo.SaveToDB(), oTo.ErrorMessage)
        Dim oCopy As New AWSvcMain.OAMsgTo
        oCopy.SetService(o)
        ' The copy is loaded from the source and then copied from it without being saved, so it
        ' has no row of its own; the Delete without a key must not reach the source, which the
        ' count of 1 checks.
        Assert.True(oCopy.LoadFromDB(oTo.ToPersonID), oCopy.ErrorMessage)
        Assert.True(oCopy.CopyFromDB(oTo.ToPersonID))
        oCopy.Delete()
        Assert.Equal(1.0, o.SB_MyVal(o.DB_ExecSelectSQL("Select Count(*) From MsgToPerson Where ToPersonID=" & oTo.ToPersonID).Fields(0).Value))
    End Sub
    ' Deleting a price condition, discharge container or discharge row whose fee group number is blank leaves other fee lines alone.
    <Fact>
    Public Sub PriceRowWithBlankFeeGroupDeletesNoOtherFeeLines()
        Dim o = TestDB.Service()
        ' This fee line is in the blank group, the same empty FeeGroupNo the three price rows
        ' below carry; deleting fee lines by a blank group number would remove it.
        Dim lFee As Integer = o.DB_GetInsertID("Insert Into TsInputFee (FeeTypeNo,FeeGroupNo,UnitPrice,Discount) Values ('OF','',10,0)", False)
        Assert.True(lFee > 0)

        Dim oCon As New AWSvcMain.PriceCon
        Assert.True(oCon.SetService(o))
        ' The row is inserted by SQL with an empty TsFeeGroupCode and deleted through the object
        ' by its key; the count that follows expects the blank-group fee line to still be there.
        Dim lCon As Integer = o.DB_GetInsertID("Insert Into PriceCon (PriceID,FrtFeeID,ContainerTypeNo,TsFeeGroupCode) Values (1,-1,'20GP','')", False)
        Assert.True(oCon.Delete(lCon), oCon.ErrorMessage)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select InputFeeID From TsInputFee Where InputFeeID=" & lFee, False).Rows.Count)

        Dim oDisCon As New AWSvcMain.PriceDisCon
        Assert.True(oDisCon.SetService(o))
        ' Same check for a discharge container whose DisConFeeGrpNo is empty, reusing the one fee
        ' line seeded above.
        Dim lDisCon As Integer = o.DB_GetInsertID("Insert Into PriceDisCon (PriDischargeID,DisFrtFeeID,DisConTypeNo,DisConFeeGrpNo) Values (1,-1,'20GP','')", False)
        Assert.True(oDisCon.Delete(lDisCon), oDisCon.ErrorMessage)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select InputFeeID From TsInputFee Where InputFeeID=" & lFee, False).Rows.Count)

        Dim oDis As New AWSvcMain.PriceDischarge
        Assert.True(oDis.SetService(o))
        ' Same check for a discharge row with an empty DestFeeGrpNo; after all three deletes the
        ' single fee line must remain.
        Dim lDis As Integer = o.DB_GetInsertID("Insert Into PriceDischarge (DisPortNo,DestPortNo,DestFeeGrpNo) Values ('SHA','LAX','')", False)
        Assert.True(oDis.Delete(lDis), oDis.ErrorMessage)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select InputFeeID From TsInputFee Where InputFeeID=" & lFee, False).Rows.Count)
    End Sub

    ' An air quotation is not imported from a port entry whose price sheet has no air price.
    <Fact>
    Public Sub AirQuotationIsNotImportedFromPriceWithoutAirPrice()
        Dim o = TestDB.Service()
        ' PriAirID is -1, so the price sheet has no air price; the port row inserted next links to
        ' this sheet through PriceID.
        Dim lPrice As Integer = o.DB_GetInsertID("Insert Into PriceMain (CarrierNo,LoadingPortNo,PriAirID) Values ('CA','PVG',-1)", False)
        Assert.True(lPrice > 0)
        Dim lPort As Integer = o.DB_GetInsertID("Insert Into PricePort (PriceID,DeliveryPortNo) Values (" & lPrice & ",'LAX')", False)
        Assert.True(lPort > 0)
        Dim oAir As New AWSvcMain.PriceCustomerAir
        Assert.True(oAir.SetService(o))
        ' ImportFromPrice is given the port key and must return False, and the count below shows
        ' no PriCustomerAir row was written for the sheet either.
        Assert.False(oAir.ImportFromPrice(lPort))
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select PriCustAirID From PriCustomerAir Where PriceID=" & lPrice, False).Rows.Count)
    End Sub

    ' An order bill copied right after it was saved no longer deletes its source through Delete().
    <Fact>
    Public Sub OrderBillCopiedAfterASaveNoLongerDeletesItsSource()
        Dim o = TestDB.Service()
        Dim oBill As New AWSvcMain.SvcOrderBill
        Assert.True(oBill.SetService(o))
        oBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        oBill.VessleName = "CPY-T1"
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        ' The source key is kept before CopyFromDB, since the copy may change OrderBillID on the
        ' object.
        Dim lSource As Integer = oBill.OrderBillID
        ' Without an argument CopyFromDB works on the record the object already holds, so the
        ' following Delete without a key must not remove the row saved just before; its result is
        ' not checked, only the count.
        Assert.True(oBill.CopyFromDB())
        oBill.Delete()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select OrderBillID From SvcOrderBill Where OrderBillID=" & lSource).Rows.Count)
    End Sub

    ' Cancelling a bill's inbound completion writes its access log row; a bill that does not load is refused.
    <Fact>
    Public Sub OrderBillCompletionCancelIsLoggedAndUnknownBillRefused()
        Dim o = TestDB.Service()
        Dim oBill As New AWSvcMain.SvcOrderBill
        Assert.True(oBill.SetService(o))
        oBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        oBill.VessleName = "OVR-T1"
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        Dim lOBL As Integer = oBill.OrderBillID
        ' OverFlag is set to 1 by SQL so the bill starts in the completed state that the cancel
        ' undoes.
        Assert.True(o.DB_ExecUpdateSQL("Update SvcOrderBill Set OverFlag=1 Where OrderBillID=" & lOBL))
        Dim oOp As New AWSvcMain.SvcOrderBill
        oOp.SetService(o)
        ' A separate object given only the key does the cancel, so MakeWMSInOverCancel has to load
        ' the bill itself; afterwards OverFlag must be 0 and exactly one log row of type 302 must
        ' carry the bill key in AccountID.
        Assert.True(oOp.MakeWMSInOverCancel(lOBL), oOp.ErrorMessage)
        Assert.Equal(0, CInt(o.SB_MyVal(o.DB_ExecSelectSQLTable("Select OverFlag From SvcOrderBill Where OrderBillID=" & lOBL).Rows(0)(0))))
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select AccLogID From SysAccLog Where AccLogType=302 And AccountID=" & lOBL).Rows.Count)
        ' Adding 1000000 gives a key expected to have no bill; the call must return False.
        Assert.False(oOp.MakeWMSInOverCancel(lOBL + 1000000))
    End Sub

    ' A loaded order bill's DR code and department can be cleared with Nothing.
    <Fact>
    Public Sub LoadedOrderBillClearsDRCodeAndDepartmentWithNothing()
        Dim o = TestDB.Service()
        Dim oBill As New AWSvcMain.SvcOrderBill
        Assert.True(oBill.SetService(o))
        oBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        oBill.DRCode = "DR-T1"
        oBill.DepartmentNo = "DEP-T1"
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        Dim oLoad As New AWSvcMain.SvcOrderBill
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oBill.OrderBillID), oLoad.ErrorMessage)
        oLoad.DRCode = Nothing
        oLoad.DepartmentNo = Nothing
        ' Concatenating with "" turns Nothing into "", so the checks pass whether the property
        ' gives back Nothing or an empty string; what they require is that assigning Nothing does
        ' not throw and leaves no old value.
        Assert.Equal("", oLoad.DRCode & "")
        Assert.Equal("", oLoad.DepartmentNo & "")
    End Sub

    ' A fee whose tax rate has a fraction is made into an account (the grouping loop never ended on it).
    <Fact>
    Public Sub FeeWithFractionalTaxRateIsMadeIntoAnAccount()
        Dim o = TestDB.Service()
        Dim oBill As New AWSvcMain.SvcOrderBill
        Assert.True(oBill.SetService(o))
        oBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        oBill.VessleName = "ACC-T1"
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        Dim lOBL As Integer = oBill.OrderBillID
        ' TaxAmount 0.06 is the fractional rate; the fee starts with AccountID -1 and the last
        ' check expects a positive account key there after MakingAccount.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SvcOrderFee (OrderBillID,HBillID,AccountID,AccountType,FeeObjectNo,CurrencyType,TaxAmount,CreditDebitType,FeeAmount) Values (" & lOBL & ",-1,-1,1,'',0,0.06,0,100)"))
        ' MakingAccount runs on a worker task so a loop that never ends fails the test when Wait
        ' returns False after 60 seconds, instead of hanging the whole run.
        Dim tMake = System.Threading.Tasks.Task.Run(Function() oBill.MakingAccount(lOBL))
        Assert.True(tMake.Wait(60000))
        Assert.True(tMake.Result > 0, oBill.ErrorMessage)
        Assert.True(o.SB_MyVal(o.DB_ExecSelectSQLTable("Select AccountID From SvcOrderFee Where OrderBillID=" & lOBL).Rows(0)(0)) > 0)
    End Sub

    ' A fee in one foreign currency converted to another goes through currency 0 (100 USD at 7 is 700, at EUR 8 is 87.5); a stored rate of 0 is not divided by.
    <Fact>
    Public Sub OrderFeeConvertsBetweenTwoForeignCurrencies()
        Dim o = TestDB.Service()
        ' One profit record holds the rate of each foreign currency against currency 0; the bill
        ' points at it through OrderProfitID, and the fee reaches it through its OrderBillID.
        Dim lPft As Integer = o.DB_GetInsertID("Insert Into SvcOrderProfit (USDExchangeRate,HKDExchangeRate,EURExchangeRate,JPYExchangeRate) Values (7,0.9,8,0.05)", False)
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderProfitID) Values (" & lPft & ")", False)
        Dim lFee As Integer = o.DB_GetInsertID("Insert Into SvcOrderFee (OrderBillID,CurrencyType,FeeAmount) Values (" & lBill & ",1,100)", False)
        Dim oFee As New AWSvcMain.SvcOrderFee
        Assert.True(oFee.SetService(o))
        Assert.True(oFee.LoadFromDB(lFee), oFee.ErrorMessage)
        ' ConvertCurrency(3) must return True, set CurrencyType to 3 and leave 87.5 as the amount,
        ' traced through currency 0 with the USD and EUR rates above.
        Assert.True(oFee.ConvertCurrency(3))
        Assert.Equal(3, oFee.CurrencyType)
        Assert.Equal(87.5D, oFee.FeeAmount)

        ' Same setup with the EUR rate stored as 0; the test only requires the call to succeed and
        ' the amount to stay positive, not a particular value.
        Dim lPftZero As Integer = o.DB_GetInsertID("Insert Into SvcOrderProfit (USDExchangeRate,HKDExchangeRate,EURExchangeRate,JPYExchangeRate) Values (7,0.9,0,0.05)", False)
        Dim lBillZero As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderProfitID) Values (" & lPftZero & ")", False)
        Dim lFeeZero As Integer = o.DB_GetInsertID("Insert Into SvcOrderFee (OrderBillID,CurrencyType,FeeAmount) Values (" & lBillZero & ",1,100)", False)
        Dim oFeeZero As New AWSvcMain.SvcOrderFee
        oFeeZero.SetService(o)
        Assert.True(oFeeZero.LoadFromDB(lFeeZero), oFeeZero.ErrorMessage)
        Assert.True(oFeeZero.ConvertCurrency(3))
        Assert.True(oFeeZero.FeeAmount > 0D)
    End Sub

    ' Deleting a house bill step record removes its own row (the delete went to SvcOrderOperate).
    <Fact>
    Public Sub HBLStepRecordDeleteRemovesItsRow()
        Dim o = TestDB.Service()
        Dim oOp As New AWSvcMain.SvcOrderHBLOp
        Assert.True(oOp.SetService(o))
        oOp.OrderHBLOpNote = "待删除"
        ' The new step record is saved and must receive a positive key; the delete by that key is
        ' then checked against SvcOrderHBLOp itself, expecting no row left.
        Assert.True(oOp.SaveToDB(0, -1), oOp.ErrorMessage)
        Dim lID As Integer = oOp.OrderHBLOpID
        Assert.True(lID > 0)
        Assert.True(oOp.Delete(lID), oOp.ErrorMessage)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select OrderHBLOpID From SvcOrderHBLOp Where OrderHBLOpID=" & lID, False).Rows.Count)
    End Sub

    ' A house bill made from a quotation takes the quotation's class number as the bill's own, not as the customer's address.
    <Fact>
    Public Sub HouseBillFromQuotationTakesItsClassNo()
        Dim o = TestDB.Service()
        Dim oPri As New AWSvcMain.PriceCustomer
        Assert.True(oPri.SetService(o))
        ' Address is set as well as ClassNo, so if MakeToHBill put the quotation's class number in
        ' the wrong field, the house bill's ClassNo would not read "K1".
        oPri.Address = "浦东大道1号"
        oPri.ClassNo = "K1"
        Assert.True(oPri.SaveToDB(), oPri.ErrorMessage)
        Assert.True(oPri.MakeToHBill())
        Assert.Equal("K1", o.DB_ExecSelectSQLTable("Select ClassNo From SvcHBill Where HBillID=" & oPri.HBillID, False).Rows(0)(0).ToString)
    End Sub

    ' Setting the rates of a stored profit record by ETD on a fresh object updates that record instead of inserting another.
    <Fact>
    Public Sub ProfitRatesByETDUpdateTheGivenRecord()
        Dim o = TestDB.Service()
        Dim lPft As Integer = o.DB_GetInsertID("Insert Into SvcOrderProfit (USDExchangeRate,HKDExchangeRate,EURExchangeRate,JPYExchangeRate) Values (6.5,0.9,8,0.05)", False)
        ' All profit rows are counted before the call, so an extra insert by SetDefExchByETD would
        ' show as a higher count afterwards.
        Dim lCount As Integer = o.DB_ExecSelectSQLTable("Select OrderProfitID From SvcOrderProfit", False).Rows.Count
        Dim oPft As New AWSvcMain.SvcOrderProfit
        Assert.True(oPft.SetService(o))
        ' A fresh object is given the stored key; it must end up holding that same OrderProfitID,
        ' with the row count unchanged.
        oPft.SetDefExchByETD(lPft, Today)
        Assert.Equal(lPft, oPft.OrderProfitID)
        Assert.Equal(lCount, o.DB_ExecSelectSQLTable("Select OrderProfitID From SvcOrderProfit", False).Rows.Count)
    End Sub

    ' Department profit rows of one order each get their own profit record, and the run reports success.
    <Fact>
    Public Sub DepartmentProfitRowsGetTheirOwnProfitRecords()
        Dim o = TestDB.Service()
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderBillNote) Values ('部门利润')", False)
        ' Two fee rows of the same order in departments D1 (100) and D2 (50), both with
        ' CreditDebitType 1.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SvcOrderFee (OrderBillID,DepartmentNo,CreditDebitType,TotalFeeAmount) Values (" & lBill & ",'D1',1,100)", False))
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SvcOrderFee (OrderBillID,DepartmentNo,CreditDebitType,TotalFeeAmount) Values (" & lBill & ",'D2',1,50)", False))
        Dim oDep As New AWSvcMain.SvcOrderProfitDep
        Assert.True(oDep.SetService(o))
        Assert.True(oDep.MakeProfitDep(lBill), oDep.ErrorMessage)
        ' Rows are ordered by ProfitDepartmentNo, so row 0 is D1 and row 1 is D2, which is why 100
        ' is expected before 50; the join through OrderProfitID also requires each department row
        ' to have a matching profit record.
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select SvcOrderProfitDep.OrderProfitID,IncomeRMB From SvcOrderProfitDep,SvcOrderProfit Where SvcOrderProfitDep.OrderProfitID=SvcOrderProfit.OrderProfitID And SvcOrderProfitDep.OrderBillID=" & lBill & " Order By ProfitDepartmentNo", False)
        Assert.Equal(2, dt.Rows.Count)
        Assert.NotEqual(CInt(dt.Rows(0)("OrderProfitID")), CInt(dt.Rows(1)("OrderProfitID")))
        Assert.Equal(100D, CDec(dt.Rows(0)("IncomeRMB")))
        Assert.Equal(50D, CDec(dt.Rows(1)("IncomeRMB")))
    End Sub

    ' A monthly profit run over two orders links each month row to its own profit record and counts euro accounts in the month's profit.
    <Fact>
    Public Sub MonthlyProfitKeepsOrdersApartAndCountsEuro()
        Dim o = TestDB.Service()
        Dim lBillA As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderBillNote) Values ('月利润A')", False)
        Dim lBillB As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderBillNote) Values ('月利润B')", False)
        ' Account A is 100 in currency 0 and account B is 50 in currency 3; both are closed
        ' (FinCloseFlag 1) with a close date inside the range given to MakeProfitMonth.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SvcAccount (OrderBillID,CurrencyType,CreditDebitType,TotalFeeAmount,FinCloseFlag,FinCloseDate) Values (" & lBillA & ",0,1,100,1,'1991-03-15')", False))
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SvcAccount (OrderBillID,CurrencyType,CreditDebitType,TotalFeeAmount,FinCloseFlag,FinCloseDate) Values (" & lBillB & ",3,1,50,1,'1991-03-15')", False))
        Dim oMonth As New AWSvcMain.SvcOrderProfitMonth
        Assert.True(oMonth.SetService(o))
        ' The last argument is appended as an extra condition on SvcAccount, which keeps other
        ' accounts closed in that month out of this run.
        Assert.True(oMonth.MakeProfitMonth(CDate("1991-03-01"), CDate("1991-03-31"), "", " And SvcAccount.OrderBillID In (" & lBillA & "," & lBillB & ")"), oMonth.ErrorMessage)
        ' Month rows are joined to their profit records through MonthProfitID and ordered by
        ' OrderBillID; A was inserted first, so with ascending keys row 0 is A and row 1 is B.
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select SvcOrderProfitMonth.OrderBillID,MonthProfitID,MonProfit,EURExchangeRate From SvcOrderProfitMonth,SvcOrderProfit Where SvcOrderProfitMonth.MonthProfitID=SvcOrderProfit.OrderProfitID And SvcOrderProfitMonth.OrderBillID In (" & lBillA & "," & lBillB & ") Order By SvcOrderProfitMonth.OrderBillID", False)
        Assert.Equal(2, dt.Rows.Count)
        Assert.NotEqual(CInt(dt.Rows(0)("MonthProfitID")), CInt(dt.Rows(1)("MonthProfitID")))
        Assert.Equal(100D, CDec(dt.Rows(0)("MonProfit")))
        ' B's profit must be its 50 euros times the EUR rate stored on its own profit record; the
        ' check that follows requires it to be positive, so the euro account is not dropped as 0.
        Assert.Equal(50D * CDec(dt.Rows(1)("EURExchangeRate")), CDec(dt.Rows(1)("MonProfit")))
        Assert.True(CDec(dt.Rows(1)("MonProfit")) > 0D)
    End Sub

    ' An order picture saved with only its order bill stores the house bill found for that order.
    <Fact>
    Public Sub OrderPictureStoresTheHouseBillFoundForItsOrder()
        Dim o = TestDB.Service()
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (WholePartType) Values (0)", False)
        Dim lHBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (OrderBillID) Values (" & lBill & ")", False)
        Assert.True(lBill > 1 And lHBill > 0)
        Dim oPic As New AWSvcMain.SvcOrderPic
        Assert.True(oPic.SetService(o))
        ' Only OrderBillID is set, never HBillID, so SaveToDB has to find the house bill inserted
        ' for this order and store its key.
        oPic.OrderBillID = lBill
        oPic.PicFileName = "提单.jpg"
        Assert.True(oPic.SaveToDB(), oPic.ErrorMessage)
        Assert.Equal(lHBill, CInt(o.DB_ExecSelectSQLTable("Select HBillID From SvcOrderPic Where OrderPicID=" & oPic.OrderPicID, False).Rows(0)(0)))
    End Sub

    ' A bill copied through CopyTMSOBLAll returns the new bill's key, not -1.
    <Fact>
    Public Sub WholeBillTMSCopyReturnsTheNewKey()
        Dim o = TestDB.Service()
        Dim oBill As New AWSvcMain.SvcOrderBill
        Assert.True(oBill.SetService(o))
        oBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        oBill.VessleName = "TMS COPY"
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        Dim oWhole As New AWSvcMain.SvcCBWholeBill
        oWhole.SetService(o)
        ' CopyTMSOBLAll returns the new bill's key; the checks require it to be positive,
        ' different from the source, and a stored row that kept the source's vessel name.
        Dim lNew As Integer = oWhole.CopyTMSOBLAll(oBill.OrderBillID)
        Assert.True(lNew > 0, oWhole.ErrorMessage)
        Assert.NotEqual(oBill.OrderBillID, lNew)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select OrderBillID From SvcOrderBill Where VessleName='TMS COPY' And OrderBillID=" & lNew, False).Rows.Count)
    End Sub

    ' A loaded row copied onto itself and then deleted without a key leaves its source row in place.
    <Fact>
    Public Sub CopiedLoadedRowsNoLongerDeleteTheirSource()
        Dim o = TestDB.Service()
        ' The N prefix makes the SQL literal Unicode, so the Chinese text is stored intact; the
        ' row belongs to no bill (CusBillID -1).
        Dim lDtl As Integer = o.DB_GetInsertID("Insert Into SvcCusDetail (CusBillID,CargoNameC) Values (-1,N'复制源')", False)
        Dim oDtl As New AWSvcMain.SvcCusDetail
        oDtl.SetService(o)
        ' Load, CopyFromDB with the same key, then Delete without a key: the unsaved copy has no
        ' row, so the source row must remain; the same sequence follows for a container row.
        Assert.True(oDtl.LoadFromDB(lDtl), oDtl.ErrorMessage)
        Assert.True(oDtl.CopyFromDB(lDtl))
        oDtl.Delete()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select CusDetailID From SvcCusDetail Where CusDetailID=" & lDtl, False).Rows.Count)

        Dim lCon As Integer = o.DB_GetInsertID("Insert Into SvcConBill (ContainerCode) Values ('CPY-22')", False)
        Dim oCon As New AWSvcMain.SvcConBill
        oCon.SetService(o)
        Assert.True(oCon.LoadFromDB(lCon), oCon.ErrorMessage)
        Assert.True(oCon.CopyFromDB(lCon))
        oCon.Delete()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select ConBillID From SvcConBill Where ConBillID=" & lCon, False).Rows.Count)
    End Sub

    ' A master bill deleted takes its own customer, quantity and voyage rows with it, not only its header.
    <Fact>
    Public Sub MasterBillDeleteRemovesItsOwnParts()
        Dim o = TestDB.Service()
        Dim lCus As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('MB-DEL')", False)
        Dim lQty As Integer = o.DB_GetInsertID("Insert Into SvcOrderQuantity (QuantityCount) Values (3)", False)
        Dim lVsl As Integer = o.DB_GetInsertID("Insert Into SvcOrderVslvoyage (VessleName) Values ('MB-DEL')", False)
        ' The master header refers to its three part rows through MstCustomerID, MasterQtyID and
        ' MasterVslvoyID; Delete by the header key must remove all four rows, as the four counts
        ' of 0 check.
        Dim lMst As Integer = o.DB_GetInsertID("Insert Into SvcMasterBill (MasterCode,MstCustomerID,MasterQtyID,MasterVslvoyID) Values ('MB-DEL'," & lCus & "," & lQty & "," & lVsl & ")", False)
        Dim oMst As New AWSvcMain.SvcMasterBill
        Assert.True(oMst.SetService(o))
        Assert.True(oMst.Delete(lMst), oMst.ErrorMessage)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select MasterBillID From SvcMasterBill Where MasterBillID=" & lMst, False).Rows.Count)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select OrderCustomerID From SvcOrderCustomer Where OrderCustomerID=" & lCus, False).Rows.Count)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select OrderQuantityID From SvcOrderQuantity Where OrderQuantityID=" & lQty, False).Rows.Count)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select OrderVslvoyageID From SvcOrderVslvoyage Where OrderVslvoyageID=" & lVsl, False).Rows.Count)
    End Sub

    ' A copy made from the loaded record (CopyFromDB without reload) and then deleted without a key leaves its source.
    <Fact>
    Public Sub LoadedRecordCopiedThenDeletedLeavesItsSource()
        Dim o = TestDB.Service()
        Dim lAcd As Integer = o.DB_GetInsertID("Insert Into SvcOrderAccident (OrderBillID,AcdType) Values (-1,1)", False)
        Dim oAcd As New AWSvcMain.SvcOrderAccident
        oAcd.SetService(o)
        Assert.True(oAcd.LoadFromDB(lAcd), oAcd.ErrorMessage)
        ' Same load, argument-free CopyFromDB and keyless Delete on an accident row, then on an
        ' invoice fee line and on the invoice that owns it; each source row must survive.
        Assert.True(oAcd.CopyFromDB())
        oAcd.Delete()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select AccidentID From SvcOrderAccident Where AccidentID=" & lAcd, False).Rows.Count)

        Dim lInvo As Integer = o.DB_GetInsertID("Insert Into SvcInvoice (InvoiceCode,CreditDebitType) Values ('CPY-INV',1)", False)
        Dim lFee As Integer = o.DB_GetInsertID("Insert Into SvcInvoiceFee (InvoiceID,CreditDebitType,FeeAmount,FeeTypeNo) Values (" & lInvo & ",1,100,'OF')", False)
        Dim oFee As New AWSvcMain.SvcInvoiceFee
        oFee.SetService(o)
        Assert.True(oFee.LoadFromDB(lFee), oFee.ErrorMessage)
        Assert.True(oFee.CopyFromDB())
        oFee.Delete()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select InvoiceFeeID From SvcInvoiceFee Where InvoiceFeeID=" & lFee, False).Rows.Count)

        ' The invoice is tested last, while its fee line from above is still stored, so its own
        ' keyless delete after a copy must also leave the invoice row.
        Dim oInvo As New AWSvcMain.SvcInvoice
        oInvo.SetService(o)
        Assert.True(oInvo.LoadFromDB(lInvo), oInvo.ErrorMessage)
        Assert.True(oInvo.CopyFromDB())
        oInvo.Delete()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select InvoiceID From SvcInvoice Where InvoiceID=" & lInvo, False).Rows.Count)
    End Sub

    ' Invoice fee lines combined by type report success; combining an invoice with no lines into one is no error.
    <Fact>
    Public Sub InvoiceFeesCombineReportsSuccess()
        Dim o = TestDB.Service()
        Dim lInvo As Integer = o.DB_GetInsertID("Insert Into SvcInvoice (InvoiceCode,CreditDebitType) Values ('CMB-INV',1)", False)
        ' Two lines of type OF on the same invoice, 100 and 40, each with Unit 1 and a UnitPrice
        ' equal to its amount.
        For Each lAmount As Integer In {100, 40}
            o.DB_GetInsertID("Insert Into SvcInvoiceFee (InvoiceID,CreditDebitType,FeeAmount,Unit,UnitPrice,FeeTypeNo) Values (" & lInvo & ",1," & lAmount & ",1," & lAmount & ",'OF')", False)
        Next
        Dim oInvo As New AWSvcMain.SvcInvoice
        oInvo.SetService(o)
        Assert.True(oInvo.LoadFromDB(lInvo), oInvo.ErrorMessage)
        ' After CombineFee(1) the invoice must have a single line whose FeeAmount is 100 + 40 =
        ' 140.
        Assert.True(oInvo.CombineFee(1), oInvo.ErrorMessage)
        Dim dt As Data.DataTable = o.DB_ExecSelectSQLTable("Select FeeAmount From SvcInvoiceFee Where InvoiceID=" & lInvo, False)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(140D, CDec(dt.Rows(0)("FeeAmount")))

        Dim lEmpty As Integer = o.DB_GetInsertID("Insert Into SvcInvoice (InvoiceCode,CreditDebitType) Values ('CMB-NONE',1)", False)
        Dim oEmpty As New AWSvcMain.SvcInvoice
        oEmpty.SetService(o)
        Assert.True(oEmpty.LoadFromDB(lEmpty), oEmpty.ErrorMessage)
        ' An invoice with no lines must still get True from CombineFee, with no error.
        Assert.True(oEmpty.CombineFee(2), oEmpty.ErrorMessage)
    End Sub

    ' Deleting a price copy before it is saved, or a price whose fee group code is blank or shared, leaves the other prices and their fee rows.
    <Fact>
    Public Sub PriceDeleteLeavesOtherPricesAndTheirFees()
        Dim o = TestDB.Service()
        Dim strFee As String = "PD" & (Environment.TickCount Mod 100000000).ToString
        ' Two fee rows share FeeTypeNo strFee: one in group strFee, one in the blank group; the
        ' final count of 2 requires both to survive every delete below.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into TsInputFee (FeeTypeNo,FeeGroupNo,UnitPrice,Discount) Values ('" & strFee & "','" & strFee & "',10,0)"))
        Assert.True(o.DB_ExecUpdateSQL("Insert Into TsInputFee (FeeTypeNo,FeeGroupNo,UnitPrice,Discount) Values ('" & strFee & "','',10,0)"))
        Dim oSrc As New AWSvcMain.PriceMain
        Assert.True(oSrc.SetService(o))
        oSrc.LinerNo = "L1"
        oSrc.FeeGrpCode = strFee
        Assert.True(oSrc.SaveToDB(), oSrc.ErrorMessage)
        Dim oCopy As New AWSvcMain.PriceMain
        oCopy.SetService(o)
        Assert.True(oCopy.LoadFromDB(oSrc.PriceID), oCopy.ErrorMessage)
        ' The copy is loaded from the source and copied from it but not yet saved, so this Delete
        ' has no row of its own to remove; its result is not checked.
        Assert.True(oCopy.CopyFromDB())
        oCopy.Delete()
        ' Saved, the copy becomes a second price carrying the same fee group code; deleting it
        ' must keep the group's fee row, which the source still uses.
        Assert.True(oCopy.SaveToDB(), oCopy.ErrorMessage)
        Assert.True(oCopy.Delete(), oCopy.ErrorMessage)
        Dim oBlank As New AWSvcMain.PriceMain
        oBlank.SetService(o)
        ' oBlank is saved with no fee group code, so deleting it must leave the blank-group fee
        ' row alone.
        Assert.True(oBlank.SaveToDB(), oBlank.ErrorMessage)
        Assert.True(oBlank.Delete(), oBlank.ErrorMessage)

        Dim oLoad As New AWSvcMain.PriceMain
        oLoad.SetService(o)
        ' The source must still load after all three deletes, so none of them reached its own row.
        Assert.True(oLoad.LoadFromDB(oSrc.PriceID), oLoad.ErrorMessage)
        Assert.Equal(2, o.DB_ExecSelectSQLTable("Select FeeTypeNo From TsInputFee Where FeeTypeNo='" & strFee & "'", False).Rows.Count)
    End Sub

    ' A delivery port moved to another price drops out of the first price's port list.
    <Fact>
    Public Sub PricePortMovedToAnotherPriceLeavesTheFirstPortList()
        Dim o = TestDB.Service()
        Dim oA As New AWSvcMain.PriceMain, oB As New AWSvcMain.PriceMain
        ' Two empty prices are saved so the port can be moved from A to B.
        oA.SetService(o) : oB.SetService(o)
        Assert.True(oA.SaveToDB(), oA.ErrorMessage)
        Assert.True(oB.SaveToDB(), oB.ErrorMessage)
        Dim oPort As New AWSvcMain.PricePort
        Assert.True(oPort.SetService(o))
        oPort.PriceID = oA.PriceID
        oPort.DeliveryPortNo = "USLAX"
        Assert.True(oPort.SaveToDB(), oPort.ErrorMessage)
        Dim oMove As New AWSvcMain.PricePort
        oMove.SetService(o)
        ' The port is moved through a fresh object loaded by its key; only PriceID changes before
        ' the save.
        Assert.True(oMove.LoadFromDB(oPort.PriPortID), oMove.ErrorMessage)
        oMove.PriceID = oB.PriceID
        Assert.True(oMove.SaveToDB(), oMove.ErrorMessage)

        Dim oLoad As New AWSvcMain.PriceMain
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oB.PriceID), oLoad.ErrorMessage)
        ' Trim drops spaces around the list; B's list must hold just USLAX, and after A is loaded
        ' into the same object, A's list must be empty, which also requires the second load to
        ' replace the first one's AllPortNos.
        Assert.Equal("USLAX", Trim(oLoad.AllPortNos))
        Assert.True(oLoad.LoadFromDB(oA.PriceID), oLoad.ErrorMessage)
        Assert.Equal("", Trim(oLoad.AllPortNos))

    End Sub

    ' Writing off the whole open amount of a negative bill, given as a positive amount, brings the written-off amount to the total.
    <Fact>
    Public Sub AccountWriteOffOfNegativeBillKeepsItsSign()
        Dim o = TestDB.Service()
        ' The bill total is -500 with nothing yet written off and OverFlag 0.
        Dim lAcc As Integer = o.DB_GetInsertID("Insert Into SvcAccount (OrderBillID,TotalFeeAmount,OverFeeAmount,OverFlag,CurrencyType) Values (-1,-500,0,0,0)", False)
        Assert.True(lAcc > 0)
        Dim oAcc As New AWSvcMain.SvcAccount
        oAcc.SetService(o)
        ' ClearData comes before the amount is set, so OverFeeAmount is the only value the object
        ' carries into OverAccount.
        oAcc.ClearData()
        oAcc.OverFeeAmount = 500D
        ' Traced: the total is -500 and 500 is given, so the stored OverFeeAmount must be -500,
        ' the amount taking the bill's sign and equalling the total.
        Assert.True(oAcc.OverAccount(2, lAcc, 3), oAcc.ErrorMessage)
        Assert.Equal(-500D, CDec(o.DB_ExecSelectSQLTable("Select OverFeeAmount From SvcAccount Where AccountID=" & lAcc, False).Rows(0)(0)))
    End Sub

    ' Reversing a bill saves a new bill carrying its fees with the amounts negated.
    <Fact>
    Public Sub AccountReversalSavesTheReversingBill()
        Dim o = TestDB.Service()
        ' Mod binds tighter than +, so this is 900000 + (TickCount Mod 90000).
        Dim lOBL As Integer = 900000 + Environment.TickCount Mod 90000
        Dim lAcc As Integer = o.DB_GetInsertID("Insert Into SvcAccount (OrderBillID,TotalFeeAmount,OverFeeAmount,CurrencyType) Values (" & lOBL & ",100,0,0)", False)
        Assert.True(lAcc > 0)
        ' One fee of 100 (UnitPrice 100 × Unit 1) sits on the source account.
        Assert.True(o.DB_GetInsertID("Insert Into SvcOrderFee (AccountID,OrderBillID,FeeTypeNo,FeeAmount,UnitPrice,Unit) Values (" & lAcc & "," & lOBL & ",'OF',100,100,1)", False) > 0)
        Dim oAcc As New AWSvcMain.SvcAccount
        oAcc.SetService(o)
        oAcc.ClearData()
        ' After OverAccount(1, lAcc, 6), oAcc must hold a new positive AccountID different from
        ' the source, and that account's fee must be the source's 100 negated to -100.
        Assert.True(oAcc.OverAccount(1, lAcc, 6), oAcc.ErrorMessage)
        Assert.True(oAcc.AccountID > 0 And oAcc.AccountID <> lAcc)
        Assert.Equal(-100D, CDec(o.DB_ExecSelectSQLTable("Select FeeAmount From SvcOrderFee Where AccountID=" & oAcc.AccountID, False).Rows(0)(0)))
    End Sub

    ' Rebuilding an edited invoice's fee lines from its accounts keeps one link row per account.
    <Fact>
    Public Sub InvoiceRebuildFromAccountsKeepsOneLinkPerAccount()
        Dim o = TestDB.Service()
        Dim lInvo As Integer = o.DB_GetInsertID("Insert Into SvcInvoice (AccountCode,CurrencyType) Values ('IV" & Environment.TickCount & "',0)", False)
        Assert.True(lInvo > 0)
        Dim lAcc As Integer = o.DB_GetInsertID("Insert Into SvcAccount (OrderBillID,TotalFeeAmount,InvoID,CurrencyType) Values (-1,0," & lInvo & ",0)", False)
        ' Exactly one link row ties the invoice to its account before the rebuild.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SvcInvoAcc (InvoiceID,AccountID) Values (" & lInvo & "," & lAcc & ")"))
        Dim oCB As New AWSvcMain.SvcCBInvoice
        Assert.True(oCB.SetService(o))
        Assert.True(oCB.LoadFromDB(lInvo), oCB.ErrorMessage)
        ' The invoice is edited before ReMakeAccFee; afterwards the invoice must still have
        ' exactly one link row, so the rebuild does not add a second for the same account.
        oCB.Obj_Invoice.ObjectName = "上海测试物流"
        Assert.True(oCB.ReMakeAccFee(), oCB.ErrorMessage)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select AccountID From SvcInvoAcc Where InvoiceID=" & lInvo, False).Rows.Count)
    End Sub

    ' A quantity whose package name was cleared to Nothing still saves.
    <Fact>
    Public Sub OrderQuantityWithClearedPackageSaves()
        Dim o = TestDB.Service()
        Dim oQty As New AWSvcMain.SvcOrderQuantity
        Assert.True(oQty.SetService(o))
        oQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_ToBeInsert
        oQty.QuantityCount = 12
        ' Assigning a value and then Nothing leaves the package explicitly Nothing rather than
        ' never set; SaveToDB must still succeed and assign a positive key.
        oQty.Package = "CTNS"
        oQty.Package = Nothing
        Assert.True(oQty.SaveToDB(-1, 0, 0), oQty.ErrorMessage)
        Assert.True(oQty.OrderQuantityID > 0)
    End Sub

    ' An EDI import object that saved its data and then loads and saves another import leaves that import's data as it was.
    <Fact>
    Public Sub EDIImportDataIsNotWrittenOverAnotherImport()
        Dim o = TestDB.Service()
        Dim oOther As New AWSvcMain.SysEDIImport
        Assert.True(oOther.SetService(o))
        oOther.EDINote = "B"
        oOther.EDIData = "BBB"
        Assert.True(oOther.SaveToDB(), oOther.ErrorMessage)

        Dim oImp As New AWSvcMain.SysEDIImport
        oImp.SetService(o)
        oImp.EDINote = "A"
        oImp.EDIData = "AAA"
        ' oImp saves its own import first, so it holds the AAA data in memory before it loads the
        ' other import.
        Assert.True(oImp.SaveToDB(), oImp.ErrorMessage)
        Assert.True(oImp.LoadFromDB(oOther.EDIImportID), oImp.ErrorMessage)
        oImp.EDINote = "B2"
        ' Only the note changes; had the object kept AAA from its own save, this save would have
        ' written it onto the other import, and the stored BBB shows it did not.
        Assert.True(oImp.SaveToDB(), oImp.ErrorMessage)
        Assert.Equal("BBB", CStr(o.DB_ExecSelectSQLTable("Select EDIData From SysEDIImport Where EDIImportID=" & oOther.EDIImportID, False).Rows(0)(0)))
    End Sub

    ' A dangerous-goods entry loaded by its index and deleted without a key is the row removed.
    <Fact>
    Public Sub ImdgDeleteWithoutKeyRemovesTheLoadedRow()
        Dim o = TestDB.Service()
        Dim strIdx As String = "IX" & Environment.TickCount
        Assert.True(o.DB_ExecUpdateSQL("Insert Into TsIMDG (UNIndex,UnNo,ProperShpName) Values ('" & strIdx & "','1203','GASOLINE')"))
        Dim oImdg As New AWSvcMain.TsIMDG
        Assert.True(oImdg.SetService(o))
        ' The entry is found by its text index, so the keyless Delete that follows must act on
        ' that loaded index; no row with it may remain.
        Assert.True(oImdg.LoadFromDB(strIdx), oImdg.ErrorMessage)
        Assert.True(oImdg.Delete(), oImdg.ErrorMessage)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select UNIndex From TsIMDG Where UNIndex='" & strIdx & "'", False).Rows.Count)
    End Sub

    ' A fee added to a truck bill keeps its unit in PerType and its pay type in FeePayType.
    <Fact>
    Public Sub FeeAddedToTruckBillKeepsUnitAndPayType()
        Dim o = TestDB.Service()
        Dim lTruck As Integer = o.DB_GetInsertID("Insert Into SvcTruckBill (OrderBillID) Values (-1)", False)
        Assert.True(lTruck > 0)
        Dim oMake As New AWSvcMain.FunMakeFee
        Assert.True(oMake.SetService(o))
        Dim oFee As New AWSvcMain.FunFeeItem
        oFee.FeeObjectNo = "C1"
        oFee.FeeTypeNo = "OF"
        oFee.FeeAmount = 100D
        ' UnitType1 and FeePayType get different values, 2 and 1, so a swap between the PerType
        ' and FeePayType columns would fail one of the checks.
        oFee.UnitType1 = 2
        oFee.FeePayType = 1
        oFee.Selected = True
        oMake.PriceFeeItems.Add(oFee)
        ' The single selected item is added under the truck bill's key, and its row is then looked
        ' up in SvcHBLFee with that key in HBillID.
        Assert.True(oMake.AddToDest(CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType07TruckBill, lTruck), oMake.ErrorMessage)
        Dim oRow = o.DB_ExecSelectSQLTable("Select PerType,FeePayType From SvcHBLFee Where HBillID=" & lTruck, False).Rows(0)
        Assert.Equal(2, CInt(oRow(0)))
        Assert.Equal(1, CInt(oRow(1)))
    End Sub

    ' The U8 export writes the book column for every department, so a voucher of another department has as many columns as one of SHA.
    <Fact>
    Public Sub U8ExportWritesTheBookColumnForEveryDepartment()
        Dim o = TestDB.Service()
        ' MakeEDIU8 exports no voucher of ID 1, so that one is taken first.
        o.DB_GetInsertID("Insert Into FinVoucher (VoucherDate) Values ('2024-03-05')", False)
        ' Two vouchers on the same date in departments SHA and BJS, each with one fee line in
        ' currency 0.
        Dim lSHA As Integer = o.DB_GetInsertID("Insert Into FinVoucher (VoucherDate,DepartmentNo) Values ('2024-03-05','SHA')", False)
        Dim lBJS As Integer = o.DB_GetInsertID("Insert Into FinVoucher (VoucherDate,DepartmentNo) Values ('2024-03-05','BJS')", False)
        Assert.True(o.DB_ExecUpdateSQL("Insert Into FinVoucherFee (VoucherID,FeeNote,CurrencyType) Values (" & lSHA & ",'OF',0)"))
        Assert.True(o.DB_ExecUpdateSQL("Insert Into FinVoucherFee (VoucherID,FeeNote,CurrencyType) Values (" & lBJS & ",'OF',0)"))
        Dim oVou As New AWSvcMain.FinVoucher
        oVou.SetService(o)
        ' The export is split on CRLF with empty entries dropped, giving one row more than the two
        ' fee lines, three in all.
        Dim aRows() As String = oVou.MakeEDIU8(lSHA & "," & lBJS).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(3, aRows.Length)
        ' The data rows of the SHA and BJS vouchers must split into the same number of
        ' comma-separated pieces, so the other department's row has no column missing.
        Assert.Equal(aRows(1).Split(","c).Length, aRows(2).Split(","c).Length)
    End Sub

    ' Fees loaded from a fee group for three units carry the amount of three units.
    <Fact>
    Public Sub FeeGroupLoadedForUnitsCarriesTheirAmount()
        Dim o = TestDB.Service()
        Dim strGroup As String = "FS-T" & Environment.TickCount
        Assert.True(o.DB_ExecUpdateSQL("Insert Into TsInputFee (FeeTypeNo,FeeGroupNo,UnitPrice,Discount) Values ('OF','" & strGroup & "',10,0)"))
        Dim oFees As New AWSvcMain.FunFeeItems
        ' LoadFrmFeeGrp fills oFees from the group for 3 units; the one line's amount is UnitPrice
        ' 10 × 3 = 30 with Discount 0.
        Assert.True(AWSvcMain.modFeeSea.LoadFrmFeeGrp(o, strGroup, oFees, 3))
        Assert.Equal(1, oFees.Count)
        Assert.Equal(30D, oFees(0).FeeAmount)
    End Sub

    ' A write-off line moved to another voucher leaves the first voucher's bank fee total without it.
    <Fact>
    Public Sub AccOverLogMovedToAnotherVoucherUpdatesBothTotals()
        Dim o = TestDB.Service()
        Dim lVouA As Integer = o.DB_GetInsertID("Insert Into FinVoucher (VoucherCode,VCdtDbtType) Values ('OA" & Environment.TickCount & "',0)", False)
        Dim lVouB As Integer = o.DB_GetInsertID("Insert Into FinVoucher (VoucherCode,VCdtDbtType) Values ('OB" & Environment.TickCount & "',0)", False)
        Assert.True(lVouA > 0 And lVouB > 0)
        Dim oLog As New AWSvcMain.SysAccOverLog
        oLog.SetService(o)
        oLog.VoucherID = lVouA
        oLog.FinAmount = 80D
        ' Saving an 80 write-off line on voucher A brings A's VBankFeeAmount to 80.
        Assert.True(oLog.SaveToDB(), oLog.ErrorMessage)
        Assert.Equal(80D, CDec(o.DB_ExecSelectSQLTable("Select VBankFeeAmount From FinVoucher Where VoucherID=" & lVouA, False).Rows(0)(0)))

        Dim oMove As New AWSvcMain.SysAccOverLog
        oMove.SetService(o)
        Assert.True(oMove.LoadFromDB(oLog.AccOverLogID), oMove.ErrorMessage)
        ' Only VoucherID changes on the reloaded line, so its save must move the 80 to B and leave
        ' A at 0, read through SB_MyVal because CDec throws on DBNull.
        oMove.VoucherID = lVouB
        Assert.True(oMove.SaveToDB(), oMove.ErrorMessage)
        Assert.Equal(80D, CDec(o.DB_ExecSelectSQLTable("Select VBankFeeAmount From FinVoucher Where VoucherID=" & lVouB, False).Rows(0)(0)))
        Assert.Equal(0D, CDec(o.SB_MyVal(o.DB_ExecSelectSQLTable("Select VBankFeeAmount From FinVoucher Where VoucherID=" & lVouA, False).Rows(0)(0))))
    End Sub

    ' An attachment copied from a stored one and saved carries the file contents too.
    <Fact>
    Public Sub FileAttachmentCopyKeepsItsContents()
        Dim o = TestDB.Service()
        Dim oAtt As New AWSvcMain.TsObjFileAtt
        Assert.True(oAtt.SetService(o))
        oAtt.ObjectNo = "OBJ-COPY"
        oAtt.FileName = "a.bin"
        oAtt.FileData = New Byte() {1, 2, 3, 4}
        Assert.True(oAtt.SaveToDB(), oAtt.ErrorMessage)
        Dim oCopy As New AWSvcMain.TsObjFileAtt
        oCopy.SetService(o)
        ' The copy is made from the stored attachment by its key and saved as a new row; a third
        ' object then loads that row, so the bytes checked are those stored for the copy.
        Assert.True(oCopy.CopyFromDB(oAtt.ObjFileAttID))
        Assert.True(oCopy.SaveToDB(), oCopy.ErrorMessage)
        Dim oLoad As New AWSvcMain.TsObjFileAtt
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oCopy.ObjFileAttID), oLoad.ErrorMessage)
        ' TryCast gives Nothing when FileData holds no byte array, which fails the comparison
        ' instead of throwing.
        Assert.Equal(New Byte() {1, 2, 3, 4}, TryCast(oLoad.FileData, Byte()))
    End Sub

    ' Deleting a copy of an automatic fee rule keeps the charges its source still uses.
    <Fact>
    Public Sub AutoFeeCopyDeletedKeepsTheSourceCharges()
        Dim o = TestDB.Service()
        Dim oRule As New AWSvcMain.TsAutoFee
        Assert.True(oRule.SetService(o))
        oRule.LoadingPortNo = "CNSHA"
        ' The rule is saved without a FeeGroupNo from the test; the charge inserted next uses the
        ' group number the save left on the object.
        Assert.True(oRule.SaveToDB(), oRule.ErrorMessage)
        Assert.True(o.DB_ExecUpdateSQL("Insert Into TsInputFee (FeeTypeNo,FeeGroupNo) Values ('OF','" & oRule.FeeGroupNo & "')"))
        Dim oCopy As New AWSvcMain.TsAutoFee
        oCopy.SetService(o)
        ' The copy is saved as its own rule and then deleted; the group must still hold its one
        ' charge afterwards, since the source rule still uses it.
        Assert.True(oCopy.CopyFromDB(oRule.AutoFeeID))
        Assert.True(oCopy.SaveToDB(), oCopy.ErrorMessage)
        Assert.True(oCopy.Delete(), oCopy.ErrorMessage)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select InputFeeID From TsInputFee Where FeeGroupNo='" & oRule.FeeGroupNo & "'", False).Rows.Count)
    End Sub

    ' A schedule whose port list was set to Nothing still saves, taking the delivery port as its list.
    <Fact>
    Public Sub ScheduleWithPortListSetToNothingSaves()
        Dim o = TestDB.Service()
        Dim oVsl As New AWSvcMain.VslSchedule
        Assert.True(oVsl.SetService(o))
        oVsl.DeliveryPortNo = "CNSHA"
        oVsl.AllDelPortNos = "USLAX"
        ' The list is set and then cleared to Nothing; the save must succeed and the reloaded list
        ' must be the delivery port CNSHA, not the earlier USLAX.
        oVsl.AllDelPortNos = Nothing
        Assert.True(oVsl.SaveToDB(), oVsl.ErrorMessage)
        Dim oLoad As New AWSvcMain.VslSchedule
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oVsl.ScheduleIndex), oLoad.ErrorMessage)
        Assert.Equal("CNSHA", oLoad.AllDelPortNos)
    End Sub

    ' A comma in a fee note stays in its column of the U8 export.
    <Fact>
    Public Sub U8ExportKeepsACommaInAFeeNoteInItsColumn()
        Dim o = TestDB.Service()
        ' MakeEDIU8 exports no voucher of ID 1, so that one is taken first.
        o.DB_GetInsertID("Insert Into FinVoucher (VoucherDate) Values ('2024-03-05')", False)
        Dim lVou As Integer = o.DB_GetInsertID("Insert Into FinVoucher (VoucherDate,DepartmentNo) Values ('2024-03-05','SHA')", False)
        Assert.True(o.DB_ExecUpdateSQL("Insert Into FinVoucherFee (VoucherID,FeeNote,CurrencyType) Values (" & lVou & ",'OF',0)"))
        ' The second fee note contains a comma; the export must still give one row more than the
        ' two lines.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into FinVoucherFee (VoucherID,FeeNote,CurrencyType) Values (" & lVou & ",'OF,THC',0)"))
        Dim oVou As New AWSvcMain.FinVoucher
        oVou.SetService(o)
        Dim aRows() As String = oVou.MakeEDIU8(CStr(lVou)).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(3, aRows.Length)
        ' This Split ignores any quoting, so the counts match only if the second line carries no
        ' more commas than the first, however the export keeps the note's comma out of it.
        Assert.Equal(aRows(1).Split(","c).Length, aRows(2).Split(","c).Length)
    End Sub
End Class
