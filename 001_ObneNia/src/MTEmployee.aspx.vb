Imports CalvoBex.SysConst
Imports CalvoBex.SysService
Imports AWSysWeb.WebCommon

Public Class MTEmployee
    Inherits WelraVio.SysPageBase
#Region "属性"
    Public oMT As New Fennoza.AWSysPrevlige.MTEmployee

    Public lMaintainType As MaintainTypeConstants   '操作类型
#End Region

#Region "共有函数"
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
#End Region

    '========================================================================
#Region "私有函数"
    ''' <summary>
    ''' 保存数据
    ''' </summary>
    Private Function DoSave() As Boolean
        ' An empty MainKey after trimming means a new record; a non-empty one names the existing
        ' employee to update.
        Dim strKey = G_objService.SB_MyTrim(Request("MainKey"))

        '监测必填项
        If mtDepartmentNo.Value.Length = 0 Then
            m_strErrorMsg = G_objService.DB_GetFieldCaption(50261100)
            Return False
        End If
        If strKey.Length > 0 Then
            '判断是否存在
            If oMT.LoadFromDB(strKey) Then
                SaveToObj()
                If oMT.SaveToDB() Then
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                ' The update path stops here if the key cannot be loaded, and the key is added to
                ' the message to help trace it.
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            SaveToObj()
            If oMT.SaveToDB() Then
                ' Only a newly created record reaches this call, with the saved EmployeeNo and the
                ' current maintain type passed as a query-string fragment.
                PageAfterSaveInit(oMT.EmployeeNo, "&MTType=" & CStr(CInt(lMaintainType)), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If
        ' Every path returns False; the outcome is reported only through m_strErrorMsg or, after a
        ' new save, through PageAfterSaveInit.
        Return False
    End Function

#Region "显示处理"
    ''' <summary>
    ''' 根据Bean设置Form显示
    ''' </summary>
    Private Sub ShowFrObj()
        txtEmployeeNo.Value = oMT.EmployeeNo
        ctValidFlag.Value = oMT.ValidFlag
        txtEmployeeNameC.Value = oMT.EmployeeNameC
        txtEmployeeNameE.Value = oMT.EmployeeNameE
        txtRemberCode.Value = oMT.RemberCode
        txtProfession.Value = oMT.Profession
        txtMobile.Value = oMT.Mobile
        txtTel.Value = oMT.Tel
        txtEMail.Value = oMT.EMail
        txtAddress.Value = oMT.Address
        txtEmployeeNote.Value = oMT.EmployeeNote
        mtClassNo.Value = oMT.ClassNo
        mtDepartmentNo.Value = oMT.DepartmentNo
        dtBirthDate.Value = oMT.BirthDate
        txtCity.Value = oMT.City
        dtWorkDate.Value = oMT.WorkDate
        txtIDAddress.Value = oMT.IDAddress
        txtIDCode.Value = oMT.IDCode
        txtTelBranch.Value = oMT.TelBranch
        ctUserType.Value = oMT.UserType
        ctSexType.Value = oMT.SexType
        ctMarrigeType.Value = oMT.MarrigeType
        txtPosition.Value = oMT.Position
        txtFlowCode.Value = oMT.FlowCode
        mtMTCustomerNo.Value = oMT.MTCustomerNo
        txtStandarCode.Value = oMT.StandarCode
        mtContactNo.Value = oMT.ContactNo
        chkEmployeeType.Value = oMT.EmployeeType
        chkInetFlag.Value = oMT.InetFlag
        chkParalelType.Value = oMT.ParallelType
        mtWareHouseNo.Value = oMT.WareHouseNo
        mtSectionNo.Value = oMT.SectionNo
        mtTMSSiteNo.Value = oMT.TMSSiteNo
        ctPwdChangeType.Value = oMT.PwdChangeType
        ctUserLockType.Value = oMT.UserLockType
        ' TimeInet is one bit mask. Bits 0–6 go to the weekday list and bits 7–30 to the hour
        ' list, and each list's value is the sum of its bits. For example, 265 (1+8+256) gives the
        ' weekday list 9 and the hour list 256.
        For i As Long = 0 To 30
            If (oMT.TimeInet And CLng(2 ^ i)) <> 0 Then
                If (i < 7) Then
                    ' The bit is added to the list's current value, so the result assumes the list
                    ' starts at zero.
                    chkTimeInetWeek.Value = CInt(chkTimeInetWeek.Value + 2 ^ i)
                Else
                    chkTimeInet.Value = CInt(chkTimeInet.Value + 2 ^ i)
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' 根据Form设置Bean值
    ''' </summary>
    Private Sub SaveToObj()
        ' This copies every form field into oMT without validation. DoSave calls it after any
        ' load, so form values override the loaded ones.
        oMT.EmployeeNo = txtEmployeeNo.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.EmployeeNameC = txtEmployeeNameC.Value
        oMT.EmployeeNameE = txtEmployeeNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.Profession = txtProfession.Value
        oMT.Mobile = txtMobile.Value
        oMT.Tel = txtTel.Value
        oMT.EMail = txtEMail.Value
        oMT.Address = txtAddress.Value
        oMT.EmployeeNote = txtEmployeeNote.Value
        oMT.ClassNo = mtClassNo.Value
        oMT.DepartmentNo = mtDepartmentNo.Value
        oMT.BirthDate = dtBirthDate.Value
        oMT.City = txtCity.Value
        oMT.WorkDate = dtWorkDate.Value
        oMT.IDAddress = txtIDAddress.Value
        oMT.IDCode = txtIDCode.Value
        oMT.TelBranch = txtTelBranch.Value
        oMT.UserType = ctUserType.Value
        oMT.SexType = ctSexType.Value
        oMT.MarrigeType = ctMarrigeType.Value
        oMT.Position = txtPosition.Value
        oMT.FlowCode = txtFlowCode.Value
        oMT.MTCustomerNo = mtMTCustomerNo.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.ContactNo = mtContactNo.Value
        oMT.EmployeeType = chkEmployeeType.Value
        oMT.InetFlag = chkInetFlag.Value
        ' Adding the two lists rebuilds the mask that ShowFrObj split, because their bit ranges do
        ' not overlap. For example, 256 + 9 gives back 265.
        oMT.TimeInet = chkTimeInet.Value + chkTimeInetWeek.Value
        oMT.ParallelType = chkParalelType.Value
        oMT.WareHouseNo = mtWareHouseNo.Value
        oMT.SectionNo = mtSectionNo.Value
        oMT.TMSSiteNo = mtTMSSiteNo.Value
        oMT.PwdChangeType = ctPwdChangeType.Value
        oMT.UserLockType = ctUserLockType.Value
    End Sub
#End Region
    ''' <summary>
    ''' 设置页面权限
    ''' </summary>
    Private Sub PrvCheck()
        '需要对bean进行权限控制的，请使用本过程
        PageChkPrvObject(1404, oMT)
        '只用到FORM的（没有主画面）或客户不需要细分给多个小组的画面，做权限控制时，务必加上。（极其重要不然可能没有保存权限）
        PageChkPrvForm(1404)
    End Sub
#End Region
End Class
