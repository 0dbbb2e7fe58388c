Imports AWSvcMain
Imports WelraVio
Imports CalvoBex
Imports System.Web.UI.WebControls

Public Class MTAccidentRec
    Inherits SysPageBase
    ''' <summary>
    ''' A new MTAccident is created on every request and nothing keeps it between postbacks, so the
    ''' save handler has to load it again before use.
    ''' </summary>
    Dim oMTAccident As New MTAccident
    Public strKey As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oMTAccident.SetService(G_objService)
        ' MainKey is read on every request, postbacks included, because Page_Load runs before
        ' BtnSave_ServerClick and the save handler relies on strKey; an empty key means a new
        ' record.
        strKey = G_objService.SB_MyTrim(Request("MainKey"))

        ' Only the first display fills the controls; on postback they keep the posted values,
        ' which SaveToObj then reads.
        If (IsPostBack = False) Then
            If strKey.Length > 0 Then
                ' If the load fails, the form stays blank and no error message is set.
                If oMTAccident.LoadFromDB(strKey) Then
                    G_objService.Sys_WriteDebug("AccidentNo", oMTAccident.AccidentNo)
                    txtAccidentNo.Value = strKey
                    ShowFrObj()
                End If
            Else
                ' A new record defaults to the current time, the logged-in operator, ValidFlag 1
                ' and SubLevel 4.
                dtMakingdate.Value = Now()
                '录入人=登录人
                mtMakingPersonNo.Value = G_objService.LG_GetParaStr(101)
                ctValidFlag.Value = 1
                ctSubLevel.Value = 4
            End If

        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        oMTAccident.SetService(G_objService)


        If strKey.Length > 0 Then
            ' An existing record is reloaded by key, the form values are copied over it, and then
            ' it is saved.
            If oMTAccident.LoadFromDB(strKey) Then
                SaveToObj()
                If oMTAccident.SaveToDB() Then
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.SysObjStatuLoaded
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oMTAccident.ObjStatus)) & "Save Data Error!" & oMTAccident.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMTAccident.ErrorMessage & "Key=" & strKey
            End If

        Else
            ' A new record is filled only from the form, so AccidentNo is whatever txtAccidentNo
            ' holds.
            SaveToObj()
            If oMTAccident.SaveToDB() Then
                PageAfterSaveInit(oMTAccident.AccidentNo, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oMTAccident.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' ShowFrObj and SaveToObj mirror each other field for field, so a new field must be added to
    ''' both.
    ''' </summary>
    Private Sub ShowFrObj()

        txtAcdNameC.Value = oMTAccident.AcdNameC
        mtMakingPersonNo.Value = oMTAccident.MakingPersonNo
        ctSubLevel.Value = oMTAccident.SubLevel
        txtAcdNameE.Value = oMTAccident.AcdNameE
        dtMakingdate.Value = oMTAccident.Makingdate
        ctAccidentType.Value = oMTAccident.AccidentType
        txtRemberCode.Value = oMTAccident.RemberCode
        mtDepartmentNo.Value = oMTAccident.DepartmentNo
        mtFatherNo.Value = oMTAccident.FatherNo
        txtNote.Value = oMTAccident.Note
        nmAcdSysPoint.Value = oMTAccident.AcdSysPoint
        ctValidFlag.Value = oMTAccident.ValidFlag


    End Sub

    Private Sub SaveToObj()

        ' For an existing record, Page_Load set this box to the key.
        oMTAccident.AccidentNo = txtAccidentNo.Value
        oMTAccident.AcdNameC = txtAcdNameC.Value
        oMTAccident.MakingPersonNo = mtMakingPersonNo.Value
        oMTAccident.SubLevel = ctSubLevel.Value
        oMTAccident.AcdNameE = txtAcdNameE.Value
        oMTAccident.Makingdate = dtMakingdate.Value
        oMTAccident.AccidentType = ctAccidentType.Value
        oMTAccident.RemberCode = txtRemberCode.Value
        oMTAccident.DepartmentNo = mtDepartmentNo.Value
        oMTAccident.FatherNo = mtFatherNo.Value
        oMTAccident.Note = txtNote.Value
        oMTAccident.AcdSysPoint = nmAcdSysPoint.Value
        oMTAccident.ValidFlag = ctValidFlag.Value


    End Sub

End Class
