Imports CalvoBex.SysConst
Imports CalvoBex.SysPublicFun

Partial Public Class MTFinItem
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' These controls hold one ledger account's settings; ShowFrObj fills them from oMT and
    ''' SaveToObj reads them back, so adding a field means a control here plus a line in each of
    ''' those two methods.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtFinItemNo As WelraVio.CustomControls.CtlText
    Protected WithEvents ctFinItemLevel As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctFinItemType As WelraVio.CustomControls.CtlConst
    Protected WithEvents txtFinItemNameC As WelraVio.CustomControls.CtlText
    Protected WithEvents txtFinItemNameE As WelraVio.CustomControls.CtlText
    Protected WithEvents ctFinItemDiffCurFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctFinItemDepartmentFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctFinItemCDType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctValidFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctFinItemSessionFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctFinItemUserFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtMakingPersonNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctFinItemCostCenterFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctFinItemObjectFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtMakingDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents ctFinitemexchangeflag As WelraVio.CustomControls.CtlConst
    Protected WithEvents txtFinItemNote As WelraVio.CustomControls.CtlText
    Protected WithEvents ctFinItemProjectFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctBankReportFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctDailyReportFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    '维护类型，新增、编辑、复制等
    Public oMT As New DorneZo.MTFinItem
    Public lMaintainType As MaintainTypeConstants

    ''' <summary>
    ''' Page_Load is attached to the Load event here, in code, rather than through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), MaintainTypeConstants)
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                oMT.ValidFlag = 1
                oMT.MakingDate = Now
                oMT.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    ''' <summary>
    ''' A click on the save button posts back and runs DoSave; its Boolean result is ignored, and
    ''' any error text is left in m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    '------------------------------
    ' 函 数 名：DoSave
    ' 功能说明：保存操作
    '------------------------------
    Private Function DoSave() As Boolean
        ' 1------得到对象主键  对象载入数据库
        Dim sKey As String = G_objService.SB_MyTrim(Request("MainKey"))

        ' The trimmed MainKey request value chooses the path: a non-empty key edits the stored
        ' account, while an empty key, or one that SB_MyTrim reduces to nothing, creates a new
        ' one.
        If sKey.Length > 0 Then
            '编辑老方式
            ' 2------调用装载方法，从数据库取对象内容
            If oMT.LoadFromDB(sKey) Then
                ' 3------把控件内容保存到对象中
                SaveToObj()

                ' Only the edit path stamps the last-change time and user, using server time and
                ' the value LG_GetParaStr returns for 101; a new account relies on the making
                ' person and date taken from the page.
                oMT.LastDate = Now()
                oMT.LastPersonNo = G_objService.LG_GetParaStr(101)

                '4------调用保存方法
                If oMT.SaveToDB() Then
                Else
                    ' A failed save sets only the error text; the business object's ErrorMessage
                    ' is appended so the cause is kept.
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                ' The key goes into the message so a failed load can be traced to the account that
                ' was asked for; nothing is saved in this case.
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(sKey)

            End If
        Else
            '新增，写数据库
            SaveToObj()
            ' The duplicate check must come after SaveToObj, because it tests the account number
            ' the user typed, which is only then in oMT.FinItemNo.
            If oMT.ChkExistItemNo(oMT.FinItemNo) Then
                m_strErrorMsg = "科目编号已存在！"
                ' The fixed message is written into the response as a script alert, so the user
                ' sees why the new account was refused.
                Response.Write("<script>alert('" & m_strErrorMsg & "');</script>")
            Else
                If oMT.SaveToDB() Then
                    ' Only after a successful insert is the page reset, given the new account
                    ' number as its key.
                    PageAfterSaveInit(oMT.FinItemNo, "", 1)
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Copies the business object into the controls, field by field in the same order as SaveToObj.
    ''' </summary>
    Private Sub ShowFrObj()
        '根据业务对象，显示主界面
        ctFinItemType.Value = oMT.FinItemType
        ctFinItemLevel.Value = oMT.FinItemLevel
        txtFinItemNo.Value = oMT.FinItemNo
        txtFinItemNameC.Value = oMT.FinItemNameC
        txtFinItemNameE.Value = oMT.FinItemNameE
        ctFinItemDiffCurFlag.Value = oMT.FinItemDiffCurFlag
        ctFinItemCDType.Value = oMT.FinItemCDType
        ctFinItemDepartmentFlag.Value = oMT.FinItemDepartmentFlag
        ctFinItemSessionFlag.Value = oMT.FinItemSessionFlag
        ctFinItemUserFlag.Value = oMT.FinItemUserFlag
        ctFinItemCostCenterFlag.Value = oMT.FinItemCostCenterFlag
        ctFinItemObjectFlag.Value = oMT.FinItemObjectFlag
        txtFinItemNote.Value = oMT.FinItemNote
        ctValidFlag.Value = oMT.ValidFlag
        mtMakingPersonNo.Value = oMT.MakingPersonNo
        dtMakingDate.Value = oMT.MakingDate
        ctFinItemProjectFlag.Value = oMT.FinItemProjectFlag
        ctBankReportFlag.Value = oMT.BankReportFlag
        ctDailyReportFlag.Value = oMT.DailyReportFlag
        ctFinitemexchangeflag.Value = oMT.Finitemexchangeflag
    End Sub

    ''' <summary>
    ''' Overwrites every listed field of oMT with the control values, so on the edit path the loaded
    ''' values for these fields are replaced by what the page posted.
    ''' </summary>
    Private Sub SaveToObj()
        '根据业务对象，保存输入到BUS
        oMT.FinItemType = ctFinItemType.Value
        oMT.FinItemLevel = ctFinItemLevel.Value
        oMT.FinItemNo = txtFinItemNo.Value
        oMT.FinItemNameC = txtFinItemNameC.Value
        oMT.FinItemNameE = txtFinItemNameE.Value
        oMT.FinItemDiffCurFlag = ctFinItemDiffCurFlag.Value
        oMT.FinItemCDType = ctFinItemCDType.Value
        oMT.FinItemDepartmentFlag = ctFinItemDepartmentFlag.Value
        oMT.FinItemSessionFlag = ctFinItemSessionFlag.Value
        oMT.FinItemUserFlag = ctFinItemUserFlag.Value
        oMT.FinItemCostCenterFlag = ctFinItemCostCenterFlag.Value
        oMT.FinItemObjectFlag = ctFinItemObjectFlag.Value
        oMT.FinItemNote = txtFinItemNote.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.MakingPersonNo = mtMakingPersonNo.Value
        oMT.MakingDate = dtMakingDate.Value
        oMT.FinItemProjectFlag = ctFinItemProjectFlag.Value
        oMT.BankReportFlag = ctBankReportFlag.Value
        oMT.DailyReportFlag = ctDailyReportFlag.Value
        oMT.Finitemexchangeflag = ctFinitemexchangeflag.Value
    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
