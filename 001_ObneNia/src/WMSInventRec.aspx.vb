Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports CalvoBex
Imports CalvoBex.BaseFunc
Imports CalvoBex.PubFunc
Imports AWWebContext
Imports AWSysPrevlige
Imports Fennoza.AWWMSMain
Public Class WMSInventRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' A new WMSInventory is built for every request; Page_Load hands it the service first, so
    ''' later loads, saves and the privilege check all act on this one object.
    ''' </summary>
    Public oInventory As New WMSInventory()
    Protected strCheckForm As String = String.Empty

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oInventory.SetService(G_objService)
        If (Not IsPostBack) Then
            ' A positive m_lKeyID opens an existing record; any other value starts a new record
            ' filled with defaults.
            If (m_lKeyID > 0) Then
                If (oInventory.LoadFromDB(CLng(Me.m_lKeyID))) Then
                    Call ShowFrObj()
                Else
                    ' On a failed load the controls stay unfilled, and the object's message is
                    ' both kept in m_strErrorMsg and written straight into the response.
                    Me.m_strErrorMsg = "Load Data Error!" & oInventory.ErrorMessage
                    Response.Write(oInventory.ErrorMessage)
                End If
            Else
                ' For a new record both dates take the current time, and the counting person and
                ' the making person both come from the same parameter.
                oInventory.InventoryDate = Now
                oInventory.InventoryPersonNo = G_objService.LG_GetParaStr(101)

                oInventory.WareHouseNo = G_objService.LG_GetParaStr(110)

                oInventory.DepartmentNo = G_objService.LG_GetParaStr(100)

                oInventory.MakingDate = Now
                oInventory.MakingPersonNo = G_objService.LG_GetParaStr(101)
                Call ShowFrObj()
            End If
        Else

        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)                        '保存
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)          '保存

        ' Runs after ShowFrObj, so on a first visit the privilege check sees the object already
        ' loaded or defaulted.
        Call PrvCheck()

        '-TAB-
        ctlTab1.FormPageIndex = 10200
        ctlTab1.TabPara(0) = CStr(Me.m_lKeyID)
        ctlTab1.TabPara(1) = CStr(-1)
        ' On a postback nothing has been loaded into oInventory at this point, so TabPara 2 and 3
        ' carry the values of a freshly constructed object.
        ctlTab1.TabPara(2) = oInventory.CustomerNo
        ctlTab1.TabPara(3) = oInventory.WareHouseNo

        '-SaveCheck-
        m_lInputChkIdx = 45300

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    Private Function DoSave() As Boolean
        Dim bRet As Boolean
        ' Editing reloads the stored record and then overlays only the fields SaveToObj copies, so
        ' OverFlag, OverDate, OverPersonNo and InventoryType keep their database values.
        If (m_lKeyID > 0) Then
            bRet = oInventory.LoadFromDB(CLng(Me.m_lKeyID))
            If (bRet) Then
                Call SaveToObj()
                bRet = oInventory.SaveToDB()
                If (bRet) Then
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusModify
                    ' Redirecting to the same URL makes the browser issue a fresh GET, so
                    ' Page_Load shows the saved record instead of the form being posted again.
                    Response.Redirect(Request.Url.ToString())
                Else
                    Me.m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oInventory.ObjStatus)) & "Save Data Error!" & oInventory.ErrorMessage
                End If
            Else
                Me.m_strErrorMsg = "Save Data But Load Error!" & oInventory.ErrorMessage & "Key=" & Me.m_lKeyID
            End If
        Else
            Call SaveToObj()
            ' The type is set to 100 only when a record is first created; the edit path never
            ' changes it.
            oInventory.InventoryType = 100

            bRet = oInventory.SaveToDB()
            If (bRet) Then
                ' After SaveToDB succeeds, the object's InventoryID is passed on as the new
                ' record's key.
                PageAfterSaveInit(CStr(oInventory.InventoryID), "", 0)
            Else
                Me.m_strErrorMsg = "Save Data Error!" & oInventory.ErrorMessage
            End If
        End If
    End Function


    Private Sub ShowFrObj()
        mtInventoryPersonNo.Value = oInventory.InventoryPersonNo
        dtInventoryDate.Value = oInventory.InventoryDate
        mtCustomerNo.Value = oInventory.CustomerNo
        mtDepartmentNo.Value = oInventory.DepartmentNo
        txtNote.Value = oInventory.Note
        dtMakingDate.Value = oInventory.MakingDate
        txtInventoryCode.Value = oInventory.InventoryCode
        mtMakingPersonNo.Value = oInventory.MakingPersonNo
        mtWareHouseNo.Value = oInventory.WareHouseNo
        ' The over flag, date and person are shown here, but SaveToObj never copies them back, so
        ' changes to them on this form are not saved.
        ctOverFlag.Value = oInventory.OverFlag
        dtOverDate.Value = oInventory.OverDate
        mtOverPersonNo.Value = oInventory.OverPersonNo
        txtInventoryBarCode.Value = oInventory.InventoryBarCode
    End Sub

    Private Sub SaveToObj()
        oInventory.InventoryPersonNo = mtInventoryPersonNo.Value
        oInventory.InventoryDate = dtInventoryDate.Value
        oInventory.CustomerNo = mtCustomerNo.Value
        oInventory.DepartmentNo = mtDepartmentNo.Value
        oInventory.Note = txtNote.Value
        oInventory.WareHouseNo = mtWareHouseNo.Value
        oInventory.InventoryCode = txtInventoryCode.Value
        oInventory.MakingDate = dtMakingDate.Value
        oInventory.MakingPersonNo = mtMakingPersonNo.Value
        oInventory.InventoryBarCode = txtInventoryBarCode.Value
    End Sub

    Private Sub PrvCheck()
        Call PageChkPrvObject(7500052, oInventory)
        Call PageChkPrvForm(7500052)
    End Sub

End Class
