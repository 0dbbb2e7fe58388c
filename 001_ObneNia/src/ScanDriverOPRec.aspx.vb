' Lets a driver record the arrival, start and completion of one order process through a scanned
' page, opened with OrderBillID, OrderProcessID and UID in the request. Page_Load loads both
' records on every request and fills the form only on the first one. Each image button then copies
' its stage's fields from the form into the loaded process record and saves it, leaving the result
' in bSaveOK.
Imports CalvoBex
Imports WelraVio
Imports System.Web.Script.Serialization
Imports AWSvcMain
Imports SelveLio

Partial Class ScanDriverOPRec
    Inherits SysPageBase

    Public oOBL As New SvcCBWholeBill
    Dim oPrc As New SvcOrderProcess

    Public strOrderBillCode As String
    Public lOrderProcessID As Integer
    Public lOrderBillID As Integer

    Public strUID As String = ""

    ''' <summary>
    ''' False on every new request; only a button handler sets it, to the result of SaveToDB.
    ''' </summary>
    Public bSaveOK As Boolean = False

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        lOrderProcessID = G_objService.SB_MyVal(Request("OrderProcessID"))
        strUID = G_objService.SB_MyTrim(Request("UID"))
        oOBL.SetService(G_objService)
        oPrc.SetService(G_objService)
        ' If the bill fails to load, strOrderBillCode stays Nothing and the code box is filled
        ' with that.
        If oOBL.LoadFromDB(lOrderBillID) Then strOrderBillCode = oOBL.Obj_OrderBill.OrderBillCode
        ' VB's And does not short-circuit, so the process record is loaded on postbacks as well.
        ' The click handlers, which run after Page_Load, need that loaded record to update and
        ' save.
        If oPrc.LoadFromDB(lOrderProcessID) And Not IsPostBack Then
            txtOrderBillCode.Value = strOrderBillCode
            ctBillStatus.Value = oPrc.BillStatus
            txtWorkCode.Value = oPrc.WorkCode
            txtPrcContact.Value = oPrc.PrcContact
            txtPrcTel.Value = oPrc.PrcTel
            txtPrcAddr.Value = oPrc.PrcAddr
            txtScheduleNote.Value = oPrc.ScheduleNote
            dtArriveDate.Value = oPrc.ArriveDate
            txtSubWorkCode.Value = oPrc.SubWorkCode
            txtArriveNote.Value = oPrc.ArriveNote
            dtBeginDate.Value = oPrc.BeginDate
            txtProcessNote.Value = oPrc.ProcessNote
            dtOverDate.Value = oPrc.OverDate
            txtOverNote.Value = oPrc.OverNote
        End If
    End Sub

    '到达
    Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        oPrc.ArriveDate = dtArriveDate.Value
        oPrc.SubWorkCode = txtSubWorkCode.Value
        oPrc.ArriveNote = txtArriveNote.Value
        bSaveOK = oPrc.SaveToDB()
    End Sub

    '开始作业
    Private Sub ImageButton2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        oPrc.BeginDate = dtBeginDate.Value
        ' The UID from the request is stored as the person who began the work.
        oPrc.BeginPersonNo = strUID
        oPrc.ProcessNote = txtProcessNote.Value
        bSaveOK = oPrc.SaveToDB()
    End Sub

    '完成
    Private Sub ImageButton3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton3.Click
        oPrc.OverDate = dtOverDate.Value
        oPrc.OverPersonNo = strUID
        oPrc.OverNote = txtOverNote.Value
        ' Only the completion handler sets this flag, to 1.
        oPrc.OverFlag = 1
        bSaveOK = oPrc.SaveToDB()
    End Sub

End Class
