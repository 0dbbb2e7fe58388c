Partial Public Class MTFeeType
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Shared business object: DoSave loads it by key, SaveToObj copies the form into it, ShowFrObj
    ''' copies it back to the form, and PrvCheck reads its status.
    ''' </summary>
    Public oMT As New AWSvcMain.MTFeeType
    ''' <summary>
    ''' Passed on as its enum name in the query string after a new record is saved.
    ''' </summary>
    Public lMaintainType As CalvoBex.SysConst.MaintainTypeConstants

    ''' <summary>
    ''' Load is wired here rather than with a Handles clause, so Page_Load runs on every request for
    ''' this page.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), CalvoBex.SysConst.MaintainTypeConstants)
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                oMT.ValidFlag = 1
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' A nonblank MainKey means an existing record is edited; a blank one means a new record is
    ''' added.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim sFeeTypeNo As String = G_objService.SB_MyTrim(Request("MainKey"))
        If (sFeeTypeNo.Length > 0) Then
            ' Loading first means properties that SaveToObj does not set keep their stored values.
            If oMT.LoadFromDB(sFeeTypeNo) Then
                SaveToObj()
                If oMT.SaveToDB Then
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(sFeeTypeNo)
            End If
        Else
            ' Only new records are checked for a duplicate Chinese name, by exact match; quotes
            ' are doubled, so ab'c is searched as ab''c.
            Dim strsql As String = "select * from mtfeetype where FeeTypeNameC='" & Replace(Me.txtFeeTypeNameC.Value, "'", "''") & "'"
            Dim dr As DataTable = G_objService.DB_ExecSelectSQLTable(strsql, False)
            If dr.Rows.Count > 0 Then
                ' The alert is written into the response and nothing is saved.
                Response.Write("<script>alert('费用名称重复，无法新增！')</script>")
                Return False
            Else
                SaveToObj()
                If oMT.SaveToDB Then
                    ' The new record's number is used to reinitialise the page.
                    PageAfterSaveInit(oMT.FeeTypeNo, "&MTType=" & CInt(lMaintainType).ToString, 1)
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            End If
        End If
    End Function

    Private Sub ShowFrObj()
        txtFeeTypeNo.Value = oMT.FeeTypeNo
        txtFeeTypeNameC.Value = oMT.FeeTypeNameC
        txtFeeTypeNameE.Value = oMT.FeeTypeNameE
        txtRemberCode.Value = oMT.RemberCode
        ctValidFlag.Value = oMT.ValidFlag
        txtNote.Value = oMT.Note
        txtStandarCode.Value = oMT.StandarCode
        ' CInt rounds halves to even, so 6.5 shows as 6 and 7.5 as 8.
        ctTaxAmount.Value = CInt(oMT.TaxAmount)
        ctDefCurrType.Value = oMT.DefCurrType
        ctDefAccType.Value = oMT.DefAccType
        ctDefCdtDbt.Value = oMT.DefCdtDbt
        ctDefUnitType.Value = oMT.DefUnitType
        ctSubLevel.Value = oMT.SubLevel
        ctBizType.Value = oMT.BizType
        ctUseType.Value = oMT.UseType
        txtOPSubjectCode.Value = oMT.OPSubjectCode
        chkInnerType.Value = oMT.InnerType
    End Sub

    Private Sub SaveToObj()
        oMT.FeeTypeNo = txtFeeTypeNo.Value
        oMT.FeeTypeNameC = txtFeeTypeNameC.Value
        oMT.FeeTypeNameE = txtFeeTypeNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.Note = txtNote.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.TaxAmount = ctTaxAmount.Value
        oMT.DefCurrType = ctDefCurrType.Value
        oMT.DefAccType = ctDefAccType.Value
        oMT.DefCdtDbt = ctDefCdtDbt.Value
        oMT.DefUnitType = ctDefUnitType.Value
        oMT.SubLevel = ctSubLevel.Value
        oMT.BizType = ctBizType.Value
        oMT.UseType = ctUseType.Value
        oMT.OPSubjectCode = txtOPSubjectCode.Value
        oMT.InnerType = chkInnerType.Value
    End Sub

    Private Sub PrvCheck()
        ' Right 1405 is checked against both the object and the form.
        PageChkPrvObject(1405, oMT)
        PageChkPrvForm(1405)
        '录入后可能编辑内容
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0 And oMT.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.NewRecord Then
            PageLockCtrl(txtFeeTypeNo)
        End If
    End Sub

End Class
