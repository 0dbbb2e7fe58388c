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

    Private Function List(ByVal oSite As SiteSession, ByVal lPrv As Integer, ByVal lFormIndex As Integer) As String
        Return Text.RegularExpressions.Regex.Match(oSite.Send("SysUserGroupControlSet.aspx?MainKey=" & lPrv), "<xml id='xmlDataListViewMy" & lFormIndex & "'>.*?</xml>").Value
    End Function
End Class
