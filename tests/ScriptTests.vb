Imports Xunit

' 031 SysScript: a VB server script compiled at run time (Mono's VBCodeProvider runs stubs/vbnc, which must be on PATH) and run against the service.
Public Class ScriptTests
    <Fact>
    Public Sub CompilesAndRunsServerScriptAgainstTheService()
        Dim o = TestDB.Service()
        Dim oRet As New Fennoza.SysScript.SysBaseAjax
        ' As TestScript runs it: references by file name from the program's folder.
        Dim oScript As New Fennoza.SysScript.SysScript(False)
        oScript.SourceCode = "Dim oRet As Fennoza.SysScript.SysBaseAjax = oRetPara(0)" & vbLf &
            "Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(""Select Count(*) As N From MTEmployee Where EmployeeNo='"" & oArrPara(0) & ""'"")" & vbLf &
            "oRet.AddRetPara(""Count"", rs.Fields(""N"").Value)" & vbLf &
            "oRet.AddRetPara(""Name"", UCase(oArrPara(0)) & "" ok"")"
        Assert.True(oScript.Running(o, New Object() {"admin"}, New Object() {oRet}))
        Dim x = XElement.Parse(oRet.MakeRetXML())
        Assert.Equal("1", x.Element("Result").Value)
        Assert.Equal("1", x.Element("Count").Value)
        Assert.Equal("ADMIN ok", x.Element("Name").Value)
    End Sub

    <Fact>
    Public Sub AScriptThatThrowsIsNotReportedAsRun()
        Dim oScript As New Fennoza.SysScript.SysScript(False)
        oScript.SourceCode = "Throw New Exception(""no such order"")"
        Assert.Contains("no such order", Assert.ThrowsAny(Of Exception)(Function() oScript.Running(TestDB.Service(), New Object() {}, New Object() {})).Message)
    End Sub

    <Fact>
    Public Sub ReturnsElevenParameters()
        Dim oRet As New Fennoza.SysScript.SysBaseAjax
        For i = 1 To 11
            oRet.AddRetPara("P" & i, CStr(i))
        Next
        Assert.Equal("11", XElement.Parse(oRet.MakeRetXML()).Element("P11").Value)
    End Sub
End Class
