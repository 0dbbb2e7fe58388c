Imports System
Imports System.Web.UI.WebControls

Imports WelraVio.CustomControls
Imports WelraVio
Imports CalvoBex.SysConst
Imports Fennoza.AWWMSMain
Imports CalvoBex

Public Class WMSOutSaleRec
    Inherits SysPageBase
    Public oWMSOPOutSale As New Fennoza.AWWMSMain.WMSOPOutSale

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        oWMSOPOutSale.SetService(G_objService)

        ' Set on every request, before the new/existing branch, so the operation type holds the
        ' Change value for new records as well as loaded ones.
        ctOpType.Value = CalvoBex.SysConst.OperateTypeConstants.Change       '操作类型     VARCHAR20   1 新建 2 修改
        If Not IsPostBack Then
            ' A key ID above zero means an existing record is opened; otherwise the form is filled
            ' with defaults for a new one.
            If Me.m_lKeyID > 0 Then
                oWMSOPOutSale.LoadFromDB(m_lKeyID)                '调入数据
                ' Fee groups offered are those of type 107 whose CustomerNo is empty, equals the
                ' source customer, or belongs to a customer whose CustomerANo is the source
                ' customer; single quotes are doubled so a value such as O'Neil becomes O''Neil
                ' inside the SQL literal.
                mtFeeGrpFromNo.AttSQL = " and FeeGroupType=107 And ( CustomerNo in (select CustomerNo from TsCustomer where CustomerANo='" & Replace(Me.oWMSOPOutSale.CustomerFromNo, "'", "''") & "') or CustomerNo='' Or CustomerNo='" & Replace(Me.oWMSOPOutSale.CustomerFromNo, "'", "''") & "')"
                mtFeeGrpToNo.AttSQL = " and FeeGroupType=107 And ( CustomerNo in (select CustomerNo from TsCustomer where CustomerANo='" & Replace(Me.oWMSOPOutSale.CustomerToNo, "'", "''") & "') or CustomerNo='' Or CustomerNo='" & Replace(Me.oWMSOPOutSale.CustomerToNo, "'", "''") & "')"
                ShowFrObj()                               '显示数据
                ' Customers and warehouse are locked once loaded, which keeps the fee group
                ' filters above consistent with the customers they were built from.
                mtCustomerFromNo.Locked = True
                mtCustomerToNo.Locked = True
                mtWarehouseFromNo.Locked = True
            Else                                'Add
                ' New-record defaults: both payment types 3, both dates today, and making person,
                ' department and warehouse taken from the session parameters 101, 100 and 110.
                ctOutPayType.Value = 3
                ctInPayType.Value = 3
                dtMakingDate.Value = Date.Now   '制单日期
                dtOutSaleDate.Value = Date.Now
                mtMakingPersonNo.Value = G_objService.LG_GetParaStr(101)
                mtDepartMentNo.Value = G_objService.LG_GetParaStr(100)
                mtWarehouseFromNo.Value = G_objService.LG_GetParaStr(110)  '仓库

            End If
        Else

        End If 'Not Postback
        ' Button caption and tooltip come from caption IDs and are set on every request, postbacks
        ' included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' Runs after ShowFrObj and before any click handler, so the flag shows 1 and SaveToObj
        ' always stores 1.
        ctIsPayFlag.Value = 1

        '设置客户控件查询的参数
        mtCustomerFromNo.SelPara = "CustomerFromNo"
        mtCustomerToNo.SelPara = "CustomerToNo"

        ' The page object is created fresh per request and is loaded here only on the first
        ' request of an existing record, so on postbacks these tab parameters read an unloaded
        ' object.
        m_lInputChkIdx = 45400
        CtlTabExt1.FormPageIndex = 10220
        CtlTabExt1.TabPara(0) = CStr(oWMSOPOutSale.OutPreMainID)  '地址
        CtlTabExt1.TabPara(1) = CStr(m_lKeyID)
        CtlTabExt1.TabPara(2) = CStr(oWMSOPOutSale.OutSaleStatus)
        ' Must run last, after the object is loaded, because the lock decision reads the object's
        ' fields.
        PrvCheck()

    End Sub

    ''' <summary>
    ''' The Boolean from DoSave is ignored; errors reach the page only through m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Its result is never assigned, so it always returns False.
    ''' </summary>
    Private Function DoSave() As Boolean

        Dim sKey As String

        ' A non-empty MainKey posted back means edit; empty means create. CInt below throws if the
        ' key is not numeric.
        sKey = G_objService.SB_MyTrim(Me.Request("MainKey"))
        If sKey.Length > 0 Then
            ' When the record cannot be loaded nothing is saved and an error message is set.
            If Me.oWMSOPOutSale.LoadFromDB(CInt(sKey)) = False Then
                m_strErrorMsg = "Save Data Error!" & Me.oWMSOPOutSale.ErrorMessage


            Else
                '保存
                '显示头信息
                SaveToObj()                                       '保存数据到对象
                ' Loading first means fields SaveToObj does not copy, such as OutSaleCode, keep
                ' their stored values.
                oWMSOPOutSale.ObjStatus = SysObjStatusConstants.Saved     'Modify
                If oWMSOPOutSale.SaveToDB = True Then
                    Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.Saved
                Else
                    ' The object's own message is appended so the cause reaches the page.
                    m_strErrorMsg = "Save Data Error!" & Me.oWMSOPOutSale.ErrorMessage
                End If

            End If
        Else
            ' -- Add New Obj record 
            Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.New_Create
            SaveToObj()
            ' Operation type 5 is set only for new records; a failed SaveToDB sets the error
            ' message.
            oWMSOPOutSale.OPType = 5
            If oWMSOPOutSale.SaveToDB() = False Then
                m_strErrorMsg = "Save Data Error!" & Me.oWMSOPOutSale.ErrorMessage
                Return False
            End If
            ' Reinitialises the page with the newly assigned OutSaleID so later saves go down the
            ' edit path.
            PageAfterSaveInit(CStr(oWMSOPOutSale.OutSaleID), "", 0)
        End If

    End Function

    ''' <summary>
    ''' Mirror of SaveToObj; a field added to one usually needs adding to the other.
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
    ''' Copies every shown field back except OutSaleCode, which stays display-only.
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
        oWMSOPOutSale.FeeGrpToNo = mtFeeGrpToNo.Value
        oWMSOPOutSale.InPayType = ctInPayType.Value
        oWMSOPOutSale.OutSaleStatus = ctOutSaleStatus.Value
        oWMSOPOutSale.CheckFlag = ctCheckFlag.Value
        oWMSOPOutSale.CheckDate = dtCheckDate.Value
        oWMSOPOutSale.CheckPersonNo = mtCheckPersonNo.Value
        oWMSOPOutSale.OutSaleNote = txtOutSaleNote.Value
        oWMSOPOutSale.OutSaleBarCode = txtOutSaleBarCode.Value
    End Sub

    Private Sub PrvCheck()

        ' Locks when approved (CheckFlag 1) or linked to a main record; for example CheckFlag 0
        ' with OutMainID 12 still locks.
        If Me.oWMSOPOutSale.CheckFlag = 1 Or Me.oWMSOPOutSale.OutMainID > 0 Then
            Me.PageLockForm()
        End If

    End Sub

End Class
