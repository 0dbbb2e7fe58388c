Option Explicit On
Option Strict Off

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB
Imports CalvoBex.SysConst

Partial Public Class MTObjectRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' One MTObject instance per request is shared by every method below: DoSave loads or fills it,
    ''' SaveToObj writes control values into it, ShowFrObj reads it back into the controls, and
    ''' PrvCheck passes it to the object privilege check.
    ''' </summary>
    Public oMT As New AWSvcMain.MTObject
    ''' <summary>
    ''' Appended to the query string that PageAfterSaveInit receives after a new record is saved.
    ''' </summary>
    Public lMaintainType As MaintainTypeConstants
    Public lLockType As Integer

    ''' <summary>
    ''' Load is attached here with AddHandler, so Page_Load needs no Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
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
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    Private Sub InitializeComponent()

    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
    End Sub

    ''' <summary>
    ''' The Boolean result of DoSave is discarded; the outcome reaches the user only through the
    ''' client alert scripts or m_strErrorMsg that DoSave sets.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        DoSave()

    End Sub

    ''' <summary>
    ''' A non-empty MainKey means editing an existing record, and an empty one means creating a
    ''' record. Every early exit uses Return Nothing, which becomes False in a Boolean function, and
    ''' a path that reaches End Function also returns False.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim strKey As String
        Dim rsMT As Recordset
        Dim strSQL As String
        Dim rsMT1 As Recordset
        Dim strSQL1 As String
        strKey = G_objService.SB_MyTrim(Request("MainKey"))

        ' When editing, the record is loaded first so that SaveToObj overlays the form values onto
        ' it. Any property SaveToObj does not assign, such as FatherNo, keeps its stored value.
        If strKey.Length > 0 Then
            If oMT.LoadFromDB(strKey) = True Then
                '=============数据校验=============
                strSQL = " select RemberCode from MTObject where RemberCode='" & G_objService.SB_FormatSQLString(txtRemberCode.Value) & "' and ValidFlag=1 AND ObjectNo<>'" & G_objService.SB_FormatSQLString(strKey) & "'"
                rsMT = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not rsMT.EOF Then
                    ' Each alert uses its own script key, so the update path and the create path
                    ' never overwrite each other's registered block.
                    ClientScript.RegisterClientScriptBlock(Me.GetType(), "ExtMsgAlertRemberCodeUp", "ExtMsgAlert('提示','助记码已存在！请重新输入！')", True)
                    Return Nothing
                End If

                ' Applies the same rule to the Chinese name: another active record with an
                ' identical ObjectNameC blocks the save.
                strSQL1 = " select ObjectNameC from MTObject where ObjectNameC='" & G_objService.SB_FormatSQLString(txtObjectNameC.Value) & "' and ValidFlag=1  AND ObjectNo<>'" & G_objService.SB_FormatSQLString(strKey) & "'"
                rsMT1 = G_objService.DB_ExecSelectSQL(strSQL1, False)
                If Not rsMT1.EOF Then
                    ClientScript.RegisterClientScriptBlock(Me.GetType(), "ExtMsgAlertNameCUp", "ExtMsgAlert('提示','中文名称已存在！请重新输入！')", True)
                    Return Nothing
                End If
                '=============数据校验=============

                SaveToObj()
                ' SaveToContact runs only after the main record saves successfully. If the save
                ' fails, the error text from the object is kept in m_strErrorMsg and SaveToContact
                ' is skipped.
                If oMT.SaveToDB() = True Then
                    SaveToContact()
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                ' Reached when MainKey names a record that LoadFromDB cannot load. The key is
                ' appended to the message so the failed lookup can be identified.
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & strKey
            End If
        Else
            '=============数据校验=============
            strSQL = " select RemberCode from MTObject where RemberCode='" & G_objService.SB_FormatSQLString(txtRemberCode.Value) & "' and ValidFlag=1"
            rsMT = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not rsMT.EOF Then
                ClientScript.RegisterClientScriptBlock(Me.GetType(), "ExtMsgAlertRemberCode", "ExtMsgAlert('提示','助记码已存在！请重新输入！')", True)
                Return Nothing
            End If

            strSQL1 = " select ObjectNameC from MTObject where ObjectNameC='" & G_objService.SB_FormatSQLString(txtObjectNameC.Value) & "' and ValidFlag=1  "
            rsMT1 = G_objService.DB_ExecSelectSQL(strSQL1, False)
            If Not rsMT1.EOF Then
                ClientScript.RegisterClientScriptBlock(Me.GetType(), "ExtMsgAlertNameC", "ExtMsgAlert('提示','中文名称已存在！请重新输入！')", True)
                Return Nothing
            End If
            '=============数据校验=============
            SaveToObj()
            ' FatherNo is taken from the request only when creating a record. Neither SaveToObj
            ' nor ShowFrObj maps it to a control.
            oMT.FatherNo = G_objService.SB_MyTrim(Request("FatherKey"))
            ' This second name check ignores ValidFlag, so an inactive record with the same
            ' Chinese name also blocks creation, although the earlier check let it pass. The
            ' message is a caption looked up by number rather than a script alert.
            If CheckObjectExist(oMT.ObjectNameC) = True Then
                m_strErrorMsg = G_objService.DB_GetFieldCaption(51300400)
                Return False
            End If


            If oMT.SaveToDB() = True Then
                SaveToContact()

                ' After the first save, the page is reinitialised with the newly assigned
                ' ObjectNo, so later saves pass a MainKey and take the edit path.
                PageAfterSaveInit(oMT.ObjectNo, "&MTType=" & CInt(lMaintainType).ToString, 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the loaded object into the form controls. It is the inverse of SaveToObj, so a
    ''' property added to one method must also be added to the other, or it will not round-trip
    ''' through the page.
    ''' </summary>
    Private Sub ShowFrObj()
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
        ' The object property is City while the control is mtCityNo. SaveToObj maps the same pair
        ' in the other direction.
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
        nmSales1Rate.Value = oMT.Sales1Rate
        txtLicenseCode.Value = oMT.LicenseCode
        txtOrgCode.Value = oMT.OrgCode

        txtCheckCode.Value = oMT.CheckCode
        txtContractCode.Value = oMT.ContractCode
        dtContractDate.Value = oMT.ContractDate

        ' The creator and last-editor people and dates are shown and also written back by
        ' SaveToObj, so values posted from the form replace the loaded ones.
        mtMTLastPersonNo.Value = oMT.MTLastPersonNo
        mtMTMKPersonNo.Value = oMT.MTMKPersonNo
        dtMTMKDate.Value = oMT.MTMKDate
        dtMTLastDate.Value = oMT.MTLastDate
        dtContractBeginDate.Value = oMT.ContractBeginDate

        chkVatNote.Value = oMT.VATNote
        mtDefLocationNo.Value = oMT.DefLocationNo

        mtSectionNo.Value = oMT.SectionNo
        mtAffiliatedNo.Value = oMT.AffiliatedNo

        ctWHType.Value = oMT.WHType
        ctObjPort.Value = oMT.ObjPort

        txtCustomsTen.Value = oMT.CustomsTen
        txtQuarantineTen.Value = oMT.QuarantineTen
        txtTradeNations.Value = oMT.TradeNations
        txtAEOCode.Value = oMT.AEOCode
        ctMonitorType.Value = oMT.MonitorType

    End Sub

    ''' <summary>
    ''' Writes every mapped control value into oMT and overwrites the loaded values for those
    ''' properties. ObjectNo is copied from txtObjectNo, which PrvCheck may lock.
    ''' </summary>
    Private Sub SaveToObj()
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

        ' ObjTypeIdx comes from the check list whose items GetObjTypeLockItem may lock, so locked
        ' options keep whatever value they had when the page was shown.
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
        oMT.Sales1Rate = nmSales1Rate.Value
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

        oMT.WHType = ctWHType.Value
        oMT.ObjPort = ctObjPort.Value
        oMT.CustomsTen = txtCustomsTen.Value
        oMT.QuarantineTen = txtQuarantineTen.Value
        oMT.TradeNations = txtTradeNations.Value
        oMT.AEOCode = txtAEOCode.Value
        oMT.MonitorType = ctMonitorType.Value
    End Sub


    ''' <summary>
    ''' Runs the form and object privilege checks under the same number and then restricts the
    ''' partner-type check list to the types the user's privilege mask allows.
    ''' </summary>
    Private Sub PrvCheck()

        PageChkPrvObject(1407, oMT)
        PageChkPrvForm(1407)

        chkObjTypeIdx.LockItems = GetObjTypeLockItem(G_objService.LG_GetParaInt(1503))

        ' When the system value is zero, negative, or parses to zero, the object number cannot be
        ' edited by hand.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0 Then
            PageLockCtrl(txtObjectNo)
        End If
    End Sub

    ''' <summary>
    ''' Builds the comma-separated, zero-based list of check-list positions to lock. For each
    ''' constant in the list, the item's value is used as a bit number in the privilege mask, and
    ''' the item is locked when that bit is clear.
    ''' </summary>
    Private Function GetObjTypeLockItem(ByVal lObjPrv As Integer) As String
        Dim lItem As Integer
        Dim lBit As Integer
        Dim strAllItem As String
        Dim strLockItem As String
        strAllItem = G_objService.DB_ConstGetAll(False, 49)
        strLockItem = ""
        ' Positions are 1-based for SB_SeperateGetItem but 0-based for LockItems, which is why
        ' lItem - 1 is emitted.
        For lItem = 1 To G_objService.SB_SeperateGetCount(strAllItem, ",")
            lBit = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAllItem, lItem, ","))
            ' Here 2 ^ lBit is a Double, which Option Strict Off converts for the And. For
            ' example, with mask 5 (bits 0 and 2) and items "0,1,2", only value 1 fails (5 And 2 =
            ' 0), so the result is "1".
            If (lObjPrv And 2 ^ lBit) = 0 Then
                strLockItem = strLockItem & (lItem - 1).ToString & ","
            End If
        Next
        ' Removes the trailing comma. If every type is allowed, the loop emits nothing and an
        ' empty string is returned, which locks no items.
        If strLockItem.Length > 0 Then
            strLockItem = Left(strLockItem, strLockItem.Length - 1)
        End If
        GetObjTypeLockItem = strLockItem
    End Function

    ''' <summary>
    ''' Returns True if any MTObject row has this exact Chinese name, whether or not it is active.
    ''' </summary>
    Private Function CheckObjectExist(ByVal strMainName As String) As Boolean
        Dim rsMT As Recordset

        rsMT = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject " & _
                                             "Where ObjectNameC='" & G_objService.SB_FormatSQLString(strMainName) & "'", False)
        CheckObjectExist = Not rsMT.EOF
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
