' Saves container operation and import/export records and checks the database afterwards. The
' checks cover marking an operation's first step done and deleting an import/export record that
' owns its voyage row.
Imports Xunit

' 026 container management: a container operation is saved and its first step is marked done.
Public Class ConManageTests
    <Fact>
    Public Sub OperationStepIsMarkedDone()
        Dim o = TestDB.Service()
        Dim oOp As New Fennoza.AWConManage.ConMOperate
        Assert.True(oOp.SetService(o))
        oOp.OperateNote = "提箱"
        ' SaveToDB takes 0 and -1 here; the id read next must have been set by the save.
        Assert.True(oOp.SaveToDB(0, -1))
        Assert.True(oOp.ConMOperateID > 0)
        ' Step 1 is marked done with the note "done", a person number, a date and a time; the
        ' assertions expect the note appended to the existing one after a space.
        Assert.True(oOp.OverOperate(False, oOp.ConMOperateID, 1, "done", True, "P01", "2026-03-01", "08:30"))
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select Op1Flag,Op1PersonNo,OperateNote From ConMOperate Where ConMOperateID=" & oOp.ConMOperateID)
        Assert.Equal(1, CInt(dt.Rows(0)("Op1Flag")))
        Assert.Equal("P01", dt.Rows(0)("Op1PersonNo"))
        Assert.Equal("提箱 done", dt.Rows(0)("OperateNote"))
    End Sub

    ' An import/export record with no bill owns its voyage row, and deleting the record deletes that row too.
    <Fact>
    Public Sub DeletingAnImExWithoutBillDeletesItsVoyageRow()
        Dim o = TestDB.Service()
        ' The voyage row is inserted directly, with False as the second argument, so that the
        ' delete can be shown to remove it.
        Dim lVoy As Integer = o.DB_GetInsertID("Insert Into SvcOrderVslvoyage (VessleName,Voyage) Values ('MV TEST','026E')", False)
        Dim oImEx As New Fennoza.AWConManage.ConMImEx
        Assert.True(oImEx.SetService(o))
        oImEx.OrderVslvoyageID = lVoy
        Assert.True(oImEx.SaveToDB(), oImEx.ErrorMessage)
        Dim lKey As Integer = oImEx.ConMImExID
        ' Delete takes the record's key explicitly.
        Assert.True(oImEx.Delete(lKey), oImEx.ErrorMessage)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select ConMImExID From ConMImEx Where ConMImExID=" & lKey).Rows.Count)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select OrderVslvoyageID From SvcOrderVslvoyage Where OrderVslvoyageID=" & lVoy).Rows.Count)
    End Sub
End Class
