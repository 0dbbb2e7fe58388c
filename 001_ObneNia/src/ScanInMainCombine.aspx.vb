' Shows one inbound record and its item lines on a scanning page, and gives each line a link that
' starts barcode capture. Page_Load gives oInMain the page service, loads it by m_lKeyID and
' copies its header fields into the form through ShowFrObj. It then reads the grouped item lines,
' copies them into a string DataTable with a running row number and binds that table to
' Ctllistview1. Finally it adds an image column whose per-row script and link call
' CargoWebAgent.AndroidShowBarCode with values taken from that row.
Imports AWDataDictSch.MTMaterialSchema
Imports AWDataDictSch.MTSupplierSchema
Imports AWDataDictSch.MTCustomerSchema
Imports Fennoza
Imports AWDataDictSch.MTConvCalSchema
Imports AWDataDictSch.MTContainerSchema
Imports AWDataDictSch.MTCargoReceiptSchema
Imports AWDataDictSch.MTVehicleSchema
Imports AWDataDictSch.MTVehiclecatSchema
Imports AWDataDictSch.MTInoutDtlSchema
Imports AWDataDictSch.OAPersonnelSchema
Imports AWDataDictSch.MTLocationSchema
Imports AWDataDictSch.MTMaterialLevelSchema
Imports AWDataDictSch.MTOldInOutReasonSchema
Imports AWDataDictSch.MTOperationPriceSchema
Imports Fennoza.AWSysScript
Imports Fennoza.SysInterface
Imports AWCRMSvcMain

Imports System
Imports System.Data
Imports System.Math
Imports Fennoza.AWWMSMain


Partial Public Class ScanInMainCombine
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Shared by Page_Load and ShowFrObj, so it must be loaded before ShowFrObj reads its
    ''' properties.
    ''' </summary>
    Public oInMain As New Fennoza.AWWMSMain.WMSInMain

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Clears the base page's m_bCheckLogin flag during Init, before Page_Load runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用设计器初始化 Web 窗体的用户代码
        InitializeComponent()
        '代码由管理员维护

        Me.m_bCheckLogin = False
    End Sub

