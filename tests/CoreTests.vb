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

    ' A rule with a start value begins at that value when its counter restarts, as it does for its first number.
    <Fact>
    Public Sub FlowNumberStartsAtTheRuleStartValue()
        Dim o = TestDB.Service()
        Dim lIdx As Integer = 910000 + (Environment.TickCount And &HFFFF)
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SysFlowNo (FlowNoIndex,ConstHead1,ValidFlag,FlowIndex1,FlowIndex2,FlowNoLength,IntervalType,StepCount,CurrentCount,BackFlag,StartCount) Values (" & lIdx & ",'ST',1,1,5,4,1,1,0,0,10)"))
        Assert.Equal("ST0010", o.FL_GenerateFlowNo(lIdx))
        Assert.Equal("ST0011", o.FL_GenerateFlowNo(lIdx))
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

    ' Codes step by the count asked (0 keeps the start, as a batch's first location or barcode takes it): letters carry over Z, a run of nines widens.
    <Fact>
    Public Sub CodesStepByTheCountAsked()
        Dim o As New CalvoBex.SysServer
        Assert.Equal("A", o.SB_AddStringCount("A", 0))
        Assert.Equal("C", o.SB_AddStringCount("A", 2))
        Assert.Equal("BAA", o.SB_AddStringCount("AZZ"))
        Assert.Equal("A104", o.SB_AddStringCount("A99", 5))
    End Sub
End Class
