Partial Public Class CRMObjectRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the one partner record the page works on. DoSave loads it, SaveToObj copies the form
    ''' into it, ShowFrObj copies it back to the form, and PrvCheck hands it to the rights check.
    ''' </summary>
    Public oMT As New AWSvcMain.MTObject
    ''' <summary>
    ''' Goes back into the query string as MTType after a new record is saved, so the reloaded page
    ''' keeps the same maintain type.
    ''' </summary>
    Public lMaintainType As CalvoBex.SysConst.MaintainTypeConstants

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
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

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
    End Sub

#End Region


    ''' <summary>
    ''' The save button only calls DoSave. Any error is left in m_strErrorMsg for the page to show,
    ''' and the Boolean result is not used here.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub
    ''' <summary>
    ''' A non-empty MainKey in the request means an existing record is edited; no MainKey means a
    ''' new one is inserted. The duplicate-name check runs only on the insert path, so renaming an
    ''' existing record to a name already in use is not refused here.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim strMainKey As String
        Dim bStatus As Boolean
        strMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        If strMainKey.Length > 0 Then

            '先读取出来
            bStatus = oMT.LoadFromDB(strMainKey)
            ' The record is loaded before the form values are copied in. Any property that
            ' SaveToObj does not set keeps its stored value instead of a default, so a field
            ' dropped from SaveToObj is kept, not cleared.
            If bStatus = True Then

                '将窗体中的值赋到对象中
                Call SaveToObj()
                bStatus = oMT.SaveToDB

                If bStatus = True Then
                    '2015.6 增加保存移动电话到Contact表中
                    SaveToContact()
                Else
                    ' The error text is built from a fixed prefix plus the object's own message.
                    ' Nothing is redirected, so the user stays on the filled-in form.
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If

            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strMainKey)
            End If
        Else
            '将窗体中的值赋到对象中
            Call SaveToObj()

            '检查名字不能相同
            bStatus = CheckObjectExist(oMT.ObjectNameC)
            ' A name match blocks the save before anything is written. The message is a field
            ' caption looked up by number, and the function returns False only on this path.
            If (bStatus = True) Then
                m_strErrorMsg = G_objService.DB_GetFieldCaption(51300400)
                Return False
            End If

            ' SaveToObj has already run above, so the name being checked is the one typed into the
            ' form, not a stored one.
            bStatus = oMT.SaveToDB

            If bStatus = True Then
                '2015.6 增加保存移动电话到Contact表中
                SaveToContact()
                ' Runs only after a successful insert. It passes the saved record's ObjectNo and
                ' the maintain type so the page reopens on the new record.
                Call PageAfterSaveInit(oMT.ObjectNo, "&MTType=" + lMaintainType.ToString(), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If
    End Function

    '将对象里的值赋到窗体中
    Private Sub ShowFrObj()
        ' Mirrors SaveToObj field for field. A new column must be added to both methods, or it
        ' will show but not save, or save but not show.
        MtProfitCenterNo.Value = oMT.ProfitCenterNo
        txtObjectNo.Value = oMT.ObjectNo
        txtRemberCode.Value = oMT.RemberCode
        txtObjectNameE.Value = oMT.ObjectNameE
        txtObjectNameC.Value = oMT.ObjectNameC
        ctValidFlag.Value = oMT.ValidFlag
        mtSalesNo.Value = oMT.SalesNo
        mtAgentNo.Value = oMT.AgentNo
        txtAddress.Value = oMT.Address
        txtZipCode.Value = oMT.ZipCode
        txtLinkMan1.Value = oMT.LinkMan1
        txtFax1.Value = oMT.Fax1
        txtTel1.Value = oMT.Tel1
        txtEMail1.Value = oMT.EMail1
        txtLinkMan2.Value = oMT.LinkMan2
        txtFax2.Value = oMT.Fax2
        txtTel2.Value = oMT.Tel2
        txtEMail2.Value = oMT.EMail2
        txtLinkMan3.Value = oMT.LinkMan3
        txtFax3.Value = oMT.Fax3
        txtTel3.Value = oMT.Tel3
        txtEMail3.Value = oMT.EMail3
        txtCustomCode.Value = oMT.CustomCode
        mtCityNo.Value = oMT.City
        mtCoutryNo.Value = oMT.CoutryNo
        txtTaxCode.Value = oMT.TaxCode
        txtObjectNote.Value = oMT.ObjectNote
        txtCompanyNote.Value = oMT.CompanyNote
        mtDepartmentNo.Value = oMT.DepartmentNo
        txtUSDBankName.Value = oMT.USDBankName
        txtUSDBankCode.Value = oMT.USDBankCode
        txtRMBBankName.Value = oMT.RMBBankName
        txtRMBBankCode.Value = oMT.RMBBankCode
        txtSubtractName.Value = oMT.SubtractName
        txtStandarCode.Value = oMT.StandarCode
        nmFreeStockDays.Value = oMT.FreeStockDays
        txtFinCode.Value = oMT.FinCode
        nmDebitCount.Value = oMT.DebitCount
        ctClassType.Value = oMT.ClassType
        chkObjTypeIdx.Value = oMT.ObjTypeIdx
        chkMTAppType.Value = oMT.MTAppType
        txtFeeSeperate.Value = oMT.FeeSeperate
        ctAccPayType.Value = oMT.AccPayType
        ctAccPayMonType.Value = oMT.AccPayMonType
        nmAccCutDay.Value = oMT.AccCutDay
        nmAccPayDay.Value = oMT.AccPayDay
        ctPayObjType.Value = oMT.PayObjType
        ctOutPutType.Value = oMT.OutPutType
        ctBLIssueType.Value = oMT.BLIssueType
        nmBLOriCount.Value = oMT.BLOriCount
        nmBLCopyCount.Value = oMT.BLCopyCount
        mtDistributeNo.Value = oMT.DistributeNo
        ctGiftType.Value = oMT.GiftType
        txtWebSite.Value = oMT.WebSite
        nmSalesRate.Value = oMT.SalesRate
        txtLicenseCode.Value = oMT.LicenseCode
        txtOrgCode.Value = oMT.OrgCode
        txtCheckCode.Value = oMT.CheckCode
        txtContractCode.Value = oMT.ContractCode
        dtContractDate.Value = oMT.ContractDate
        mtMTLastPersonNo.Value = oMT.MTLastPersonNo
        mtMTMKPersonNo.Value = oMT.MTMKPersonNo
        dtMTMKDate.Value = oMT.MTMKDate
        dtMTLastDate.Value = oMT.MTLastDate
        dtContractBeginDate.Value = oMT.ContractBeginDate
        chkVatNote.Value = oMT.VATNote
        mtDefLocationNo.Value = oMT.DefLocationNo
        mtSectionNo.Value = oMT.SectionNo
        mtAffiliatedNo.Value = oMT.AffiliatedNo
    End Sub
    '将窗体中的值赋到对象中
    Private Sub SaveToObj()
        ' Every value is taken from its control. A control that PrvCheck locked still supplies its
        ' current value, so locking txtObjectNo keeps the number the page showed.
        oMT.ProfitCenterNo = MtProfitCenterNo.Value
        oMT.ObjectNo = txtObjectNo.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.ObjectNameE = txtObjectNameE.Value
        oMT.ObjectNameC = txtObjectNameC.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.SalesNo = mtSalesNo.Value
        oMT.AgentNo = mtAgentNo.Value
        oMT.Address = txtAddress.Value
        oMT.ZipCode = txtZipCode.Value
        oMT.LinkMan1 = txtLinkMan1.Value
        oMT.Fax1 = txtFax1.Value
        oMT.Tel1 = txtTel1.Value
        oMT.EMail1 = txtEMail1.Value
        oMT.LinkMan2 = txtLinkMan2.Value
        oMT.Fax2 = txtFax2.Value
        oMT.Tel2 = txtTel2.Value
        oMT.EMail2 = txtEMail2.Value
        oMT.LinkMan3 = txtLinkMan3.Value
        oMT.Fax3 = txtFax3.Value
        oMT.Tel3 = txtTel3.Value
        oMT.EMail3 = txtEMail3.Value
        oMT.CustomCode = txtCustomCode.Value
        oMT.City = mtCityNo.Value
        oMT.CoutryNo = mtCoutryNo.Value
        oMT.TaxCode = txtTaxCode.Value
        oMT.ObjectNote = txtObjectNote.Value
        oMT.CompanyNote = txtCompanyNote.Value
        oMT.DepartmentNo = mtDepartmentNo.Value
        oMT.USDBankName = txtUSDBankName.Value
        oMT.USDBankCode = txtUSDBankCode.Value
        oMT.RMBBankName = txtRMBBankName.Value
        oMT.RMBBankCode = txtRMBBankCode.Value
        oMT.SubtractName = txtSubtractName.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.FreeStockDays = nmFreeStockDays.Value
        oMT.FinCode = txtFinCode.Value
        oMT.DebitCount = nmDebitCount.Value
        oMT.ClassType = ctClassType.Value
        oMT.ObjTypeIdx = chkObjTypeIdx.Value
        oMT.FeeSeperate = txtFeeSeperate.Value
        oMT.AccPayType = ctAccPayType.Value
        oMT.AccPayMonType = ctAccPayMonType.Value
        oMT.AccCutDay = nmAccCutDay.Value
        oMT.AccPayDay = nmAccPayDay.Value
        oMT.PayObjType = ctPayObjType.Value
        oMT.OutPutType = ctOutPutType.Value
        oMT.BLIssueType = ctBLIssueType.Value
        oMT.BLOriCount = nmBLOriCount.Value
        oMT.BLCopyCount = nmBLCopyCount.Value
        oMT.DistributeNo = mtDistributeNo.Value
        oMT.GiftType = ctGiftType.Value
        oMT.WebSite = txtWebSite.Value
        oMT.SalesRate = nmSalesRate.Value
        oMT.LicenseCode = txtLicenseCode.Value
        oMT.OrgCode = txtOrgCode.Value
        oMT.CheckCode = txtCheckCode.Value
        oMT.ContractCode = txtContractCode.Value
        oMT.ContractDate = dtContractDate.Value
        oMT.MTLastPersonNo = mtMTLastPersonNo.Value
        oMT.MTMKPersonNo = mtMTMKPersonNo.Value
        oMT.MTMKDate = dtMTMKDate.Value
        oMT.MTLastDate = dtMTLastDate.Value
        oMT.ContractBeginDate = dtContractBeginDate.Value
        oMT.VATNote = chkVatNote.Value
        oMT.MTAppType = chkMTAppType.Value
        oMT.DefLocationNo = mtDefLocationNo.Value
        oMT.SectionNo = mtSectionNo.Value
        oMT.AffiliatedNo = mtAffiliatedNo.Value

    End Sub

    ''' <summary>
    ''' The checks run in order: the process right for the record object, the form-content right,
    ''' then the type locks, then the object-number lock. The first check receives oMT, so it sees
    ''' whatever the object holds when PrvCheck is called.
    ''' </summary>
    Private Sub PrvCheck()
        '检查权限

        '1. 过程权限检查
        Call PageChkPrvObject(1407, oMT)

        '2. 内容权限检查 
        Call PageChkPrvForm(1407)

        '3.基本权限检查
        chkObjTypeIdx.LockItems = GetObjTypeLockItem(G_objService.LG_GetParaInt(1503))
        '4.系统内容检查

        '是否允许改最新单号
        If (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0) Then
            ' Locks the object number when the system value reads as zero or below. Above zero the
            ' user may edit the number, and SaveToObj then writes it into the record.
            Call PageLockCtrl(txtObjectNo)
        End If

    End Sub
    ''' <summary>
    ''' Turns a bit mask of allowed partner types into a comma list of zero-based checklist
    ''' positions to lock. Position i-1 is locked when bit lObjType is clear. For example, with
    ''' types "0,1,3" and a mask of 5 (binary 101), type 0 is allowed, type 1 gives 5 And 2 = 0 so
    ''' position 1 is locked, and type 3 gives 5 And 8 = 0 so position 2 is locked. The result is
    ''' "1,2".
    ''' </summary>
    Private Function GetObjTypeLockItem(ByVal lObjPrv As Integer) As String
        Dim strItems As String
        Dim strLockItems As String
        Dim i As Integer
        Dim lObjType As Integer

        strItems = G_objService.DB_ConstGetAll(False, 49)
        strLockItems = ""
        ' The item index is 1-based for SB_SeperateGetItem but is written out as i-1. Lock
        ' positions follow list order, not the type values.
        For i = 1 To G_objService.SB_SeperateGetCount(strItems, ",")
            lObjType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strItems, i, ","))
            If (lObjPrv And (2 ^ lObjType)) = 0 Then
                strLockItems = strLockItems & (i - 1).ToString() & ","
            End If
        Next
        ' Drops the trailing comma. When every type is allowed the string stays empty and nothing
        ' is locked.
        If strLockItems.Length > 0 Then
            strLockItems = Left(strLockItems, strLockItems.Length - 1)
        End If
        Return strLockItems
    End Function


    ''' <summary>
    ''' Returns True when at least one MTObject row has exactly this ObjectNameC. It does not look
    ''' at ObjectNo, so on an edit it would also match the record itself, which is why only the
    ''' insert path calls it.
    ''' </summary>
    Private Function CheckObjectExist(strMainName As String) As Boolean
        Dim rsTemp As ADODB.Recordset

        rsTemp = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNameC='" & G_objService.SB_FormatSQLString(strMainName) & "'", False)
        Dim bExist As Boolean = Not rsTemp.EOF
        rsTemp.Close()
        Return bExist
    End Function

    '2015.6 联系人及其电话保存到MTContact表: 每个联系人一条, 该客户已有同名联系人时不再新增
    Private Sub SaveToContact()
        Dim strNames() As String = {oMT.LinkMan1, oMT.LinkMan2, oMT.LinkMan3}
        Dim strTels() As String = {oMT.Tel1, oMT.Tel2, oMT.Tel3}
        For i As Integer = 0 To 2
            If G_objService.SB_MyTrim(strNames(i)).Length = 0 Then Continue For
            Dim oCmd As New ADODB.Command
            oCmd.ActiveConnection = G_objService.DBConnection
            oCmd.CommandText = "Select ContactNo From MTContact Where ObjectNo=? And ContactNameC=?"
            oCmd.Parameters.Append(oCmd.CreateParameter("ObjectNo", ADODB.DataTypeEnum.adVarWChar, , 200, oMT.ObjectNo))
            oCmd.Parameters.Append(oCmd.CreateParameter("ContactNameC", ADODB.DataTypeEnum.adVarWChar, , 500, strNames(i)))
            If oCmd.Execute().EOF Then
                Dim oContact As New AWSvcMain.MTContact
                oContact.SetService(G_objService)
                oContact.ObjectNo = oMT.ObjectNo
                oContact.ContactNameC = strNames(i)
                oContact.Mobile = strTels(i)
                oContact.ValidFlag = 1
                If Not oContact.SaveToDB() Then m_strErrorMsg = oContact.ErrorMessage
            End If
        Next
    End Sub
End Class
