Imports AWSvcMain
Imports WelraVio
Imports CalvoBex
Partial Public Class MTContainerType
    Inherits SysPageBase

    ''' <summary>
    ''' Business object shared by DoSave, ShowFrObj, SaveToObj and PrvCheck; a new instance is made
    ''' per request, so it holds only what LoadFromDB or SaveToObj put into it during that request.
    ''' </summary>
    Dim oMT As New AWSvcMain.MTContainerType
    ''' <summary>
    ''' Maintenance mode; its ToString text is passed on as the MTType query parameter after a new
    ''' record is saved.
    ''' </summary>
    Public lMaintainType As SysConst.MaintainTypeConstants

    Public Sub New()
        ' Hooks Page_Load to the page's Load event when the page object is constructed.
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), SysConst.MaintainTypeConstants)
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

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        ' MainKey from the request, trimmed, decides the path: a non-empty key edits an existing
        ' record, an empty key creates a new one.
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))

        If strKey.Length > 0 Then
            ' Loading first means any property SaveToObj does not set keeps its stored value when
            ' the record is written back.
            If oMT.LoadFromDB(strKey) Then
                SaveToObj()

                ' In the edit path a successful save runs nothing further; only a failure records
                ' a message in m_strErrorMsg.
                If oMT.SaveToDB Then
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                ' When the load fails, nothing is saved and the message carries the key that was
                ' tried.
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            SaveToObj()
            ' For a new record, ContainerTypeNo comes from the form, and on success it is handed
            ' to PageAfterSaveInit with the maintenance mode and ShowMB2.
            If oMT.SaveToDB Then '创建时保存
                PageAfterSaveInit(oMT.ContainerTypeNo, "&MTType=" & CInt(lMaintainType).ToString, SysConst.MustUseMB2Constants.ShowMB2)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If
    End Function


    ''' <summary>
    ''' Copies the object into the controls as the exact reverse of SaveToObj over the same fourteen
    ''' properties, so adding a field means changing both lists.
    ''' </summary>
    Private Sub ShowFrObj()
        txtContainerTypeNo.Value = oMT.ContainerTypeNo
        ctValidFlag.Value = oMT.ValidFlag
        txtStandarCode.Value = oMT.StandarCode
        txtContainerTypeNameE.Value = oMT.ContainerTypeNameE
        txtContainerTypeNameC.Value = oMT.ContainerTypeNameC
        txtRemberCode.Value = oMT.RemberCode
        txtNote.Value = oMT.Note
        nmEqualToCount.Value = oMT.EqualToCount
        nmConWeight.Value = oMT.ConWeight
        nmConCapacity.Value = oMT.ConCapacity
        ctUnitType.Value = oMT.UnitType
        nmConLength.Value = oMT.ConLength
        nmConWidth.Value = oMT.ConWidth
        nmConHeitht.Value = oMT.ConHeight
    End Sub

    Private Sub SaveToObj()
        oMT.ContainerTypeNo = txtContainerTypeNo.Value
        oMT.ContainerTypeNameC = txtContainerTypeNameC.Value
        oMT.ContainerTypeNameE = txtContainerTypeNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.Note = txtNote.Value
        oMT.EqualToCount = nmEqualToCount.Value
        oMT.StandarCode = txtStandarCode.Value
        oMT.ConWeight = nmConWeight.Value
        oMT.ConCapacity = nmConCapacity.Value
        oMT.UnitType = ctUnitType.Value
        oMT.ConLength = nmConLength.Value
        oMT.ConWidth = nmConWidth.Value
        oMT.ConHeight = nmConHeitht.Value
    End Sub

    Private Sub PrvCheck()
        ' Checks rights on the object and on the form, both under privilege id 1400.
        PageChkPrvObject(1400, oMT)
        PageChkPrvForm(1400)
        ' Locks the code box when system value 251, read through SB_MyVal, is zero or less and the
        ' object is not GreenForSys; for example, a value of 0 with an ordinary record leaves the
        ' code read-only.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0 And oMT.ObjStatus <> SysConst.SysObjStatusConstants.GreenForSys Then PageLockCtrl(txtContainerTypeNo)
    End Sub

End Class
