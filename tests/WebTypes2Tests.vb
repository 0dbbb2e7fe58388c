Imports Xunit

' A member 001's SvcSysOperate calls in 004, used as the pages use them, against the SQL Server stand-in.
Public Class WebTypes2Tests

    ' SvcSysOperate.ConvertCRMToObject: a sales lead becomes one MTObject under its customer number, once.
    <Fact>
    Public Sub SaleLeadConvertsToObjectOnce()
        Dim o = TestDB.Service()
        Dim strNo As String = "C" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim oLead As New AlleVel.MySaleBase
        oLead.SetService(o)
        oLead.SaleCustomerNo = strNo
        oLead.SaleCustomerName = "东方贸易"
        oLead.SalePIC = "王五"
        oLead.SaleTEL = "0571-1234"
        Assert.True(oLead.SaveToDB(), oLead.ErrorMessage)
        Dim objSaleBase As New AlleVel.MySaleBase
        objSaleBase.SetService(o)
        Assert.True(objSaleBase.CvtToObject(oLead.SaleBaseID), objSaleBase.ErrorMessage)
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select ObjectNameC,LinkMan1,Tel1,ValidFlag From MTObject Where ObjectNo='" & strNo & "'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("东方贸易", dt.Rows(0)("ObjectNameC"))
        Assert.Equal("王五", dt.Rows(0)("LinkMan1"))
        Assert.Equal(1, CInt(dt.Rows(0)("ValidFlag")))
        Assert.False(objSaleBase.CvtToObject(oLead.SaleBaseID))
        Assert.Contains("已存在", objSaleBase.ErrorMessage)
    End Sub

End Class
