' Builds an EDI import rule in the database and writes a matching three-row spreadsheet to a temp
' file. It then drives the importer through its calls in order: SetService, LoadEDIFile,
' CheckDataValid, and SaveToDB with a copy of the importer's end data table. Finally it reads the
' departments back by number to check that both rows arrived with upper-cased names.
Imports Xunit

' 030 EDIImport: one Excel import through the EDI template, into the business class it loads from bin\ by name.
Public Class AlraVioImportTests
    <Fact>
    Public Sub ImportsExcelRowsThroughEDITemplate()
        Dim o = TestDB.Service()
        ' An eight-character random key makes the department numbers and the file name unique to
        ' this run, so rows left by earlier runs cannot match the final select.
        Dim strKey As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The rule index is random within 100000 to 899999 so it is unlikely to meet an existing
        ' rule; the same value is passed to LoadEDIFile and SaveToDB.
        Dim lRule As Integer = New Random().Next(100000, 900000)
        ' RowStart is 1 while the sheet's title sits at row index 0, and the test expects only the
        ' two rows after it to become departments.
        Dim lObjID = o.DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIDesc,RowStart,ValidFlag,ObjectName,ObjectClass,SaveBefScript,SaveAftScript,AllOverScript,PreviewScript,CreateObjScript) Values (" & lRule & ",'Dept',1,1,'Fennoza.AWSysPrevlige.dll','Fennoza.AWSysPrevlige.MTDepartment','','','','','')")
        ' Each entry is "column index,property name": column 0 feeds DepartmentNo and column 1
        ' feeds DepartmentNameC, and the name is written to both ObjPropertyName and FieldName.
        For Each strField In {"0,DepartmentNo", "1,DepartmentNameC"}
            Dim a = strField.Split(","c)
            o.DB_ExecUpdateSQL("Insert Into SysEDIObjField (ValidFlag,EDIObjectID,MatchColIdx,EDIFieldType,DataType,MTMatchSQL,FieldCvtScript,FieldDefValue,MustFlag,ObjPropertyName,FieldName) Values (1," & lObjID & "," & a(0) & ",0,2,'','','',1,'" & a(1) & "','" & a(1) & "')")
        Next

        ' The sheet: a title row, then two departments.
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "edi" & strKey & ".xls")
        ' HSSFWorkbook writes the older binary workbook format, which matches the .xls extension
        ' of the file.
        Dim oWB As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim oSheet = oWB.CreateSheet("S")
        Dim arrRows = {({"No", "Name"}), ({"D" & strKey, "Sales " & strKey}), ({"E" & strKey, "Store " & strKey})}
        For i = 0 To 2
            oSheet.CreateRow(i).CreateCell(0).SetCellValue(arrRows(i)(0))
            oSheet.GetRow(i).CreateCell(1).SetCellValue(arrRows(i)(1))
        Next
        ' The Using block closes the file before the importer opens it.
        Using fs As New IO.FileStream(strFile, IO.FileMode.Create)
            oWB.Write(fs)
        End Using

        ' EDIImport loads the class from the bin folder under the application base, as in the web site.
        Dim strBin As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin")
        IO.Directory.CreateDirectory(strBin)
        ' Overwrite is True so repeated runs replace the copy left by an earlier run.
        IO.File.Copy(GetType(Fennoza.AWSysPrevlige.MTDepartment).Assembly.Location, IO.Path.Combine(strBin, "Fennoza.AWSysPrevlige.dll"), True)

        Dim oImp As New Fennoza.AlraVioImport.EDIImport
        Assert.True(oImp.SetService(o))
        Assert.True(oImp.LoadEDIFile(1, lRule, strFile), oImp.ErrorMessage)
        Assert.True(oImp.CheckDataValid(), oImp.ErrorMessage)
        Assert.True(oImp.SaveToDB(lRule, oImp.m_oDataEnd.Copy()), oImp.ErrorMessage)
        ' Ordering by DepartmentNo puts "D" before "E", so row 0 is the Sales department and row 1
        ' is the Store department.
        Dim dt = o.DB_ExecSelectSQLTable("Select DepartmentNameC From MTDepartment Where DepartmentNo In ('D" & strKey & "','E" & strKey & "') Order By DepartmentNo")
        Assert.Equal(2, dt.Rows.Count)
        ' Both fields are of data type 2, the upper-case string.
        Assert.Equal(("Sales " & strKey).ToUpper, dt.Rows(0)("DepartmentNameC"))
        Assert.Equal(("Store " & strKey).ToUpper, dt.Rows(1)("DepartmentNameC"))
    End Sub
End Class
