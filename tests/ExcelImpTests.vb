Imports Xunit

' 012 ExcelImp reads an .xls through an EDI rule; 021 WMSExcelImp saves its rows into WMSMTPackage.
Public Class ExcelImpTests
    <Fact>
    Public Sub XlsRowsImportIntoPackageTable()
        Dim o = TestDB.Service()
        Dim lRuleIdx As Integer = 9000 + New Random().Next(999)
        Dim lObjID = o.DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIType,RowStart,SheetIdx,ValidFlag,ObjectName,ObjectClass) Values (" & lRuleIdx & ",0,1,0,1,'WMSMTPackage','Fennoza.AWWMSMain.WMSMTPackage')")
        For Each strF In {"0,PackageNo", "1,PackageNameC"}
            o.DB_ExecUpdateSQL("Insert Into SysEDIObjField (ValidFlag,EDIObjectID,MatchColIdx,DataType,MustFlag,ObjPropertyName,FieldName,DuplicateType,OverWriteFlag) Values (1," & lObjID & "," & strF.Split(","c)(0) & ",2,0,'" & strF.Split(","c)(1) & "','" & strF.Split(","c)(1) & "',0,0)")
        Next
        Dim strNo As String = "PK" & lRuleIdx
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim oSheet = oBook.CreateSheet("S1")
        oSheet.CreateRow(0).CreateCell(0).SetCellValue("包装编号")
        oSheet.CreateRow(1).CreateCell(0).SetCellValue(strNo)
        oSheet.GetRow(1).CreateCell(1).SetCellValue("纸箱")
        Dim oStream As New IO.MemoryStream()
        oBook.Write(oStream)
        oStream.Position = 0

        Dim oExcel As New Fennoza.SysDataImport.ExcelImp()
        Assert.True(oExcel.SetService(o))
        Assert.True(oExcel.MakeLoadFile(0, lRuleIdx, oStream), oExcel.ErrorMessage)
        Dim oImp As New Fennoza.SvcExcelImp.WMSExcelImp()
        oImp.SetService(o)
        Assert.True(oImp.ExcelImpMTPackage(lRuleIdx, oExcel.m_oDataEnd, New String(9) {}))
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select PackageNameC From WMSMTPackage Where PackageNo='" & strNo & "'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("纸箱", dt.Rows(0)("PackageNameC"))
    End Sub
End Class
