Imports System
Imports System.Data
Imports System.String
Imports System.Web.UI.WebControls

''' <summary>
''' Binds the trucking-bill form controls to an DorneZo.SvcTruckBill object. ShowFrObj and
''' SaveToObj copy the same field list in opposite directions, so a field added to one must also be
''' added to the other to survive a round trip.
''' </summary>
Public Class FMSTransportSeaRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Trucking bill whose properties ShowFrObj puts on screen and SaveToObj fills from the
    ''' controls; it is the one object both methods share.
    ''' </summary>
    Public oTruck As New DorneZo.SvcTruckBill
    ''' <summary>
    ''' House bill, used only by SetDefault, which gives it G_objService before loading it.
    ''' </summary>
    Dim oHBL As New DorneZo.SvcCBPartBill
    Public lMainKey As Integer
    ''' <summary>
    ''' House bill key that SetDefault loads; prefilling does nothing useful unless it is set first.
    ''' </summary>
    Public lHBillID As Integer
    Public ISKC As Integer ' 是否国内段 1 是   '2是有拖车揽货单转的(有apply to 标签的)
    Dim lOrderBillID As Integer

    ''' <summary>
    ''' Page_Load is attached to Load here rather than with a Handles clause, so it runs on every
    ''' request, postbacks included.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oTruck.SetService(G_objService)
        lMainKey = m_lKeyID
        lHBillID = G_objService.SB_MyVal(Request("HBillID"))
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oTruck.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oTruck.ErrorMessage
            Else
                SetDefault()
            End If
            PrvCheck()
        End If
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意:以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Calls the designer's InitializeComponent, which is empty, so Init does no work of its own.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Only the plain HTML BtnSave button is wired to DoSave here; the CtlButton controls have no
    ''' handler in this class.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Copies each trucking-bill property into its control. Controls such as txtMasterCode,
    ''' txtBLCode, txtAllContainerChar and CtlText28 are not set here or read back in SaveToObj.
    ''' </summary>
    Private Sub ShowFrObj()
        txtTruckBillCode.Value = oTruck.TruckBillCode
        ctStatusTruckFlag.Value = oTruck.StatusTruckFlag
        ctTransportType.Value = oTruck.TransportType
        mtMakingPersonNo.Value = oTruck.MakingPersonNo
        dtMakingDate.Value = oTruck.MakingDate
        mtLatestPersonNo.Value = oTruck.LatestPersonNo
        dtLatestDate.Value = oTruck.LatestDate
        mtTrkCustomerNo.Value = oTruck.TrkCustomerNo
        mtDisPersonNo.Value = oTruck.DisPersonNo
        dtDisDate.Value = oTruck.DisDate
        dtProcessFrmDate.Value = oTruck.ProcessFrmDate
        dtProcessToDate.Value = oTruck.ProcessToDate
        ctOverFlag.Value = oTruck.OverFlag
        dtOverDate.Value = oTruck.OverDate
        nmTrkQtyCount.Value = oTruck.TrkQtyCount
        nmTrkWeightCount.Value = oTruck.TrkWeightCount
        nmTrkVolumnCount.Value = oTruck.TrkVolumnCount
        txtTrkTel.Value = oTruck.TrkTel
        txtTrkLinkMan.Value = oTruck.TrkLinkMan
        mtTrkOPNo.Value = oTruck.TrkOPNo
        dtLoadBegDate.Value = oTruck.LoadBegDate
        txtTrkSendName.Value = oTruck.TrkSendName
        txtTrkResultDoc.Value = oTruck.TrkResultDoc
        txtTruckNote.Value = oTruck.TruckNote
        dtActDepDate.Value = oTruck.ActDepDate
        txtLinkTel2.Value = oTruck.LinkTel2
        txtLoadingAddress.Value = oTruck.LoadingAddress
        txtLinkFax2.Value = oTruck.LinkFax2
        txtLinkMail2.Value = oTruck.LinkMail2
        mtSendCompanyNo.Value = oTruck.SendCompanyNo
        mtLinkManNo3.Value = oTruck.LinkManNo3
        txtLinkTel3.Value = oTruck.LinkTel3
        txtSendingAddress.Value = oTruck.SendingAddress
        txtLinkFax3.Value = oTruck.LinkFax3
        txtLinkMail3.Value = oTruck.LinkMail3
        mtReturnCompanyNo.Value = oTruck.ReturnCompanyNo
        mtLoadCompanyNo.Value = oTruck.LoadCompanyNo
        txtReturnAddress.Value = oTruck.ReturnAddress
        mtTruckCompanyNo.Value = oTruck.TruckCompanyNo
        txtGettingAddress.Value = oTruck.GettingAddress
        dtTrkResultDate.Value = oTruck.TrkResultDate  ' 结果交接日期
        ctUnloadingType.Value = oTruck.UnloadingType ' 卸柜方式
        txtCargoAddress.Value = oTruck.CargoAddress '装柜地址
        mtRetCompanyNo.Value = oTruck.RetCompanyNo  ' 还柜
        ctTruckCarType.Value = oTruck.TruckCarType
    End Sub

    ''' <summary>
    ''' Reverse of ShowFrObj: reads each control into oTruck, the step that must run before oTruck
    ''' is saved so edits on the page are kept.
    ''' </summary>
    Private Sub SaveToObj()
        oTruck.ReturnCompanyNo = mtReturnCompanyNo.Value  '送达方代码
        oTruck.LoadCompanyNo = mtLoadCompanyNo.Value
        oTruck.TruckBillCode = txtTruckBillCode.Value
        oTruck.StatusTruckFlag = ctStatusTruckFlag.Value
        oTruck.TransportType = ctTransportType.Value
        oTruck.MakingPersonNo = mtMakingPersonNo.Value
        oTruck.MakingDate = dtMakingDate.Value
        oTruck.LatestPersonNo = mtLatestPersonNo.Value
        oTruck.LatestDate = dtLatestDate.Value
        oTruck.TrkCustomerNo = mtTrkCustomerNo.Value
        oTruck.DisPersonNo = mtDisPersonNo.Value
        oTruck.DisDate = dtDisDate.Value
        oTruck.ProcessFrmDate = dtProcessFrmDate.Value
        oTruck.ProcessToDate = dtProcessToDate.Value
        oTruck.OverFlag = ctOverFlag.Value
        oTruck.OverDate = dtOverDate.Value
        oTruck.TrkQtyCount = nmTrkQtyCount.Value
        oTruck.TrkWeightCount = nmTrkWeightCount.Value
        oTruck.TrkVolumnCount = nmTrkVolumnCount.Value
        oTruck.TrkTel = txtTrkTel.Value
        oTruck.TrkLinkMan = txtTrkLinkMan.Value
        oTruck.TrkOPNo = mtTrkOPNo.Value
        oTruck.LoadBegDate = dtLoadBegDate.Value
        oTruck.TrkSendName = txtTrkSendName.Value
        oTruck.TrkResultDoc = txtTrkResultDoc.Value
        oTruck.TruckNote = txtTruckNote.Value
        oTruck.ActDepDate = dtActDepDate.Value
        oTruck.LinkTel2 = txtLinkTel2.Value
        oTruck.LoadingAddress = txtLoadingAddress.Value
        oTruck.LinkFax2 = txtLinkFax2.Value
        oTruck.LinkMail2 = txtLinkMail2.Value
        oTruck.SendCompanyNo = mtSendCompanyNo.Value
        oTruck.LinkManNo3 = mtLinkManNo3.Value
        oTruck.LinkTel3 = txtLinkTel3.Value
        oTruck.SendingAddress = txtSendingAddress.Value
        oTruck.LinkFax3 = txtLinkFax3.Value
        oTruck.LinkMail3 = txtLinkMail3.Value
        oTruck.ReturnAddress = txtReturnAddress.Value
        oTruck.TruckCompanyNo = mtTruckCompanyNo.Value
        oTruck.GettingAddress = txtGettingAddress.Value
        oTruck.TrkResultDate = dtTrkResultDate.Value  ' 结果交接日期
        oTruck.UnloadingType = ctUnloadingType.Value  ' 卸柜方式
        oTruck.CargoAddress = txtCargoAddress.Value  ' 装柜地址
        oTruck.RetCompanyNo = mtRetCompanyNo.Value  ' 还柜
        oTruck.TruckCarType = ctTruckCarType.Value
    End Sub

    ''' <summary>
    ''' Builds a summary of container counts per cargo address for all trucking bills under one
    ''' house bill and stores it in SvcHBill.HBLConChar.
    ''' </summary>
    Private Function sumCon(ByVal lHbillid As Integer)

        Dim strSql As String
        ' The inner join leaves out trucking bills with no container rows, and COUNT counts only
        ' rows whose ContainerTypeNo is not null.
        strSql = "select SvcTruckBill.CargoAddress,COUNT(SvcConBill.ContainerTypeNo) as lCount from SvcTruckBill inner join SvcConBill on SvcTruckBill.TruckBillID=SvcConBill.TruckBillID"
        ' The subquery picks every trucking bill whose HBillID is the given house bill, so the
        ' totals cover all of its trucking legs, not just the one on screen.
        strSql = strSql & " where  SvcTruckBill.TruckBillID in (select SvcTruckBill.TruckBillID from SvcHBill inner join SvcTruckBill on SvcHBill.HBillID=SvcTruckBill.HBillID  where SvcHBill.HBillID=" & lHbillid & ")"
        strSql = strSql & " GROUP BY SvcTruckBill.CargoAddress"
        Dim dtTmp As DataTable
        dtTmp = G_objService.DB_ExecSelectSQLTable(strSql, False)
        ' With no rows, HBLConChar keeps its old value instead of being cleared. The check also
        ' ensures stCargoAd is not empty before its last character is cut off.
        If dtTmp.Rows.Count > 0 Then  '有数据
            Dim stCargoAd As String
            stCargoAd = ""
            For i As Integer = 0 To dtTmp.Rows.Count - 1
                ' Each group adds "address*count,". For example, address A with 3 containers and B
                ' with 1 gives "A*3,B*1,".
                stCargoAd = stCargoAd & G_objService.SB_MyTrim(dtTmp.Rows(i)("CargoAddress").ToString()) & "*" & G_objService.SB_MyVal(dtTmp.Rows(i)("lCount")) & ","
            Next
            ' Left drops the trailing comma ("A*3,B*1"), and single quotes are doubled so an
            ' address containing one does not end the SQL string literal.
            strSql = "update SvcHBill set HBLConChar='" & Microsoft.VisualBasic.Replace(Left(stCargoAd, stCargoAd.Length - 1), "'", "''") & "' where HBillID=" & lHbillid
            G_objService.DB_ExecUpdateSQL(strSql, False)
        End If

    End Function

    Private Sub PrvCheck()

    End Sub


    ''' <summary>
    ''' Fills the customer and the quantity, weight and volume totals with the house bill's customer
    ''' and Pre* figures, overwriting whatever those controls held.
    ''' </summary>
    Private Sub SetDefault()
        oHBL.SetService(G_objService)
        ' If the house bill does not load, nothing is prefilled and the controls keep their
        ' current values.
        If oHBL.LoadFromDB(lHBillID) = True Then
            mtTrkCustomerNo.Value = oHBL.Obj_Customer.CustomerNo
            nmTrkQtyCount.Value = oHBL.Obj_HBill.PreQty
            nmTrkWeightCount.Value = oHBL.Obj_HBill.PreWT
            nmTrkVolumnCount.Value = oHBL.Obj_HBill.PreVol

        End If

    End Sub
    Private Function DoSave() As Boolean
        oTruck.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oTruck.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oTruck.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oTruck.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oTruck.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oTruck.TruckBillID)
        Return True
    End Function
End Class
