Imports CalvoBex
Imports CalvoBex.SysConst
Imports WelraVio
Public Class MTWareHouse
    Inherits SysPageBase
    ''' <summary>
    ''' A new instance is created on every request, so nothing read into it on an earlier request
    ''' survives a postback; DoSave reloads it from the database before copying the form back.
    ''' </summary>
    Public oMT As New Fennoza.AWWMSMain.MTWareHouse
    ''' <summary>
    ''' Re-read from the MTType query value on every request and passed on unchanged after a new
    ''' record is saved.
    ''' </summary>
    Public lMaintainType As SysConst.MaintainTypeConstants
    Public OMM As New Fennoza.AWWMSMain.MTLocation
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lObjStatus As SysObjStatusConstants, lKey As String, sNo As String

        oMT.SetService(G_objService)
        ' An empty MainKey selects the add-new path; a non-empty one names the warehouse to edit.
        lKey = G_objService.SB_MyTrim(Request("MainKey"))
        sNo = G_objService.SB_MyTrim(Request.Item("ObjNo"))
        lMaintainType = G_objService.SB_MyVal(Request.Item("MTType"))
        If IsPostBack = False Then
            If lKey.Length > 0 Then
                ' Doubling single quotes keeps a key such as A'1 inside the quoted literal as
                ' 'A''1', and the fragment limits the location list to rows whose FatherNo is this
                ' warehouse.
                Ctllistview3.AttSQL = "And  MTLocation.FatherNo='" & lKey.Replace("'", "''") & "'"
                ' On a failed load the controls stay unfilled and the object's error text is
                ' written straight into the response.
                If oMT.LoadFromDB(lKey) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
                    Response.Write(oMT.ErrorMessage)
                End If
            Else
                oMT.SetService(G_objService)
                ' The add-new status is kept in ViewState so it survives postbacks, unlike oMT.
                lObjStatus = SysObjStatusConstants.SysObjStatus_AddNew
                ViewState("VS_ObjStatus") = lObjStatus
                oMT.ValidFlag = 1
                oMT.DeleteFlag = 1
                oMT.MakingDate = Now()
                oMT.DepartmentNo = G_objService.LG_GetParaStr(100)
                oMT.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ' lKey is empty on this path, so the filter matches only locations with an empty
                ' FatherNo.
                Ctllistview3.AttSQL = "And  MTLocation.FatherNo='" & lKey.Replace("'", "''") & "'"
                ShowFrObj()
                ' For a new record the location list is switched off and its DoNewUpdate value is
                ' passed through PrvButtonExcept with the New button constant.
                Ctllistview3.Running = False
                Ctllistview3.DoNewUpdate = PrvButtonExcept(Ctllistview3.DoNewUpdate, SysCustomButtonConstants.SysCustomButtons_New)

            End If
        Else

        End If
        ' These run on every request, including postbacks, so the creator and date can't be edited
        ' on screen.
        mtMakingPersonNo.Locked = True
        dtMakingDate.Locked = True
        ' The filter is set again here because the branches above only run on the first request.
        Ctllistview3.AttSQL = "And  MTLocation.FatherNo='" & lKey.Replace("'", "''") & "'"
        CtlTabExt1.AddTabDIV("库位信息", "Tab0")
        ' This runs after ShowFrObj, so the ObjNo query value replaces the stored WSObjectNo on
        ' screen.
        Me.mtWSObjectNo.Value = sNo
        m_lInputChkIdx = 50103
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Function DoSave() As Boolean
        Dim lKey As String
        lKey = G_objService.SB_MyTrim(Request("MainKey"))

        If lKey.Length > 0 Then
            ' Loading first means any field SaveToObj doesn't set keeps its stored value when
            ' saved.
            If oMT.LoadFromDB(lKey) Then
                Call SaveToObj()
                If oMT.SaveToDB = True Then

                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "lKey=" & Convert.ToString(lKey)
            End If
        Else
            ' A number is generated only when the object has none, from the WareHouseNo column of
            ' MTWareHouse with "001" as the last argument.
            If oMT.WareHouseNo.Length = 0 Then
                oMT.WareHouseNo = G_objService.SB_GetNextIndex("MTWareHouse", "WareHouseNo", "", "001")
            End If
            txtWareHouseNo.Locked = True
            Call SaveToObj()
            If oMT.SaveToDB = True Then
                ' The generated number and the MTType value are handed to PageAfterSaveInit only
                ' after a successful save.
                PageAfterSaveInit(oMT.WareHouseNo, "&MTType=" & CInt(lMaintainType).ToString(), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If

    End Function

    Private Sub ShowFrObj()

        txtWareHouseNo.Value = oMT.WareHouseNo
        txtWareHouseNameC.Value = oMT.WareHouseNameC
        txtWareHouseNameE.Value = oMT.WareHouseNameE
        txtRemberCode.Value = oMT.RemberCode
        ctValidFlag.Value = oMT.ValidFlag
        mtFatherNo.Value = oMT.FatherNo
        txtStandarCode.Value = oMT.StandarCode
        mtMakingPersonNo.Value = oMT.MakingPersonNo
        dtMakingDate.Value = oMT.MakingDate
        mtDepartmentNo.Value = oMT.DepartmentNo
        mtSectionNo.Value = oMT.SectionNo
        txtNote.Value = oMT.Note
        mtWSObjectNo.Value = oMT.WSObjectNo

        nmStandardQty.Value = Convert.ToDouble(oMT.StandardQty)
        nmStandardArea.Value = Convert.ToDouble(oMT.StandardArea)
        nmStandardVol.Value = Convert.ToDouble(oMT.StandardVol)
        nmStandardWT.Value = Convert.ToDouble(oMT.StandardWT)
        nmStandardPalletQty.Value = Convert.ToDouble(oMT.StandardPalletQty)
        nmStandardHei.Value = oMT.StandardHei
        nmStandardRow.Value = oMT.StandardRow
        nmStandardCol.Value = oMT.StandardCol
        nmStandardFloor.Value = oMT.StandardFloor
        ctWareHouseType.Value = oMT.WareHouseType
        nmTotalArea.Value = oMT.TotalArea


    End Sub

    ''' <summary>
    ''' The reverse of ShowFrObj; it never sets WareHouseNo, so the key comes only from the load or
    ''' from DoSave.
    ''' </summary>
    Private Sub SaveToObj()
        oMT.WareHouseNameC = txtWareHouseNameC.Value
        oMT.WareHouseNameE = txtWareHouseNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.ValidFlag = ctValidFlag.Value

        oMT.FatherNo = mtFatherNo.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.MakingPersonNo = mtMakingPersonNo.Value
        oMT.MakingDate = dtMakingDate.Value
        oMT.DepartmentNo = mtDepartmentNo.Value
        oMT.SectionNo = mtSectionNo.Value
        oMT.Note = txtNote.Value
        oMT.WSObjectNo = mtWSObjectNo.Value

        oMT.StandardQty = Convert.ToDecimal(nmStandardQty.Value)
        oMT.StandardArea = Convert.ToDecimal(nmStandardArea.Value)
        oMT.StandardVol = Convert.ToDecimal(nmStandardVol.Value)
        oMT.StandardWT = Convert.ToDecimal(nmStandardWT.Value)
        oMT.StandardPalletQty = Convert.ToDecimal(nmStandardPalletQty.Value)
        oMT.StandardHei = nmStandardHei.Value
        oMT.StandardRow = nmStandardRow.Value
        oMT.StandardCol = nmStandardCol.Value
        oMT.StandardFloor = nmStandardFloor.Value
        oMT.WareHouseType = ctWareHouseType.Value
        oMT.TotalArea = nmTotalArea.Value
    End Sub
    Private Sub PrvCheck()
        ' Both checks use the same code 1416, first against the loaded object and then against the
        ' form.
        Me.PageChkPrvObject(1416, oMT)
        Me.PageChkPrvForm(1416)
    End Sub

End Class
