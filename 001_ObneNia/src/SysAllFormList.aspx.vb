' Shows a form list page whose buttons receive parameters from a Base64-encoded ParaArr query
' value. It then applies the base page's form permission check to the list and query controls.
Imports CalvoBex
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class SysAllFormList
    Inherits WelraVio.SysPageBase
    Public m_bTitle As Boolean = True
    Public lMyTrkCarBillID As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '取单证参数Para0~Para?，参数在页面传入，如ReceiveCargoBillID=12342&PutawayID=12432
        Dim strPara As String
        strPara = G_objService.SB_MyTrim(Request.QueryString("ParaArr"))
        If strPara.Length > 0 Then
            SetParaArr(strPara)
        End If

        If Not G_objService Is Nothing Then
            '检查表单操作权限
            PrvCheck()
        End If

    End Sub
    Private Sub SetParaArr(strParaArr As String)
        Dim strOnePara As String
        If strParaArr.Length > 0 Then
            ' Here the value is only Base64-decoded, with no URL decoding. Items map 1-based to
            ' BtnPara(i - 1), and empty items are skipped.
            strParaArr = G_objService.SB_Base64Decode(strParaArr)
            For i As Integer = 1 To G_objService.SB_SeperateGetCount(strParaArr, ",")
                strOnePara = G_objService.SB_SeperateGetItem(strParaArr, i, ",")
                If strOnePara.Length > 0 Then
                    Ctllistview1.BtnPara(i - 1) = strOnePara
                End If
            Next
            ' lMyTrkCarBillID takes the first item even when it is empty.
            lMyTrkCarBillID = G_objService.SB_SeperateGetItem(strParaArr, 1, ",")
        End If
    End Sub

    Private Sub PrvCheck()
        Me.PageChkPrvForm(Ctllistview1.FormIndex, Me.CtlQuery1, Me.Ctllistview1)
    End Sub
End Class
