' Builds the print XML for template 106 of a fresh house bill and checks that bill data reaches
' the DTApps node.
Imports Xunit

' 010 ZalraTia: one print XML (house bill template 106) built from the database.
Public Class ZalraTiaTests
    <Fact>
    Public Sub BuildsHouseBillPrintXML()
        Dim o = TestDB.Service()
        Dim strKey As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The random key keeps PackageNo unique to this test.
        o.DB_ExecUpdateSQL("Insert Into MTPackage (PackageNo,PackageNameC,PackageNameE,ValidFlag) Values ('P" & strKey & "','纸箱','CARTONS',1)")
        Dim lID = o.DB_GetInsertID("Insert Into SvcHBill (PackageNo,CusBLCode) Values ('P" & strKey & "','HB" & strKey & "')")
        Dim oPrt As New ZalraTia.SysPrintXML
        oPrt.SetService(o)
        Dim oDoc As New Xml.XmlDocument
        oDoc.LoadXml(oPrt.GetXMLPrint(1, 106, lID, "", 0, ""))
        Dim strApps As String = oDoc.SelectSingleNode("//DTApps").OuterXml
        ' CARTONS is only in MTPackage, so the package was looked up by PackageNo.
        Assert.Contains("CARTONS", strApps)
        Assert.Contains("HB" & strKey, strApps)
    End Sub
End Class
