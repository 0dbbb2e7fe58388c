Imports CalvoBex.SysConst
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports CalvoBex

Imports Fennoza.AWWMSMain
Public Class WMSOPMoveOrderRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the record for this request; a new instance is made per request, so its service is set
    ''' first and it is only filled from the database in the branches below.
    ''' </summary>
    Public oInventory As New WMSInventory
    Protected strCheckForm As String = String.Empty

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oInventory.SetService(G_objService)
        ' Controls are filled only on the first request; on a postback they keep the posted
        ' values, which SaveToObj reads when saving.
        If IsPostBack = False Then
            ' A positive m_lKeyID opens an existing record; zero or less starts a new one with
            ' defaults.
            If m_lKeyID > 0 Then
                If oInventory.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oInventory.ErrorMessage
                    Response.Write(oInventory.ErrorMessage)
                End If
            Else
                ' The defaults for a new record stay in memory only: both dates are the current
                ' time, and the people, warehouse and department come from service parameters.
                ' Nothing is written until save.
                oInventory.InventoryDate = Now()
                oInventory.InventoryPersonNo = G_objService.LG_GetParaStr(101)
                oInventory.WareHouseNo = G_objService.LG_GetParaStr(110)
                oInventory.DepartmentNo = G_objService.LG_GetParaStr(100)
                oInventory.MakingDate = Now()
                oInventory.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        End If

        m_lInputChkIdx = 45320
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' Page_Load runs before the click handler, so on a postback this check sees oInventory
        ' before anything is loaded into it; the tab parameters are read from the form controls.
        PrvCheck()
        ctlTab1.FormPageIndex = 10201
        ' The tab receives the record key, -1, and the record's customer and warehouse.
        ctlTab1.TabPara(0) = m_lKeyID
        ctlTab1.TabPara(1) = -1
        ctlTab1.TabPara(2) = Me.mtCustomerNo.Value
        ctlTab1.TabPara(3) = Me.mtWareHouseNo.Value
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    Private Function DoSave() As Boolean
        Dim bolRtn As Boolean

        ' The existing record is reloaded before the form values are copied over it. Fields that
        ' SaveToObj does not set, such as OverFlag, OverDate, OverPersonNo and InventoryType, keep
        ' their stored values.
        If m_lKeyID > 0 Then
            bolRtn = oInventory.LoadFromDB(m_lKeyID)
            If bolRtn Then
                SaveToObj()
                bolRtn = oInventory.SaveToDB()
                If bolRtn Then
                    Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.objOpened
                    ' Redirecting to the same URL makes a fresh GET request, so Page_Load reloads
                    ' and shows the saved record. Response.Redirect(url) also ends the current
                    ' response.
                    Response.Redirect(Request.Url.ToString)
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oInventory.ObjStatus)) & "Save Data Error!" & oInventory.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oInventory.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            SaveToObj()
            ' InventoryType is set only for new records; edits keep the stored type.
            oInventory.InventoryType = 101
            bolRtn = oInventory.SaveToDB()
            If bolRtn Then
                ' After an insert, the new InventoryID is passed to PageAfterSaveInit.
                PageAfterSaveInit(CStr(oInventory.InventoryID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oInventory.ErrorMessage
            End If
        End If

    End Function

    Private Sub ShowFrObj()
        Me.mtInventoryPersonNo.Value = oInventory.InventoryPersonNo
        Me.dtInventoryDate.Value = oInventory.InventoryDate
        Me.mtCustomerNo.Value = oInventory.CustomerNo
        Me.mtDepartmentNo.Value = oInventory.DepartmentNo
        Me.txtNote.Value = oInventory.Note
        Me.dtMakingDate.Value = oInventory.MakingDate
        Me.txtInventoryCode.Value = oInventory.InventoryCode
        Me.mtMakingPersonNo.Value = oInventory.MakingPersonNo
        Me.mtWareHouseNo.Value = oInventory.WareHouseNo
        Me.ctOverFlag.Value = oInventory.OverFlag
        Me.dtOverDate.Value = oInventory.OverDate
        Me.mtOverPersonNo.Value = oInventory.OverPersonNo
        Me.txtInventoryBarCode.Value = oInventory.InventoryBarCode
    End Sub

    ''' <summary>
    ''' Copies back only the editable fields. The Over* values that ShowFrObj displays are never
    ''' written from the form.
    ''' </summary>
    Private Sub SaveToObj()
        oInventory.InventoryPersonNo = Me.mtInventoryPersonNo.Value
        oInventory.InventoryDate = Me.dtInventoryDate.Value
        oInventory.CustomerNo = Me.mtCustomerNo.Value
        oInventory.DepartmentNo = Me.mtDepartmentNo.Value
        oInventory.Note = Me.txtNote.Value
        oInventory.WareHouseNo = Me.mtWareHouseNo.Value
        oInventory.InventoryCode = Me.txtInventoryCode.Value
        oInventory.MakingDate = Me.dtMakingDate.Value
        oInventory.MakingPersonNo = Me.mtMakingPersonNo.Value
        oInventory.InventoryBarCode = Me.txtInventoryBarCode.Value
    End Sub

    ''' <summary>
    ''' Runs the object-level check and then the form-level check, both with the same code.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(7500052, oInventory)
        PageChkPrvForm(7500052)
    End Sub
End Class
