' Loads one inbound record by the page's key ID, copies its header fields into the form controls,
' limits the item list to that record's lines and adds an image column whose click script calls a
' barcode routine. Page_Load drives everything, and ShowFrObj runs only after a successful load.
Imports system.Data.OleDb
Imports system.Data
Imports Fennoza.AWWMSMain
Public Class ScanInMain
    Inherits WelraVio.SysPageBase

    Public strUID As String = ""
    Public oInMain As New WMSInMain()

    Public lLoginType As Integer = 0

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        strUID = G_objService.SB_MyTrim(Request("UID"))
        lLoginType = GetLoginType(G_objService, strUID)
        oInMain.SetService(G_objService)
        ' The service is attached first because LoadFromDB runs against it; a False result leaves
        ' the form fields unfilled.
        If oInMain.LoadFromDB(m_lKeyID) = True Then
            ShowFrObj()
            ' The appended filter keeps the item list to rows whose InMainID equals the loaded
            ' key.
            Ctllistview1.AttSQL = " and  WMSInItem.InMainID='" & m_lKeyID & "' "
        Else
            ' The barcode column below is still added when loading fails.
            m_strErrorMsg = "Load Data Error!" & oInMain.ErrorMessage
            Response.Write(oInMain.ErrorMessage)
        End If

        Dim strCtlPara As String
        Dim strPara As String

        Dim lPara As String

        ' Per-row script: a column 2 value of 0 gives l=5 and la=1, and a value of 1 gives l=4 and
        ' la=0. strPara wraps columns 0 and 1 as the item and record IDs.
        strCtlPara = "strPara@COL(0)@='<MethodPara><InItemID Value=""@COL(0)@"" /><InMainID Value=""@COL(1)@"" /></MethodPara>';if(@COL(2)@==0)l@COL(0)@=5;if(@COL(2)@==1)l@COL(0)@=4;if(@COL(2)@==0)la@COL(0)@=1;if(@COL(2)@==1)la@COL(0)@=0;"
        strPara = ""
        ' Login type 10 reaches the routine by assigning a built call text to window.location;
        ' other login types call it directly.
        If lLoginType = 10 Then
            lPara = "javascript:window.location=""/CargoWebAgent.AndroidShowBarCode(""+ l@COL(0)@ +"",1,""+ la@COL(0)@ +"",""+ strPara@COL(0)@ +"")"""
        Else
            lPara = "javascript:CargoWebAgent.AndroidShowBarCode(l@COL(0)@,1,la@COL(0)@,strPara@COL(0)@)"
        End If

        Ctllistview1.ImageColAdd(10, "../SysBase/Images/WareHouse/InsertBarCode.png", lPara, "添加条形码", strCtlPara & strPara, "_blank")
        G_objService.Sys_WriteDebug(lPara, strCtlPara)
    End Sub
    Public Sub SetDataByCustomer(ByVal lInMainID As Integer)

    End Sub

    Private Sub ShowFrObj()
        txtInMainCode.Value = oInMain.InMainCode
        dtInMainDate.Value = oInMain.InMainDate
        mtInPersonNo.Value = oInMain.InPersonNo
        txtInMainFlowNo.Value = oInMain.InMainFlowNo
        mtInCustomerNo.Value = oInMain.InCustomerNo
        mtCustomerContactor.Value = oInMain.CustomerContactor
        txtCustomerTel.Value = oInMain.CustomerTel
        txtCustomerCode.Value = oInMain.CustomerCode
        txtTransportCode.Value = oInMain.TransportCode
        txtInMainOrder.Value = oInMain.InMainOrder
        txtInBarCode.Value = oInMain.InBarCode
    End Sub
End Class
