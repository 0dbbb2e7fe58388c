''' <summary>
''' Reads Type, MainKey and LoType from the request, loads a master bill (Type 0) or house bill
''' (Type 1) by MainKey, and redirects to the edit page chosen by the bill's AirSeaType and ImExType
''' pair. MainKey is always passed on in the query string. LoType=1 is passed on too when it was
''' given. A failed load only records the error message, and routing still reads the bill object.
''' Any other Type, or an unmapped pair, gives no redirect and the page renders itself.
''' </summary>
Public Class FMSJump
    Inherits WelraVio.SysPageBase
    Public oOBL As New DorneZo.SvcCBWholeBill
    Public oHBL As New DorneZo.SvcCBPartBill
    Public lMainKey, lType As Integer
    Public ltypes As Integer = 0
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        lType = G_objService.SB_MyVal(Request("Type"))
        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        ltypes = G_objService.SB_MyVal(Request("LoType"))
        Dim lAETYPE, lIMTYPE As Integer
        Dim strargs As String = ""
        ' Only LoType=1 is forwarded; any other value is dropped. For example, MainKey=42 with
        ' LoType=1 gives ?MainKey=42&LoType=1.
        If ltypes = 1 Then    '货物条例开单
            strargs = "?MainKey=" & lMainKey & "&LoType=1"
        Else
           strargs = "?MainKey=" & lMainKey
        End If
        Select Case lType
            Case 0 '主订单 
                oOBL.SetService(G_objService)
                ' On a failed load only the message is kept; the type fields below are still read
                ' from the bill object.
                If oOBL.LoadFromDB(lMainKey) = False Then
                    m_strErrorMsg = oOBL.ErrorMessage
                End If
                lAETYPE = oOBL.Obj_OrderBill.AirSeaType
                lIMTYPE = oOBL.Obj_OrderBill.ImExType
                ' Each of the four 0/1 combinations has its own page; a pair outside them causes
                ' no redirect.
                If lAETYPE = 0 And lIMTYPE = 0 Then
                    Response.Redirect("FMSMBLSERec.aspx" & strargs)
                ElseIf lAETYPE = 0 And lIMTYPE = 1 Then
                    Response.Redirect("FMSMBLSIRec.aspx" & strargs)
                ElseIf lAETYPE = 1 And lIMTYPE = 0 Then
                    Response.Redirect("FMSMBLAERec.aspx" & strargs)
                ElseIf lAETYPE = 1 And lIMTYPE = 1 Then
                    Response.Redirect("FMSMBLAIRec.aspx" & strargs)
                End If
            Case 1 '分单 
                oHBL.SetService(G_objService)
                If oHBL.LoadFromDB(lMainKey) = False Then
                    m_strErrorMsg = oHBL.ErrorMessage
                End If
                lAETYPE = oHBL.Obj_HBill.AirSeaType
                lIMTYPE = oHBL.Obj_HBill.ImExType
                If lAETYPE = 0 And lIMTYPE = 0 Then
                    Response.Redirect("FMSHBLSERec.aspx" & strargs)
                ElseIf lAETYPE = 0 And lIMTYPE = 1 Then
                    Response.Redirect("FMSHBLSIRec.aspx" & strargs)
                ElseIf lAETYPE = 1 And lIMTYPE = 0 Then
                    Response.Redirect("FMSHBLAERec.aspx" & strargs)
                ElseIf lAETYPE = 1 And lIMTYPE = 1 Then
                    Response.Redirect("FMSHBLAIRec.aspx" & strargs)
                ElseIf lAETYPE = 3 And lIMTYPE = 3 Then
                    Response.Redirect("FMScustomHBL.aspx" & strargs & "&type=0")
                ElseIf lAETYPE = 3 And lIMTYPE = 4 Then
                    Response.Redirect("FMScustomHBL.aspx" & strargs & "&type=2")
                ElseIf lAETYPE = 3 And lIMTYPE = 5 Then
                    Response.Redirect("FMScustomHBL.aspx" & strargs & "&type=-1")
                ElseIf lAETYPE = -1 And lIMTYPE = -1 Then
                    Response.Redirect("FMScustomHBL.aspx" & strargs & "&type=3")
                End If
        End Select
    End Sub

End Class
