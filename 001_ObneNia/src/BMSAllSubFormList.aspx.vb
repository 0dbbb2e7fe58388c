' Sets up the list-view control Ctllistview1 from query-string parameters when the page loads.
' Numbers are read with SB_MyVal and applied only when positive, except IsRun, which acts only
' when negative. ParaArr and AttSQL arrive Base64-encoded over URL-encoded text and are decoded in
' that order. ParaArr is split on commas into button parameters. AttSQL has three column names
' rewritten before it reaches the control, and PrvCheck runs after all parameters are applied.
Imports System.Web
Public Class BMSAllSubFormList
    Inherits WelraVio.SysPageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A zero or negative value leaves the control's own FormIndex unchanged, and the same
        ' holds for MatchIndex and Height below.
        Dim iFormIndex As Integer = G_objService.SB_MyVal(Request.QueryString("FormIndex"))
        If iFormIndex > 0 Then
            Ctllistview1.FormIndex = iFormIndex
        End If


        Dim IsRun As Integer = G_objService.SB_MyVal(Request.QueryString("IsRun"))

        ' Only a negative IsRun turns Running off, so IsRun=0 behaves the same as a positive
        ' value.
        If IsRun < 0 Then
            Ctllistview1.Running = False

        End If


        Dim iMatchIndex As Integer = G_objService.SB_MyVal(Request.QueryString("MatchIndex"))
        If iMatchIndex > 0 Then
            Ctllistview1.MatchIdx = iMatchIndex
        End If

        Dim iFormHeight As Integer = G_objService.SB_MyVal(Request.QueryString("Height"))
        If iFormHeight > 0 Then
            Ctllistview1.FormHeight = iFormHeight
        End If


        Dim iLock As Integer = G_objService.SB_MyVal(Request.QueryString("Lock"))
        If iLock > 0 Then
            Ctllistview1.Locked = True
        End If

        Dim strParaArr As String = G_objService.SB_MyTrim(Request.QueryString("ParaArr"))
        If strParaArr.Length > 0 Then
            SetParaArr(strParaArr)
        End If


        Dim iChkBox As Integer = G_objService.SB_MyVal(Request.QueryString("ChkBox"))
        If iChkBox > 0 Then
            Ctllistview1.IsCheckBox = True
        End If

        Dim iChkBoxAll As Integer
        iChkBoxAll = G_objService.SB_MyVal(Request.QueryString("ChkAll"))
        If iChkBoxAll > 0 Then
            Ctllistview1.IsCheckAll = True
        End If


        Dim strBankCashID As String = G_objService.SB_MyTrim(Request.QueryString("BankCashID"))


        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        If strAttSQL.Length > 0 Then
            ' Decoding runs Base64 first and then URL decoding, so the steps must stay in this
            ' order.
            strAttSQL = G_objService.SB_Base64Decode(strAttSQL)
            strAttSQL = HttpUtility.UrlDecode(strAttSQL)
            ' The plain text replacements retarget filter text written against FinBankCash
            ' columns. For example, "FinBankCash.BankDate > X" becomes "SvcCheckNote.MakingDate >
            ' X".
            strAttSQL = strAttSQL.Replace("FinBankCash.BankName", "WarehouseNo.ObjectNameC")
            strAttSQL = strAttSQL.Replace("FinBankCash.BankDate", "SvcCheckNote.MakingDate")
            strAttSQL = strAttSQL.Replace("FinBankCash.SettledType", "SvcOrderFee.FeePayType")
            Ctllistview1.AttSQL = strAttSQL
        End If


        PrvCheck()

    End Sub

    Private Sub SetParaArr(strParaArr As String)
        If strParaArr.Length > 0 Then
            strParaArr = G_objService.SB_Base64Decode(strParaArr)
            strParaArr = HttpUtility.UrlDecode(strParaArr)
            Dim i As Integer
            Dim strItem As String
            ' Items are read by 1-based position and stored at i - 1, so the first item lands in
            ' BtnPara(0). An empty item leaves its slot unset and does not shift later items down.
            Dim iCount As Integer = G_objService.SB_SeperateGetCount(strParaArr, ",")
            For i = 1 To iCount
                strItem = G_objService.SB_SeperateGetItem(strParaArr, i, ",")
                If strItem.Length > 0 Then
                    Ctllistview1.BtnPara(i - 1) = strItem
                End If
            Next
        End If
    End Sub
    Private Sub PrvCheck()

    End Sub
End Class
