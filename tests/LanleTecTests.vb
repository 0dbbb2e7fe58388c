' Runs round-trip tests of the business entities, each against a fresh TestDB service. A test
' saves objects, reads them back through a second instance or a direct SQL query, and checks one
' outcome. Several tests cover concurrent edits, where two instances load one row and saving an
' unchanged copy must leave the other's change in place. Others cover copies, deletes, voucher
' totals, monthly and period closes, reconciliation and invoice merging. Entity methods report
' success as a Boolean and put the reason in ErrorMessage, which the asserts show as their
' message.
Imports Xunit

' Entities of 009 (LanleTec) and the voucher of 014 (Fennoza.AWFinMain) against the SQL Server stand-in.
Public Class LanleTecTests
    <Fact>
    Public Sub EntitiesSaveAndLoadThroughTheirOwnMethods()
        Dim o = TestDB.Service()
        Dim oAcc As New LanleTec.SvcInvoAcc
        oAcc.SetService(o)
        ' Arbitrary IDs; the point is only that InvoiceID comes back unchanged from the database.
        oAcc.AccountID = 7101 : oAcc.InvoiceID = 7102
        Assert.True(oAcc.SaveToDB(), oAcc.ErrorMessage)
        Dim oAccRead As New LanleTec.SvcInvoAcc
        oAccRead.SetService(o)
        ' A second instance loads by the ID the first save assigned, so the check goes through the
        ' database rather than the first object's memory.
        Assert.True(oAccRead.LoadFromDB(oAcc.InvoAccID))
        Assert.Equal(7102, oAccRead.InvoiceID)

        Dim oName As New LanleTec.SvcOrderCargoName
        oName.SetService(o)
        oName.CargoName = "SPARE PARTS" : oName.Mark = "N/M"
        Assert.True(oName.SaveToDB(), oName.ErrorMessage)
        Dim oNameRead As New LanleTec.SvcOrderCargoName
        oNameRead.SetService(o)
        Assert.True(oNameRead.LoadFromDB(oName.OrderCargoNameID))
        Assert.Equal("SPARE PARTS", oNameRead.CargoName)
        Assert.Equal("N/M", oNameRead.Mark)
    End Sub

    <Fact>
    Public Sub VoucherTotalsComeFromItsFeeLines()
        Dim o = TestDB.Service()
        Dim oVou As New Fennoza.AWFinMain.FinVoucher
        oVou.SetService(o)
        oVou.VoucherDate = Now : oVou.VoucherCode = "VOU-T7"
        Assert.True(oVou.SaveToDB())
        ' Two balanced pairs of lines: 120.5 + 80 = 200.5 on the debit side and the same on the
        ' credit side.
        For Each dAmount As Decimal In {120.5D, 80D}
            Dim oDebit As New LanleTec.FinVoucherFee, oCredit As New LanleTec.FinVoucherFee
            oDebit.SetService(o) : oCredit.SetService(o)
            oDebit.VoucherID = oVou.VoucherID : oDebit.FinFeeTypeNo = "1122" : oDebit.VouDebitFee = dAmount
            oCredit.VoucherID = oVou.VoucherID : oCredit.FinFeeTypeNo = "6001" : oCredit.VouCreditFee = dAmount
            ' And, unlike AndAlso, evaluates both saves even if the first returns False.
            Assert.True(oDebit.SaveToDB() And oCredit.SaveToDB())
        Next
        ' Totals are recomputed from the fee lines saved above; after a reload, both totals are
        ' expected to be 200.5.
        Assert.True(oVou.SetVoucherCreditDebitAmount(oVou.VoucherID), oVou.ErrorMessage)
        Dim oRead As New Fennoza.AWFinMain.FinVoucher
        oRead.SetService(o)
        Assert.True(oRead.LoadFromDB(oVou.VoucherID))
        Assert.Equal(200.5D, oRead.VPayMakeAmount)
        Assert.Equal(200.5D, oRead.VPayMakeCreditAmount)
    End Sub

    <Fact>
    Public Sub ConBillCopiedAfterASaveNoLongerDeletesItsSource()
        Dim o = TestDB.Service()
        Dim oCon As New LanleTec.SvcConBill
        oCon.SetService(o)
        oCon.ContainerCode = "CPY-T1"
        Assert.True(oCon.SaveToDB(), oCon.ErrorMessage)
        ' The saved ID is kept so the source row can be counted after the copy is deleted.
        Dim lSource As Integer = oCon.ConBillID
        ' Delete right after CopyFromDB must leave the source row in the table, one row with the
        ' kept ID.
        Assert.True(oCon.CopyFromDB())
        oCon.Delete()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select ConBillID From SvcConBill Where ConBillID=" & lSource).Rows.Count)
    End Sub

    <Fact>
    Public Sub OrderBillSavedUnchangedAfterALoadKeepsAnotherUsersChange()
        Dim o = TestDB.Service()
        Dim oNew As New LanleTec.SvcOrderBill, oA As New LanleTec.SvcOrderBill, oB As New LanleTec.SvcOrderBill
        oNew.SetService(o) : oA.SetService(o) : oB.SetService(o)
        oNew.DRCode = "OBL-T1"
        Assert.True(oNew.SaveToDB(), oNew.ErrorMessage)
        ' Both instances load the same bill. oB saves a new DRCode, then oA saves with no changes.
        ' Because the left operand of And runs first, the order is B then A. The reload expects
        ' oB's value, so oA must not write its stale fields back.
        Assert.True(oA.LoadFromDB(oNew.OrderBillID) And oB.LoadFromDB(oNew.OrderBillID))
        oB.DRCode = "OBL-T2"
        Assert.True(oB.SaveToDB() And oA.SaveToDB())
        Assert.True(oNew.LoadFromDB())
        Assert.Equal("OBL-T2", oNew.DRCode)
    End Sub

    <Fact>
    Public Sub OrderBillWritesANewOMSLSOrderIDOfASavedBill()
        Dim o = TestDB.Service()
        Dim oBill As New LanleTec.SvcOrderBill, oRead As New LanleTec.SvcOrderBill
        oBill.SetService(o) : oRead.SetService(o)
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        ' The field is set after the first save, so the second save updates an existing row and
        ' must include OMSLSOrderID.
        oBill.OMSLSOrderID = 77
        Assert.True(oBill.SaveToDB())
        Assert.True(oRead.LoadFromDB(oBill.OrderBillID))
        Assert.Equal(77, oRead.OMSLSOrderID)
    End Sub

    <Fact>
    Public Sub CustomerDeletingAnotherRowKeepsItsOwnEdit()
        Dim o = TestDB.Service()
        Dim oOwn As New LanleTec.SvcOrderCustomer, oOther As New LanleTec.SvcOrderCustomer
        oOwn.SetService(o) : oOther.SetService(o)
        oOwn.CustomerNo = "DEL-A" : oOther.CustomerNo = "DEL-B"
        Assert.True(oOwn.SaveToDB() And oOther.SaveToDB())
        Dim lOwn As Integer = oOwn.OrderCustomerID
        oOwn.CustomerNo = "DEL-A2"
        ' Deleting a different row through oOwn must not disturb oOwn's pending edit: the
        ' following save still writes DEL-A2 to oOwn's own row, checked by its ID.
        Assert.True(oOwn.Delete(oOther.OrderCustomerID), oOwn.ErrorMessage)
        Assert.True(oOwn.SaveToDB(), oOwn.ErrorMessage)
        Assert.Equal("DEL-A2", o.DB_ExecSelectSQLTable("Select CustomerNo From SvcOrderCustomer Where OrderCustomerID=" & lOwn).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub NewFeeWithoutTaxIsStoredWithZeroTax()
        Dim o = TestDB.Service()
        Dim oFee As New LanleTec.SvcOrderFee
        oFee.SetService(o)
        ' TaxAmount is never set, and the reloaded fee must report 0 for it.
        oFee.FeeTypeNo = "F1" : oFee.FeeAmount = 100D
        Assert.True(oFee.SaveToDB(), oFee.ErrorMessage)
        Dim oRead As New LanleTec.SvcOrderFee
        oRead.SetService(o)
        Assert.True(oRead.LoadFromDB(oFee.OrderFeeID))
        Assert.Equal(0D, oRead.TaxAmount)
    End Sub

    <Fact>
    Public Sub LoadedProfitIsSavedIntoItsOwnRow()
        Dim o = TestDB.Service()
        Dim oProfit As New LanleTec.SvcOrderProfit
        oProfit.SetService(o)
        oProfit.IncomeRMB = 500D
        Assert.True(oProfit.SaveToDB(), oProfit.ErrorMessage)
        Dim oEdit As New LanleTec.SvcOrderProfit
        oEdit.SetService(o)
        ' oEdit loads the row that oProfit created and saves a change. The ID must stay the same,
        ' meaning an update rather than a second insert, and oProfit sees CostRMB 300 after
        ' reloading.
        Assert.True(oEdit.LoadFromDB(oProfit.OrderProfitID))
        oEdit.CostRMB = 300D
        Assert.True(oEdit.SaveToDB(), oEdit.ErrorMessage)
        Assert.Equal(oProfit.OrderProfitID, oEdit.OrderProfitID)
        Assert.True(oProfit.LoadFromDB())
        Assert.Equal(300D, oProfit.CostRMB)
    End Sub

    <Fact>
    Public Sub SaveRightAfterLoadKeepsAnotherUsersChange()
        Dim o = TestDB.Service()
        ' The row is inserted with raw SQL, so the entity only ever loads it.
        Dim lID As Integer = o.DB_GetInsertID("Insert Into SvcOrderQuantity (PackageNo) Values ('PK1')", False)
        Dim oQty As New LanleTec.SvcOrderQuantity
        oQty.SetService(o)
        Assert.True(oQty.LoadFromDB(lID))
        ' A direct update after the load plays the part of another user's change. Saving the
        ' untouched object must keep PK2.
        o.DB_ExecUpdateSQL("Update SvcOrderQuantity Set PackageNo='PK2' Where OrderQuantityID=" & lID, False)
        Assert.True(oQty.SaveToDB(), oQty.ErrorMessage)
        Assert.True(oQty.LoadFromDB(lID))
        Assert.Equal("PK2", oQty.PackageNo)
    End Sub

    <Fact>
    Public Sub FeeOfAnOrderBillWithoutHouseBillIsSaved()
        Dim o = TestDB.Service()
        Dim oFee As New Fennoza.AWFinMain.FinFee
        oFee.SetService(o)
        ' The fee is marked new before the save.
        oFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        ' HBillID 0 leaves the order bill without a house bill. The save must still create the
        ' fee's account, shown by Obj_Fee.AccountID above 0.
        oFee.Obj_Acc.OrderBillID = 7301 : oFee.Obj_Acc.HBillID = 0 : oFee.Obj_Fee.OrderBillID = 7301
        Assert.True(oFee.SaveToDB(), oFee.ErrorMessage)
        Assert.True(oFee.Obj_Fee.AccountID > 0)
    End Sub

    <Fact>
    Public Sub OverOccupiedBankCashLeavesOtherRecordsDetailAlone()
        Dim o = TestDB.Service()
        Dim oCash As New Fennoza.AWFinMain.FinBank, oOther As New Fennoza.AWFinMain.FinBank
        oCash.SetService(o) : oOther.SetService(o)
        oCash.BankAmount = 100 : oOther.BankAmount = 100
        Assert.True(oCash.SaveToDB() And oOther.SaveToDB())
        ' oCash gets a detail of 500 against its bank amount of 100, and ChangeOccany is expected
        ' to return False for it.
        o.DB_ExecUpdateSQL("insert into FinBankCashDtl (BankCashID,FeeAmount,MakingDate,VoucherID) values (" & oCash.BankCashID & ",500,'2026-01-01',0)")
        ' oOther's detail is dated seventy years ahead. Its amount of 50 must stay as it is after
        ' oCash's check fails.
        o.DB_ExecUpdateSQL("insert into FinBankCashDtl (BankCashID,FeeAmount,MakingDate,VoucherID) values (" & oOther.BankCashID & ",50,'" & Now.AddYears(70).ToString("yyyy-MM-dd HH:mm:ss") & "',0)")
        Assert.False(oCash.ChangeOccany(oCash.BankCashID))
        Assert.Equal(50D, CDec(o.DB_ExecSelectSQLTable("select FeeAmount from FinBankCashDtl where BankCashID=" & oOther.BankCashID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub MonthlyCloseRunTwiceKeepsOneSetOfRows()
        Dim o = TestDB.Service()
        Dim oVou As New Fennoza.AWFinMain.FinVoucher, oFee As New LanleTec.FinVoucherFee
        oVou.SetService(o) : oFee.SetService(o)
        ' VOverFlag 1 and a voucher date inside the period that is closed below.
        oVou.VoucherDate = CDate("2031-01-15") : oVou.VoucherCode = "VOU-T8" : oVou.VOverFlag = 1
        Assert.True(oVou.SaveToDB())
        oFee.VoucherID = oVou.VoucherID : oFee.FinFeeTypeNo = "1122" : oFee.VouDebitFee = 10
        Assert.True(oFee.SaveToDB())
        Dim oClose As New Fennoza.AWFinMain.FinMonthlyCloseDetail
        oClose.SetService(o)
        ' The close runs twice for the same period. The count for that year and month must stay 1,
        ' so a rerun must not add a second set of rows.
        Assert.True(oClose.FinMonthlyClosenewchange("203101"), oClose.ErrorMessage)
        Assert.True(oClose.FinMonthlyClosenewchange("203101"), oClose.ErrorMessage)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("select * from FinMonthlyCloseDetail where CloseYear='2031' and CloseMonth='01'").Rows.Count)
    End Sub

    <Fact>
    Public Sub CarBillLoadedAndSavedUnchangedKeepsAnotherUsersEdit()
        Dim o = TestDB.Service()
        Dim oCar As New LanleTec.TrkCarBill, oMine As New LanleTec.TrkCarBill, oOther As New LanleTec.TrkCarBill
        oCar.SetService(o) : oMine.SetService(o) : oOther.SetService(o)
        oCar.CarCode = "HB10001"
        Assert.True(oCar.SaveToDB(), oCar.ErrorMessage)
        ' Two instances load one car bill; oOther saves a note, then oMine saves unchanged, and
        ' the reload through oCar expects the note.
        Assert.True(oMine.LoadFromDB(oCar.TrkCarBillID) And oOther.LoadFromDB(oCar.TrkCarBillID))
        oOther.CarBillNote = "REASSIGNED"
        Assert.True(oOther.SaveToDB(), oOther.ErrorMessage)
        Assert.True(oMine.SaveToDB(), oMine.ErrorMessage)
        Assert.True(oCar.LoadFromDB())
        Assert.Equal("REASSIGNED", oCar.CarBillNote)
    End Sub

    <Fact>
    Public Sub CarBillCopyDeletedBeforeSavingLeavesItsSource()
        Dim o = TestDB.Service()
        Dim oCar As New LanleTec.TrkCarBill, oRead As New LanleTec.TrkCarBill
        oCar.SetService(o) : oRead.SetService(o)
        oCar.CarCode = "HB10002"
        Assert.True(oCar.SaveToDB(), oCar.ErrorMessage)
        Dim lSourceID As Integer = oCar.TrkCarBillID
        ' Delete right after CopyFromDB; the source must still load by its kept ID.
        Assert.True(oCar.CopyFromDB())
        oCar.Delete()
        Assert.True(oRead.LoadFromDB(lSourceID))
    End Sub

    <Fact>
    Public Sub WholeBillNewSavesItsLinkedRecords()
        Dim o = TestDB.Service()
        Dim oNew As New LanleTec.SvcCBWholeBill
        oNew.SetService(o)
        ' Linked records are filled through the whole bill's sub-objects. One SaveToDB must store
        ' them, and a load by the new order bill's ID must bring them back.
        oNew.Obj_Port.LoadingPortNo = "CNSHA" : oNew.Obj_Customer.CustomerNo = "C7301"
        Assert.True(oNew.SaveToDB(), oNew.ErrorMessage)
        Dim oRead As New LanleTec.SvcCBWholeBill
        oRead.SetService(o)
        Assert.True(oRead.LoadFromDB(oNew.Obj_OrderBill.OrderBillID))
        Assert.Equal("CNSHA", oRead.Obj_Port.LoadingPortNo)
        Assert.Equal("C7301", oRead.Obj_Customer.CustomerNo)
    End Sub

    <Fact>
    Public Sub WholeBillSaveWritesAnEditedLinkedRecord()
        Dim o = TestDB.Service()
        Dim oName As New LanleTec.SvcOrderCargoName, oBill As New LanleTec.SvcOrderBill
        oName.SetService(o) : oBill.SetService(o)
        oName.CargoName = "SPARE PARTS"
        Assert.True(oName.SaveToDB())
        ' The bill points at the saved cargo name by ID, so loading the whole bill brings that
        ' record in as Obj_CargoName.
        oBill.OrderCargoNameID = oName.OrderCargoNameID
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        Dim oWhole As New LanleTec.SvcCBWholeBill
        oWhole.SetService(o)
        Assert.True(oWhole.LoadFromDB(oBill.OrderBillID))
        oWhole.Obj_CargoName.CargoName = "MACHINE PARTS"
        ' Saving the whole bill must write the edited linked record back to its own row, which is
        ' reloaded here through oName.
        Assert.True(oWhole.SaveToDB(), oWhole.ErrorMessage)
        Assert.True(oName.LoadFromDB(oName.OrderCargoNameID))
        Assert.Equal("MACHINE PARTS", oName.CargoName)
    End Sub

    ' Period close (FMSGuanZhang): a master bill closed in the afternoon is taken by a later cutoff that day, and its accounts close by the master close date.
    <Fact>
    Public Sub PeriodCloseTakesAnAfternoonMasterCloseAndClosesItsAccounts()
        Dim o = TestDB.Service()
        ' The master bill is closed at 14:00, and the house bill is closed at 09:00 the following
        ' morning.
        Dim lHBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (DeleteFlag,MBLCloseFlag,MBLClosedate,HBLCloseFlag,HBLCloseDate) Values (0,1,'1990-03-10 14:00:00',1,'1990-03-11 09:00:00')")
        ' One open account (FinCloseFlag 0) of 100 on that bill.
        o.DB_ExecUpdateSQL("Insert Into SvcAccount (TotalFeeAmount,CurrencyType,CreditDebitType,HBillID,AccountType,ExchangeRate,InnerFeeType,FinCloseFlag) Values (100,0,1," & lHBill & ",0,1,0,0)")
        Dim oVou As New Fennoza.AWFinMain.FinVoucher
        oVou.SetService(o)
        ' The cutoff is at 15:00 on the master close day, one hour after the master close and
        ' before the house close.
        Assert.True(oVou.MakeGuanZhang(CDate("1990-03-10 15:00:00"), "199003"), oVou.ErrorMessage)
        ' Taking the bill writes exactly one profit-month row for it, and its account's
        ' FinCloseFlag turns to 1.
        Assert.Equal(1, o.DB_ExecSelectSQLTable("select * from SvcOrderProfitMonth where HBillID=" & lHBill).Rows.Count)
        Assert.Equal(1, CInt(o.DB_ExecSelectSQLTable("select FinCloseFlag from SvcAccount where HBillID=" & lHBill).Rows(0)(0)))
    End Sub

    ' Finishing a reconciliation statement (type 0), as TMSChkAccountRec's BtnFishFlag does, marks its fees checked.
    <Fact>
    Public Sub FinishedReconciliationStatementMarksItsFeesChecked()
        Dim o = TestDB.Service()
        ' ConfirmFlag 1 and CheckFlag 0: the account is confirmed but not yet checked.
        Dim lAcc As Integer = o.DB_GetInsertID("insert into SvcAccount (CreditDebitType,CurrencyType,TotalFeeAmount,ConfirmFlag,CheckFlag) values (1,0,100,1,0)", False)
        Dim lChk As Integer = o.DB_GetInsertID("insert into SvcCheckNote (CheckNoteFlowCode,CheckNoteType,FinishFlag) values ('CHK-T9',0,0)", False)
        ' The detail row links the statement to the account; its returned ID is not needed.
        o.DB_GetInsertID("insert into SvcCheckNoteDetail (CheckNoteID,AccountID) values (" & lChk & "," & lAcc & ")", False)
        Dim oChk As New Fennoza.AWFinMain.SvcCheckNote
        oChk.SetService(o)
        ' Setting the finish flag to 1 on the statement must set CheckFlag to 1 on the linked
        ' account.
        Assert.True(oChk.ChangeFinishFlag(lChk, 1), oChk.ErrorMessage)
        Assert.Equal(1, CInt(o.DB_ExecSelectSQLTable("select CheckFlag from SvcAccount where AccountID=" & lAcc, False).Rows(0)(0)))
    End Sub

    ' Invoice lines merged by printed name keep the sum of their tax.
    <Fact>
    Public Sub InvoiceLinesMergedByNameKeepTheirTax()
        Dim o = TestDB.Service()
        Dim lInvo As Integer = o.DB_GetInsertID("insert into SvcInvoice (InvoiceCode,CreditDebitType) values ('MRG-T9',1)", False)
        Dim strIDs As String = ""
        For Each lAmount As Integer In {100, 50}
            ' Two lines printed as AGENCY, with amounts 100 and 50 and tax amount \ 10, which
            ' gives 10 and 5. The IDs collect as "id1,id2," and the trailing comma is trimmed
            ' before the merge call.
            strIDs &= o.DB_GetInsertID("insert into SvcInvoiceFee (InvoiceID,CreditDebitType,FeeAmount,TaxAmount,PrintFeeName) values (" & lInvo & ",1," & lAmount & "," & lAmount \ 10 & ",'AGENCY')", False) & ","
        Next
        Dim oInvo As New Fennoza.AWFinMain.SvcInvoice
        oInvo.SetService(o)
        Assert.True(oInvo.MergeInvoiceFeeBySameName(strIDs.TrimEnd(","c)), oInvo.ErrorMessage)
        Dim dt As Data.DataTable = o.DB_ExecSelectSQLTable("select FeeAmount,TaxAmount from SvcInvoiceFee where InvoiceID=" & lInvo, False)
        ' The two lines merge into one: fee 150, and tax 10 + 5 = 15.
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(150D, CDec(dt.Rows(0)("FeeAmount")))
        Assert.Equal(15D, CDec(dt.Rows(0)("TaxAmount")))
    End Sub
End Class
