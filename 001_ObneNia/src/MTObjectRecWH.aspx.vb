Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports AWSvcMain.SysService
Imports System.Math
Imports WelraVio
Imports AWSysWeb.WebService

Imports AWTruckBase.TruckConst
Imports SelveLio
Imports AWSvcMain
Imports AlraVio
Imports Fennoza.AWWMSMain
Partial Public Class MTObjectRecWH
    Inherits SysPageBase
    ''' <summary>
    ''' Shared state for the page: DoSave, ShowFrObj and SaveToObj all read and write this one
    ''' cargo-owner record, so form values pass through it on their way to and from the database.
    ''' </summary>
    Public oMT As New MTObject
    ''' <summary>
    ''' Holds the warehouse temperature and humidity reading and its alert limits; it is filled by
    ''' SaveToObj and ShowFrObj alongside oMT but is saved only on the existing-record path of
    ''' DoSave.
    ''' </summary>
    Public oObj As New ObjHumidity
    ''' <summary>
    ''' Passed on as the MTType query value, by its number, after a new record is saved.
    ''' </summary>
    Public lMaintainType As CalvoBex.SysConst.MaintainTypeConstants

    ''' <summary>
    ''' Wires the Load event to Page_Load in code, not through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        oObj.SetService(G_objService)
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

    Private Sub InitializeComponent()

    End Sub

    Protected Overrides Sub OnInit(e As System.EventArgs)
        MyBase.OnInit(e)
    End Sub

    ''' <summary>
    ''' The Boolean returned by DoSave is discarded here; any outcome reaches the user only through
    ''' m_strErrorMsg or the page redirect set up in DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    ''' <summary>
    ''' Picks the path by MainKey: a non-empty key updates an existing record, an empty one inserts
    ''' a new record after a duplicate-name check. Every path ends by returning False.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim strKey As String

        ' Request searches the query string, form, cookies and server variables in turn. A missing
        ' or blank key trims to an empty string and falls to the insert branch.
        strKey = G_objService.SB_MyTrim(Request("MainKey"))

        If strKey.Length > 0 Then
            ' Loading first fills every stored field of oMT, and SaveToObj then overwrites them
            ' with the form values. Fields that have no control keep their stored values.
            If oMT.LoadFromDB(strKey) = True Then
                SaveToObj()

                ' The humidity row is found by ObjectNo, which SaveToObj has just copied from
                ' txtObjectNo, so the lookup uses the number shown in the form.
                Dim strSql As String = "Select ObjHumidityID From ObjHumidity where ObjectNo='" & G_objService.SB_FormatSQLString(oMT.ObjectNo) & "'"

                Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSql, False)

                ' With no matching ObjHumidity row, nothing is written for the reading, and the
                ' oMT save below still runs.
                If rs.EOF = False Then
                    ' Only the first row returned is used if several rows share the ObjectNo.
                    Dim objhumidityid As Integer = CInt(rs.Fields("ObjHumidityID").Value)

                    ' LoadFromDB replaces oObj's values with the stored ones, so SaveToObj runs
                    ' again to put the form's reading back on top before the save. Calling it
                    ' again also reapplies the form values to oMT, which has no effect.
                    If (oObj.LoadFromDB(objhumidityid) = True) Then
                        SaveToObj()
                        If oObj.SaveToDB() = False Then
                            m_strErrorMsg = "Save Data Error!"
                        End If
                    Else
                        m_strErrorMsg = "Save Data But Load Error!" & "Key=" & Convert.ToString(objhumidityid)
                    End If

                End If

                ' Contacts are saved only after the main record is saved successfully, so a failed
                ' save leaves them unchanged.
                If oMT.SaveToDB = True Then

                    SaveToContact()
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                ' Reports the key that failed to load so the failing record can be identified from
                ' the message.
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            SaveToObj()
            ' Set after SaveToObj, because SaveToObj does not touch ObjInnerType; the value is
            ' fixed for every record created here.
            oMT.ObjInnerType = 1
            ' The check runs against the Chinese name as typed. A match aborts the save before any
            ' database write, and the message text comes from a field-caption id.
            If CheckObjectExist(oMT.ObjectNameC) = True Then
                m_strErrorMsg = G_objService.DB_GetFieldCaption(51300400)
                Return False
            End If

            If oMT.SaveToDB = True Then
                SaveToContact()

                ' Runs only after a successful insert, passing the saved ObjectNo and the maintain
                ' type so the page can reopen on the new record.
                Call PageAfterSaveInit(oMT.ObjectNo, "&MTType=" & CInt(lMaintainType).ToString(), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Mirror of SaveToObj that copies record fields into controls. Numeric values are converted
    ''' with CDbl here and back with CDec or CInt in SaveToObj, so a field added to one method needs
    ''' the matching line in the other.
    ''' </summary>
    Private Sub ShowFrObj()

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
        nmDebitCount.Value = CDbl(oMT.DebitCount)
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
        nmSalesRate.Value = CDbl(oMT.SalesRate)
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
        mtAffiliatedNo.Value = oMT.AffiliatedNo
        ctWHType.Value = oMT.WHType
        ' The reading fields come from oObj, which holds whatever was last loaded or assigned,
        ' because nothing in this method loads it.
        dtCollectionDate.Value = oObj.CollectionDate
        nmInTemperature.Value = CDbl(oObj.InTemperature)
        nmOutTemperature.Value = CDbl(oObj.OutTemperature)
        nmInHumidity.Value = CDbl(oObj.InHumidity)
        nmOutHumidity.Value = CDbl(oObj.OutHumidity)
        txtTianQi.Value = oObj.TianQi
        nmWenduYJ.Value = CDbl(oObj.WenduYJ)
        nmShiduYJ.Value = CDbl(oObj.ShiduYJ)
        nmQWenduYJ.Value = CDbl(oObj.QWenduYJ)
        nmQShiduYJ.Value = CDbl(oObj.QShiduYJ)

    End Sub
    ''' <summary>
    ''' Copies every control into oMT and oObj. The CInt and CDec conversions throw if a number
    ''' control holds a value that cannot be converted or that overflows the target type.
    ''' </summary>
    Private Sub SaveToObj()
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
        oMT.FreeStockDays = CInt(nmFreeStockDays.Value)
        oMT.FinCode = txtFinCode.Value
        oMT.DebitCount = CDec(nmDebitCount.Value)
        oMT.ClassType = ctClassType.Value
        oMT.ObjTypeIdx = chkObjTypeIdx.Value
        oMT.FeeSeperate = txtFeeSeperate.Value
        oMT.AccPayType = ctAccPayType.Value
        oMT.AccPayMonType = ctAccPayMonType.Value
        oMT.AccCutDay = CInt(nmAccCutDay.Value)
        oMT.AccPayDay = CInt(nmAccPayDay.Value)
        oMT.PayObjType = ctPayObjType.Value
        oMT.OutPutType = ctOutPutType.Value
        oMT.BLIssueType = ctBLIssueType.Value
        oMT.BLOriCount = CInt(nmBLOriCount.Value)
        oMT.BLCopyCount = CInt(nmBLCopyCount.Value)
        oMT.DistributeNo = mtDistributeNo.Value
        oMT.GiftType = ctGiftType.Value
        oMT.WebSite = txtWebSite.Value
        oMT.SalesRate = CDec(nmSalesRate.Value)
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
        oMT.AffiliatedNo = mtAffiliatedNo.Value
        oMT.WHType = ctWHType.Value

        oObj.CollectionDate = dtCollectionDate.Value
        oObj.InTemperature = CDec(nmInTemperature.Value)
        oObj.OutTemperature = CDec(nmOutTemperature.Value)
        oObj.InHumidity = CDec(nmInHumidity.Value)
        oObj.OutHumidity = CDec(nmOutHumidity.Value)
        oObj.TianQi = txtTianQi.Value
        oObj.WenduYJ = CDec(nmWenduYJ.Value)
        oObj.ShiduYJ = CDec(nmShiduYJ.Value)
        oObj.QWenduYJ = CDec(nmQWenduYJ.Value)
        oObj.QShiduYJ = CDec(nmQShiduYJ.Value)

    End Sub
    ''' <summary>
    ''' Applies the cargo-owner object and form rights, then locks the object-type checkboxes the
    ''' user may not set.
    ''' </summary>
    Private Sub PrvCheck()
        Call PageChkPrvObject(MainObjectType.BaseDataType.MTObjectType.mtCargoOwner, oMT)
        Call PageChkPrvForm(MainObjectType.BaseDataType.MTObjectType.mtCargoOwner)
        chkObjTypeIdx.LockItems = GetObjTypeLockItem(G_objService.LG_GetParaInt(SysTableType.LockToSys.MTObjectType))


        ' When the system flag is zero or negative, staff cannot type the object number
        ' themselves.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(SysTableType.SysFieldType.FiNewObjectFlag)) <= 0 Then
            PageLockCtrl(txtObjectNo)
        End If
    End Sub
    ''' <summary>
    ''' lObjPrv is a bit mask with bit n meaning type value n is allowed. The result lists the
    ''' zero-based positions, in the constant list, of the types whose bit is clear.
    ''' </summary>
    Private Function GetObjTypeLockItem(lObjPrv As Integer) As String
        Dim lIdx As Integer
        Dim lValue As Integer
        Dim sObjType As String
        sObjType = G_objService.DB_ConstGetAll(False, SysTableType.BaseTableType.MTObjectType)
        GetObjTypeLockItem = ""

        ' Example: list "0,1,3" with lObjPrv 5 (binary 101). Value 0 tests 5 And 1 = 1, so it
        ' stays open; value 1 tests 5 And 2 = 0, so position 1 is locked; value 3 tests 5 And 8 =
        ' 0, so position 2 is locked. The loop builds "1,2,".
        For lIdx = 1 To G_objService.SB_SeperateGetCount(sObjType, ",")
            lValue = CInt(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(sObjType, lIdx, ",")))
            If (lObjPrv And CLng(Pow(2, lValue))) = 0 Then
                GetObjTypeLockItem = GetObjTypeLockItem + (lIdx - 1).ToString + ","
            End If
        Next
        ' Trims the trailing comma. An empty type list or a mask allowing every type leaves the
        ' result empty.
        If GetObjTypeLockItem.Length > 0 Then
            GetObjTypeLockItem = Left(GetObjTypeLockItem, GetObjTypeLockItem.Length - 1)
        End If
    End Function
    ''' <summary>
    ''' Exact match on ObjectNameC across all MTObject rows. Any row at all counts as a duplicate,
    ''' including one whose name is empty when the given name is empty.
    ''' </summary>
    Private Function CheckObjectExist(strMainName As String) As Boolean
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNameC='" & G_objService.SB_FormatSQLString(strMainName) & "'", False)

        Return rs.EOF = False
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
