Imports CalvoBex

''' <summary>
''' Edit page for a single storage location. The key lives in ViewState "VS_strKey" and the
''' new-or-existing state in "VS_ObjStatus". These values carry across postbacks, so a save knows
''' whether to insert a record or update one.
''' </summary>
Public Class MTLocationRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Web Forms builds a new page for each request, so this object is always empty when a postback
    ''' starts. DoSave therefore has to load the stored record again before updating it.
    ''' </summary>
    Dim oMT As New Fennoza.AWWMSMain.MTLocation
    ''' <summary>
    ''' Set only on the first GET, from "MainKey". It is empty on postbacks, which is why DoSave
    ''' reads the key back from ViewState instead.
    ''' </summary>
    Public strKey As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strTempNo As String, objStatus As SysConst.SysObjStatusConstants

        ' Read on every request but used only on the first load. The add branch below reads
        ' "WareHouseNo" again and assigns it once more.
        strTempNo = G_objService.SB_MyTrim(Request("WareHouseNo"))
        objStatus = SysConst.SysObjStatusConstants.sysObjStatusInit

        If IsPostBack = False Then
            strKey = G_objService.SB_MyTrim(Request("MainKey"))

            mtWareHouseNo.Value = strTempNo
            ' A non-empty MainKey means an existing location is being edited. An empty one means a
            ' new location is being started.
            If Len(strKey) > 0 Then
                '载入物件
                Me.ViewState("VS_strKey") = strKey
            Else
                '增加时显示
                Me.ViewState("VS_strKey") = ""
                Me.ViewState("VS_ObjStatus") = objStatus
                ' Only the suggested number is set on the blank object. ShowFrObj later copies it
                ' into txtLocationNo, along with every other field at its default value.
                oMT.LocationNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.sysMaint_tLocation, 0), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.sysMaint_tLocation, 1), "", "001")
            End If
            '检查是否有存入的ID
            If Len(strKey) > 0 Then
                oMT.SetService(G_objService)
                ' On success the DBExist status is stored in ViewState, which sends the next save
                ' to the update branch. On failure the error text is written straight into the
                ' response, and no status is stored.
                If oMT.LoadFromDB(strKey) Then
                    objStatus = SysConst.SysObjStatusConstants.sysObjStatusDBExist
                    Me.ViewState("VS_ObjStatus") = objStatus
                    txtLocationNo.Locked = True
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
                    Response.Write(oMT.ErrorMessage)
                End If

            Else '''新增的
                ' Must run before the lines below. ShowFrObj overwrites every control from the
                ' mostly blank object, so request defaults applied earlier would be lost. FatherNo
                ' fills txtLCRegion, not mtFatherNo.
                ShowFrObj()

                Dim strFatherNo = G_objService.SB_MyTrim(Request("FatherNo"))
                Dim strWareHouseNo = G_objService.SB_MyTrim(Request("WareHouseNo"))
                txtLCRegion.Value = strFatherNo
                mtWareHouseNo.Value = strWareHouseNo

                Dim strWareHouseNameC = G_objService.SB_MyTrim(Request("WareHouseNameC"))
                txtLocationNameC.Value = strWareHouseNameC

                ' New locations start with LocationType 0.
                ctLocationType.Value = 0

            End If
        Else
            '保存后的数据
        End If

        '检查权限
        '1-7.1设置检查号码
        m_lInputChkIdx = 45850

        '1-7.2.调用是否要整站权限检查
        PrvCheck()

        '1-2 保存按钮
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        ' Captions are looked up again on each request rather than being kept in ViewState.
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    ''' <summary>
    ''' Runs after Page_Load in the page lifecycle, so PrvCheck has already run for this postback.
    ''' The result of DoSave is not used.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    '/*存档*/
    Private Function DoSave() As Boolean
        Dim objStatus As SysConst.SysObjStatusConstants, strKey As String
        ' The status stored in ViewState picks the branch. New records go to Init, and records
        ' loaded or saved earlier go to DBExist.
        objStatus = G_GetFormObjStatus(Me.ViewState("VS_ObjStatus"))
        oMT.SetService(G_objService)
        Select Case objStatus
            ' After a successful insert, the key and the DBExist status are stored. A second click
            ' then updates the same location instead of inserting a duplicate.
            Case SysConst.SysObjStatusConstants.sysObjStatusInit ''新增
                SaveToObj()
                If oMT.SaveToDB() Then
                    Me.ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.sysObjStatusDBExist
                    Me.ViewState("VS_strKey") = oMT.LocationNo
                    txtLocationNo.Locked = True

                    PageAfterSaveInit(CStr(Me.ViewState("VS_strKey")), "&MTType=" & CType(SysConst.MaintainTypeConstants.sysMaint_tLocation, Integer), 1)
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Case SysConst.SysObjStatusConstants.sysObjStatusDBExist '/*修改*/
                ' The record is reloaded first, then SaveToObj overwrites the fields it covers.
                ' PalletID and PrePalletID are never written back, so they keep their stored
                ' values.
                strKey = G_GetFormIDKeyStr(Me.ViewState("VS_strKey"))
                If oMT.LoadFromDB(strKey) Then

                    SaveToObj()
                    If oMT.SaveToDB() Then
                        Me.ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.sysObjStatusDBExist
                    Else
                        m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oMT.ObjStatus)) & "Save Data Error!" & oMT.ErrorMessage
                    End If
                Else
                    m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & strKey
                End If
        End Select
    End Function

    ''' <summary>
    ''' Copies the object into the controls with the conversions each control needs. FixPackageID
    ''' becomes a string, and the pallet IDs and dimensions become Double.
    ''' </summary>
    Private Sub ShowFrObj()
        txtLocationNo.Value = oMT.LocationNo
        txtRalateLocationNo.Value = oMT.RalateLocationNo
        txtLocationNameC.Value = oMT.LocationNameC
        txtLocationNameE.Value = oMT.LocationNameE
        txtRemberCode.Value = oMT.RemberCode
        ctValidFlag.Value = oMT.ValidFlag
        txtNote.Value = oMT.Note
        ctLocationType.Value = oMT.LocationType
        mtWareHouseNo.Value = oMT.WareHouseNo
        txtStandarCode.Value = oMT.StandarCode
        mtFatherNo.Value = oMT.FatherNo
        txtLCRegion.Value = oMT.LCRegion
        txtLCLocation.Value = oMT.LCLocation
        txtLCFloor.Value = oMT.LCFloor
        ctLocationClass.Value = oMT.LocationClass
        ctMixCargoFlag.Value = oMT.MixCargoFlag
        mtFixCargoNo.Value = oMT.FixCargoNo
        mtFixPackageID.Value = CStr(oMT.FixPackageID)
        nmLCVolumn.Value = oMT.LCVolumn
        nmLCWeight.Value = oMT.LCWeight
        txtLineOut.Value = oMT.LineOut
        txtLineCheck.Value = oMT.LineCheck
        ctLCTemType.Value = oMT.LCTemType
        ctCargoType.Value = oMT.CargoType
        ctLCStatus.Value = oMT.LCStatus
        nmPalletID.Value = CDbl(oMT.PalletID)
        nmPrePalletID.Value = CDbl(oMT.PrePalletID)
        nmLocationLength.Value = Convert.ToDouble(oMT.LocationLength)
        nmLocationWidth.Value = Convert.ToDouble(oMT.LocationWidth)
        nmLocationHeight.Value = Convert.ToDouble(oMT.LocationHeight)
        txtBarCode.Value = oMT.BarCode
        nmLCTop.Value = oMT.LCTop
        nmLCLeft.Value = oMT.LCLeft
        nmLCLen.Value = oMT.LCLen
        nmLCWid.Value = oMT.LCWid
        txtCargoNoY.Value = oMT.CargoNoY
        txtCargoNoN.Value = oMT.CargoNoN
        ctMixOrderFlag.Value = oMT.MixOrderFlag
        mtCustomerNo.Value = oMT.CustomerNo
        ctMixPalletFlag.Value = oMT.MixPalletFlag
        txtLCColumn.Value = oMT.LCColumn
    End Sub

    ''' <summary>
    ''' The reverse of ShowFrObj for every field except PalletID and PrePalletID. Keep the two
    ''' methods in step when adding a field, or its value will not survive a save.
    ''' </summary>
    Private Sub SaveToObj()
        oMT.LocationNo = txtLocationNo.Value
        oMT.RalateLocationNo = txtRalateLocationNo.Value
        oMT.LocationNameC = txtLocationNameC.Value
        oMT.LocationNameE = txtLocationNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.Note = txtNote.Value
        oMT.LocationType = ctLocationType.Value
        oMT.WareHouseNo = mtWareHouseNo.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.LCRegion = txtLCRegion.Value
        oMT.FatherNo = mtFatherNo.Value
        oMT.LCLocation = txtLCLocation.Value
        oMT.LCFloor = txtLCFloor.Value
        oMT.LocationClass = ctLocationClass.Value
        oMT.MixCargoFlag = ctMixCargoFlag.Value
        oMT.FixCargoNo = mtFixCargoNo.Value
        ' Val reads the leading number and stops at the first character it cannot use, so "12abc"
        ' gives 12 and an empty box gives 0. CInt then uses banker's rounding, so "2.5" is stored
        ' as 2 and "3.5" as 4.
        oMT.FixPackageID = CInt(Val(mtFixPackageID.Value))
        oMT.LCVolumn = nmLCVolumn.Value
        oMT.LCWeight = nmLCWeight.Value
        oMT.LineOut = txtLineOut.Value
        oMT.LineCheck = txtLineCheck.Value
        oMT.LCStatus = ctLCStatus.Value
        ' Sizes pass from Double to Decimal through CDec.
        oMT.LocationLength = CDec(nmLocationLength.Value)
        oMT.LocationWidth = CDec(nmLocationWidth.Value)
        oMT.LocationHeight = CDec(nmLocationHeight.Value)
        oMT.BarCode = txtBarCode.Value
        oMT.LCTop = nmLCTop.Value
        oMT.LCLeft = nmLCLeft.Value
        oMT.LCLen = nmLCLen.Value
        oMT.LCWid = nmLCWid.Value
        oMT.CargoNoY = txtCargoNoY.Value
        oMT.CargoNoN = txtCargoNoN.Value
        oMT.MixOrderFlag = ctMixOrderFlag.Value
        oMT.CustomerNo = mtCustomerNo.Value
        oMT.MixPalletFlag = ctMixPalletFlag.Value
        oMT.LCColumn = txtLCColumn.Value
        oMT.LCTemType = ctLCTemType.Value
        oMT.CargoType = ctCargoType.Value
    End Sub

    ''' <summary>
    ''' The object-level permission check runs first, then the form-level check, both with the same
    ''' index 1502.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1502, oMT)
        PageChkPrvForm(1502)
    End Sub

End Class
