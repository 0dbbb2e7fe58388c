' Exercises the AlleVel record classes against a test database. Each test takes a service from
' TestDB.Service and passes it to every object through SetService before that object's first
' SaveToDB, LoadFromDB or CopyFromDB call. Keys read back after SaveToDB link related rows and
' select the rows to check. The tests then read those rows with plain SQL through the same
' service, and SB_MyVal and SB_MyTrim convert field values before each assertion.
Imports Xunit

' 004 AlleVel: a contract with two payments, saved and read back through the part's own classes.
Public Class AlleVelTests
    <Fact>
    Public Sub ContractWithPaymentsSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oCon As New AlleVel.MyContract
        Assert.True(oCon.SetService(o))
        oCon.CustomerNo = "CUST-T004"
        oCon.TotalAmount = 1000
        oCon.SignDate = Today
        Assert.True(oCon.SaveToDB(), oCon.ErrorMessage)

        ' The amounts 400 and 600 add up to the contract's TotalAmount of 1000, so the sum checked
        ' below equals the total.
        For Each cAmount In {400D, 600D}
            Dim oPay As New AlleVel.MyContractPay
            oPay.SetService(o)
            ' MyContractID is only read after the contract's SaveToDB succeeded, so each payment
            ' carries the key of the saved contract row.
            oPay.MyContractID = oCon.MyContractID
            oPay.PayObjNo = oCon.CustomerNo
            oPay.PayFeeAmount = cAmount
            Assert.True(oPay.SaveToDB(), oPay.ErrorMessage)
        Next

        Dim oLoad As New AlleVel.MyContract
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oCon.MyContractID), oLoad.ErrorMessage)
        Assert.Equal(1000, oLoad.TotalAmount)
        Dim rs = o.DB_ExecSelectSQL("Select Count(*),Sum(PayFeeAmount) From MyContractPay Where MyContractID=" & oCon.MyContractID)
        ' SB_MyVal turns the Count(*) and Sum fields into numbers, so the assertions compare
        ' against 2.0 and 1000.0.
        Assert.Equal(2.0, o.SB_MyVal(rs.Fields(0).Value))
        Assert.Equal(1000.0, o.SB_MyVal(rs.Fields(1).Value))
    End Sub

    ' MyFee: a check flag changed on a loaded fee is written by the save.
    <Fact>
    Public Sub FeeCheckFlagChangeIsSaved()
        Dim o = TestDB.Service()
        Dim oFee As New AlleVel.MyFee
        oFee.SetService(o)
        oFee.FeeObjectNo = "CUST-T004"
        Assert.True(oFee.SaveToDB(), oFee.ErrorMessage)
        Dim oLoad As New AlleVel.MyFee
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oFee.MyFeeID), oLoad.ErrorMessage)
        ' The test expects index 2 and ChkPersonNo(2) to reach the Chk2Flag and Chk2PersonNo
        ' columns that the query below reads.
        oLoad(2) = 1
        oLoad.ChkPersonNo(2) = "admin"
        Assert.True(oLoad.SaveToDB(), oLoad.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("Select Chk2Flag,Chk2PersonNo From MyFee Where MyFeeID=" & oFee.MyFeeID)
        Assert.Equal(1.0, o.SB_MyVal(rs.Fields(0).Value))
        Assert.Equal("admin", o.SB_MyTrim(rs.Fields(1).Value))
    End Sub

    ' MySalary: a copy of the loaded salary has no key of its own, so Delete leaves the source row.
    <Fact>
    Public Sub SalaryCopyDeleteKeepsSource()
        Dim o = TestDB.Service()
        Dim oSal As New AlleVel.MySalary
        oSal.SetService(o)
        oSal.SalaryNote = "T004"
        Assert.True(oSal.SaveToDB(), oSal.ErrorMessage)
        Dim oCopy As New AlleVel.MySalary
        oCopy.SetService(o)
        Assert.True(oCopy.LoadFromDB(oSal.SalaryID), oCopy.ErrorMessage)
        Assert.True(oCopy.CopyFromDB(oSal.SalaryID))
        ' Delete's result is not asserted; only the row count afterwards shows whether the source
        ' row survived.
        oCopy.Delete()
        Dim rs = o.DB_ExecSelectSQL("Select Count(*) From MySalary Where SalaryID=" & oSal.SalaryID)
        Assert.Equal(1.0, o.SB_MyVal(rs.Fields(0).Value))
    End Sub

    ' OADocAtt: a copied attachment is saved with the file content of its source.
    <Fact>
    Public Sub DocAttachCopyKeepsContent()
        Dim o = TestDB.Service()
        Dim oAtt As New AlleVel.OADocAtt
        oAtt.SetService(o)
        oAtt.FileName = "a.txt"
        oAtt.FileData = New Byte() {1, 2, 3}
        Assert.True(oAtt.SaveToDB(), oAtt.ErrorMessage)
        Dim oCopy As New AlleVel.OADocAtt
        oCopy.SetService(o)
        Assert.True(oCopy.CopyFromDB(oAtt.FileAttachID))
        Assert.True(oCopy.SaveToDB(), oCopy.ErrorMessage)
        ' The query uses oCopy.FileAttachID, so it reads the copy's own row, not the source's.
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select FileData From DocFileAttach Where FileAttachID=" & oCopy.FileAttachID)
        ' xUnit compares the two byte arrays element by element.
        Assert.Equal(New Byte() {1, 2, 3}, CType(dt.Rows(0)(0), Byte()))
    End Sub
End Class
