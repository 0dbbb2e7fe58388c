Imports CalvoBex

''' <summary>
''' Page code-behind for one fee-group record: DoSave loads or creates the record in oMT, SaveToObj
''' and ShowFrObj copy it between the form controls and oMT, and PrvCheck applies access rights to
''' it.
''' </summary>
Public Class MTFeeGroupWMS
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The fee-group record that every method here reads or writes; PrvCheck also reads its
    ''' ObjStatus, so it must be loaded or created before that check runs.
    ''' </summary>
    Public oMT As New AWSvcMain.MTFeeGroup
    Public oObj As New AWSvcMain.MTObject
    Public strKey As String
    Public strRouteNo As String

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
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
    ''' A non-empty MainKey means edit: the record is reloaded by that key, then overwritten from
    ''' the form and saved. An empty key means create: a new number is issued and the post-save page
    ''' set-up runs. Failures are reported only through m_strErrorMsg.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        Dim intPriCustomerID As Integer = CInt(G_objService.SB_MyVal(Request("PriCustomerID")))
        Dim intSaleBaseID As Integer = CInt(G_objService.SB_MyVal(Request("SaleBaseID")))
        If strKey.Length > 0 Then
            If oMT.LoadFromDB(strKey) = True Then
                oMT.CustomerNo = G_objService.SB_MyTrim(Request("CustomerNo"))
                SaveToObj()
                If oMT.SaveToDB() = True Then
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            ' The new number comes from SB_GetNextIndex, using the two field names registered for
            ' the fee-group maintenance type, with "000001" passed as the last argument.
            oMT.FeeGroupNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MTFeeGroup, 0), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MTFeeGroup, 1), "", "000001")
            oMT.CustomerNo = G_objService.SB_MyTrim(Request("CustomerNo"))
            oMT.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oMT.MakingDate = Now()
            oMT.ValidFlag = SysConst.SysValidStatusConstants.Valid
            ' SaveToObj copies every form control over oMT, including FeeGroupNo, MakingPersonNo,
            ' MakingDate and ValidFlag.
            SaveToObj()
            If oMT.SaveToDB() = True Then
                ' Runs only after a successful insert, and passes the new FeeGroupNo plus an
                ' MTType query fragment.
                PageAfterSaveInit(oMT.FeeGroupNo, "&MTType=" & SysConst.MaintainTypeConstants.MTFeeGroup, 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If
    End Function
    ''' <summary>
    ''' Mirrors SaveToObj field for field: txtSubNo holds RemberCode, txtMainName holds
    ''' FeeGroupNameC and txtSubName holds FeeGroupNameE.
    ''' </summary>
    Private Sub ShowFrObj()
        txtMainNo.Value = oMT.FeeGroupNo
        ctValidFlag.Value = oMT.ValidFlag
        txtStandarCode.Value = oMT.StandarCode
        txtSubNo.Value = oMT.RemberCode
        txtMainName.Value = oMT.FeeGroupNameC
        txtSubName.Value = oMT.FeeGroupNameE
        txtNote.Value = oMT.Note
        ctFeeGroupType.Value = oMT.FeeGroupType
        ctInnerType.Value = oMT.InnerType
        mtCustomerNo.Value = oMT.CustomerNo
        mtLinerNo.Value = oMT.LinerNo
        ctCreditDebitType.Value = oMT.CreditDebitType
        ctCurrencyType.Value = oMT.CurrencyType
        ctFeeGroupObjType.Value = oMT.FeeGroupObjType
        mtDeliveryPortNo.Value = oMT.DeliveryPortNo
        mtSectionNo.Value = oMT.SectionNo
        mtMakingPersonNo.Value = oMT.MakingPersonNo
        nmSubLevel.Value = oMT.SubLevel
        mtDepartmentNo.Value = oMT.DepartmentNo
        dtMakingDate.Value = oMT.MakingDate
        dtBeginDate.Value = oMT.BeginDate
        dtOverDate.Value = oMT.OverDate
        ctAirSeaType.Value = oMT.AirSeaType
        ctImExType.Value = oMT.ImExType
        mtAgentNo.Value = oMT.AgentNo
        mtClassNo.Value = oMT.ClassNo
    End Sub
    ''' <summary>
    ''' Any property added to the record must be mapped both here and in ShowFrObj, or it will not
    ''' round-trip through the form.
    ''' </summary>
    Private Sub SaveToObj()
        oMT.FeeGroupNo = txtMainNo.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.RemberCode = txtSubNo.Value
        oMT.FeeGroupNameC = txtMainName.Value
        oMT.InnerType = ctInnerType.Value
        oMT.FeeGroupNameE = txtSubName.Value
        oMT.Note = txtNote.Value
        oMT.FeeGroupType = ctFeeGroupType.Value
        oMT.CustomerNo = mtCustomerNo.Value
        oMT.LinerNo = mtLinerNo.Value
        oMT.CreditDebitType = ctCreditDebitType.Value
        oMT.CurrencyType = ctCurrencyType.Value
        oMT.FeeGroupObjType = ctFeeGroupObjType.Value
        oMT.DeliveryPortNo = mtDeliveryPortNo.Value
        oMT.SectionNo = mtSectionNo.Value
        oMT.MakingPersonNo = mtMakingPersonNo.Value
        oMT.SubLevel = CInt(nmSubLevel.Value)
        oMT.Note = txtNote.Value
        oMT.DepartmentNo = mtDepartmentNo.Value
        oMT.MakingDate = dtMakingDate.Value
        oMT.BeginDate = dtBeginDate.Value
        oMT.OverDate = dtOverDate.Value
        oMT.AirSeaType = ctAirSeaType.Value
        oMT.ImExType = ctImExType.Value
        oMT.AgentNo = mtAgentNo.Value
        oMT.ClassNo = mtClassNo.Value
    End Sub
    ''' <summary>
    ''' Both rights checks use the same number, 1412, once for the record and once for the form.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1412, oMT)
        PageChkPrvForm(1412)
        ' The main number is locked when the system value CanUpdateMainKey is zero or less and the
        ' record is not new. For example, a value of 0 on a loaded record locks txtMainNo, while a
        ' value of 1, or a newly created record, leaves it editable.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(CalvoBex.SysConst.SysParaConst.CanUpdateMainKey)) <= 0 _
           And oMT.ObjStatus <> SysConst.SysObjStatusConstants.NewCreated Then
            PageLockCtrl(txtMainNo)
        End If
    End Sub

End Class