#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        oInMain.SetService(Me.G_objService)
        ' m_lKeyID comes from the base page; when the load fails, the list stays empty but the
        ' image column below is still added.
        If oInMain.LoadFromDB(Me.m_lKeyID) = True Then
            Call ShowFrObj()

            Dim strSQL As String
            ' One row per InMainID, material type, cargo, code and style: InItemQty is summed over
            ' the group, and InItemDtlQty comes from a database function given the same keys.
            strSQL = "Select distinct InMainID as  InMainID,dbo.Fun_MTMaterialType(MTMaterial.SubLevel)  as MaterialType ,WMSItCNo.MaterialNameC as InItemCargoNo,InItemCodeNo,InItemStyleNo,sum(InItemQty) as InItemQty,dbo.Fun_WMSHandleTotalInItemDtl(WMSInItem.InMainID,InItemCargoNo,InItemCodeNo,InItemStyleNo) as InItemDtlQty from WMSInItem,MTMaterial,MTMaterial As WMSItCNo "
            ' `*=` is the SQL Server outer-join form, so the MaterialNameC shown as InItemCargoNo
            ' can come back null when the second MTMaterial copy has no match.
            strSQL = strSQL & " where WMSInItem.InItemCargoNo=MTMaterial.MaterialNo And WMSInItem.InItemCargoNo *= WMSItCNo.MaterialNo and InMainID=" & oInMain.InMainID & "  "
            strSQL = strSQL & " group by InMainID,dbo.Fun_MTMaterialType(MTMaterial.SubLevel),InItemCargoNo,InItemStyleNo,InItemCodeNo,WMSItCNo.MaterialNameC   "

            Dim oMyData As New DataTable
            Dim ors As ADODB.Recordset
            Dim orw As DataRow
            Dim iCount As Integer = 0

            ' Rows are filled by position below, so this column order must match the
            ' orw(0)..orw(8) assignments; column 8 is the one the image column uses.
            oMyData.Columns.Add("ID", System.Type.GetType("System.String"))
            oMyData.Columns.Add("InMainID", System.Type.GetType("System.String"))
            oMyData.Columns.Add("MaterialType", System.Type.GetType("System.String"))
            oMyData.Columns.Add("InItemCargoNo", System.Type.GetType("System.String"))
            oMyData.Columns.Add("InItemCodeNo", System.Type.GetType("System.String"))

            oMyData.Columns.Add("InItemStyleNo", System.Type.GetType("System.String"))
            oMyData.Columns.Add("InItemQty", System.Type.GetType("System.String"))
            oMyData.Columns.Add("InItemDtlQty", System.Type.GetType("System.String"))
            oMyData.Columns.Add("SaoMiao", System.Type.GetType("System.String"))


            ors = Me.G_objService.DBConnection.Execute(strSQL)
            Do While Not ors.EOF
                iCount = iCount + 1

                orw = oMyData.NewRow()
                ' The row is added first and filled afterwards, which works because orw still
                ' refers to the row now held by the table.
                oMyData.Rows.Add(orw)
                ' A 1-based running number, for example 1, 2, 3 for three groups, which the row
                ' script uses as a suffix for per-row JavaScript variable names.
                orw(0) = iCount
                orw(1) = Me.G_objService.SB_MyTrim(ors.Fields("InMainID").Value)
                orw(2) = Me.G_objService.SB_MyTrim(ors.Fields("MaterialType").Value)
                orw(3) = Me.G_objService.SB_MyTrim(ors.Fields("InItemCargoNo").Value)
                orw(4) = Me.G_objService.SB_MyTrim(ors.Fields("InItemCodeNo").Value)
                orw(5) = Me.G_objService.SB_MyTrim(ors.Fields("InItemStyleNo").Value)
                orw(6) = Me.G_objService.SB_MyTrim(ors.Fields("InItemQty").Value)
                orw(7) = Me.G_objService.SB_MyTrim(ors.Fields("InItemDtlQty").Value)
                ' Left empty as a placeholder for the image column added after the loop.
                orw(8) = ""

                ors.MoveNext()
            Loop
            ors.Close()

            Me.Ctllistview1.SetData(oMyData)
        Else
            m_strErrorMsg = "Load Data Error!" & oInMain.ErrorMessage
            Me.Response.Write(oInMain.ErrorMessage)
        End If
        Dim strW As String
        Dim strC As String

        ' Each @COL(n)@ stands for column n of a row. MaterialType (column 2) picks the arguments:
        ' 0 gives l=5 and la=1, and 1 gives l=4 and la=0. Any other value leaves them unset. For
        ' row 3 with type 1 this declares strPara3 holding InItemID 3 and the InMainID, then sets
        ' l3=4 and la3=0. InItemID therefore carries the running row number from column 0.
        strW = "strPara@COL(0)@='<MethodPara><InItemID Value=""@COL(0)@"" " _
        & "/><InMainID Value=""@COL(1)@"" /></MethodPara>';" _
        & "if(@COL(2)@==0)" _
        & "l@COL(0)@=5;" _
        & "if(@COL(2)@==1)" _
        & "l@COL(0)@=4;" _
        & "if(@COL(2)@==0)" _
        & "la@COL(0)@=1;" _
        & "if(@COL(2)@==1)" _
        & "la@COL(0)@=0;"


        ' Uses the per-row variables declared by strW, with a fixed 1 as the second argument.
        strC = "javascript:CargoWebAgent.AndroidShowBarCode(l@COL(0)@,1,la@COL(0)@,strPara@COL(0)@)"
        ' Puts the icon in column 8, with strW as the row script, strC as the link and "_blank" as
        ' the target.
        Call Me.Ctllistview1.ImageColAdd(8, "../SysBase/Images/WareHouse/InsertBarCode.gif", strC _
                                             , "添加条形码", strW, "_blank")
        Call Me.G_objService.Sys_WriteDebug(strC, strW)

    End Sub

    Public Sub SetDataByCustomer(ByVal lInMainID As Integer)

    End Sub
    ''' <summary>
    ''' Copies the loaded header values into the form controls, so it is only called after
    ''' LoadFromDB returns True.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.txtInMainCode.Value = oInMain.InMainCode
        Me.dtInMainDate.Value = oInMain.InMainDate
        Me.mtInPersonNo.Value = oInMain.InPersonNo
        Me.txtInMainFlowNo.Value = oInMain.InMainFlowNo
        Me.mtInCustomerNo.Value = oInMain.InCustomerNo
        Me.mtCustomerContactor.Value = oInMain.CustomerContactor
        Me.txtCustomerTel.Value = oInMain.CustomerTel
        Me.txtCustomerCode.Value = oInMain.CustomerCode
        Me.txtTransportCode.Value = oInMain.TransportCode
        Me.txtInMainOrder.Value = oInMain.InMainOrder
        Me.txtInBarCode.Value = oInMain.InBarCode
    End Sub
End Class
