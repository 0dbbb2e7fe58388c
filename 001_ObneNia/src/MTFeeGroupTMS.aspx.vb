' Provides a web page for maintaining one fee-group record. On the first request it reads MainKey,
' loads that record into oMT and copies its fields into the form, or starts a blank record with
' ValidFlag 1 when no key is given, then applies permission checks. The Save button posts back to
' DoSave, which reloads the existing record by key or builds a new one, copies the form into oMT
' through SaveToObj and writes it to the database. SetService must run before any load or save,
' and failures are reported through m_strErrorMsg.
Option Strict Off             ' 2015/02/04 NPOI库会使用到联合类型，2.0以后版本不支持，返回Strict模式
Imports ObneNia.AWCommon
Imports AWClsCommon.Service
Imports AWSvcMain
Imports AWSvcMainBase
Imports CalvoBex
Imports AWSysDB
Imports AlleVel
Imports WelraVio
Imports AWReports

Public Class MTFeeGroupTMS
    Inherits SysPageBase

    ''' <summary>
    ''' Holds the one record shared by loading, display, saving and the permission checks during a
    ''' request.
    ''' </summary>
    Public oMT As New AWSvcMain.MTFeeGroup
    Public oObj As New MTObject
    Public strKey As String
    Public strRouteNo As String
    Public strCRMBaseNo As String

    Public Sub New()
        ' Wires Page_Load to the Load event by hand, since the method carries no Handles clause.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Attaches the service before anything else, because LoadFromDB and SaveToDB are called
        ' afterwards.
        oMT.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
        ' Only the first request fills the form; on postback the controls keep the posted values,
        ' so user edits are not overwritten before DoSave reads them.
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                ' On a failed load the form stays unfilled and only the error text is shown.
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


    Private Function DoSave() As Boolean
        Dim strmainkey As String
        Dim lngPriCustomerID As Integer
        Dim lngCRMBaseID As Integer
        Dim blnReturn As Boolean

        strmainkey = G_objService.SB_MyTrim(Request.Item("MainKey"))
        lngPriCustomerID = G_objService.SB_MyVal(Request.Item("PriCustomerID"))
        lngCRMBaseID = G_objService.SB_MyVal(Request.Item("SaleBaseID"))

        ' A non-empty key reloads the stored record first, so SaveToObj only overwrites the fields
        ' the form carries.
        If strmainkey.Length > 0 Then
            blnReturn = oMT.LoadFromDB(strmainkey)
            If blnReturn Then
                oMT.CustomerNo = G_objService.SB_MyTrim(Request.Item("CustomerNo"))
                '=== 更新数据
                SaveToObj()

                blnReturn = oMT.SaveToDB()
                If blnReturn Then
                Else
                    '=== 保存到数据库失败
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If

            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & System.Convert.ToString(strmainkey)
            End If
        Else
            oMT.CustomerNo = G_objService.SB_MyTrim(Request.Item("CustomerNo"))
            '=== 更新数据
            SaveToObj()
            ' A blank main number on a new record gets the next index for the fee-group maintain
            ' type, starting from "000001".
            If G_objService.SB_MyTrim(txtMainNo.Value).Length = 0 Then
                oMT.FeeGroupNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MTFeeGroupType, SysConst.MaintainTypeFieldConstants.MaintainFieldID), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MTFeeGroupType, SysConst.MaintainTypeFieldConstants.MaintainFieldName), "", "000001")
            End If
            ' The maker, making date and valid flag are set after SaveToObj, so they replace
            ' whatever the form posted for a new record.
            oMT.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oMT.MakingDate = Now
            oMT.ValidFlag = SysConst.YNTypeConstants.ValidateRecord
            blnReturn = oMT.SaveToDB()
            If blnReturn Then
                ' After a successful insert, the new number and the MTType query fragment are
                ' passed on to reinitialise the page.
                Call PageAfterSaveInit(oMT.FeeGroupNo, "&MTType=" & SysConst.MaintainTypeConstants.MTFeeGroupType, 1)
            Else
                '=== 保存到数据库失败
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If

        End If

    End Function
    ''' <summary>
    ''' Copies oMT into the form controls. This is the mirror of SaveToObj, so a new field must be
    ''' added to both.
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
        txtContractCode.Value = oMT.ContractCode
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

    End Sub

    ''' <summary>
    ''' Copies the form controls back into oMT. Option Strict Off lets string control values convert
    ''' implicitly to the typed properties, and a value that cannot convert throws at run time.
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
        oMT.SubLevel = nmSubLevel.Value
        oMT.Note = txtNote.Value
        oMT.DepartmentNo = mtDepartmentNo.Value
        oMT.MakingDate = dtMakingDate.Value
        oMT.BeginDate = dtBeginDate.Value
        oMT.OverDate = dtOverDate.Value
        oMT.AirSeaType = ctAirSeaType.Value
        oMT.ImExType = ctImExType.Value
        oMT.AgentNo = mtAgentNo.Value

        oMT.ContractCode = txtContractCode.Value
    End Sub


    Private Sub PrvCheck()
        ' Checks permission 1412 against the loaded object, then against the form itself.
        MyBase.PageChkPrvObject(1412, oMT)

        MyBase.PageChkPrvForm(1412)

        ' When system value 251 is zero or less, the main number is locked for existing records,
        ' while new records keep it editable. And evaluates both operands here.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0 And oMT.ObjStatus <> SysConst.SysObjStatusConstants.NewObject Then
            Call Me.PageLockCtrl(txtMainNo)
        End If

    End Sub

End Class
