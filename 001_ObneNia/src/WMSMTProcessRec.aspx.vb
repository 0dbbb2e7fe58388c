' Edits one raw-material processing record. On the first request it either loads the record for
' the page key and copies its fields into the controls, or fills in defaults for a new record.
' Saving copies the controls back into the object and writes it. ShowFrObj and SaveToObj map the
' same fields in opposite directions, so a field added to one must be added to the other.
Imports System.Web.UI.WebControls

Imports CalvoBex.CommonFun
Imports CalvoBex.MemoryDataTables
Imports CalvoBex.StringFun
Imports CalvoBex.GuidFun

Imports WelraVio.DataControl
Imports WelraVio.CustomControls
Imports CalvoBex
Imports Fennoza.AWWMSMain


Public Class WMSMTProcessRec
    Inherits WelraVio.SysPageBase
    '原料代加工的作业过程记录
    ' 实例对象
    Public oProcess As WMSMTProcess = New WMSMTProcess()
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This runs on every request, including postbacks, so the object has its service before
        ' DoSave loads or saves through it.
        oProcess.SetService(G_objService)
        If Not IsPostBack Then
            ' A positive key means an existing record. Zero or a negative key starts a new one.
            If Me.m_lKeyID > 0 Then
                ' 录入页面,执行查询
                If oProcess.LoadFromDB(Me.m_lKeyID) = True Then
                    ' 查询成功,数据库内容显示到页面
                    ShowFrObj()
                Else
                    ' 查询失败
                    Me.m_strErrorMsg = "Load Data Error!" + oProcess.ErrorMessage
                    ' The load error is both stored for the page and written straight into the
                    ' response.
                    Me.Response.Write(oProcess.ErrorMessage)
                End If
            Else
                '模拟新建
                oProcess.SetService(G_objService)
                oProcess.MakingDate = Now
                ' The default maker and warehouse come from the service's parameter strings, not
                ' from user input.
                oProcess.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oProcess.WareHouseNo = G_objService.LG_GetParaStr(110)
                ShowFrObj()
            End If
        Else
            ' 页面回送,不执行
        End If

        ' Captions are set on every request, postbacks included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008) ' "保存"
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        m_lInputChkIdx = 45900
        CtlTabExt1.FormPageIndex = 10241
        ' The tab control receives the current key as text, which is "0" for a new record.
        CtlTabExt1.TabPara(0) = CStr(Me.m_lKeyID)
        ' 用户权限判断
        PrvCheck()

    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Chooses between an update and an insert by the page key. Failures are reported only through
    ''' m_strErrorMsg.
    ''' </summary>
    Private Function DoSave() As Boolean
        If Me.m_lKeyID > 0 Then

            ' A new page object, and so a new oProcess, exists on each request, so the record is
            ' reloaded before the control values overwrite it.
            If oProcess.LoadFromDB(Me.m_lKeyID) = True Then
                ' 查询成功,数据更新到对象
                SaveToObj()
                If oProcess.SaveToDB() = True Then
                    ' 保存成功
                Else
                    ' 保存失败
                    m_strErrorMsg = "objStatus=" & CInt(oProcess.ObjStatus) & "Save Data Error!" + oProcess.ErrorMessage
                End If
            Else
                ' 查询失败
                m_strErrorMsg = "Save Data But Load Error!" + oProcess.ErrorMessage + "Key=" & Me.m_lKeyID
            End If
        Else
            ' 增加
            SaveToObj()
            If oProcess.SaveToDB() = True Then
                ' 保存成功
                PageAfterSaveInit(CStr(oProcess.WMSProcessID), "", 0)
            Else
                ' 保存失败
                m_strErrorMsg = "Save Data Error!" + oProcess.ErrorMessage
            End If

        End If
    End Function
    '//显示数据到页面,
    Private Sub ShowFrObj()
        txtBomCode.Value = oProcess.BomCode
        txtRemberCode.Value = oProcess.RemberCode
        ctValidFlag.Value = oProcess.ValidFlag
        txtBomNameC.Value = oProcess.BomNameC
        ctProcessType.Value = oProcess.ProcessType
        txtBomNameE.Value = oProcess.BomNameE

        mtPackageID.Value = oProcess.PackageID

        mtCargoNo.Value = oProcess.CargoNo
        nmCargoQty.Value = CDbl(oProcess.CargoQty)

        mtCustomerNo.Value = oProcess.CustomerNo
        dtMakingDate.Value = oProcess.MakingDate
        mtWareHouseNo.Value = oProcess.WareHouseNo
        mtMakingPersonNo.Value = oProcess.MakingPersonNo
        txtProcessNote.Value = oProcess.ProcessNote
    End Sub
    '//保存到对象
    Private Sub SaveToObj()
        oProcess.BomCode = txtBomCode.Value
        oProcess.RemberCode = txtRemberCode.Value
        oProcess.ValidFlag = ctValidFlag.Value
        oProcess.BomNameC = txtBomNameC.Value
        oProcess.ProcessType = ctProcessType.Value
        oProcess.BomNameE = txtBomNameE.Value
        oProcess.PackageID = mtPackageID.Value
        oProcess.CargoNo = mtCargoNo.Value
        oProcess.CargoQty = CDec(nmCargoQty.Value)
        oProcess.CustomerNo = mtCustomerNo.Value
        oProcess.MakingDate = dtMakingDate.Value
        oProcess.WareHouseNo = mtWareHouseNo.Value

        oProcess.MakingPersonNo = mtMakingPersonNo.Value
        oProcess.ProcessNote = txtProcessNote.Value

    End Sub
    Private Sub ShowData(ByVal lInPreMainID As Integer)
    End Sub
    Private Sub PrvCheck()
    End Sub
End Class
