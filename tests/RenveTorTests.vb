Imports Xunit

' 013 RenveTor: the customer credit analysis over a saved customer and its unpaid receivable fees.
Public Class RenveTorTests
    <Fact>
    Public Sub CustomerCreditAnalysisCountsUnpaidFees()
        Dim o = TestDB.Service()
        Dim strNo = "CUST-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        o.DB_ExecUpdateSQL("Insert Into MTObject (ObjectNo,ObjectNameC,ValidFlag,ObjTypeIdx,DebitCount,DepartmentNo) Values ('" & strNo & "','信用客户',1,1,1000,'')")
        o.DB_ExecUpdateSQL("Insert Into SvcOrderFee (FeeObjectNo,AccountType,CreditDebitType,FeeOverFlag,FeeAmount,FeeOverAmount) Values ('" & strNo & "',0,1,0,300,50)")
        o.DB_ExecUpdateSQL("Insert Into SvcOrderFee (FeeObjectNo,AccountType,CreditDebitType,FeeOverFlag,FeeAmount,FeeOverAmount) Values ('" & strNo & "',0,0,0,999,0)")

        Dim oFin As New RenveTor.Finance
        oFin.SetService(o)
        Dim oXML As New System.Xml.XmlDocument
        Assert.True(oFin.GetFinanceXML(0, 2100000, oXML, False, " And MTObject.ObjectNo='" & strNo & "'", "", 0, 0))
        Dim oRow = oXML.SelectSingleNode("/Recordset/Row0")
        Assert.Equal(strNo, oRow.SelectSingleNode("C0").InnerText)
        Assert.Equal("250", oRow.SelectSingleNode("C7").InnerText)
        Assert.Equal("25%", oRow.SelectSingleNode("C8").InnerText)
        Assert.Equal("750", oRow.SelectSingleNode("C9").InnerText)
    End Sub
End Class
