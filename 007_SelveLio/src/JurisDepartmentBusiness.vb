' Creates JurisDepartment rows that link a department number to one parent record: a customer base
' record, a project or an agreement. MakeJurisDepartment routes on the numeric parent type to one
' of three makers. Each maker first queries JurisDepartment for an existing row with the same
' parent number and department number, and refuses a duplicate. It then resets this object, fills
' the fields, stamps the current time and maker, and saves through the inherited SaveToDB. The
' agreement maker also loads the agreement and adds the same department to that agreement's
' customer base record before building its own row, so one instance is filled and saved twice on
' that path. Failures come back as False with text in ErrorMessage.
Imports CalvoBex

''' <summary>
''' 授权部门信息
''' </summary>
''' <remarks></remarks>
Public Class JurisDepartmentBusiness
    Inherits JurisDepartment

#Region "业务对象"

#Region "定义数据变量"

#End Region


#Region " 事务逻辑"

    '新增一个业务对象
    ''' <summary>
    '''  新增一个业务对象:根据设定的类型，调用不同的方法
    ''' </summary>
    ''' <param name="strDepNo">部门编号</param>
    ''' <param name="strFatherKey">父节点主键</param>
    ''' <param name="lType">父节点类型（1客户，2项目，3协议）</param>
    Public Function MakeJurisDepartment(ByVal strDepNo As String, ByVal strFatherKey As String, ByVal lType As Integer) As Boolean
        ' Example: lType 3 with strFatherKey "A01" passes "A01" on as the agreement number, while
        ' 0, 4 or any other value returns False before any query is run.
        Select Case lType
            Case 1       '客户基本资料
                Return MakeBaseJurisDepartment(strDepNo, strFatherKey)
            Case 2       '客户项目
                Return MakeProbjurisDepartment(strDepNo, strFatherKey)
            Case 3       '合作协议
                Return MakeAgreementJurisDepartment(strDepNo, strFatherKey)
            Case Else
                ErrorMessage = "添加失败，参数错误！"
                Return False
        End Select

    End Function

    ''' <summary>
    ''' 客户基本资料建立时增加部门
    ''' </summary>
    ''' <param name="strDepNo">部门编号</param>
    ''' <param name="strCRMBaseNo">基本资料编号</param>
    Public Function MakeBaseJurisDepartment(ByVal strDepNo As String, ByVal strCRMBaseNo As String) As Boolean
        Dim strSQL As String = ""
        Dim objData As DataTable = Nothing

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select "
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment.JurisDepartmentID "
        strSQL = strSQL & vbCrLf & "From "
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment "
        strSQL = strSQL & vbCrLf & "Where "
        ' Both values pass through SB_FormatSQLString before being placed inside the quotes. The
        ' pair (CRMBaseNo, DepartmentNo) is what counts as a duplicate, so the same department
        ' under another customer is accepted.
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment.CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "' "
        strSQL = strSQL & vbCrLf & vbTab & "And JurisDepartment.DepartmentNo='" & G_objService.SB_FormatSQLString(strDepNo) & "'"
        objData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If objData.Rows.Count > 0 Then
            ErrorMessage = "公司编号：" & strDepNo & " 在客户中以存在。请勿重复添加！"
            Return False
        End If

        '清除旧值，保存到数据库
        Call ClearData()
        ' This point is reached only after the duplicate check passes, so a rejected call returns
        ' before ClearData and the object keeps the fields it had. Only the customer base column
        ' is filled for this kind of row.
        Me.CRMBaseNo = strCRMBaseNo
        Me.DepartmentNo = strDepNo
        Me.MakingDate = Now()
        '设置制单人
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' When the save fails, the department number and a fixed text are put in front of whatever
        ' message SaveToDB left in ErrorMessage.
        If Not Me.SaveToDB() Then
            ErrorMessage = "公司编号：" & strDepNo & " 保存失败！" & ErrorMessage
            Return False
        End If

        '返回。

        Return True
    End Function

    ''' <summary>
    '''  项目资料建立时增加部门
    ''' </summary>
    ''' <param name="strDepNo">部门编号</param>
    ''' <param name="strCRMProObjectNo">项目编号</param>
    Public Function MakeProbjurisDepartment(ByVal strDepNo As String, ByVal strCRMProObjectNo As String) As Boolean
        Dim strSQL As String = ""
        Dim objData As DataTable = Nothing

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select "
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment.JurisDepartmentID "
        strSQL = strSQL & vbCrLf & "From "
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment "
        strSQL = strSQL & vbCrLf & "Where "
        ' Project rows follow the same rule: one row per (CRMProObjectNo, DepartmentNo) pair.
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment.CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "' "
        strSQL = strSQL & vbCrLf & vbTab & "And JurisDepartment.DepartmentNo='" & G_objService.SB_FormatSQLString(strDepNo) & "'"
        objData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If objData.Rows.Count > 0 Then
            ErrorMessage = "公司编号：" & strDepNo & " 在项目中以存在。请勿重复添加！"
            Return False
        End If

        '清除旧值，保存到数据库
        Call ClearData()
        Me.CRMProObjectNo = strCRMProObjectNo
        Me.DepartmentNo = strDepNo
        Me.MakingDate = Now()
        '设置制单人
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not Me.SaveToDB() Then
            ErrorMessage = "公司编号：" & strDepNo & " 保存失败！" & ErrorMessage
            Return False
        End If

        '返回。

        Return True
    End Function


    ''' <summary>
    ''' 客户合作协议建立时增加部门
    ''' </summary>
    ''' <param name="strDepNo">部门编号</param>
    ''' <param name="strCRMAgreementNo">协议编号</param>
    Public Function MakeAgreementJurisDepartment(ByVal strDepNo As String, ByVal strCRMAgreementNo As String) As Boolean
        Dim strSQL As String = ""
        Dim objData As DataTable = Nothing
        Dim objAgreement As CRMAgreement

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select "
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment.JurisDepartmentID "
        strSQL = strSQL & vbCrLf & "From "
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment "
        strSQL = strSQL & vbCrLf & "Where "
        strSQL = strSQL & vbCrLf & vbTab & "JurisDepartment.CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "' "
        strSQL = strSQL & vbCrLf & vbTab & "And JurisDepartment.DepartmentNo='" & G_objService.SB_FormatSQLString(strDepNo) & "'"
        ' This duplicate query runs before the base-record step below, so its result reflects the
        ' table as it stood when the call began.
        objData = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        objAgreement = New CRMAgreement
        objAgreement.SetService(G_objService)
        ' CRMBaseNo for the base-record step is read from whatever this load leaves in
        ' objAgreement.
        objAgreement.LoadFromDB(strCRMAgreementNo)

        '给基本资料增加一个部门编号
        Me.MakeBaseJurisDepartment(strDepNo, objAgreement.CRMBaseNo)

        '判断是否已经添加过
        If objData.Rows.Count > 0 Then
            ' By this point the base-record step has already run, so the agreement's customer can
            ' gain a department row even when this check returns False. This message also replaces
            ' any message that step left.
            ErrorMessage = "公司编号：" & strDepNo & " 在协议中以存在。请勿重复添加！"
            Return False
        End If

        '清除旧值，保存到数据库
        Call ClearData()
        ' ClearData runs again just before this line because MakeBaseJurisDepartment has just
        ' filled, and possibly saved, this same object with the customer base number.
        Me.CRMAgreementNo = strCRMAgreementNo
        Me.DepartmentNo = strDepNo
        Me.MakingDate = Now()
        '设置制单人
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not Me.SaveToDB() Then
            ' A True result from this method can still leave ErrorMessage holding the base-record
            ' step's duplicate message, because nothing here clears it.
            ErrorMessage = "公司编号：" & strDepNo & " 保存失败！" & ErrorMessage
            Return False
        End If

        '返回。

        Return True

    End Function


#End Region
#End Region

End Class
