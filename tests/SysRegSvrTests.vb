Imports Xunit

' SysRegSvr's connection test (frmRegSvr.TestDBConfig) reads ConnString from DB.Config beside the program.
Public Class SysRegSvrTests
    <Fact>
    Public Sub ConnectionTestPassesOnTheStandInAndFailsOnAWrongServer()
        ' Windows Forms under Mono needs an X display: run-tests.sh runs the tests under xvfb-run.
        Dim strConfig = AppDomain.CurrentDomain.BaseDirectory & "DB.Config"
        Dim strKept = IO.File.ReadAllText(strConfig)
        Using frm As New SysRegSvr.frmRegSvr
            frm.Show()
            Dim strMSG = ""
            Assert.True(frm.TestDBConfig(strMSG), strMSG)
            Try
                Dim x = XDocument.Load(strConfig)
                x.Root.Element("ConnString").Value = "Provider=SQLOLEDB;Data Source=127.0.0.1,1;Initial Catalog=AW;User ID=sa;Password=sa;Connect Timeout=2"
                x.Save(strConfig)
                strMSG = ""
                Assert.False(frm.TestDBConfig(strMSG))
                Assert.Contains("DB.CONFIG", strMSG)
            Finally
                IO.File.WriteAllText(strConfig, strKept)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RegistrationIsRefused()
        ' TTCS (the internal company number) skips the vendor's certificate server; the registration itself goes
        ' through the licence component (Sys_GetSysPara 500000001), which refuses: no key, nothing passes.
        Using frm As New SysRegSvr.frmRegSvr
            frm.Show()
            Find(Of System.Windows.Forms.TextBox)(frm, "txtCompanyID").Text = "TTCS"
            Assert.Contains("数据库服务器数据连接测试成功！", String.Join("|", Click(frm, "BtnTest")))
            Assert.Equal({"程序注册失败!请检查数据连接等参数信息!"}, Click(frm, "BtnReg").ToArray())
        End Using
    End Sub
End Class
