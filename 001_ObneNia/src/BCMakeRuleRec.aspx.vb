' Shows and saves one barcode-rule record held in oBCMakeRule. On first load the record is either
' read by m_lKeyID or given default values for a new entry, and ShowFrObj copies it into the form
' controls. On save, SaveToObj copies the controls back. Editing reloads the stored record first,
' then overwrites it with the form values. A new record is rejected when IsExist finds a row with
' the same MakeCargoNo.
Imports Fennoza.AWWMSMain
Imports WelraVio.CustomControls
Imports CalvoBex.SysConst

Public Class BCMakeRuleRec
    Inherits WelraVio.SysPageBase
    Public oBCMakeRule As New BCMakeRule

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '用此代码块将页设置为回送以将其初始化
        oBCMakeRule.SetService(G_objService)
        oBCMakeRule.Delete(-1)
        If IsPostBack = False Then
            '在pageload事件中加载值
            If m_lKeyID > 0 Then
                ' When loading fails, ShowFrObj is skipped, so the controls stay empty and the
                ' error text is written straight into the response.
                If oBCMakeRule.LoadFromDB(m_lKeyID) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" + oBCMakeRule.ErrorMessage
                    Response.Write(oBCMakeRule.ErrorMessage)
                End If
            Else
                ' A new record gets fixed defaults, the current time and the value from
                ' LG_GetParaStr(101) before ShowFrObj, so these show in the form and the user can
                ' still change them.
                oBCMakeRule.MakeType5No = CStr(241)
                oBCMakeRule.MakeType7No = CStr(329)
                oBCMakeRule.MakingDate = Now
                oBCMakeRule.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        Else

        End If

        '用此代码块将页设置为回送以将其初始化
        m_lInputChkIdx = 45870 '记录输入检查点号
        ' These setup lines run on every request, postbacks included, not only on the first load.
        mtBCOrderObjectNo.SelPara = "BCOrderObjectNo"
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008) '"保存"
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009) '"保存输入项的内容"
        mtMakeType1No.SelPara = "MakeType1No"
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bRet As Boolean
        If m_lKeyID > 0 Then '修改
            ' The edit path reloads the stored record before SaveToObj, so the object holds that
            ' row and the form values then replace its fields.
            bRet = oBCMakeRule.LoadFromDB(m_lKeyID)
            If bRet Then
                SaveToObj()
                bRet = oBCMakeRule.SaveToDB()
                If (bRet = True) Then
                    ' After a successful edit, status value 2 is kept in view state under
                    ' VS_ObjStatus for later requests.
                    Me.ViewState("VS_ObjStatus") = CType(2, SysObjStatusConstants)
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oBCMakeRule.ObjStatus) & "Save Data Error!" + oBCMakeRule.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oBCMakeRule.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            SaveToObj()
            ' The duplicate check runs only for new records and uses the MakeCargoNo just copied
            ' from the form, so an edit never runs it.
            Dim bExist As Boolean = IsExist(oBCMakeRule.MakeCargoNo)
            If (bExist = True) Then
                Response.Write("<script>alert('该物料的条码关系已维护, 无法再次维护')</script>")
                ' Leaves without saving; the written script shows the alert in the browser.
                Return
            End If
            bRet = oBCMakeRule.SaveToDB()
            If (bRet = True) Then
                ' The new record's ID is handed on as a string once the insert succeeds.
                PageAfterSaveInit(CStr(oBCMakeRule.BCMakeRuleID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oBCMakeRule.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' 判断条码是否已维护
    ''' </summary>
    ''' <param name="strNo"></param>
    ''' <returns>true/false</returns>
    ''' <remarks></remarks>
    Private Function IsExist(ByVal strNo As String) As Boolean
        Dim bExist As Boolean = False
        ' An empty number never counts as a duplicate, so new records with a blank MakeCargoNo
        ' always reach SaveToDB.
        If (strNo.Length = 0) Then
            Return bExist
        End If
        Dim oRs As ADODB.Recordset
        Dim strSQL As String = ""
        ' The value is trimmed and its single quotes are doubled so it stays inside the SQL
        ' literal, e.g. " A'1 " becomes 'A''1'.
        strSQL = " select * from BCMakeRule where MakeCargoNo ='" & Replace(Trim(strNo), "'", "''") & "'"
        oRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Any matching row makes the result True; only an empty result returns False.
        If (oRs.EOF = True) Then
            Return bExist
        Else
            bExist = True
            Return bExist
        End If

    End Function

    '条码信息

    Private Sub ShowFrObj()
        ' SaveToObj mirrors this method field for field, so a new field must be added to both.
        ' MakeType3No uses a text box where the other type numbers use mt controls.
        mtMakeCargoNo.Value = oBCMakeRule.MakeCargoNo
        txtMakeStyle1.Value = oBCMakeRule.MakeStyle1
        txtMakeStyle2.Value = oBCMakeRule.MakeStyle2
        txtExampleCode.Value = oBCMakeRule.ExampleCode
        mtMakeType1No.Value = oBCMakeRule.MakeType1No
        mtMakeType2No.Value = oBCMakeRule.MakeType2No
        txtMakeType3No.Value = oBCMakeRule.MakeType3No
        mtMakeType4No.Value = oBCMakeRule.MakeType4No
        mtMakeType5No.Value = oBCMakeRule.MakeType5No
        mtMakeType6No.Value = oBCMakeRule.MakeType6No
        mtMakeType7No.Value = oBCMakeRule.MakeType7No
        mtMakeType8No.Value = oBCMakeRule.MakeType8No
        mtMakeType9No.Value = oBCMakeRule.MakeType9No
        txtMakeNote.Value = oBCMakeRule.MakeNote
        dtMakingDate.Value = oBCMakeRule.MakingDate
        mtMakingPersonNo.Value = oBCMakeRule.MakingPersonNo
    End Sub

    Private Sub SaveToObj()
        oBCMakeRule.MakeCargoNo = mtMakeCargoNo.Value
        oBCMakeRule.MakeStyle1 = txtMakeStyle1.Value
        oBCMakeRule.MakeStyle2 = txtMakeStyle2.Value
        oBCMakeRule.ExampleCode = txtExampleCode.Value
        oBCMakeRule.MakeType1No = mtMakeType1No.Value
        oBCMakeRule.MakeType2No = mtMakeType2No.Value
        oBCMakeRule.MakeType3No = txtMakeType3No.Value
        oBCMakeRule.MakeType4No = mtMakeType4No.Value
        oBCMakeRule.MakeType5No = mtMakeType5No.Value '如果存null,报错,要注意
        oBCMakeRule.MakeType6No = mtMakeType6No.Value
        oBCMakeRule.MakeType7No = mtMakeType7No.Value
        oBCMakeRule.MakeType8No = mtMakeType8No.Value
        oBCMakeRule.MakeType9No = mtMakeType9No.Value
        oBCMakeRule.MakeNote = txtMakeNote.Value
        oBCMakeRule.MakingDate = dtMakingDate.Value
        oBCMakeRule.MakingPersonNo = mtMakingPersonNo.Value

    End Sub

    Private Sub PrvCheck()
        ' The object itself is passed with 0 so the base page's permission check works on this
        ' record.
        PageChkPrvObject(0, oBCMakeRule)
    End Sub
End Class
