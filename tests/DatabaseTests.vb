' TestDB gives every test a freshly connected service; DatabaseTests then runs the core's SQL
' paths against it. Those paths are insert returning an id, select into a DataTable and into an
' ADODB recordset, update and delete. They also cover the old outer-join syntax, Top, string
' concatenation, error text and chunked blob write and read.
Imports Xunit

' The core's database paths (SysServer over SqlClient and over stubs/ADODB) against the SQL Server stand-in.
Public Module TestDB
    ' Connects the service as TestScript's main form does: an ADODB connection and the cache read from the database.
    Public Function Service() As CalvoBex.SysServer
        ' Each call builds a new service with its own open connection and cache.
        Dim oService As New CalvoBex.SysServer
        Dim cn As New ADODB.Connection
        Dim oArray As New CalvoBex.SysArray
        ' Sys_ConnString(0) supplies the connection string the ADODB connection opens with.
        cn.Open(oService.Sys_ConnString(0))
        ' The cache is filled from the database before it is handed to the service.
        oArray.InitArrayFrmDB(True, 0)
        oService.DBConnection = cn
        oService.GlobalArray = oArray
        Return oService
    End Function
End Module

Public Class DatabaseTests
    ' DorneZo's DBHelper connects with DB.Config's ConnStringNet, as the rest of the program does, and hands back the new row's id.
    <Fact>
    Public Sub DorneZoHelperUsesTheConfiguredDatabase()
        ' ExecuteGetID returns the new row's id, which the select then uses.
        Dim lID = DorneZo.DBHelper.ExecuteGetID("Insert Into TsObjFileAtt (ObjectNo,FileName,FileAttachType) Values ('OBJ-T2','c.txt',1)")
        Assert.Equal("c.txt", DorneZo.DBHelper.ExecuteGetDataRow("Select FileName From TsObjFileAtt Where ObjFileAttID=" & lID)("FileName"))
    End Sub

    <Fact>
    Public Sub InsertReadUpdateDeleteThroughSysServer()
        Dim o = TestDB.Service()
        Dim lID = o.DB_GetInsertID("Insert Into TsObjFileAtt (ObjectNo,FileName,FileAttachType) Values ('OBJ-T1','a.txt',1)")
        Assert.True(lID > 0)
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select FileName From TsObjFileAtt Where ObjFileAttID=" & lID)
        Assert.Equal("a.txt", dt.Rows(0)("FileName"))
        Assert.True(o.DB_ExecUpdateSQL("Update TsObjFileAtt Set FileName='b.txt' Where ObjFileAttID=" & lID))
        Dim rs As ADODB.Recordset = o.DB_ExecSelectSQL("Select FileName From TsObjFileAtt Where ObjFileAttID=" & lID)
        Assert.False(rs.EOF)
        Assert.Equal("b.txt", rs("FileName").Value)
        Assert.True(o.DB_ExecUpdateSQL("Delete TsObjFileAtt Where ObjFileAttID=" & lID))
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select * From TsObjFileAtt Where ObjFileAttID=" & lID).Rows.Count)
    End Sub

    <Fact>
    Public Sub OldOuterJoinTopAndStringConcatenation()
        Dim o = TestDB.Service()
        Dim lID = o.DB_GetInsertID("Insert Into TsObjFileAtt (ObjectNo,FileName) Values ('OBJ-NOMATCH','c')")
        ' With "*=" the file row is kept even though no MTObject row matches, so ObjectNameC comes
        ' back null.
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select a.FileName, b.ObjectNameC From TsObjFileAtt a, MTObject b Where a.ObjectNo *= b.ObjectNo And a.ObjFileAttID=" & lID)
        Assert.Equal(1, dt.Rows.Count)
        Assert.True(IsDBNull(dt.Rows(0)("ObjectNameC")))
        dt = o.DB_ExecSelectSQLTable("Select Top 1 ObjectNo + '-' + FileName As FullName From TsObjFileAtt Where ObjFileAttID=" & lID)
        Assert.Equal("OBJ-NOMATCH-c", dt.Rows(0)("FullName"))
    End Sub

    <Fact>
    Public Sub FailingStatementCarriesSqlServerErrorText()
        Dim o = TestDB.Service()
        ' With True as the second argument the test expects the failure to come out as an
        ' exception carrying SQL Server's message.
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() o.DB_ExecUpdateSQL("Update NoSuchTable Set A=1", True))
        Assert.Contains("Invalid object name 'NoSuchTable'", ex.Message)
    End Sub

    <Fact>
    Public Sub BlobWrittenWithAppendChunkReadsBackWithGetChunk()
        Dim o = TestDB.Service()
        Dim lID = o.DB_GetInsertID("Insert Into TsObjFileAtt (ObjectNo,FileName) Values ('OBJ-BLOB','x.bin')")
        ' The bytes include 0 and 250, so a zero byte and a high byte must both round-trip.
        Dim bData As Byte() = {1, 2, 3, 250, 0, 7}
        Dim rs As New ADODB.Recordset
        ' A keyset cursor with optimistic locking lets the recordset be updated in place.
        o.DB_GetRecordSet(rs, "Select ObjFileAttID,FileData From TsObjFileAtt Where ObjFileAttID=" & lID, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        rs.Fields("FileData").AppendChunk(bData)
        rs.Update()
        rs.Close()
        rs = o.DB_ExecSelectSQL("Select FileData From TsObjFileAtt Where ObjFileAttID=" & lID)
        ' GetChunk with the field's ActualSize reads the whole value in one call.
        Assert.Equal(bData, CType(rs("FileData").GetChunk(rs("FileData").ActualSize), Byte()))
    End Sub
End Class
