Imports CalvoBex.SysBaseProc
Imports CalvoBex.SysBaseCls
Imports WelraVio.CustomControls
Imports Fennoza.AWWMSMain
Imports Fennoza.AWWeiXin
Imports Fennoza.AWB2CMain
Imports CalvoBex.SysConst
Public Class WMSTsImpStkRec
    Inherits WelraVio.SysPageBase
    Public oWMSTsImpStkMain As New WMSTsImpStkMain
    ''' <summary>
    ''' Page_Load must hand the service to the business object first, because LoadFromDB, the
    ''' default values and the permission checks below all rely on G_objService.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        '如果需要配置，需要使用
        oWMSTsImpStkMain.SetService(Me.G_objService)

        ' The form is filled from the object only on the first request; on a postback it is not
        ' refilled, so the values the user typed are still there when BtnSave_ServerClick calls
        ' SaveToObj.
        If Not IsPostBack Then
            ' A key above zero means an existing record is being edited; zero or less means a new
            ' record.
            If m_lKeyID > 0 Then
                If oWMSTsImpStkMain.LoadFromDB(m_lKeyID) = True Then
                    '从对象中更新到控件
                    ShowFrObj()

                    ' Once a record is confirmed (ConfirmFlag above 0), the whole form is locked
                    ' so it can no longer be edited here.
                    If oWMSTsImpStkMain.ConfirmFlag > 0 Then
                        PageLockForm()
                    End If
                Else
                    ' On a failed load the message is kept in m_strErrorMsg and also written
                    ' straight into the response, and the controls stay empty.
                    m_strErrorMsg = "Load Data Error!" & oWMSTsImpStkMain.ErrorMessage
                    Me.Response.Write(oWMSTsImpStkMain.ErrorMessage)
                End If
            Else
                ' A new record gets defaults: the current time as making date, and making person,
                ' department and warehouse read from the service parameters 101, 100 and 110.
                With oWMSTsImpStkMain
                    .MakingDate = Now
                    .MakingPersonNo = G_objService.LG_GetParaStr(101)
                    .DepartmentNo = G_objService.LG_GetParaStr(100)
                    .WareHouseNo = G_objService.LG_GetParaStr(110)
                End With

                ShowFrObj()
            End If
        End If

        ' This runs on every request, postbacks included, so the tab control always gets the
        ' current key, which is 0 for a new record.
        CtlTabExt1.FormPageIndex = 10040
        CtlTabExt1.TabPara(0) = m_lKeyID
        '检查权限
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        ' An existing record is reloaded from the database before the form values are copied in,
        ' so fields the form does not show keep their stored values.
        If m_lKeyID > 0 Then
            If oWMSTsImpStkMain.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oWMSTsImpStkMain.SaveToDB() = True Then
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.SysObjStatus_OK
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oWMSTsImpStkMain.ObjStatus) & "Save Data Error!" & _
                        oWMSTsImpStkMain.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & _
                    oWMSTsImpStkMain.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' A new record holds only the form values plus the defaults shown earlier; after a
            ' successful save PageAfterSaveInit receives the new ImpStkMainID.
            SaveToObj()
            If oWMSTsImpStkMain.SaveToDB() = True Then
                PageAfterSaveInit(oWMSTsImpStkMain.ImpStkMainID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oWMSTsImpStkMain.ErrorMessage
            End If
        End If
    End Sub
    '用oBase的信息更新页面显示
    Private Sub ShowFrObj()
        With oWMSTsImpStkMain
            ctImpMainType.Value = .ImpMainType
            txtImpMainNote.Value = .ImpMainNote
            dtMakingDate.Value = .MakingDate
            mtMakingPersonNo.Value = .MakingPersonNo
            mtWareHouseNo.Value = .WareHouseNo
            mtCustomerNo.Value = .CustomerNo
            mtDepartmentNo.Value = .DepartmentNo
            ctConfirmFlag.Value = .ConfirmFlag
            dtConfirmDate.Value = .ConfirmDate
            mtConfirmPersonNo.Value = .ConfirmPersonNo
            ctImpMainStatus.Value = .ImpMainStatus
            txtImpStkMainFlowNo.Value = .ImpStkMainFlowNo
            txtImpStkMainCode.Value = .ImpStkMainCode
            ctConfirmFlag.Value = .ConfirmFlag
        End With
    End Sub
    '获取用户输入，更新到oBase中
    Private Sub SaveToObj()
        With oWMSTsImpStkMain
            .ImpMainType = ctImpMainType.Value
            .ImpMainNote = txtImpMainNote.Value
            .MakingDate = dtMakingDate.Value
            .MakingPersonNo = mtMakingPersonNo.Value
            .WareHouseNo = mtWareHouseNo.Value
            .CustomerNo = mtCustomerNo.Value
            .DepartmentNo = mtDepartmentNo.Value
            .ConfirmFlag = ctConfirmFlag.Value
            .ConfirmDate = dtConfirmDate.Value
            .ConfirmPersonNo = mtConfirmPersonNo.Value
            .ImpMainStatus = ctImpMainStatus.Value
            .ImpStkMainFlowNo = txtImpStkMainFlowNo.Value
            .ImpStkMainCode = txtImpStkMainCode.Value
            .ConfirmFlag = ctConfirmFlag.Value
        End With
    End Sub


    ''' <summary>
    ''' Called at the end of every Page_Load, after the object is loaded, so the object-level check
    ''' sees the record's real data.
    ''' </summary>
    Private Sub PrvCheck()
        '3. 检查是否有本对象的权限
        Call PageChkPrvObject(0, oWMSTsImpStkMain)
        '4. 检查是否有Form控件(button)的权限
        Call PageChkPrvForm(0)
    End Sub


End Class
