' Records a driver's service rating for one order process record. The three radio selections
' (attitude, quality, score) and a note are written into that SvcOrderProcess row. Init wires the
' image button to the save handler. Load reads the bill, process and driver IDs from the request
' on every request. Because Load runs before postback events, the handler can use lOrderProcessID
' to pick the row.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpContext
Imports CalvoBex
Imports CalvoBex.Exception
Imports CalvoBex.PublicVariable
Imports CalvoBex.PublicFun
Imports AWSvcMain
Imports WelraVio.PageBase
Public Class ScanAttitudeRec
    Inherits WelraVio.SysPageBase

    Public oOBL As SvcCBWholeBill = New SvcCBWholeBill
    Private oPrc As SvcOrderProcess = New SvcOrderProcess
    Public strOrderBillCode As String
    Public lOrderProcessID As Integer
    Public lOrderBillID As Integer
    Public strUID As String = ""
    Public bSaveOK As Boolean = False
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objRequest As System.Web.HttpRequest = Request
        ' These are read on every request, postbacks included. Without that, lOrderProcessID would
        ' be zero when the click handler runs.
        lOrderBillID = CInt(G_objService.SB_MyVal(objRequest("OrderBillID")))
        lOrderProcessID = CInt(G_objService.SB_MyVal(objRequest("OrderProcessID")))
        strUID = G_objService.SB_MyTrim(objRequest("UID"))
        If Not IsPostBack Then
            Return
        End If
    End Sub
    '带入初始化
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
        ' The handler is attached in Init so it exists before ASP.NET raises the postback click
        ' event.
        AddHandler ImageButton1.Click, AddressOf ImageButton1_ServerClick
    End Sub


    '评价(服务态度,服务质量,评分,说明)写入作业记录
    Private Sub ImageButton1_ServerClick(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim oCmd As New ADODB.Command
        oCmd.ActiveConnection = G_objService.DBConnection
        ' ADODB binds the ? markers by position. The parameters below must be appended in exactly
        ' this order: attitude, quality, score, note, then the ID.
        oCmd.CommandText = "Update SvcOrderProcess Set SvcAttitudeFlag=?,SvcQualityFlag=?,SvcScoreFlag=?,PrcNote=? Where OrderProcessID=?"
        oCmd.Parameters.Append(oCmd.CreateParameter("SvcAttitudeFlag", ADODB.DataTypeEnum.adInteger, , , CInt(G_objService.SB_MyVal(RdbSvcAttitudeFlag.SelectedValue))))
        oCmd.Parameters.Append(oCmd.CreateParameter("SvcQualityFlag", ADODB.DataTypeEnum.adInteger, , , CInt(G_objService.SB_MyVal(RdbSvcQualityFlag.SelectedValue))))
        oCmd.Parameters.Append(oCmd.CreateParameter("SvcScoreFlag", ADODB.DataTypeEnum.adInteger, , , CInt(G_objService.SB_MyVal(RdbSvcScoreFlag.SelectedValue))))
        ' The note is bound as a Unicode string with a declared size of 4000 characters.
        oCmd.Parameters.Append(oCmd.CreateParameter("PrcNote", ADODB.DataTypeEnum.adVarWChar, , 4000, txtPrcNote.Value))
        oCmd.Parameters.Append(oCmd.CreateParameter("OrderProcessID", ADODB.DataTypeEnum.adInteger, , , lOrderProcessID))
        oCmd.Execute()
    End Sub
End Class
