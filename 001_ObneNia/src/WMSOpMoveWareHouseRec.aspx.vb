' Backs an edit page for a warehouse-to-warehouse move record held in a WMSOPOutSale object with
' operation type 4. On the first request the page either loads the record named by the MainKey
' query value and shows it, or fills defaults for a new one. On save, the form fields are copied
' back into the object and written through SaveToDB. The record is read again from the database on
' save rather than kept between requests. The form is locked whenever the record has CheckFlag 1
' or a positive OutMainID.
Imports CalvoBex.Utils
Imports CalvoBex.SysConst
Imports Fennoza.AWWMSMain

Public Class WMSOpMoveWareHouseRec
    Inherits WelraVio.SysPageBase
    Public oWMSOutPreItem As New Fennoza.AWWMSMain.WMSOutPreItem()
    Public oOutPreMain As New Fennoza.AWWMSMain.WMSOutPreMain()
    ''' <summary>
    ''' Holds the move record; each business object gets the shared service through SetService
    ''' before any load or save, which Page_Load does first.
    ''' </summary>
    Public oWMSOPOutSale As New WMSOPOutSale()

    ''' <summary>
    ''' Id of the linked pre-out main record, set only when an existing record is opened on first
    ''' load; otherwise it stays -1.
    ''' </summary>
    Public lOutPreMainID As Integer = -1

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oWMSOPOutSale.SetService(G_objService)
        oWMSOutPreItem.SetService(G_objService)
        oOutPreMain.SetService(G_objService)
        Dim lMainKey As String = G_objService.SB_MyTrim(Me.Request.Item("MainKey"))
        ' Fixed operation type for this page; DoSave writes the same value 4 to OPType for new
        ' records.
        ctOpType.Value = 4
        If Me.IsPostBack Then
        Else
            ' A non-empty MainKey means an existing record; CInt throws if the value is not
            ' numeric.
            If (lMainKey.Length > 0) Then
                oWMSOPOutSale.LoadFromDB(CInt(lMainKey))
                lOutPreMainID = oWMSOPOutSale.OutPreMainID
                oOutPreMain.LoadFromDB(lOutPreMainID)
                ShowFrObj()
                ' Source customer and both warehouses can't be changed once the record exists.
                mtCustomerFromNo.Locked = True
                mtWarehouseFromNo.Locked = True
                mtWarehouseToNo.Locked = True
            Else
                dtMakingDate.Value = Date.Now
                dtOutSaleDate.Value = Date.Now
                ' New records take the making person, department and source customer from
                ' LG_GetParaStr parameters 101, 100 and 104.
                mtMakingPersonNo.Value = G_objService.LG_GetParaStr(101)
                mtDepartMentNo.Value = G_objService.LG_GetParaStr(100)
                mtCustomerFromNo.Value = G_objService.LG_GetParaStr(104)

            End If
        End If

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        m_lInputChkIdx = 45410
        CtlTabExt1.FormPageIndex = 10230
        ' When OutPreMainID is -1 the tab gets only -1; otherwise it also gets the key id and the
        ' current status as its second and third parameters.
        If oWMSOPOutSale.OutPreMainID = -1 Then
            CtlTabExt1.TabPara(0) = CStr(-1)
        Else
            CtlTabExt1.TabPara(0) = CStr(oWMSOPOutSale.OutPreMainID)
            CtlTabExt1.TabPara(1) = CStr(m_lKeyID)
            CtlTabExt1.TabPara(2) = CStr(oWMSOPOutSale.OutSaleStatus)

        End If

        ' On a postback oWMSOPOutSale has not been reloaded above, so this check sees the values
        ' of the freshly created object; DoSave repeats the same check after reloading.
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Reloads an existing record before writing so that fields not on the form keep their stored
    ''' values; a missing MainKey creates a new record instead.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim strtmp As String
        strtmp = G_objService.SB_MyTrim(Me.Request.Item("MainKey"))
        If strtmp.Length > 0 Then
            If oWMSOPOutSale.LoadFromDB(CInt(strtmp)) Then
                ' Records with CheckFlag 1 or a positive OutMainID are locked instead of saved,
                ' the same rule PrvCheck applies.
                If oWMSOPOutSale.CheckFlag = 1 Or oWMSOPOutSale.OutMainID > 0 Then
                    PageLockForm()
                Else
                    SaveToObj()
                    If oWMSOPOutSale.SaveToDB() Then
                        ' After a successful save the page is set up again with the OutSaleID that
                        ' SaveToDB left on the object.
                        PageAfterSaveInit(CStr(oWMSOPOutSale.OutSaleID), "", 0)
                    Else
                        m_strErrorMsg = "Save Data Error!" + oWMSOPOutSale.ErrorMessage
                    End If
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oWMSOPOutSale.ErrorMessage
            End If
        Else
            ' Marks the object as not yet saved before the first insert.
            ViewState("VS_ObjStatus") = SysObjStatusConstants.NotSave
            SaveToObj()
            ' SaveToObj does not touch OPType, so new records get type 4 here while existing ones
            ' keep the loaded value.
            oWMSOPOutSale.OPType = 4
            If oWMSOPOutSale.SaveToDB() Then
                PageAfterSaveInit(CStr(oWMSOPOutSale.OutSaleID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oWMSOPOutSale.ErrorMessage
            End If
        End If
    End Function


    Private Sub ShowData(ByVal lOutPreMainID As Integer)
        If lOutPreMainID > 0 Then


        End If

    End Sub

    ''' <summary>
    ''' Copies each record field to its control; SaveToObj does the reverse for every field except
    ''' OutSaleCode, which is shown but never written back.
    ''' </summary>
    Private Sub ShowFrObj()
        txtOutSaleCode.Value = oWMSOPOutSale.OutSaleCode
        ctOrderType.Value = oWMSOPOutSale.OrderType
        dtMakingDate.Value = oWMSOPOutSale.MakingDate
        dtOutSaleDate.Value = oWMSOPOutSale.OutSaleDate
        mtDepartMentNo.Value = oWMSOPOutSale.DepartmentNo
        ctStoragePayMode.Value = oWMSOPOutSale.StoragePayType
        ctIsPayFlag.Value = oWMSOPOutSale.IsPayFlag



        mtCustomerFromNo.Value = oWMSOPOutSale.CustomerFromNo
        txtCustomerFromCode.Value = oWMSOPOutSale.CustomerFromCode
        mtMakingPersonNo.Value = oWMSOPOutSale.MakingPersonNo
        mtWarehouseFromNo.Value = oWMSOPOutSale.WareHouseFromNo
        mtFeeGrpFromNo.Value = oWMSOPOutSale.FeeGrpFromNo
        ctOutPayType.Value = oWMSOPOutSale.OutPayType

        mtCustomerToNo.Value = oWMSOPOutSale.CustomerToNo
        txtCustomerToCode.Value = oWMSOPOutSale.CustomerToCode
        ctIsInDateFlag.Value = oWMSOPOutSale.IsInDateFlag
        mtWarehouseToNo.Value = oWMSOPOutSale.WareHouseToNo
        mtFeeGrpToNo.Value = oWMSOPOutSale.FeeGrpToNo
        ctInPayType.Value = oWMSOPOutSale.InPayType

        ctCheckFlag.Value = oWMSOPOutSale.CheckFlag
        dtCheckDate.Value = oWMSOPOutSale.CheckDate
        mtCheckPersonNo.Value = oWMSOPOutSale.CheckPersonNo
        ctOutSaleStatus.Value = oWMSOPOutSale.OutSaleStatus

        txtOutSaleNote.Value = oWMSOPOutSale.OutSaleNote
        txtOutSaleBarCode.Value = oWMSOPOutSale.OutSaleBarCode

    End Sub

    ''' <summary>
    ''' Overwrites only the fields bound to controls, so any other properties keep what LoadFromDB
    ''' or the new object gave them.
    ''' </summary>
    Private Sub SaveToObj()

        oWMSOPOutSale.OrderType = ctOrderType.Value
        oWMSOPOutSale.MakingDate = dtMakingDate.Value
        oWMSOPOutSale.OutSaleDate = dtOutSaleDate.Value
        oWMSOPOutSale.DepartmentNo = mtDepartMentNo.Value
        oWMSOPOutSale.StoragePayType = ctStoragePayMode.Value
        oWMSOPOutSale.IsPayFlag = ctIsPayFlag.Value



        oWMSOPOutSale.CustomerFromNo = mtCustomerFromNo.Value
        oWMSOPOutSale.CustomerFromCode = txtCustomerFromCode.Value
        oWMSOPOutSale.MakingPersonNo = mtMakingPersonNo.Value
        oWMSOPOutSale.WareHouseFromNo = mtWarehouseFromNo.Value
        oWMSOPOutSale.FeeGrpFromNo = mtFeeGrpFromNo.Value
        oWMSOPOutSale.OutPayType = ctOutPayType.Value

        oWMSOPOutSale.CustomerToNo = mtCustomerToNo.Value
        oWMSOPOutSale.CustomerToCode = txtCustomerToCode.Value
        oWMSOPOutSale.IsInDateFlag = ctIsInDateFlag.Value
        oWMSOPOutSale.WareHouseToNo = mtWarehouseToNo.Value
        oWMSOPOutSale.FeeGrpToNo = mtFeeGrpToNo.Value
        oWMSOPOutSale.InPayType = ctInPayType.Value

        oWMSOPOutSale.OutSaleStatus = ctOutSaleStatus.Value
        oWMSOPOutSale.CheckFlag = ctCheckFlag.Value
        oWMSOPOutSale.CheckDate = dtCheckDate.Value
        oWMSOPOutSale.CheckPersonNo = mtCheckPersonNo.Value

        oWMSOPOutSale.OutSaleNote = txtOutSaleNote.Value
        oWMSOPOutSale.OutSaleBarCode = txtOutSaleBarCode.Value

    End Sub

    ''' <summary>
    ''' Locks the whole form when the record has CheckFlag 1 or a positive OutMainID.
    ''' </summary>
    Private Sub PrvCheck()
        If oWMSOPOutSale.CheckFlag = 1 Or oWMSOPOutSale.OutMainID > 0 Then
            PageLockForm()
        End If
    End Sub

End Class
