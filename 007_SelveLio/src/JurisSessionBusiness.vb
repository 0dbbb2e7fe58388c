' Creates JurisSession rows that link a SessionNo to one parent: a customer base record, a project
' or an agreement. MakeJurisSession routes on the parent type to one of three makers. Each maker
' queries JurisSession for a row with the same parent number and SessionNo, and refuses a
' duplicate. It then calls ClearData, which makes the object Transient with key -1, sets the
' fields and calls SaveToDB, which therefore inserts. The agreement maker first adds the same
' SessionNo to the agreement's customer base record through MakeBaseJurisSession, reusing this
' object, and then builds its own row.
Imports CalvoBex

Public Class JurisSessionBusiness
    Inherits JurisSession

#Region "定义数据变量"

#End Region


#Region " 事务逻辑"

    '新增一个业务对象
    ''' <summary>
    '''  新增一个业务对象:根据设定的类型，调用不同的方法
    ''' </summary>
    ''' <param name="strSessionNo">部门编号</param>
    ''' <param name="strFatherKey">父节点主键</param>
    ''' <param name="lType">父节点类型（1客户，2项目，3协议）</param>
    Public Function MakeJurisSession(ByVal strSessionNo As String, ByVal strFatherKey As String, ByVal lType As Integer) As Boolean
        ' Example: lType 2 with strFatherKey "P07" treats "P07" as a project number, while any
        ' value other than 1, 2 or 3 returns False before any query.
        Select Case lType
            Case 1       '客户基本资料
                Return MakeBaseJurisSession(strSessionNo, strFatherKey)
            Case 2       '客户项目
                Return MakeProbJurisSession(strSessionNo, strFatherKey)
            Case 3       '合作协议
                Return MakeAgreementJurisSession(strSessionNo, strFatherKey)
            Case Else
                ErrorMessage = "添加失败，参数错误！"
                Return False
        End Select


    End Function

    ''' <summary>
    ''' 客户基本资料建立时增加部门
    ''' </summary>
    ''' <param name="strSessionNo">部门编号</param>
    ''' <param name="strCRMBaseNo">基本资料编号</param>
    Public Function MakeBaseJurisSession(ByVal strSessionNo As String, ByVal strCRMBaseNo As String) As Boolean
        Dim strSQL As String = ""
        Dim objData As DataTable = Nothing

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession.JurisSessionID "
        strSQL = strSQL & vbCrLf & "From "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession "
        strSQL = strSQL & vbCrLf & "Where "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession.CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "' "
        strSQL = strSQL & vbCrLf & vbTab & "And JurisSession.SessionNo='" & G_objService.SB_FormatSQLString(strSessionNo) & "'"
        objData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' Duplicates are matched on the pair (CRMBaseNo, SessionNo), so the same SessionNo under
        ' another customer is allowed.
        If objData.Rows.Count > 0 Then
            ErrorMessage = "部门编号：" & strSessionNo & " 在客户中以存在。请勿重复添加！"
            Return False
        End If

        '清除旧值，保存到数据库
        Call ClearData()
        ' ClearData has just made the object Transient, so these setters leave it Transient and
        ' SaveToDB performs an INSERT. The agreement and project columns stay as empty strings.
        Me.CRMBaseNo = strCRMBaseNo
        Me.SessionNo = strSessionNo
        Me.MakingDate = Now()
        '设置制单人
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' When the save fails, the SessionNo is put in front of the text SaveToDB left in
        ' ErrorMessage. When it succeeds, this object holds the new key and is Persistence.
        If Not Me.SaveToDB() Then
            ErrorMessage = "部门编号：" & strSessionNo & " 保存失败！" & ErrorMessage
            Return False
        End If

        '返回。

        Return True
    End Function

    ''' <summary>
    '''  项目资料建立时增加部门
    ''' </summary>
    ''' <param name="strSessionNo">部门编号</param>
    ''' <param name="strCRMProObjectNo">项目编号</param>
    Public Function MakeProbJurisSession(ByVal strSessionNo As String, ByVal strCRMProObjectNo As String) As Boolean
        Dim strSQL As String = ""
        Dim objData As DataTable = Nothing

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession.JurisSessionID "
        strSQL = strSQL & vbCrLf & "From "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession "
        strSQL = strSQL & vbCrLf & "Where "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession.CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "' "
        strSQL = strSQL & vbCrLf & vbTab & "And JurisSession.SessionNo='" & G_objService.SB_FormatSQLString(strSessionNo) & "'"
        objData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' Project rows follow the same rule: one row per (CRMProObjectNo, SessionNo) pair.
        If objData.Rows.Count > 0 Then
            ErrorMessage = "部门编号：" & strSessionNo & " 在项目中以存在。请勿重复添加！"
            Return False
        End If

        '清除旧值，保存到数据库
        Call ClearData()
        Me.CRMProObjectNo = strCRMProObjectNo
        Me.SessionNo = strSessionNo
        Me.MakingDate = Now()
        '设置制单人
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not Me.SaveToDB() Then
            ErrorMessage = "部门编号：" & strSessionNo & " 保存失败！" & ErrorMessage
            Return False
        End If

        '返回。

        Return True
    End Function


    ''' <summary>
    ''' 客户合作协议建立时增加部门
    ''' </summary>
    ''' <param name="strSessionNo">部门编号</param>
    ''' <param name="strCRMAgreementNo">协议编号</param>
    Public Function MakeAgreementJurisSession(ByVal strSessionNo As String, ByVal strCRMAgreementNo As String) As Boolean
        Dim strSQL As String = ""
        Dim objData As DataTable = Nothing
        Dim objAgreement As CRMAgreement

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession.JurisSessionID "
        strSQL = strSQL & vbCrLf & "From "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession "
        strSQL = strSQL & vbCrLf & "Where "
        strSQL = strSQL & vbCrLf & vbTab & "JurisSession.CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "' "
        strSQL = strSQL & vbCrLf & vbTab & "And JurisSession.SessionNo='" & G_objService.SB_FormatSQLString(strSessionNo) & "'"
        ' This query runs before the base-record step, so it sees the table as it stood when the
        ' call began.
        objData = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        objAgreement = New CRMAgreement
        objAgreement.SetService(G_objService)
        ' The agreement is read by its number only to obtain CRMBaseNo for the base-record step.
        objAgreement.LoadFromDB(strCRMAgreementNo)

        '给基本资料增加一个部门编号
        Me.MakeBaseJurisSession(strSessionNo, objAgreement.CRMBaseNo)

        '判断是否已经添加过
        If objData.Rows.Count > 0 Then
            ' The base-record step has already run, so a rejected duplicate here can still leave a
            ' new customer-level row. This message also replaces any message that step left.
            ErrorMessage = "部门编号：" & strSessionNo & " 在协议中以存在。请勿重复添加！"
            Return False
        End If

        '清除旧值，保存到数据库
        Call ClearData()
        ' The ClearData just before this line is needed because MakeBaseJurisSession may have
        ' saved this same object, leaving it Persistence with the base row's key. Without the
        ' reset, these setters would make it Dirty and SaveToDB would update that customer row
        ' instead of inserting the agreement row.
        Me.CRMAgreementNo = strCRMAgreementNo
        Me.SessionNo = strSessionNo
        Me.MakingDate = Now()
        '设置制单人
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' A True result can still leave ErrorMessage holding the base-record step's duplicate
        ' message, because nothing here clears it.
        If Not Me.SaveToDB() Then
            ErrorMessage = "部门编号：" & strSessionNo & " 保存失败！" & ErrorMessage
            Return False
        End If

        '返回。

        Return True

    End Function


#End Region


End Class
