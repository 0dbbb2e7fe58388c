' Configures the list control Ctllisthtml1 from query-string values on every page load, after
' redirecting callers that fail the connection check. Numeric options are applied only when
' positive, so missing or zero values leave the control's own defaults. ParaArr and AttSQL arrive
' Base64-encoded and are decoded before use. SetParaArr spreads the decoded ParaArr into the
' control's button parameters.
Imports SelriLio.CustomControls
Imports SelriLio.SysPageBase
Imports AWSysClass.BaseClass
Imports System.Web.UI.WebControls
Partial Class HandleAllSubList
    Inherits SelriLio.SysPageBase
    ''' <summary>
    ''' Recomputed on every load from the absolute request URL.
    ''' </summary>
    Public strURLBase As String = ""
    Private Sub HandleAllSubList_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = True
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The redirect target page name comes from system parameter 200.
        If m_bCheckLogin And G_objService.Web_CheckConnect(Me) = False Then Response.Redirect("../SysForm/" & G_objService.LG_GetParaStr(200))
        strURLBase = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)
        Dim lFormIdx As Integer
        Dim lMatchIdx As Integer
        Dim lHeight As Integer
        Dim lHeightRow As Integer
        Dim lCheckBox As Integer

        Dim lRowNo As Integer
        Dim strParaArr As String
        Dim strAttSQL As String
        lFormIdx = G_objService.SB_MyVal(Request.QueryString("FormIndex"))
        If lFormIdx > 0 Then
            Ctllisthtml1.FormIndex = lFormIdx
        End If

        lMatchIdx = G_objService.SB_MyVal(Request.QueryString("MatchIndex"))
        If lMatchIdx > 0 Then
            Ctllisthtml1.MatchIdx = lMatchIdx
        End If

        lHeight = G_objService.SB_MyVal(Request.QueryString("Height"))
        If lHeight > 0 Then
            Ctllisthtml1.Height = lHeight
        End If

        lHeightRow = G_objService.SB_MyVal(Request.QueryString("RowHeight"))
        If lHeightRow > 0 Then
            Ctllisthtml1.HeightRow = lHeightRow
        End If

        lCheckBox = G_objService.SB_MyVal(Request.QueryString("CheckBox"))
        ' Any positive value turns the option on; the number itself is not kept.
        If lCheckBox > 0 Then
            Ctllisthtml1.IsCheckBox = True
        End If

        lRowNo = G_objService.SB_MyVal(Request.QueryString("RowNo"))
        If lRowNo > 0 Then
            Ctllisthtml1.ShowRowNumber = True
        End If

        strParaArr = G_objService.SB_MyTrim(Request.QueryString("ParaArr"))
        G_objService.Sys_WriteDebug("strParaArr", strParaArr)
        If strParaArr.Length > 0 Then
            SetParaArr(strParaArr)
        End If

        strAttSQL = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        If strAttSQL.Length > 0 Then
            ' AttSQL is decoded and passed to the control unchanged.
            strAttSQL = G_objService.SB_Base64Decode(strAttSQL)
            Ctllisthtml1.AttSQL = strAttSQL
        End If
    End Sub
    Private Sub SetParaArr(strParaArr As String)
        Dim i As Integer
        Dim iCnt As Integer
        Dim strPara As String
        If strParaArr.Length > 0 Then

            strParaArr = G_objService.SB_Base64Decode(strParaArr)
            ' Item i, counted from 1, goes to BtnPara(i - 1). For example, the decoded text "a,,c"
            ' sets BtnPara(0) to "a" and BtnPara(2) to "c", and the empty second item leaves
            ' BtnPara(1) as it was.
            iCnt = G_objService.SB_SeperateGetCount(strParaArr, ",")
            For i = 1 To iCnt
                strPara = G_objService.SB_SeperateGetItem(strParaArr, i, ",")
                If strPara.Length > 0 Then
                    Ctllisthtml1.BtnPara(i - 1) = strPara
                End If
            Next
        End If
    End Sub
End Class
