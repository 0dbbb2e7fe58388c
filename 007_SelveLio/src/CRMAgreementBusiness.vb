' Applies three workflow actions to one agreement row, chosen by its agreement number: extending
' the filing period, changing the contract state, and changing the state while recording who
' voided it and when. Each action first reloads the agreement through the inherited LoadFromDB. If
' a check fails, it sets the inherited ErrorMessage and returns False without writing anything.
' The filing delay is written back through the inherited SaveToDB. Both state changes are written
' with a direct UPDATE statement, so the loaded object serves only for the checks.
Imports ADODB
Imports CalvoBex.SysConst
Public Class CRMAgreementBusiness
    Inherits CRMAgreement

#Region " Public Method "

    Public Function MakeFilingDelay(ByVal strMyCRMAgreementNo As String) As Boolean
        ' 更新延期日期
        If strMyCRMAgreementNo.Length <= 0 Then
            Me.ErrorMessage = "协议编号出现错误，请重新刷新页面数据！"
            Return False
        End If

        G_objService.Sys_WriteDebug("", strMyCRMAgreementNo)
        ' 加载信息
        If Not Me.LoadFromDB(strMyCRMAgreementNo) Then
            Me.ErrorMessage = "数据加载失败，" & Me.ErrorMessage
            Return False
        End If
        ' 1900-01-01 is the empty-date value, and without a deadline end there is no base date to
        ' extend from.
        If Me.DeadlineEndDate = CDate("1900-01-01") Then
            Me.ErrorMessage = "协议期限截止日期不存在。不可操作！！"
            Return False
        End If
        ' A delay is granted only once: any DelayDate already set blocks a second extension.
        If Me.DelayDate <> CDate("1900-01-01") Then
            Me.ErrorMessage = "备案期限以延期，不可重复操作！"
            Return False
        End If

        ' 保存数据
        Dim dtDate As Date = DateAdd("M", 6, Me.DeadlineEndDate)
        ' The new date is six calendar months after the deadline end, and DateAdd clamps to the
        ' end of the month, so a deadline on the 31st gives the 30th when the target month has 30
        ' days; formatting to text and parsing back keeps whole seconds only.
        Me.DelayDate = CDate(Format(dtDate, "yyyy-MM-dd HH:mm:ss"))
        Return Me.SaveToDB()
    End Function

    ''' <summary>
    ''' 设置审核状态
    ''' </summary>
    ''' <param name="strMyCRMAgreementNo">协议编号</param>
    ''' <param name="lMyContractStates">状态枚举值</param>
    Public Function MakeReview(ByVal strMyCRMAgreementNo As String, lMyContractStates As Integer) As Boolean
        ' 判断是否输入
        If strMyCRMAgreementNo.Length <= 0 Then
            Me.ErrorMessage = "协议编号出现错误！请重新刷新页面！"
            Return False
        End If
        '加载该合同信息
        If Not Me.LoadFromDB(strMyCRMAgreementNo) Then
            Me.ErrorMessage = "加载协议信息失败，" & Me.ErrorMessage
            Return False
        End If
        '判断存在
        If Me.ContractStates = lMyContractStates Then
            ' The check is against the state just loaded, so asking for the current state is
            ' refused rather than rewritten.
            Me.ErrorMessage = "客户已经是当前状态，不可重复修改！"
            Return False
        End If

        ' 保存数据
        Dim Sql As String = "Update CRMAgreement Set ContractStates='" & lMyContractStates & "'" & " Where  CRMAgreementNo = '" & G_objService.SB_FormatSQLString(CStr(strMyCRMAgreementNo)) & "'"
        ' Only ContractStates is written, as a quoted value, for the row whose agreement number
        ' has been passed through SB_FormatSQLString.
        If G_objService.DB_ExecUpdateSQL(Sql, False) = False Then
            Me.ErrorMessage = "数据保存失败！"
            Return False
        Else
            Return True
        End If


    End Function
    ''' <summary>
    ''' 设置作废状态
    ''' </summary>
    Public Function MakeReviewDelete(ByVal strMyCRMAgreementNo As String, lMyContractStates As Integer) As Boolean
        ' 判断是否输入
        If strMyCRMAgreementNo.Length <= 0 Then
            Me.ErrorMessage = "协议编号出现错误！请重新刷新页面！"
            Return False
        End If
        '加载该合同信息
        If Not Me.LoadFromDB(strMyCRMAgreementNo) Then
            Me.ErrorMessage = "加载协议信息失败，" & Me.ErrorMessage
            Return False
        End If
        '判断存在
        If Me.ContractStates = lMyContractStates Then
            Me.ErrorMessage = "客户已经是当前状态，不可重复修改！"
            Return False
        End If
        ' 保存数据
        Dim Sql As String = "Update CRMAgreement Set ContractStates='" & lMyContractStates & "',DeletePersonNo='" & G_objService.LG_GetParaStr(101) & "' ,DeleteDate='" & Now & "'" & " Where  CRMAgreementNo = '" & G_objService.SB_FormatSQLString(CStr(strMyCRMAgreementNo)) & "'"
        ' Besides the state, this stores the service's parameter 101 as DeletePersonNo and the
        ' current local time, in its default string form, as DeleteDate.
        If G_objService.DB_ExecUpdateSQL(Sql, False) = False Then
            Me.ErrorMessage = "数据保存失败！"
            Return False
        Else
            Return True
        End If

    End Function

#End Region

End Class
