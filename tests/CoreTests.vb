Imports Xunit

' The core's jobs through SysServer: captions, settings, constants, flow numbers, login, number spelling.
Public Class CoreTests
    <Fact>
    Public Sub CaptionSettingAndConstantComeFromTheDatabase()
        Dim o = TestDB.Service()
        Assert.Equal("保存", o.DB_GetFieldCaption(7004008))
        Assert.Equal("100", o.DB_GetSystemValue(10115))
        Assert.Equal("USD", o.DB_ConstConvert(False, 41, 1))
    End Sub

    <Fact>
    Public Sub SuccessiveFlowNumbersDiffer()
        Dim o = TestDB.Service()
        Dim strFirst = o.FL_GenerateFlowNo(900000)
        Dim strSecond = o.FL_GenerateFlowNo(900000)
        Assert.NotEqual("", strFirst)
        Assert.NotEqual(strFirst, strSecond)
    End Sub

    <Fact>
    Public Sub LoginRefusesAWrongPasswordAndTakesTheRightOne()
        Dim o = TestDB.Service()
        Assert.False(o.LG_Login("admin", "wrong", 0, Nothing, ""))
        Assert.Equal("密码错误!", o.ErrorMessage)
        Assert.True(o.LG_Login("admin", "admin", 0, Nothing, ""))
        Assert.Equal("admin", o.LG_GetParaStr(101))
    End Sub

    <Fact>
    Public Sub NumbersAreSpelledInChineseAndEnglish()
        Dim o As New CalvoBex.SysServer
        Assert.Equal("壹仟贰佰叁拾肆圆伍角整", o.SB_ConvertNumToChinese(1234.5))
        Assert.StartsWith("ONE THOUSAND, TWO HUNDRED AND THIRTY-FOUR", o.SB_ConvertNumToEnglish(1234).ToUpper())
    End Sub
End Class
