Imports Fennoza.AWTruckMain
Imports CalvoBex
Imports CalvoBex.SysConst
Imports WelraVio

''' <summary>
''' 主檔 MTDriver 資料維護頁面
''' </summary>
Partial Public Class MTDriveRec
    Inherits SysPageBase

    ''' <summary>
    ''' 資料對象
    ''' </summary>
    Public oMT As New MTDriver
    ''' <summary>
    ''' Re-read from the MTType query value on every request, including postbacks.
    ''' </summary>
    Public lMaintainType As SysConst.MaintainTypeConstants
    ''' <summary>
    ''' Refreshed on every request from form-check setting 253.
    ''' </summary>
    Public strCheckForm As String

    ''' <summary>
    ''' 各種檢測記錄
    ''' </summary>
    Private Sub PrvCheck()
        ' Both checks use the same id 1416; the object check runs against oMT, so callers load or
        ' initialize oMT before calling this.
        PageChkPrvObject(1416, oMT)
        PageChkPrvForm(1416)
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' oMT needs the service before any LoadFromDB or SaveToDB call.
        oMT.SetService(G_objService)
        ' An empty MainKey means a new driver; a non-empty one is the key of an existing record.
        Dim MainKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), SysConst.MaintainTypeConstants)
        If Not IsPostBack Then
            If MainKey.Length > 0 Then
                ' On a failed load the error is stored and written straight into the response, yet
                ' PrvCheck below still runs.
                If oMT.LoadFromDB(MainKey) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
                    Response.Write(oMT.ErrorMessage)
                End If
            Else
                ' Defaults for a new record: both flags set to 1, created now, by the person from
                ' parameter 101.
                oMT.ValidFlag = 1
                oMT.DeleteFlag = 1
                oMT.MakingDate = Now
                oMT.MakingPersonNo = G_objService.LG_GetParaStr(101)   '製表人
                ShowFrObj()
            End If
            PrvCheck()
        Else

        End If
        ' These locks are set on every request, postbacks included, so the key and the maker
        ' fields stay read-only.
        txtDriverNo.Locked = True

        mtMakingPersonNo.Locked = True
        dtMakingDate.Locked = True

        strCheckForm = G_objService.CK_GetFormInputChk(253)

        ' The button caption and tooltip come from field captions 7004008 and 7004009.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' oMT is a new object on every request, so an edit first reloads the stored record and then
    ''' overlays the form values, keeping any field the form does not carry.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim strMainKey As String = G_objService.SB_MyTrim(Request("MainKey"))

        If strMainKey.Length > 0 Then
            If oMT.LoadFromDB(strMainKey) Then
                PrvCheck()
                SaveToObj()
                If oMT.SaveToDB() Then
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                ' The failing key is appended so the message shows which record could not be
                ' reloaded.
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & (strMainKey)
            End If
        Else
            ' SaveToObj never writes DriverNo, so on the new-record path the key is set only here,
            ' from the next index of MTDriver.DriverNo.
            If oMT.DriverNo.Length = 0 Then
                oMT.DriverNo = G_objService.SB_GetNextIndex("MTDriver", "DriverNo", "", "0001")
            End If
            PrvCheck()
            SaveToObj()
            If oMT.SaveToDB Then
                ' Only a successful insert reaches this, passing the new DriverNo and the maintain
                ' type on to the follow-up page setup.
                PageAfterSaveInit(oMT.DriverNo, "&MTType=" & CInt(lMaintainType).ToString, 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If
    End Function

    ''' <summary>
    ''' 在畫面上將對象和Form結合
    ''' </summary>
    Private Sub ShowFrObj()
        ' Copies every field, the key included, into the controls; SaveToObj is the reverse.
        txtDriverNo.Value = oMT.DriverNo
        txtRemberCode.Value = oMT.RemberCode
        ctValidFlag.Value = oMT.ValidFlag
        mtObjectNo.Value = oMT.ObjectNo
        txtDriverNameC.Value = oMT.DriverNameC
        txtDriverNameE.Value = oMT.DriverNameE
        mtDepartmentNo.Value = oMT.DepartmentNo
        mtMakingPersonNo.Value = oMT.MakingPersonNo
        dtMakingDate.Value = oMT.MakingDate
        txtStandarCode.Value = oMT.StandarCode
        mtEmployeeNo.Value = oMT.EmployeeNo
        mtSectionNo.Value = oMT.SectionNo
        txtNote.Value = oMT.Note
        txtIDCode.Value = oMT.IDCode
        txtMobile.Value = oMT.Mobile
        txtAddress.Value = oMT.Address
        txtEmail.Value = oMT.EMail
        txtIDAddress.Value = oMT.IDAddress
        dtWorkDate.Value = oMT.WorkDate
        dtBirthDate.Value = oMT.BirthDate
        lMarrigeType.Value = oMT.MarrigeType
        txtProfession.Value = oMT.Profession
        txttel.Value = oMT.Tel
    End Sub
    ''' <summary>
    ''' 將畫面上Form內容送到對象中
    ''' </summary>
    Private Sub SaveToObj()
        ' DriverNo is left out, so the key always comes from the loaded record or from DoSave,
        ' never from the form.
        oMT.RemberCode = txtRemberCode.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.ObjectNo = mtObjectNo.Value
        oMT.DriverNameC = txtDriverNameC.Value
        oMT.DriverNameE = txtDriverNameE.Value
        oMT.DepartmentNo = mtDepartmentNo.Value
        oMT.MakingPersonNo = mtMakingPersonNo.Value
        oMT.MakingDate = dtMakingDate.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.EmployeeNo = mtEmployeeNo.Value
        oMT.SectionNo = mtSectionNo.Value
        oMT.Note = txtNote.Value
        oMT.IDCode = txtIDCode.Value
        oMT.Mobile = txtMobile.Value
        oMT.Address = txtAddress.Value
        oMT.EMail = txtEmail.Value
        oMT.IDAddress = txtIDAddress.Value
        oMT.WorkDate = dtWorkDate.Value
        oMT.BirthDate = dtBirthDate.Value
        oMT.MarrigeType = lMarrigeType.Value
        oMT.Profession = txtProfession.Value
        oMT.Tel = txttel.Value
    End Sub

End Class
