''' <summary>
''' Loads a master or house bill by MainKey, like the plain jump page, and redirects to the matching
''' edit page with NewSQ=1 always appended and LoType ignored. The two branches map different pairs.
''' For master bills, AirSeaType 3 with ImExType 3 to 5 also goes to the custom page. House bills
''' only route the four 0/1 combinations. A failed load records the error and routing continues. An
''' unmatched Type or pair leaves the page in place.
''' </summary>
Public Class FMSJumpSQ
    Inherits WelraVio.SysPageBase
    Public oOBL As New DorneZo.SvcCBWholeBill
    Public oHBL As New DorneZo.SvcCBPartBill
    Public lMainKey, lType As Integer
    Public ltypes As Integer = 0
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        lType = G_objService.SB_MyVal(Request("Type"))
        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        Dim lAETYPE, lIMTYPE As Integer
        Dim strargs As String = ""
        ' For example, MainKey=42 gives ?MainKey=42&NewSQ=1 for every target.
        strargs = "?MainKey=" & lMainKey & "&NewSQ=1"
        Select Case lType
            Case 0 '主订单 
                oOBL.SetService(G_objService)
                ' Failure only sets the error message; the type fields are still read below.
                If oOBL.LoadFromDB(lMainKey) = False Then
                    m_strErrorMsg = oOBL.ErrorMessage
                End If
                lAETYPE = oOBL.Obj_OrderBill.AirSeaType
                lIMTYPE = oOBL.Obj_OrderBill.ImExType
                If lAETYPE = 0 And lIMTYPE = 0 Then
                    Response.Redirect("FMSMBLSERec.aspx" & strargs)
                ElseIf lAETYPE = 0 And lIMTYPE = 1 Then
                    Response.Redirect("FMSMBLSIRec.aspx" & strargs)
                ElseIf lAETYPE = 1 And lIMTYPE = 0 Then
                    Response.Redirect("FMSMBLAERec.aspx" & strargs)
                ElseIf lAETYPE = 1 And lIMTYPE = 1 Then
                    Response.Redirect("FMSMBLAIRec.aspx" & strargs)
                ElseIf lAETYPE = 3 And lIMTYPE = 3 Then
                    Response.Redirect("FMScustomHBL.aspx" & strargs & "&type=0")
                ElseIf lAETYPE = 3 And lIMTYPE = 4 Then
                    Response.Redirect("FMScustomHBL.aspx" & strargs & "&type=2")
                ElseIf lAETYPE = 3 And lIMTYPE = 5 Then
                    Response.Redirect("FMScustomHBL.aspx" & strargs & "&type=-1")
                End If
            Case 1 '分单 
                oHBL.SetService(G_objService)
                If oHBL.LoadFromDB(lMainKey) = False Then
                    m_strErrorMsg = oHBL.ErrorMessage
                End If
                lAETYPE = oHBL.Obj_HBill.AirSeaType
                lIMTYPE = oHBL.Obj_HBill.ImExType
                ' Only the four 0/1 combinations redirect here. The custom-page pairs that the
                ' other jump page routes give no redirect.
                If lAETYPE = 0 And lIMTYPE = 0 Then
                    Response.Redirect("FMSHBLSERec.aspx" & strargs)
                ElseIf lAETYPE = 0 And lIMTYPE = 1 Then
                    Response.Redirect("FMSHBLSIRec.aspx" & strargs)
                ElseIf lAETYPE = 1 And lIMTYPE = 0 Then
                    Response.Redirect("FMSHBLAERec.aspx" & strargs)
                ElseIf lAETYPE = 1 And lIMTYPE = 1 Then
                    Response.Redirect("FMSHBLAIRec.aspx" & strargs)
                End If
        End Select
    End Sub

End Class
