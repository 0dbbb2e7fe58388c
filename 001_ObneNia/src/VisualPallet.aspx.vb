' Shows one pallet and what it holds, using the PalletID and FatherNo given in the request. The
' pallet row fills the public string fields, which the markup reads, and the remaining stock is
' worked out from it. A six-table join then lists the pallet's detail lines. That query runs
' twice: once through ADODB only to count rows into xuhao, and once through OleDb to bind
' DataList1. Init clears m_bCheckLogin before Load runs.
Imports System.Data.OleDb
Public Class VisualPallet
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Number of detail rows for the pallet, counted in Page_Load by walking the join result.
    ''' </summary>
    Public xuhao As Integer = 0
    Public strLoctionNo As String = ""
    Public strPalletBarCode As String = ""
    Public strPalletCode As String = ""
    Public strUseCount As String = ""
    Public strPalletPkgQty As String = ""
    Public strPalletPcsQty As String = ""
    Public strOutPcsQty As String = ""
    Public strOutPkgQty As String = ""
    Public strStockPcsQty As String = ""
    Public strStockPkgQty As String = ""
    Public strFatherNo As String = ""

    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        '请勿使用代码编辑器进行修改。
        InitializeComponent()
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        strFatherNo = G_objService.SB_MyTrim(Request("FatherNo"))
        ' If the trimmed PalletID is not numeric, CInt throws and the page stops before any query
        ' runs.
        Dim lPalletID As Integer = CInt(G_objService.SB_MyTrim(Request("PalletID")))
        Dim sSQL As String = "select * from WMSPallet where PalletID=" & lPalletID
        Dim rsA As ADODB.Recordset = G_objService.DB_ExecSelectSQL(sSQL, False)
        ' If no pallet matches, every string field keeps its empty default, but the detail query
        ' below still runs.
        If Not rsA.EOF() Then
            strLoctionNo = G_objService.SB_MyTrim(rsA.Fields("LocationNo").Value)
            strPalletBarCode = G_objService.SB_MyTrim(rsA.Fields("PalletBarCode").Value)
            strPalletCode = G_objService.SB_MyTrim(rsA.Fields("PalletCode").Value)
            strUseCount = G_objService.SB_MyTrim(rsA.Fields("UseCount").Value)
            strPalletPkgQty = G_objService.SB_MyTrim(rsA.Fields("PalletPkgQty").Value)
            strPalletPcsQty = G_objService.SB_MyTrim(rsA.Fields("PalletPcsQty").Value)
            strOutPcsQty = G_objService.SB_MyTrim(rsA.Fields("OutPcsQty").Value)
            strOutPkgQty = G_objService.SB_MyTrim(rsA.Fields("OutPkgQty").Value)
            ' Remaining stock is the pallet quantity minus the quantity already out; for example,
            ' PalletPcsQty 120 and OutPcsQty 45 give "75".
            strStockPcsQty = G_objService.SB_MyTrim(rsA.Fields("PalletPcsQty").Value - rsA.Fields("OutPcsQty").Value)
            strStockPkgQty = G_objService.SB_MyTrim(rsA.Fields("PalletPkgQty").Value - rsA.Fields("OutPkgQty").Value)
        End If
        Dim sTable As String = ""
        ' Links each pallet detail to its inbound item, the inbound header, the customer object
        ' and the material, and keeps only this pallet. Each row gives customer name, material
        ' name, inbound date, counts and out quantities.
        sTable = "Select MTObject.ObjectNameC,MTMaterial.MaterialNameC,WMSInMain.InMainDate,WMSPalletDtl.PalletInCount,WMSPalletDtl.PackageQty,WMSPalletDtl.OutPcsQty,"
        sTable = sTable & "WMSPalletDtl.OutPkgQty from WMSPallet,WMSPalletDtl,WMSInItem,WMSInMain,MTMaterial,MTObject where WMSInItem.InItemID=WMSPalletDtl.InItemID "
        sTable = sTable & "and WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.InCustomerNo=MTObject.ObjectNo "
        sTable = sTable & "And WMSInItem.InItemCargoNo = MTMaterial.MaterialNo And WMSPallet.PalletID=" & lPalletID
        Dim rsS As ADODB.Recordset = G_objService.DB_ExecSelectSQL(sTable, False)
        ' This pass only counts rows for xuhao; the rows shown on the page come from the second
        ' query below.
        While Not rsS.EOF()
            xuhao += 1
            rsS.MoveNext()
        End While
        Dim dtPallet As DataTable = New DataTable()

        Dim connection As OleDbConnection = New OleDbConnection(G_objService.Sys_ConnString(0))

        ' An error from Open is discarded here. Fill opens a closed connection by itself, so a
        ' lasting connection problem surfaces there instead.
        Try
            connection.Open()
        Catch ex As Exception

        End Try

        Dim sqlComm As OleDbCommand = New OleDbCommand
        sqlComm.Connection = connection
        sqlComm.CommandType = CommandType.Text
        sqlComm.CommandText = sTable
        Dim da As OleDbDataAdapter = New OleDbDataAdapter
        da.SelectCommand = sqlComm

        Dim ds As DataSet = New DataSet
        Try
            ' The table is named "PicPath". Because DataList1 gets the whole DataSet with no
            ' member set, it binds to this first table.
            da.Fill(ds, "PicPath")
        Finally
            ' Closes the connection even when Fill throws, so it is not left open.
            connection.Close()
        End Try

        DataList1.DataSource = ds
        DataList1.DataBind()
    End Sub

End Class
