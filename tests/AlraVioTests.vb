Imports Xunit

' 028 AlraVio: one EDI export, the tax-invoice XML of an income account (SysEDI.ExTax).
Public Class AlraVioTests
    <Fact>
    Public Sub ExportsIncomeAccountToTaxXML()
        Dim o = TestDB.Service()
        Dim strKey As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim lOrder = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode,AirSeaType,ImExType,VessleName,Voyage) Values ('MB" & strKey & "',0,0,'COSCO','V01')")
        Dim lAcc = o.DB_GetInsertID("Insert Into SvcAccount (OrderBillID,AccountType,CreditDebitType,AccExTaxFlag,CurrencyType,TotalFeeAmount) Values (" & lOrder & ",0,1,0,0,123.5)")
        Dim oEDI As New AlraVio.SysEDI
        Assert.True(oEDI.SetService(o))
        Dim oDoc As New Xml.XmlDocument
        oDoc.LoadXml(oEDI.ExTax(CStr(lAcc)))
        Dim oRow = oDoc.SelectSingleNode("//MainRow")
        Assert.Equal("123.50", oRow.Attributes("JSXMJEXJ").Value)
        Assert.Equal("MB" & strKey, oRow.Attributes("TDH").Value)
    End Sub
End Class
