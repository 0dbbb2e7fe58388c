' Lets a user record completion of operation steps 11 to 14 for one order bill. Each load reads
' OrderBillID and UID from the request and loads the whole bill, which supplies the bill code and
' the operate record ID. Only the first load fills the form from that operate record. Each image
' button passes its step number, date and note to OverOp, which leaves the result in bSaveOK.
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic.CallType
Imports Newtonsoft.Json
Imports CalvoBex.Utility.DebugFileAsString
Imports System.Web.UI

Partial Public Class ScanOrderOperateRec
    Inherits WelraVio.SysPageBase

    Public oOBL As New AWSvcMain.SvcCBWholeBill
    Private oPrc As New AWSvcMain.SvcOrderProcess
    Private oOper As New AWSvcMain.SvcOrderOperate
    Public strOrderBillCode As String
    ''' <summary>
    ''' Stays -1 when the bill fails to load, and then that value is what the operate lookup and
    ''' OverOp receive.
    ''' </summary>
    Public lOrderOperateID As Integer = -1
    Public lOrderBillID As Integer
    Public strUID As String = ""
    ''' <summary>
    ''' Set only by OverOp, so it is False on any request where no step button was clicked.
    ''' </summary>
    Public bSaveOK As Boolean = False

    Public Sub New()
        ' Attached here rather than with a Handles clause, so Page_Load runs once per request.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        strUID = G_objService.SB_MyTrim(Request("UID"))
        oOBL.SetService(G_objService)
        oOper.SetService(G_objService)
        If oOBL.LoadFromDB(lOrderBillID) Then
            strOrderBillCode = oOBL.Obj_OrderBill.OrderBillCode
            lOrderOperateID = oOBL.Obj_OrderBill.OrderOperateID
        End If
        ' Filling only on first load keeps posted-back user edits intact for the click handlers to
        ' read.
        If Not IsPostBack AndAlso oOper.LoadFromDB(lOrderOperateID) Then
            txtOrderBillCode.Value = strOrderBillCode
            mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
            dtOp11Date.Value = oOper.OpDate(11) : txtOp11Note.Value = oOper.OpNote(11)
            dtOp12Date.Value = oOper.OpDate(12) : txtOp12Note.Value = oOper.OpNote(12)
            dtOp13Date.Value = oOper.OpDate(13) : txtOp13Note.Value = oOper.OpNote(13)
            dtOp14Date.Value = oOper.OpDate(14) : txtOp14Note.Value = oOper.OpNote(14)
        End If
    End Sub

    '第11~14步作业完成
    Private Sub OverOp(ByVal lIndex As Integer, ByVal dtOp As Date, ByVal strNote As String)
        ' The date is sent as text like "yyyy-MM-dd HH:mm:ss", 24-hour, with UID taken from the
        ' request.
        bSaveOK = oOper.OverOperate(lOrderOperateID, lIndex, strNote, 1, strUID, dtOp.ToString("yyyy-MM-dd HH:mm:ss"))
    End Sub
    Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        OverOp(11, dtOp11Date.Value, txtOp11Note.Value)
    End Sub
    Private Sub ImageButton2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        OverOp(12, dtOp12Date.Value, txtOp12Note.Value)
    End Sub
    Private Sub ImageButton3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton3.Click
        OverOp(13, dtOp13Date.Value, txtOp13Note.Value)
    End Sub
    Private Sub ImageButton4_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton4.Click
        OverOp(14, dtOp14Date.Value, txtOp14Note.Value)
    End Sub

End Class
