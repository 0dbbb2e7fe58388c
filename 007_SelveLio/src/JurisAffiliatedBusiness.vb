' Records an AffiliatedNo under a customer (CRMBaseNo), a project (CRMProObjectNo) or an agreement
' (CRMAgreementNo) by inserting JurisAffiliated rows, using the inherited object itself as the row
' buffer. Each grant first queries for a row with the same parent number and AffiliatedNo and
' refuses duplicates. It then calls ClearData, sets the fields through the property setters and
' lets SaveToDB insert, because the status stays Unready. An agreement grant also loads the
' agreement's customer number and grants the same AffiliatedNo there before inserting its own row.
Option Strict Off
Option Explicit On

Public Class JurisAffiliatedBusiness

    Inherits JurisAffiliated

    ''' <summary>
    ''' 添加下属权限 
    ''' </summary>
    Public Function MakeJurisAffiliated(ByVal strAffiliatedNo As String, ByVal strFatherKey As String, ByVal lType As Integer) As Boolean
        '   添加 下属权限
        '   1 客户
        '   2 项目
        '   3 协议
        Select Case lType
            Case 1
                '   客户
                Return MakeBaseJurisAffiliated(strAffiliatedNo, strFatherKey)
            Case 2
                '   项目
                Return MakeProbJurisAffiliated(strAffiliatedNo, strFatherKey)
            Case 3
                '   协议
                Return MakeAgreementJurisAffiliated(strAffiliatedNo, strFatherKey)
            ' Any other lType leaves the object untouched and returns False with ErrorMessage
            ' replaced.
            Case Else
                ErrorMessage = "添加失败，参数错误！"
                Return False
        End Select

    End Function


    ''' <summary>
    ''' 添加 客户 下属区域 权限
    ''' </summary>
    Public Function MakeBaseJurisAffiliated(ByVal strAffiliatedNo As String, ByVal strCRMBaseNo As String) As Boolean
        ' Rows inserted by the project and agreement grants here leave CRMBaseNo empty, so they
        ' count as duplicates in this query only when the customer number passed is itself empty.
        Dim strSQL As String = ""
        Dim dtTable As DataTable = Nothing

        '   检查是否已添加
        strSQL = ""
        strSQL += vbCrLf & "Select "
        strSQL += vbCrLf & vbTab & "JurisAffiliated.JurisAffiliatedID "
        strSQL += vbCrLf & "From "
        strSQL += vbCrLf & vbTab & "JurisAffiliated "
        strSQL += vbCrLf & "Where "
        strSQL += vbCrLf & vbTab & "JurisAffiliated.CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "' "
        strSQL += vbCrLf & vbTab & "And JurisAffiliated.AffiliatedNo='" & G_objService.SB_FormatSQLString(strAffiliatedNo) & "'"
        dtTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' Any matching row stops the grant before the object is changed, with ErrorMessage
        ' replaced by the duplicate message.
        If dtTable.Rows.Count > 0 Then
            ErrorMessage = "区域编号：" & strAffiliatedNo & " 在客户中以存在。请勿重复添加！"
            Return False
        End If

        '   添加
        Call ClearData()
        ' After ClearData the status is Unready and the setters keep it so, so the SaveToDB below
        ' inserts a new row instead of updating a row held before.
        CRMBaseNo = strCRMBaseNo
        AffiliatedNo = strAffiliatedNo
        MakingDate = Now()
        MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            ' The save-failure text is placed before ErrorMessage, which already holds whatever
            ' SaveToDB appended.
            ErrorMessage = "区域编号：" & strAffiliatedNo & " 保存失败！" & ErrorMessage
            Return False
        End If
        ' On success the object holds the inserted row, Ready and carrying its new ID.
        Return True
    End Function

    ''' <summary>
    ''' 添加 项目 下属区域 权限
    ''' </summary>
    Public Function MakeProbJurisAffiliated(ByVal strAffiliatedNo As String, ByVal strCRMProObjectNo As String) As Boolean
        Dim strSQL As String = ""
        Dim dtTable As DataTable = Nothing

        '   检查是否已添加
        strSQL = ""
        strSQL += vbCrLf & "Select "
        strSQL += vbCrLf & vbTab & "JurisAffiliated.JurisAffiliatedID "
        strSQL += vbCrLf & "From "
        strSQL += vbCrLf & vbTab & "JurisAffiliated "
        strSQL += vbCrLf & "Where "
        strSQL += vbCrLf & vbTab & "JurisAffiliated.CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "' "
        strSQL += vbCrLf & vbTab & "And JurisAffiliated.AffiliatedNo='" & G_objService.SB_FormatSQLString(strAffiliatedNo) & "'"
        ' Same duplicate check as the customer grant, keyed on CRMProObjectNo instead of
        ' CRMBaseNo.
        dtTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtTable.Rows.Count > 0 Then
            ErrorMessage = "区域编号：" & strAffiliatedNo & " 在项目中以存在。请勿重复添加！"
            Return False
        End If

        '   添加
        Call ClearData()
        CRMProObjectNo = strCRMProObjectNo
        AffiliatedNo = strAffiliatedNo
        MakingDate = Now()
        MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            ErrorMessage = "区域编号：" & strAffiliatedNo & " 保存失败！" & ErrorMessage
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 添加 协议 下属区域 权限
    ''' </summary>
    Public Function MakeAgreementJurisAffiliated(ByVal strAffiliatedNo As String, ByVal strCRMAgreementNo As String) As Boolean
        Dim objAgreement As CRMAgreement
        Dim strSQL As String = ""
        Dim dtTable As DataTable = Nothing

        '   检查是否已添加
        strSQL = ""
        strSQL += vbCrLf & "Select "
        strSQL += vbCrLf & vbTab & "JurisAffiliated.JurisAffiliatedID "
        strSQL += vbCrLf & "From "
        strSQL += vbCrLf & vbTab & "JurisAffiliated "
        strSQL += vbCrLf & "Where "
        strSQL += vbCrLf & vbTab & "JurisAffiliated.CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "' "
        strSQL += vbCrLf & vbTab & "And JurisAffiliated.AffiliatedNo='" & G_objService.SB_FormatSQLString(strAffiliatedNo) & "'"
        dtTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtTable.Rows.Count > 0 Then
            ErrorMessage = "区域编号：" & strAffiliatedNo & " 在协议中以存在。请勿重复添加！"
            Return False
        End If

        '   获取 相应的 客户编号 
        objAgreement = New CRMAgreement
        ' The customer number comes from a CRMAgreement loaded by the agreement number; if it
        ' cannot be loaded, nothing is inserted.
        objAgreement.SetService(G_objService)
        If Not objAgreement.LoadFromDB(strCRMAgreementNo) Then
            ErrorMessage = "区域编号：" & strAffiliatedNo & " 保存失败！"
            Return False
        End If

        ' The customer grant is attempted after the duplicate check, and its result is ignored:
        ' an area the customer already holds does not block the agreement grant.
        Call MakeBaseJurisAffiliated(strAffiliatedNo, objAgreement.CRMBaseNo)

        '   添加
        Call ClearData()
        ' MakeBaseJurisAffiliated filled and possibly saved this same object, so it is cleared
        ' again before the agreement row is built; ErrorMessage may still hold that customer
        ' grant's message even when this method returns True.
        CRMAgreementNo = strCRMAgreementNo
        AffiliatedNo = strAffiliatedNo
        MakingDate = Now()
        MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            ErrorMessage = "区域编号：" & strAffiliatedNo & " 保存失败！" & ErrorMessage
            Return False
        End If

        Return True
    End Function
End Class
