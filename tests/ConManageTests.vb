Imports Xunit

' 026 container management: a container operation is saved and its first step is marked done.
Public Class ConManageTests
    <Fact>
    Public Sub OperationStepIsMarkedDone()
        Dim o = TestDB.Service()
        Dim oOp As New Fennoza.AWConManage.ConMOperate
        Assert.True(oOp.SetService(o))
        oOp.OperateNote = "提箱"
        Assert.True(oOp.SaveToDB(0, -1))
        Assert.True(oOp.ConMOperateID > 0)
        Assert.True(oOp.OverOperate(False, oOp.ConMOperateID, 1, "done", True, "P01", "2026-03-01", "08:30"))
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select Op1Flag,Op1PersonNo,OperateNote From ConMOperate Where ConMOperateID=" & oOp.ConMOperateID)
        Assert.Equal(1, CInt(dt.Rows(0)("Op1Flag")))
        Assert.Equal("P01", dt.Rows(0)("Op1PersonNo"))
        Assert.Equal("提箱 done", dt.Rows(0)("OperateNote"))
    End Sub
End Class
