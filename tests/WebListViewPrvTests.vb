Imports Xunit

' List views of the user-group setting pages (db/98_lists_tms_rep.sql): the rows SvcSysOperate adds from the chosen keys, through the running site.
Public Class WebListViewPrvTests
    <Fact>
    Public Sub UserGroupControlSetListsControlsAddedToItsGroup()
        Dim strTag As String = "btn" & Now.Ticks.ToString
        Dim lItem = TestDB.Service().DB_GetInsertID("Insert Into SysPrvControlItem (FormListIndex,ControlName,ControlDesc) Values (3301,'" & strTag & "','')")
        Dim lPrv As Integer = 900000000 + CInt(Now.Ticks Mod 90000000)
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Assert.Contains(strTag, List(oSite, lPrv, 3302))                  ' the control items to choose from
        Assert.DoesNotContain(strTag, List(oSite, lPrv, 3301))
        oSite.Send("SvcSysOperate.aspx", "<MethodPara><OPType>35</OPType><Para1 Value='" & lPrv & "'/><Para2 Value='" & lItem & "'/></MethodPara>")
        Assert.Contains("<CL>" & strTag & "</CL>", List(oSite, lPrv, 3301))   ' the group's locked controls
        Assert.DoesNotContain(strTag, List(oSite, lPrv + 1, 3301))           ' another group: not listed
        Assert.DoesNotContain("xmlDataListViewMy3301", oSite.Send("SysUserGroupControlSet.aspx?MainKey=0"))   ' no group: the lists are not run
    End Sub

    ' Removing two of a group's locked controls at once (OPType 36, their PrvControlIDs) removes both.
    <Fact>
    Public Sub UserGroupControlsRemovedTogether()
        Dim strTag As String = "btn" & Now.Ticks.ToString
        Dim lItemA = TestDB.Service().DB_GetInsertID("Insert Into SysPrvControlItem (FormListIndex,ControlName,ControlDesc) Values (3301,'" & strTag & "A','')")
        Dim lItemB = TestDB.Service().DB_GetInsertID("Insert Into SysPrvControlItem (FormListIndex,ControlName,ControlDesc) Values (3301,'" & strTag & "B','')")
        Dim lPrv As Integer = 900000000 + CInt(Now.Ticks Mod 90000000)
        Dim oSite As New SiteSession
        oSite.Login("admin")
        oSite.Send("SvcSysOperate.aspx", "<MethodPara><OPType>35</OPType><Para1 Value='" & lPrv & "'/><Para2 Value='" & lItemA & "," & lItemB & "'/></MethodPara>")
        Dim oIDs = TestDB.Service().DB_ExecSelectSQLTable("Select PrvControlID From SysPrvControl Where PreviligeID=" & lPrv, False).Rows
        Assert.Equal(2, oIDs.Count)
        oSite.Send("SvcSysOperate.aspx", "<MethodPara><OPType>36</OPType><Para1 Value='" & oIDs(0)(0) & "," & oIDs(1)(0) & "'/></MethodPara>")
        Assert.DoesNotContain(strTag, List(oSite, lPrv, 3301))
    End Sub

    ' Saving the desktop layout (OPType 47) replaces the rows of the user's own privilege group only.
    <Fact>
    Public Sub DesktopSaveKeepsOtherGroupsRows()
        Dim lOther As Integer = 900000000 + CInt(Now.Ticks Mod 90000000)
        Dim lRow = TestDB.Service().DB_GetInsertID("Insert Into SysDeskTopUser (PreviligeID,DeskTopItemID,RowIndex,OrderIndex) Values (" & lOther & ",5,1,1)")
        Dim oSite As New SiteSession
        oSite.Login("admin")
        oSite.Send("SvcSysOperate.aspx", "<MethodPara><OPType>47</OPType><Para2 Value='1:5'/></MethodPara>")
        Assert.Equal(1, TestDB.Service().DB_ExecSelectSQLTable("Select DeskTopUserID From SysDeskTopUser Where DeskTopUserID=" & lRow, False).Rows.Count)
    End Sub

    Private Function List(ByVal oSite As SiteSession, ByVal lPrv As Integer, ByVal lFormIndex As Integer) As String
        Return Text.RegularExpressions.Regex.Match(oSite.Send("SysUserGroupControlSet.aspx?MainKey=" & lPrv), "<xml id='xmlDataListViewMy" & lFormIndex & "'>.*?</xml>").Value
    End Function
End Class
