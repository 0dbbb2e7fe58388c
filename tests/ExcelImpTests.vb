' Tests the spreadsheet import. A test writes its own import rule into SysEDIObject and
' SysEDIObjField, builds an .xls in memory with NPOI and passes the stream to ExcelImp. The rows
' ExcelImp parses, held in m_oDataEnd, then go to a WMSExcelImp save method. The rule rows must be
' in the database before MakeLoadFile, because that call receives only the rule index and the
' stream. The sort test and the inbound detail test skip the workbook and call ExcelImp or
' WMSExcelImp with a DataTable built by hand.
Imports Xunit

' 012 ExcelImp reads an .xls through an EDI rule; 021 WMSExcelImp saves its rows into WMSMTPackage.
Public Class ExcelImpTests
    <Fact>
    Public Sub XlsRowsImportIntoPackageTable()
        Dim o = TestDB.Service()
        ' Random.Next(999) yields 0 to 998, so rule indexes here fall in 9000 to 9998, apart from
        ' the 8000 and 7000 ranges of the other tests. The random part makes it unlikely that
        ' repeated runs on one database reuse a rule index.
        Dim lRuleIdx As Integer = 9000 + New Random().Next(999)
        ' DB_GetInsertID returns the new rule object's ID, and the field rows below store it as
        ' EDIObjectID. RowStart 1 and SheetIdx 0 match the workbook built below: a header in row 0
        ' and data from row 1, on the first sheet.
        Dim lObjID = o.DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIType,RowStart,SheetIdx,ValidFlag,ObjectName,ObjectClass) Values (" & lRuleIdx & ",0,1,0,1,'WMSMTPackage','Fennoza.AWWMSMain.WMSMTPackage')")
        ' Each "column,name" pair maps a sheet column (MatchColIdx) to a property and a field of
        ' the same name. For example, "1,PackageNameC" sends column 1 to PackageNameC.
        For Each strF In {"0,PackageNo", "1,PackageNameC"}
            o.DB_ExecUpdateSQL("Insert Into SysEDIObjField (ValidFlag,EDIObjectID,MatchColIdx,DataType,MustFlag,ObjPropertyName,FieldName,DuplicateType,OverWriteFlag) Values (1," & lObjID & "," & strF.Split(","c)(0) & ",2,0,'" & strF.Split(","c)(1) & "','" & strF.Split(","c)(1) & "',0,0)")
        Next
        ' The package number is derived from the rule, so rule 9123 gives PK9123, and the closing
        ' query looks up this run's row by it.
        Dim strNo As String = "PK" & lRuleIdx
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim oSheet = oBook.CreateSheet("S1")
        oSheet.CreateRow(0).CreateCell(0).SetCellValue("包装编号")
        oSheet.CreateRow(1).CreateCell(0).SetCellValue(strNo)
        oSheet.GetRow(1).CreateCell(1).SetCellValue("纸箱")
        Dim oStream As New IO.MemoryStream()
        oBook.Write(oStream)
        ' Write leaves the position at the end of the stream; rewinding lets MakeLoadFile read the
        ' workbook from its first byte.
        oStream.Position = 0

        Dim oExcel As New Fennoza.SysDataImport.ExcelImp()
        Assert.True(oExcel.SetService(o))
        Assert.True(oExcel.MakeLoadFile(0, lRuleIdx, oStream), oExcel.ErrorMessage)
        Dim oImp As New Fennoza.SvcExcelImp.WMSExcelImp()
        oImp.SetService(o)
        ' New String(9) {} is a ten-element array whose items are all Nothing; it is passed as the
        ' method's extra string arguments.
        Assert.True(oImp.ExcelImpMTPackage(lRuleIdx, oExcel.m_oDataEnd, New String(9) {}))
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select PackageNameC From WMSMTPackage Where PackageNo='" & strNo & "'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("纸箱", dt.Rows(0)("PackageNameC"))
    End Sub

    <Fact>
    Public Sub DataSortOrdersTheCallersTable()
        Dim dt As New DataTable
        dt.Columns.Add("B2CTraceCode")
        For Each strCode In {"T2", "T1", "T2"}
            dt.Rows.Add(strCode)
        Next
        ' The asserts read dt itself, so MakeDataSort must reorder the rows of the table it is
        ' given. T2 appears twice, and the expected order after sorting on column 0 is T1, then
        ' T2.
        Assert.True(New Fennoza.SysDataImport.ExcelImp().MakeDataSort(dt, 0, True))
        Assert.Equal("T1", dt.Rows(0)(0))
        Assert.Equal("T2", dt.Rows(1)(0))
    End Sub

    <Fact>
    Public Sub CheckValidReadsEachFieldsOwnColumn()
        Dim o = TestDB.Service()
        Dim lRuleIdx As Integer = 8000 + New Random().Next(999)
        Dim lObjID = o.DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIType,RowStart,SheetIdx,ValidFlag,ObjectName,ObjectClass) Values (" & lRuleIdx & ",0,1,0,1,'WMSMTPackage','Fennoza.AWWMSMain.WMSMTPackage')")
        ' Each triple is column, name and flag, and the flag goes into both MustFlag and
        ' DuplicateType. PackageNameC maps to column 2 while column 1 of the sheet stays empty, so
        ' the required check passes only if each field is read from its own MatchColIdx.
        For Each a In {({"0", "PackageNo", "0"}), ({"2", "PackageNameC", "1"})}   ' the name, in the 3rd column, is required and unique
            o.DB_ExecUpdateSQL("Insert Into SysEDIObjField (ValidFlag,EDIObjectID,MatchColIdx,DataType,MustFlag,ObjPropertyName,FieldName,DuplicateType,OverWriteFlag) Values (1," & lObjID & "," & a(0) & ",2," & a(2) & ",'" & a(1) & "','" & a(1) & "'," & a(2) & ",0)")
        Next
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim oSheet = oBook.CreateSheet("S1")
        oSheet.CreateRow(0).CreateCell(0).SetCellValue("包装编号")
        For r = 1 To 2
            ' Values differ per row, so rule 8123 gives PK81231 and PK81232, and the two names end
            ' in 1 and 2. This leaves the unique name check no duplicate to report.
            oSheet.CreateRow(r).CreateCell(0).SetCellValue("PK" & lRuleIdx & r)
            oSheet.GetRow(r).CreateCell(2).SetCellValue("纸箱" & r)
        Next
        Dim oStream As New IO.MemoryStream()
        oBook.Write(oStream)
        oStream.Position = 0
        Dim oExcel As New Fennoza.SysDataImport.ExcelImp()
        Assert.True(oExcel.SetService(o))
        Assert.True(oExcel.MakeLoadFile(0, lRuleIdx, oStream), oExcel.ErrorMessage)
        Assert.True(oExcel.MakeCheckValid(), oExcel.ErrorMessage)
    End Sub

    ' Two detail rows of one inbound detail import are saved as two details, the second not written over the first.
    <Fact>
    Public Sub InItemDtlImportSavesEveryRow()
        Dim o = TestDB.Service()
        Dim lRuleIdx As Integer = 7000 + New Random().Next(999)
        Dim lObjID = o.DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIType,RowStart,SheetIdx,ValidFlag,ObjectName,ObjectClass) Values (" & lRuleIdx & ",0,1,0,1,'WMSInItemDtl','Fennoza.AWWMSMain.WMSInItemDtl')")
        ' Only DtlBarCode, in column 2, is mapped. The first two table columns carry the code and
        ' style of the WMSInItem row inserted below.
        o.DB_ExecUpdateSQL("Insert Into SysEDIObjField (ValidFlag,EDIObjectID,MatchColIdx,DataType,MustFlag,ObjPropertyName,FieldName,DuplicateType,OverWriteFlag) Values (1," & lObjID & ",2,2,0,'DtlBarCode','DtlBarCode',0,0)")
        ' The main ID is derived from the object ID, so object 42 gives 800042 and each run gets
        ' its own WMSInItem master row.
        Dim lMainID As Integer = 800000 + lObjID
        o.DB_ExecUpdateSQL("Insert Into WMSInItem (InMainID,InItemCodeNo,InItemStyleNo) Values (" & lMainID & ",'C1','S1')")
        Dim dt As New DataTable
        For Each strCol In {"InItemCodeNo", "InItemStyleNo", "DtlBarCode"}
            dt.Columns.Add(strCol)
        Next
        dt.Rows.Add("C1", "S1", "BC1")
        dt.Rows.Add("C1", "S1", "BC2")
        Dim oImp As New Fennoza.SvcExcelImp.WMSExcelImp()
        oImp.SetService(o)
        ' The one-element array passes the master's ID as the first extra argument. Both rows
        ' share the code and style but differ in bar code, and the count below expects two detail
        ' rows.
        Assert.True(oImp.ExcelImpInItemDtl(lRuleIdx, dt, New String() {CStr(lMainID)}))
        Assert.Equal(2, o.DB_ExecSelectSQLTable("Select DtlBarCode From WMSInItemDtl Where InMainID=" & lMainID).Rows.Count)
    End Sub
End Class
