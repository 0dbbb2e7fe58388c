Imports CalvoBex.SysConst
Partial Public Class TMSMTSiteRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the key of the record being edited; an empty key sends a save down the create path
    ''' instead of the load-then-update path.
    ''' </summary>
    Public strKey As String
    Public oMTSite As New Fennoza.AWTruckBase.MTSite

    ''' <summary>
    ''' The Load event is wired to Page_Load here rather than through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oMTSite to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMTSite.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMTSite.LoadFromDB(strKey) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oMTSite.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        ' With a key, the stored record is loaded first, so the object holds its database state
        ' before the form values overwrite it; a failed load stops the save and reports the key.
        If Me.strKey.Length > 0 Then
            If Me.oMTSite.LoadFromDB(strKey) Then
                Call SaveToObj()
                If Me.oMTSite.SaveToDB() Then
                    ' After an update succeeds, the page's ViewState marks the object as being in
                    ' edit status.
                    Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.SysObjStatusEdit
                Else
                    Me.m_strErrorMsg = "objStatus=" & Convert.ToString(Me.oMTSite.ObjStatus) & "Save Data Error!" & oMTSite.ErrorMessage
                End If
            Else
                Me.m_strErrorMsg = "Save Data But Load Error!" & oMTSite.ErrorMessage & "Key=" & Convert.ToString(Me.strKey)
            End If
        Else
            ' Without a key, a new record is built from the form alone; after it saves, the page
            ' is re-initialised with the new SiteNo and the site code field is locked.
            Call SaveToObj()
            If Me.oMTSite.SaveToDB() Then
                Me.PageAfterSaveInit(Me.oMTSite.SiteNo, "", 0)
                Me.txtSiteNo.Locked = True
            Else
                Me.m_strErrorMsg = "Save Data Error!" & oMTSite.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every object property into its control; keep it in step with SaveToObj, since the two
    ''' must list the same fields.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.txtSiteNo.Value = Me.oMTSite.SiteNo
        Me.txtRemberCode.Value = Me.oMTSite.RemberCode
        Me.ctValidFlag.Value = Me.oMTSite.ValidFlag
        Me.txtSiteNameC.Value = Me.oMTSite.SiteNameC
        Me.ctSiteType.Value = Me.oMTSite.SiteType
        Me.mtWareHouseNo.Value = Me.oMTSite.WareHouseNo
        Me.mtDepartmentNo.Value = Me.oMTSite.DepartmentNo
        Me.mtSiteProvinceNo.Value = Me.oMTSite.SiteProvinceNo
        Me.mtSiteCityNo.Value = Me.oMTSite.SiteCityNo
        Me.mtSiteAreaNo.Value = Me.oMTSite.SiteAreaNo
        Me.txtSiteAddr.Value = Me.oMTSite.SiteAddr
        Me.txtStandarCode.Value = Me.oMTSite.StandarCode
        Me.dtMakingDate.Value = Me.oMTSite.MakingDate
        Me.mtMakingPersonNo.Value = Me.oMTSite.MakingPersonNo
        Me.txtNote.Value = Me.oMTSite.Note
    End Sub

    Private Sub SaveToObj()
        ' SiteNo is read from the form here as well.
        Me.oMTSite.SiteNo = Me.txtSiteNo.Value
        Me.oMTSite.RemberCode = Me.txtRemberCode.Value
        Me.oMTSite.ValidFlag = Me.ctValidFlag.Value
        Me.oMTSite.SiteNameC = Me.txtSiteNameC.Value
        Me.oMTSite.SiteType = Me.ctSiteType.Value
        Me.oMTSite.WareHouseNo = Me.mtWareHouseNo.Value
        Me.oMTSite.DepartmentNo = Me.mtDepartmentNo.Value
        Me.oMTSite.SiteProvinceNo = Me.mtSiteProvinceNo.Value
        Me.oMTSite.SiteCityNo = Me.mtSiteCityNo.Value
        Me.oMTSite.SiteAreaNo = Me.mtSiteAreaNo.Value
        Me.oMTSite.SiteAddr = Me.txtSiteAddr.Value
        Me.oMTSite.StandarCode = Me.txtStandarCode.Value
        Me.oMTSite.MakingDate = Me.dtMakingDate.Value
        Me.oMTSite.MakingPersonNo = Me.mtMakingPersonNo.Value
        Me.oMTSite.Note = Me.txtNote.Value
    End Sub
End Class
