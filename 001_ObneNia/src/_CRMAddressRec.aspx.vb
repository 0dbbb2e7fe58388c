Imports WelraVio.CustomControls
Imports CalvoBex.SysConst
''' <summary>
''' Edits one address record held in a CRMAddress object. Every request binds the object to the
''' service and presets its customer and project numbers from the query string. The first load
''' either reads the record by m_lKeyID or starts a new one stamped with the current time and user,
''' and ShowFrObj copies the object into the controls. On save, SaveToObj copies the controls back;
''' an existing record is reloaded first, while a new one is stamped and, once saved, handed to
''' PageAfterSaveInit by its SalesAddressID.
''' </summary>
Public Class CRMAddressRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Created anew for each request, so on postback it holds no record until LoadFromDB or
    ''' SaveToObj fills it.
    ''' </summary>
    Private oCRMAddress As New SelveLio.CRMAddress
    Private strCRMBaseNo, strCRMProObjectNo As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        oCRMAddress.SetService(G_objService)

        strCRMBaseNo = G_objService.SB_MyTrim(Request("CRMBaseNo"))
        strCRMProObjectNo = G_objService.SB_MyTrim(Request("CRMProObjectNo"))

        ' Only non-empty values are copied, so a missing parameter leaves the object's field
        ' untouched.
        If strCRMBaseNo.Length > 0 Then
            oCRMAddress.CRMBaseNo = strCRMBaseNo
        End If
        If strCRMProObjectNo.Length > 0 Then
            oCRMAddress.CRMProObjectNo = strCRMProObjectNo
        End If


        If Page.IsPostBack Then '不是第一次装入

        Else
            '第一次装入
            If (m_lKeyID > 0) Then
                ' On failure the error goes both into m_strErrorMsg and straight into the
                ' response, and the controls are not filled.
                If (oCRMAddress.LoadFromDB(m_lKeyID)) Then
                    '装入成功
                    ShowFrObj()
                Else
                    '装入失败
                    m_strErrorMsg = "Load Data Error!" + oCRMAddress.ErrorMessage
                    Response.Write(oCRMAddress.ErrorMessage)
                End If
            Else
                '没有Key主值
                oCRMAddress.MakingDate = Now
                ' The same stamp is applied again when a new record is saved.
                oCRMAddress.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        End If

        mtProvinceNo.SelPara = "ProvinceNo"
        mtCityNo.SelPara = "CityNo"
        mtCountryNo.SelPara = "CountryNo"
        '按钮标题显示
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)

        ' Runs on every request, first load and postback alike, passing 0 and the address object.
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If (m_lKeyID > 0) Then
            ' Reloading before copying the controls means any field the form does not map keeps
            ' its stored value when SaveToDB writes the object.
            If (oCRMAddress.LoadFromDB(m_lKeyID)) Then
                SaveToObj()
                If oCRMAddress.SaveToDB Then
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.Saved
                Else
                    ' ObjStatus is included to show the object's state when the save failed.
                    m_strErrorMsg = "objStatus=" + Convert.ToString(oCRMAddress.ObjStatus) + "Save Data Error!" + oCRMAddress.ErrorMessage
                End If

            Else

                m_strErrorMsg = "Save Data But Load Error!" + oCRMAddress.ErrorMessage + "Key=" + CStr(m_lKeyID)
            End If
        Else
            SaveToObj()
            ' Only new records are stamped; an existing record keeps the making date and person it
            ' loaded.
            oCRMAddress.MakingDate = Now
            oCRMAddress.MakingPersonNo = G_objService.LG_GetParaStr(101)
            If (oCRMAddress.SaveToDB) Then
                ' SalesAddressID is read only after a successful SaveToDB; an empty string and 0
                ' are passed as the other arguments.
                PageAfterSaveInit(CStr(oCRMAddress.SalesAddressID), "", 0)
                '保存成功初始化
            Else
                m_strErrorMsg = "Save Data Error!" + oCRMAddress.ErrorMessage
            End If

        End If
    End Sub

    ''' <summary>
    ''' Maps the same fifteen fields as SaveToObj; a field added to one must be added to the other
    ''' or it will not round-trip.
    ''' </summary>
    Private Sub ShowFrObj()
        txtAddressName.Value = oCRMAddress.AddressName
        txtAddressRemberCode.Value = oCRMAddress.AddressRemberCode
        mtCRMBaseNo.Value = oCRMAddress.CRMBaseNo
        ctValidFlag.Value = oCRMAddress.ValidFlag
        mtContactPersonNo.Value = oCRMAddress.ContactPersonNo
        txtContactTel.Value = oCRMAddress.ContactTel
        txtContactEmail.Value = oCRMAddress.ContactEmail
        mtProvinceNo.Value = oCRMAddress.ProvinceNo

        mtCityNo.Value = oCRMAddress.CityNo
        mtCountryNo.Value = oCRMAddress.CountryNo
        txtDetailedAddress.Value = oCRMAddress.DetailedAddress
        ctCRMBaseBelongFlag.Value = oCRMAddress.CRMBaseBelongFlag
        ctAddressType.Value = oCRMAddress.AddressType
        txtAddressRemarks.Value = oCRMAddress.AddressRemarks
        mtCRMProObjectNo.Value = oCRMAddress.CRMProObjectNo
    End Sub

    Private Sub SaveToObj()
        oCRMAddress.AddressName = txtAddressName.Value
        oCRMAddress.AddressRemberCode = txtAddressRemberCode.Value
        oCRMAddress.CRMBaseNo = mtCRMBaseNo.Value
        oCRMAddress.ValidFlag = ctValidFlag.Value
        oCRMAddress.ContactPersonNo = mtContactPersonNo.Value
        oCRMAddress.ContactTel = txtContactTel.Value
        oCRMAddress.ContactEmail = txtContactEmail.Value
        oCRMAddress.ProvinceNo = mtProvinceNo.Value

        oCRMAddress.CityNo = mtCityNo.Value
        oCRMAddress.CountryNo = mtCountryNo.Value
        oCRMAddress.DetailedAddress = txtDetailedAddress.Value
        oCRMAddress.CRMBaseBelongFlag = ctCRMBaseBelongFlag.Value
        oCRMAddress.AddressType = ctAddressType.Value
        oCRMAddress.AddressRemarks = txtAddressRemarks.Value
        ' Taken from the control, replacing any value Page_Load set from the query string.
        oCRMAddress.CRMProObjectNo = mtCRMProObjectNo.Value
    End Sub
    Private Sub PrvCheck()
        PageChkPrvObject(0, oCRMAddress)
    End Sub
End Class
