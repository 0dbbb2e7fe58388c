' Three checks run Finance against rows each test inserts itself through the shared test service.
' The credit analysis and the caption list are read back as XML and as a string. The weight report
' comes back as a DataTable. Every test makes its own key, either from a fresh GUID, a random
' number or the clock ticks, so rows left by earlier runs do not change the expected values.
Imports Xunit

' 013 RenveTor: the customer credit analysis over a saved customer and its unpaid receivable fees.
Public Class RenveTorTests
    <Fact>
    Public Sub CustomerCreditAnalysisCountsUnpaidFees()
        Dim o = TestDB.Service()
        ' Eight hex characters of a new GUID keep the customer number unique on every run, so only
        ' this test's rows match the filter below.
        Dim strNo = "CUST-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        o.DB_ExecUpdateSQL("Insert Into MTObject (ObjectNo,ObjectNameC,ValidFlag,ObjTypeIdx,DebitCount,DepartmentNo) Values ('" & strNo & "','信用客户',1,1,1000,'')")
        ' The expected values come from a credit of 1000 on the customer and one fee of 300 with
        ' 50 already settled, which leaves 250 unpaid.
        o.DB_ExecUpdateSQL("Insert Into SvcOrderFee (FeeObjectNo,AccountType,CreditDebitType,FeeOverFlag,FeeAmount,FeeOverAmount) Values ('" & strNo & "',0,1,0,300,50)")
        ' This fee has CreditDebitType 0, and the expected figures show it is left out: with it,
        ' the unpaid total would not be 250.
        o.DB_ExecUpdateSQL("Insert Into SvcOrderFee (FeeObjectNo,AccountType,CreditDebitType,FeeOverFlag,FeeAmount,FeeOverAmount) Values ('" & strNo & "',0,0,0,999,0)")

        Dim oFin As New RenveTor.Finance
        oFin.SetService(o)
        Dim oXML As New System.Xml.XmlDocument
        ' The fifth argument is appended to the query's Where clause and narrows the result to
        ' this one customer, so Row0 is this customer's row.
        Assert.True(oFin.GetFinanceXML(0, 2100000, oXML, False, " And MTObject.ObjectNo='" & strNo & "'", "", 0, 0))
        Dim oRow = oXML.SelectSingleNode("/Recordset/Row0")
        Assert.Equal(strNo, oRow.SelectSingleNode("C0").InnerText)
        ' The worked figures are unpaid 300 − 50 = 250, the share 250 / 1000 = 25%, and the
        ' remaining credit 1000 − 250 = 750.
        Assert.Equal("250", oRow.SelectSingleNode("C7").InnerText)
        Assert.Equal("25%", oRow.SelectSingleNode("C8").InnerText)
        Assert.Equal("750", oRow.SelectSingleNode("C9").InnerText)
    End Sub

    <Fact>
    Public Sub FinanceCaptionListsEveryDetailColumn()
        Dim o = TestDB.Service()
        ' A random index above 7000000 keeps this test's caption group apart from any other group
        ' in the table.
        Dim lIdx As Integer = 7000000 + New Random().Next(99999)
        For Each strCap In {"客户", "金额"}
            o.DB_ExecUpdateSQL("Insert Into SysMonthDetail (MonthGrpIdx,Caption,Width,FieldType) Values (" & lIdx & ",'" & strCap & "',80,3)")
        Next
        Dim oFin As New RenveTor.Finance
        oFin.SetService(o)
        ' The two captions come back comma-joined in the order they were inserted, each followed
        ' by its width of 80 in brackets.
        Assert.Equal("客户[80/1],金额[80/1]", oFin.GetFinanceCaption(lIdx, 0))
    End Sub

    <Fact>
    Public Sub ItemWeightReportGivesOpeningStockInTonnes()
        Dim o = TestDB.Service()
        Dim strTag As String = "W" & Now.Ticks.ToString
        o.DB_ExecUpdateSQL("Insert Into MTMaterial (MaterialNo) Values ('G" & strTag & "')")
        ' DB_GetInsertID returns the new store-in's key, which the item row below points at
        ' through InMainID.
        Dim lIn = o.DB_GetInsertID("Insert Into WMSInMain (WareHouseNo,InMainDate,ConfirmFlag,WMSInnerType) Values ('" & strTag & "','2025-02-20',1,10)")
        o.DB_ExecUpdateSQL("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemQty,InItemWeight,FeeBeginDate,OverDate,FeeStkInDate,FeeDbtCutDate,FeeCdtCutDate) Values (" & lIn & ",'G" & strTag & "',10,2000,'2025-02-20','2025-02-20','2025-02-20','2025-02-20','2025-02-20')")
        Dim oFin As New RenveTor.Finance
        oFin.SetService(o)
        ' The fifth argument limits the report to this test's warehouse, and " And 1=0" makes the
        ' other filter match no rows, so only the store-in above counts.
        Dim dt As DataTable = oFin.GetWMSAnalysis(15011, True, #3/1/2025#, #3/2/2025#, " And WMSInMain.WareHouseNo='" & strTag & "'", " And 1=0", False)
        ' The item weight of 2000 is expected as 20, both in the stock column for the day before
        ' the range and in the column for the range end.
        Assert.Equal(20D, CDec(dt.Rows(0)("2025-2-28存")))
        Assert.Equal(20D, CDec(dt.Rows(0)("2025-3-2存")))
    End Sub
End Class
