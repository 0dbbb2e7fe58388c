Imports ObneNia.IAOpearate
Imports AWFinMain
Imports AWFinMain.FinFactory
Imports CalvoBex
Imports WelraVio
Imports LanleTec
Imports DorneZo

''' <summary>
''' Web Forms page for one booking record; the booking lives in oOMSLS during a request, ShowFrObj
''' copies it into the controls and SaveToObj copies the controls back into it.
''' </summary>
Public Class OMSBokingRec
    Inherits SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The booking being edited. ASP.NET builds a new page instance for every request, so this
    ''' object holds only what is loaded or copied into it during the current request.
    ''' </summary>
    Protected oOMSLS As New DorneZo.OMSLSOrder
    Public oHBL As New DorneZo.SvcCBPartBill
    ''' <summary>
    ''' Key of the current booking. Like every field here it starts at 0 on each request, and
    ''' BtnCopy_ServerClick treats any value that is not above 0 as "no booking".
    ''' </summary>
    Public lMainKey As Integer
    Public lOldKey As Integer
    Public strCheckForm As String

    ''' <summary>
    ''' Page_Load is attached here instead of through a Handles clause. Load fires before postback
    ''' events such as the BtnSave and BtnCopy clicks, so whatever Page_Load sets is already in
    ''' place when those handlers run.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the booking to the service and takes MainKey/OldKey from the request; the first request shows
    ''' the stored booking, the one BtnCopy opened by OldKey (saved as a new booking), or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOMSLS.SetService(G_objService)
        lMainKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
        lOldKey = CInt(G_objService.SB_MyVal(Request("OldKey")))
        If Not IsPostBack Then
            If lMainKey > 0 Or lOldKey > 0 Then
                If oOMSLS.LoadFromDB(If(lMainKey > 0, lMainKey, lOldKey)) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oOMSLS.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    '自动生成的事件处理
    '注意: 下面的方法声明是 Web 窗体设计器所必需的
    '请不要删除或移动它们。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub BtnCopy_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopy.ServerClick
        ' Zero or a negative key means no booking has been loaded or saved in this request, so
        ' there is nothing to copy and the user gets an alert instead.
        If lMainKey > 0 Then
            ' GetLeftPart(UriPartial.Path) removes the current query string, so a request for this
            ' page carrying any query and lMainKey = 12 opens the same path with only ?OldKey=12.
            ' Because the script is written with Response.Write during the click event, it is
            ' emitted ahead of the rendered page.
            Response.Write("<script>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(Me.Request.Url.GetLeftPart(UriPartial.Path).ToString) & "?OldKey=" & lMainKey & "',"","");</script>")
        Else
            Response.Write("<script>alert('主键值不存在!');</script>")
        End If
    End Sub

    ''' <summary>
    ''' Copies every booking property into its control and mirrors SaveToObj. A property added to
    ''' the booking needs a line both here and there, or it will either not appear on screen or not
    ''' be saved. Call it only after oOMSLS holds the wanted booking, otherwise the controls show
    ''' the object's initial values.
    ''' </summary>
    Private Sub ShowFrObj()
        txtShiprevotionNo.Value = oOMSLS.ShiprevotionNo
        txtLSOrderCode.Value = oOMSLS.LSOrderCode
        txtPOSONo.Value = oOMSLS.POSONo
        mtMakingPersonNo.Value = oOMSLS.MakingPersonNo
        mtOPDep1No.Value = oOMSLS.OPDep1No
        dtMakingDate.Value = oOMSLS.MakingDate
        mtCustomerNo.Value = oOMSLS.CustomerNo
        dtDeliveryDate.Value = oOMSLS.DeliveryDate
        mtAgentNo.Value = oOMSLS.AgentNO
        mtContactor.Value = oOMSLS.Contactor
        txtTel.Value = oOMSLS.Tel
        txtFax.Value = oOMSLS.Fax
        txtMail.Value = oOMSLS.Mail
        mtContactor1.Value = oOMSLS.Contactor1
        txtTel1.Value = oOMSLS.Tel1
        txtFax1.Value = oOMSLS.Fax1
        txtMail1.Value = oOMSLS.Mail1
        mtContactor2.Value = oOMSLS.Contactor2
        txtTel2.Value = oOMSLS.Tel2
        txtFax2.Value = oOMSLS.Fax2
        txtMail2.Value = oOMSLS.Mail2
        ctAirSeaType.Value = oOMSLS.AirSeaType
        ctImExType.Value = oOMSLS.ImExType
        ctCargoType.Value = oOMSLS.CargoType
        ctAsignType.Value = oOMSLS.AsignType
        mtActShipperNo.Value = oOMSLS.ActShipperNo
        ctArrCargoType.Value = oOMSLS.ArrCargoType
        mtLodportNo.Value = oOMSLS.LodportNo
        mtMiddlePortNo.Value = oOMSLS.MiddlePortNo
        mtDevportNo.Value = oOMSLS.DevportNo
        ctLineFlag.Value = oOMSLS.LineFlag
        dtETDDate.Value = oOMSLS.ETDDate
        dtETADate.Value = oOMSLS.ETADate
        ctInsurance.Value = oOMSLS.Insurance
        mtOPSessionNo.Value = oOMSLS.OPSessionNo
        nmQtyCount.Value = oOMSLS.QtyCount
        nmWeightCount.Value = oOMSLS.WeightCount
        nmVolCount.Value = oOMSLS.VolCount
        nmSmallNum.Value = oOMSLS.SmallNum
        mtLSOPNo.Value = oOMSLS.LSOPNo
        mtSalesNo.Value = oOMSLS.SalesNo
        mtDepartmentNo.Value = oOMSLS.DepartmentNo
        mtOPDepNo.Value = oOMSLS.OPDepNo
        ctHBLPayType.Value = oOMSLS.HBLPayType
        ctHMstPayModeType.Value = oOMSLS.HMstPayModeType
        ctTradeModeType.Value = oOMSLS.TradeModeType
        txtTepNote.Value = oOMSLS.TepNote
        ctRadomFileFlag.Value = oOMSLS.RadomFileFlag
        ctCustomType.Value = oOMSLS.CustomType
        ctOverType.Value = oOMSLS.OverType
        mtPackageNo.Value = oOMSLS.PackageNo
        txtCustomsNote.Value = oOMSLS.CustomsNote
        txtTrkNote.Value = oOMSLS.TrkNote
        txtWMSNote.Value = oOMSLS.WMSNote
        txtBookingNote.Value = oOMSLS.BookingNote
        txtOPNote.Value = oOMSLS.OPNote
        txtPerSize.Value = oOMSLS.PerSize
        ctSupplyType.Value = oOMSLS.SupplyType
        ctSuperFlag.Value = oOMSLS.SuperFlag
        mtOPDep1No.Value = oOMSLS.OPDep1No
        chkObjTypeIdx.Value = oOMSLS.chkObjTypeIdx
        chkRadomFile.Value = oOMSLS.RadomFile
        mtHOPNo.Value = oOMSLS.HOPNo
        txtCustomerCode.Value = oOMSLS.CustomerCode
        ctFCLFlag.Value = oOMSLS.FCLFlag
        ctOMSTransModeType.Value = oOMSLS.OMSTransModeType
    End Sub

    ''' <summary>
    ''' Overwrites oOMSLS properties with the current control values, so the object carries the
    ''' user's edits from the posted form. It has to run before oOMSLS is persisted, and values
    ''' loaded into the object earlier in the request are replaced.
    ''' </summary>
    Private Sub SaveToObj()
        oOMSLS.ShiprevotionNo = txtShiprevotionNo.Value
        oOMSLS.LSOrderCode = txtLSOrderCode.Value
        oOMSLS.POSONo = txtPOSONo.Value
        oOMSLS.MakingPersonNo = mtMakingPersonNo.Value
        oOMSLS.MakingDate = dtMakingDate.Value
        oOMSLS.OPDep1No = mtOPDep1No.Value
        oOMSLS.CustomerNo = mtCustomerNo.Value
        oOMSLS.DeliveryDate = dtDeliveryDate.Value

        oOMSLS.AgentNO = mtAgentNo.Value
        oOMSLS.Contactor = mtContactor.Value
        oOMSLS.Tel = txtTel.Value
        oOMSLS.Fax = txtFax.Value
        oOMSLS.Mail = txtMail.Value
        oOMSLS.Contactor1 = mtContactor1.Value
        oOMSLS.Tel1 = txtTel1.Value
        oOMSLS.Fax1 = txtFax1.Value
        oOMSLS.Mail1 = txtMail1.Value
        oOMSLS.Contactor2 = mtContactor2.Value
        oOMSLS.Tel2 = txtTel2.Value
        oOMSLS.Fax2 = txtFax2.Value
        oOMSLS.Mail2 = txtMail2.Value


        oOMSLS.AirSeaType = ctAirSeaType.Value
        oOMSLS.ImExType = ctImExType.Value
        oOMSLS.CargoType = ctCargoType.Value
        oOMSLS.AsignType = ctAsignType.Value
        oOMSLS.ActShipperNo = mtActShipperNo.Value
        oOMSLS.ArrCargoType = ctArrCargoType.Value

        oOMSLS.LodportNo = mtLodportNo.Value
        oOMSLS.MiddlePortNo = mtMiddlePortNo.Value
        oOMSLS.DevportNo = mtDevportNo.Value
        oOMSLS.LineFlag = ctLineFlag.Value

        oOMSLS.ETDDate = dtETDDate.Value
        oOMSLS.ETADate = dtETADate.Value

        oOMSLS.Insurance = ctInsurance.Value
        oOMSLS.OPSessionNo = mtOPSessionNo.Value
        oOMSLS.QtyCount = nmQtyCount.Value
        oOMSLS.WeightCount = nmWeightCount.Value
        oOMSLS.VolCount = nmVolCount.Value
        oOMSLS.SmallNum = nmSmallNum.Value
        oOMSLS.LSOPNo = mtLSOPNo.Value
        oOMSLS.SalesNo = mtSalesNo.Value
        oOMSLS.DepartmentNo = mtDepartmentNo.Value
        oOMSLS.OPDepNo = mtOPDepNo.Value
        oOMSLS.HBLPayType = ctHBLPayType.Value
        oOMSLS.HMstPayModeType = ctHMstPayModeType.Value
        oOMSLS.TradeModeType = ctTradeModeType.Value
        oOMSLS.TepNote = txtTepNote.Value

        oOMSLS.RadomFileFlag = ctRadomFileFlag.Value
        oOMSLS.CustomType = ctCustomType.Value
        oOMSLS.OverType = ctOverType.Value
        oOMSLS.PackageNo = mtPackageNo.Value
        oOMSLS.CustomsNote = txtCustomsNote.Value
        oOMSLS.TrkNote = txtTrkNote.Value
        oOMSLS.WMSNote = txtWMSNote.Value
        oOMSLS.BookingNote = txtBookingNote.Value
        oOMSLS.OPNote = txtOPNote.Value
        oOMSLS.PerSize = txtPerSize.Value

        oOMSLS.SupplyType = ctSupplyType.Value
        oOMSLS.SuperFlag = ctSuperFlag.Value
        oOMSLS.OPDep1No = mtOPDep1No.Value
        oOMSLS.chkObjTypeIdx = chkObjTypeIdx.Value
        oOMSLS.RadomFile = chkRadomFile.Value
        oOMSLS.HOPNo = mtHOPNo.Value
        oOMSLS.CustomerCode = txtCustomerCode.Value
        oOMSLS.FCLFlag = ctFCLFlag.Value
        oOMSLS.OMSTransModeType = ctOMSTransModeType.Value
    End Sub

    Private Sub PrvCheck()
        ' Access is decided by SysPageBase.PageChkPrvObject, given the fixed number 70101 and the
        ' current oOMSLS. The object is passed in its state at the moment of the call.
        PageChkPrvObject(70101, oOMSLS)
    End Sub
    Private Function DoSave() As Boolean
        oOMSLS.SetService(G_objService)
        If lMainKey > 0 AndAlso Not oOMSLS.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oOMSLS.ErrorMessage & "Key=" & lMainKey
            Return False
        End If
        SaveToObj()
        If Not oOMSLS.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oOMSLS.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oOMSLS.OMSLSOrderID)
        Return True
    End Function
End Class
