Imports Xunit

' WMSPlaneOrderDown through the running site: the picking list (EDIType 10) of an out-sale order made on WMSOutSaleRec,
' its outbound notice's item allocated to two pallets, read back with NPOI from the SysCSVFile layout the report fills.
Public Class WebPlaneOrderReportTests
    Private ReadOnly m_oSite As New SiteSession

    Private Function NewOutSale() As Integer
        Dim strLocation As String = ""
        m_oSite.PostBack("WMSOutSaleRec.aspx", m_oSite.Send("WMSOutSaleRec.aspx"), "BtnSave", "txtCustomerFromCode%24ctlMain=C31", strLocation)
        Return CInt(Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value)
    End Function

    ' The rows under the hidden format row (2): cells 1-8 of each, joined.
    Private Function ItemRows(ByVal lOutSaleID As Integer) As List(Of String)
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook(New IO.MemoryStream(m_oSite.SendBytes("WMSPlaneOrderDown.aspx?MainKey=" & lOutSaleID & "&EDIType=10")))
        Dim oSheet = oBook.GetSheetAt(0)
        Assert.True(oSheet.GetRow(2).ZeroHeight)
        Dim lstRows As New List(Of String)
        For r As Integer = 3 To oSheet.LastRowNum
            Dim strRow As String = String.Join("|", Enumerable.Range(1, 8).Select(Function(c) If(oSheet.GetRow(r).GetCell(c), "").ToString()))
            If strRow.Trim("|"c) <> "" Then lstRows.Add(strRow)
        Next
        lstRows.Sort()
        Return lstRows
    End Function

    <Fact>
    Public Sub PickingListHoldsTheOrdersAllocationsPerPallet()
        m_oSite.Login("admin")
        Dim o = TestDB.Service()
        Dim lSale As Integer = NewOutSale()
        Dim lPreMain As Integer = o.DB_ExecSelectSQLTable("Select OutPreMainID From WMSOPOutSale Where OutSaleID=" & lSale).Rows(0)(0)
        ' the outbound notice's item on its page; the stock and the allocations (whose list buttons' scripts are lost) as rows
        m_oSite.PostBack("WMSOutPreItemRec.aspx?MyID=" & lPreMain, m_oSite.Send("WMSOutPreItemRec.aspx?MyID=" & lPreMain), "BtnSave", "txtOutPreItemCode%24ctlMain=M31&txtOutPreItemCodeNo%24ctlMain=MC31&txtOutPreItemMatch1No%24ctlMain=MM31&nmOutPreItemQty%24ctlMain=40")
        Dim lOutItem As Integer = o.DB_ExecSelectSQLTable("Select OutPreItemID From WMSOutPreItem Where OutPreMainID=" & lPreMain).Rows(0)(0)
        Dim lInItem As Integer = o.DB_GetInsertID("Insert Into WMSInItem (InItemQty,InItemOutQty) Values (100,0)")
        For Each strPallet As String In {"L-A1,60,30", "L-B2,50,10"}
            Dim s() As String = strPallet.Split(","c)
            Dim lPallet As Integer = o.DB_GetInsertID("Insert Into WMSPallet (LocationNo) Values ('" & s(0) & "')")
            Dim lPalletDtl As Integer = o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,AllocateQty) Values (" & lPallet & "," & lInItem & "," & s(1) & "," & s(2) & ")")
            o.DB_GetInsertID("Insert Into WMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty,PrePalletDtlID) Values (" & lOutItem & "," & lInItem & "," & s(2) & "," & lPalletDtl & ")")
        Next
        ' customer, match no, allocated quantity, location, item code, left on the pallet, code no, rows of the match no
        Assert.Equal({"C31|MM31|10|L-B2|M31|40|MC31|2", "C31|MM31|30|L-A1|M31|30|MC31|2"}, ItemRows(lSale))
        Assert.Empty(ItemRows(NewOutSale()))     ' an order with nothing allocated: no item rows
    End Sub

    ' The picking list's detail sheet lists a barcode booked twice once, and no blank row follows the last barcode.
    <Fact>
    Public Sub PickingDetailListsABarcodeOnceWithoutBlankRows()
        m_oSite.Login("admin")
        Dim o = TestDB.Service()
        Dim lSale As Integer = NewOutSale()
        Dim lPreMain As Integer = o.DB_ExecSelectSQLTable("Select OutPreMainID From WMSOPOutSale Where OutSaleID=" & lSale).Rows(0)(0)
        Dim lOutItem As Integer = o.DB_GetInsertID("Insert Into WMSOutPreItem (OutPreMainID,OutPreItemCargoName) Values (" & lPreMain & ",'CG45')")
        Dim lInMain As Integer = o.DB_GetInsertID("Insert Into WMSInMain (InMainCode) Values ('IN45')")
        Dim lInItem As Integer = o.DB_GetInsertID("Insert Into WMSInItem (InMainID,InItemQty,InItemOutQty) Values (" & lInMain & ",10,0)")
        Dim lPallet As Integer = o.DB_GetInsertID("Insert Into WMSPallet (LocationNo) Values ('L-C3')")
        Dim lPalletDtl As Integer = o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,AllocateQty) Values (" & lPallet & "," & lInItem & ",10,0)")
        Dim lOutDtl As Integer = o.DB_GetInsertID("Insert Into WMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty,PrePalletDtlID) Values (" & lOutItem & "," & lInItem & ",3," & lPalletDtl & ")")
        Dim lDtlA As Integer = o.DB_GetInsertID("Insert Into WMSInItemDtl (InItemID,DtlBarCode,DtlQty,DtlAllocateQty) Values (" & lInItem & ",'BC45A',2,0)")
        Dim lDtlB As Integer = o.DB_GetInsertID("Insert Into WMSInItemDtl (InItemID,DtlBarCode,DtlQty,DtlAllocateQty) Values (" & lInItem & ",'BC45B',1,0)")
        For Each lDtl As Integer In {lDtlA, lDtlA, lDtlB}
            o.DB_GetInsertID("Insert Into WMSOutPreItemDtlBC (OutPreItemDtlID,InItemDtlID,DtlBarCodeQty) Values (" & lOutDtl & "," & lDtl & ",1)")
        Next
        Dim oSheet = New NPOI.HSSF.UserModel.HSSFWorkbook(New IO.MemoryStream(m_oSite.SendBytes("WMSPlaneOrderDown.aspx?MainKey=" & lSale & "&EDIType=10"))).GetSheetAt(1)
        ' the rows made from the format row (2), which has a cell for each of its 7 columns
        Dim lstBarCodes As New List(Of String)
        For r As Integer = 3 To oSheet.LastRowNum
            If oSheet.GetRow(r) IsNot Nothing AndAlso oSheet.GetRow(r).LastCellNum >= 7 Then lstBarCodes.Add(oSheet.GetRow(r).GetCell(0).ToString())
        Next
        Assert.Equal({"BC45A", "BC45B"}, lstBarCodes)
    End Sub

    ' LockReceiptCost's spreadsheet download is the workbook alone: no script or page markup follows it.
    <Fact>
    Public Sub LockReceiptCostDownloadIsTheWorkbookAlone()
        m_oSite.Login("admin")
        Assert.DoesNotContain("<script", Text.Encoding.ASCII.GetString(m_oSite.SendBytes("LockReceiptCost.aspx")))
    End Sub
End Class
