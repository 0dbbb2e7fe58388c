' These tests check Fennoza.AWSysPrevlige against the test service, one behaviour each. The first
' grants a form right in a role, logs an employee in, and asks the service for that right. Others
' cover employee resaves, copying without a key, saving decimals under a comma culture, copying
' query filters between roles, building privilege SQL without writes, copying print files, and
' quoting a filter value. Most tests save an object first, because the later calls read its ID or
' number.
Imports Xunit

' 029 (Fennoza.AWSysPrevlige): a form right granted in a role's SysPrevilige is what SysServer reports after login.
Public Class SysPrevligeTests
    <Fact>
    Public Sub GrantedFormPrivilegeIsReportedAfterLogin()
        Dim o = TestDB.Service()
        ' The form's right is item 2 of privilege value 3: bits 4 (read) and 5 (write).
        Dim lFormIdx As Integer = o.DB_GetInsertID("Insert Into SysFormList (PvValIndex,PvBitIndex) Values (3,2)")
        ' The role is saved once to get its PreviligeID, then privilege value 3 is cleared and
        ' saved again, so the first check starts with no rights.
        Dim oPrv As New Fennoza.AWSysPrevlige.SysPrevilige
        oPrv.SetService(o)
        Assert.True(oPrv.SaveToDB(), oPrv.ErrorMessage)
        oPrv(3) = 0
        Assert.True(oPrv.SaveToDB(), oPrv.ErrorMessage)
        Dim strUser As String = "PV" & oPrv.PreviligeID
        o.DB_ExecUpdateSQL("Insert Into MTEmployee (EmployeeNo,Password,ValidFlag,UserLockType,PreviligeID) Values ('" & strUser & "','pw',1,0," & oPrv.PreviligeID & ")")
        ' Logging in loads the role's rights into the service, so the login has to come after the
        ' role is saved.
        Assert.True(o.LG_Login(strUser, "pw", 0, Nothing, ""))
        ' With value 3 at zero, the form is expected to report no right at all.
        Assert.Equal(0, CInt(o.PV_GetFormOPPrv(lFormIdx)))

        ' Item 2 of the form is stored at bits 2 × 2 = 4 and 2 × 2 + 1 = 5 of value 3, which the
        ' two calls set.
        oPrv.BitSetPrevilige(1, 3, 4)
        oPrv.BitSetPrevilige(1, 3, 5)
        Assert.True(oPrv.SaveToDB(), oPrv.ErrorMessage)
        ' The second login reloads the rights. Without it, the service would still hold the rights
        ' read at the first login.
        Assert.True(o.LG_Login(strUser, "pw", 0, Nothing, ""))
        ' With both bits set, the form's two-bit item reads 3 (binary 11), read and write
        ' together.
        Assert.Equal(3, CInt(o.PV_GetFormOPPrv(lFormIdx)))
    End Sub

    ' 029: an employee saved, then edited and saved again keeps the password it was given.
    <Fact>
    Public Sub EmployeeSavedTwiceKeepsItsPassword()
        Dim o = TestDB.Service()
        Dim strNo As String = "PWK" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim oEmp As New Fennoza.AWSysPrevlige.MTEmployee
        oEmp.SetService(o)
        oEmp.EmployeeNo = strNo
        oEmp.Password = "pw1"
        ' The first save inserts the employee with its password, and the second save, after the
        ' name change, updates that same row.
        Assert.True(oEmp.SaveToDB(), oEmp.ErrorMessage)
        oEmp.EmployeeNameC = "Second"
        Assert.True(oEmp.SaveToDB(), oEmp.ErrorMessage)
        Dim oLoad As New Fennoza.AWSysPrevlige.MTEmployee
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(strNo), oLoad.ErrorMessage)
        ' The password read back is still the one given before the two saves.
        Assert.Equal("pw1", oLoad.Password)
    End Sub

    ' 029: a saved constant type copied in place (CopyFromDB without a key) and then deleted
    ' without a key leaves the row it was copied from.
    <Fact>
    Public Sub ConstTypeCopiedInPlaceNoLongerDeletesItsSource()
        Dim o = TestDB.Service()
        Dim oType As New Fennoza.AWSysPrevlige.SysConstType
        oType.SetService(o)
        oType.ConstTypeName = "CT-COPY"
        Assert.True(oType.SaveToDB(), oType.ErrorMessage)
        Dim lSource As Integer = oType.ConstTypeID
        ' CopyFromDB with no key copies the object it already holds, in place.
        Assert.True(oType.CopyFromDB())
        ' Delete with no key follows the copy, so the row the copy came from is expected to stay.
        oType.Delete()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select ConstTypeID From SysConstType Where ConstTypeID=" & lSource).Rows.Count)
    End Sub

    ' 029: where the decimal separator is a comma, a desktop item with a fractional size is
    ' inserted and updated with that size.
    <Fact>
    Public Sub DeskTopItemFractionalSizeSavesUnderCommaCulture()
        Dim o = TestDB.Service()
        Dim oItem As New Fennoza.AWSysPrevlige.SysDeskTopItem
        oItem.SetService(o)
        oItem.ItemName = "DTI-COMMA"
        oItem.DefWidth = 1.5D
        oItem.DefHeight = 2.25D
        Dim oCulture = System.Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE the decimal separator is a comma, so 1.5 would print as "1,5" under this
        ' culture.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("de-DE")
        Try
            ' The first save inserts the row and the second updates it, so both write paths run
            ' under the comma culture.
            Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
            oItem.DefWidth = 3.75D
            Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        Finally
            ' The culture is put back in Finally, so later code on this thread does not run under
            ' de-DE, even if an assertion fails.
            System.Threading.Thread.CurrentThread.CurrentCulture = oCulture
        End Try
        Dim dt = o.DB_ExecSelectSQLTable("Select DefWidth,DefHeight From SysDeskTopItem Where DeskTopItemID=" & oItem.DeskTopItemID)
        ' 3.75 is the value from the update.
        Assert.Equal(3.75D, CDec(dt.Rows(0)("DefWidth")))
        ' 2.25 was set before the insert and is expected to survive the update.
        Assert.Equal(2.25D, CDec(dt.Rows(0)("DefHeight")))
    End Sub

    <Fact>
    Public Sub CopyWithNegativeSourceCopiesTheHeldProfile()
        Dim o = TestDB.Service()
        Dim oSrc As New Fennoza.AWSysPrevlige.SysPrevilige
        oSrc.SetService(o)
        Assert.True(oSrc.SaveToDB(), oSrc.ErrorMessage)
        Dim oDest As New Fennoza.AWSysPrevlige.SysPrevilige
        oDest.SetService(o)
        Assert.True(oDest.SaveToDB(), oDest.ErrorMessage)
        ' The source role gets one query-filter row, for form list index 7.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SysPreviligeQrySQL (FormListIndex,PreviligeID,SQLString,SQLDesc) Values (7," & oSrc.PreviligeID & ",'1=1','all')"))
        ' A negative source means the profile the object holds.
        Assert.True(oSrc.CopyPrevilige(-1, oDest.PreviligeID))
        ' After the copy, the destination role holds that one filter row.
        Assert.Equal(1, CInt(o.DB_ExecSelectSQL("Select Count(*) As N From SysPreviligeQrySQL Where PreviligeID=" & oDest.PreviligeID)("N").Value))
    End Sub

    <Fact>
    Public Sub GetAllPrvSQLWritesNothing()
        Dim o = TestDB.Service()
        Dim oPrv As New Fennoza.AWSysPrevlige.SysPrevilige
        oPrv.SetService(o)
        Assert.True(oPrv.SaveToDB(), oPrv.ErrorMessage)
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SysPreviligeQrySQL (FormListIndex,PreviligeID,SQLString,SQLDesc) Values (7," & oPrv.PreviligeID & ",'1=1','all')"))
        ' The rows under this PreviligeID are counted before and after the call.
        Dim strCount As String = "Select Count(*) As N From SysPreviligeQrySQL Where PreviligeID=-88888888"
        Dim lBefore As Integer = CInt(o.DB_ExecSelectSQL(strCount)("N").Value)
        ' The returned text contains that ID, and the count check below shows the call only builds
        ' the text and writes nothing.
        Assert.Contains("-88888888", oPrv.PrvGetAllPrvSQL(oPrv.PreviligeID))
        Assert.Equal(lBefore, CInt(o.DB_ExecSelectSQL(strCount)("N").Value))
    End Sub

    <Fact>
    Public Sub CopyOfASavedPrtFileIsSavedWithItsTemplet()
        Dim oFile As New Fennoza.AWSysPrevlige.SysPrtFile
        Assert.True(oFile.SetService(TestDB.Service()))
        oFile.TempletIdx = 3
        oFile.InnerName = "C-029"
        oFile.TempletData = "<Templet>029</Templet>"
        Assert.True(oFile.SaveToDB(), oFile.ErrorMessage)
        Dim lID As Integer = oFile.SysPrtFileID
        ' With no key, the file the object holds is copied, and the save that follows is expected
        ' to insert it under a new ID.
        Assert.True(oFile.CopyFromDB())
        Assert.True(oFile.SaveToDB(), oFile.ErrorMessage)
        Assert.NotEqual(lID, oFile.SysPrtFileID)
        Dim oCopy As New Fennoza.AWSysPrevlige.SysPrtFile
        Assert.True(oCopy.SetService(TestDB.Service()))
        Assert.True(oCopy.LoadFromDB(oFile.SysPrtFileID))
        ' A fresh object loaded by the new ID has the template text, so the copy carried
        ' TempletData along.
        Assert.Equal("<Templet>029</Templet>", oCopy.TempletData)
    End Sub

    ' A role's text filter on a surname with an apostrophe is stored as a Where clause with the quote doubled.
    <Fact>
    Public Sub QueryFilterValueWithApostropheIsQuotedInStoredSQL()
        Dim o = TestDB.Service()
        Dim lFormIdx As Integer = o.DB_GetInsertID("Insert Into SysFormList (PvValIndex,PvBitIndex) Values (3,2)")
        Dim lFieldIdx As Integer = o.DB_GetInsertID("Insert Into SysDBField (TableName,FieldName,DataType) Values ('MTEmployee','EmployeeNameE',2)")
        ' The doubled quote in this SQL literal stores the value as O'Brien, with one apostrophe.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SysPreviligeDetail (PreviligeID,RelationType,OperatorType,MyValue,DBFieldIndex,FormListIndex) Values (1,0,0,'O''Brien'," & lFieldIdx & "," & lFormIdx & ")"))
        Dim oDetail As New Fennoza.AWSysPrevlige.SysPrvAllDetail
        oDetail.SetService(o)
        ' The form index list is comma-separated text, and 1 is the same PreviligeID as the detail
        ' row inserted above.
        oDetail.MakeAllPrvstrFormIdxs(lFormIdx & ",0", 1)
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select SQLString From SysPreviligeQrySQL Where PreviligeID=1 And FormListIndex=" & lFormIdx)
        ' The stored Where clause quotes the value with the apostrophe doubled again, so the SQL
        ' built from it stays valid.
        Assert.Contains("'O''Brien'", CStr(dt.Rows(0)("SQLString")))
    End Sub
End Class
