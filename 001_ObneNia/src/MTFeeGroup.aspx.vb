Imports CalvoBex.SysConst
Imports AWSvcMain

Partial Public Class MTFeeGroup
    Inherits WelraVio.SysPageBase

#Region " Web Form 设计器生成的代码 "

    ''' <summary>
    ''' Holds the fee group being edited or created; DoSave loads and saves it, ShowFrObj and
    ''' SaveToObj copy its fields to and from the controls, and PrvCheck checks it for privileges
    ''' and uses its status.
    ''' </summary>
    Public oMT As New AWSvcMain.MTFeeGroup
    Public oObj As New MTObject
    Public strKey As String

    Public strRouteNo As String

#End Region

    Public Sub New()
        MyBase.New()
        ' Page_Load is wired here by hand, not with a Handles clause.
        AddHandler Me.Load, AddressOf Page_Load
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

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' The Boolean result of DoSave is not used here; failures show up only through
        ' m_strErrorMsg.
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        Dim strFeeGroupNo As String
        Dim ll_custid As Integer
        Dim ll_salebaseid As Integer

        ' MainKey carries the fee group number of the record being edited; after trimming, an
        ' empty value means a new group is being created.
        strFeeGroupNo = G_objService.SB_MyTrim(Request("MainKey"))
        ll_custid = G_objService.SB_MyVal(Request("PriCustomerID"))
        ll_salebaseid = G_objService.SB_MyVal(Request("SaleBaseID"))


        If strFeeGroupNo.Length > 0 Then
            ' The stored record is loaded first so that oMT holds it before the form values are
            ' copied on top of it and saved back.
            If oMT.LoadFromDB(strFeeGroupNo) Then
                oMT.CustomerNo = G_objService.SB_MyTrim(Request("CustomerNo"))
                SaveToObj()

                If oMT.SaveToDB Then
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                ' The key goes into the message so the failed lookup can be traced to a number.
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strFeeGroupNo)
            End If
        Else
            ' The new number comes from SB_GetNextIndex, keyed by the two field names the service
            ' returns for FormFeeGroup (indexes 0 and 1), with "000001" passed as the last
            ' argument.
            oMT.CustomerNo = G_objService.SB_MyTrim(Request("CustomerNo"))
            SaveToObj()
            If G_objService.SB_MyTrim(txtMainNo.Value).Length = 0 Then
                oMT.FeeGroupNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.FormFeeGroup, 0), G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.FormFeeGroup, 1), "", CStr("000001"))
            End If
            ' Department and maker come from login parameters 100 and 101, the making date is the
            ' server time, and the group starts as valid (1).
            oMT.DepartmentNo = G_objService.LG_GetParaStr(100)
            oMT.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oMT.MakingDate = Now()
            oMT.ValidFlag = 1


            If oMT.SaveToDB Then
                ' Only a new group that saves successfully reaches PageAfterSaveInit, which gets
                ' the new number and an MTType query fragment for the fee group form.
                PageAfterSaveInit(oMT.FeeGroupNo, "&MTType=" & CStr(CalvoBex.SysConst.MaintainTypeConstants.FormFeeGroup), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If

    End Function

    Private Sub ShowFrObj()
        ' Copies every field of oMT into its control, the reverse of SaveToObj.
        txtMainNo.Value = oMT.FeeGroupNo

        ctValidFlag.Value = oMT.ValidFlag
        txtStandarCode.Value = oMT.StandarCode
        txtSubNo.Value = oMT.RemberCode
        txtMainName.Value = oMT.FeeGroupNameC
        txtSubName.Value = oMT.FeeGroupNameE
        txtNote.Value = oMT.Note
        ctFeeGroupType.Value = oMT.FeeGroupType
        mtCustomerNo.Value = oMT.CustomerNo
        mtLinerNo.Value = oMT.LinerNo
        ctCreditDebitType.Value = oMT.CreditDebitType
        ctCurrencyType.Value = oMT.CurrencyType
        ctFeeGroupObjType.Value = oMT.FeeGroupObjType
        mtDeliveryPortNo.Value = oMT.DeliveryPortNo
        mtSectionNo.Value = oMT.SectionNo
        mtMakingPersonNo.Value = oMT.MakingPersonNo
        ctSubLevel.Value = oMT.SubLevel
        mtDepartmentNo.Value = oMT.DepartmentNo
        dtMakingDate.Value = oMT.MakingDate
        dtBeginDate.Value = oMT.BeginDate
        dtOverDate.Value = oMT.OverDate

    End Sub

    Private Sub SaveToObj()

        ' Copies every control value into oMT, so each field of oMT is replaced by what the form
        ' posted.
        oMT.FeeGroupNo = txtMainNo.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.RemberCode = txtSubNo.Value
        oMT.FeeGroupNameC = txtMainName.Value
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
        oMT.SubLevel = ctSubLevel.Value
        oMT.Note = txtNote.Value
        oMT.DepartmentNo = mtDepartmentNo.Value
        oMT.MakingDate = dtMakingDate.Value
        oMT.BeginDate = dtBeginDate.Value
        oMT.OverDate = dtOverDate.Value

    End Sub

    Private Sub PrvCheck()

        ' Both the object and the form are checked against privilege 1412.
        PageChkPrvObject(1412, oMT)
        PageChkPrvForm(1412)

        ' The number field is locked only when system value 251 is 0 or less and the group already
        ' exists; with 251 at 1, or for a new group, the number stays editable.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0 And (oMT.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.New_Object) Then PageLockCtrl(txtMainNo)

    End Sub
End Class
