''' <summary>
''' Reads the page's query string during Load and copies each recognised setting onto Ctllistview1.
''' A numeric setting is applied only when positive, and a text setting only when non-empty, so
''' absent parameters leave the control's current values in place. ParaArr and AttSQL are
''' Base64-decoded and then URL-decoded before use. SetParaArr then splits ParaArr on commas into
''' BtnPara slots, and Load ends by calling PrvCheck.
''' </summary>
Public Class SysAllSubFormList
    Inherits WelraVio.SysPageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim nType As Integer
        Dim nFormSerial As Integer
        Dim nMatchIdx As Integer
        Dim nHeigth As Integer
        Dim nLock As Integer
        Dim strParaArr As String
        Dim nChkBox As Integer
        Dim nChkAll As Integer
        Dim strAttSQL As String

        nType = G_objService.SB_MyVal(Request.QueryString("FormIndex"))
        If nType > 0 Then
            Ctllistview1.FormIndex = nType
        End If
        nFormSerial = G_objService.SB_MyVal(Request.QueryString("IsRun"))
        ' Only a negative IsRun turns Running off; zero leaves Running as it is.
        If nFormSerial < 0 Then
            Ctllistview1.Running = False
        End If
        nMatchIdx = G_objService.SB_MyVal(Request.QueryString("MatchIndex"))
        If nMatchIdx > 0 Then
            Ctllistview1.MatchIdx = nMatchIdx
        End If
        nHeigth = G_objService.SB_MyVal(Request.QueryString("Height"))
        If nHeigth > 0 Then
            Ctllistview1.FormHeight = nHeigth
        End If
        nLock = G_objService.SB_MyVal(Request.QueryString("Lock"))
        If nLock > 0 Then
            Ctllistview1.Locked = True
        End If
        strParaArr = G_objService.SB_MyTrim(Request.QueryString("ParaArr"))
        If strParaArr.Length > 0 Then
            SetParaArr(strParaArr)
        End If
        nChkBox = G_objService.SB_MyVal(Request.QueryString("ChkBox"))
        If nChkBox > 0 Then
            Ctllistview1.IsCheckBox = True
        End If
        nChkAll = G_objService.SB_MyVal(Request.QueryString("ChkAll"))
        If nChkAll > 0 Then
            Ctllistview1.IsCheckAll = True
        End If
        strAttSQL = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        If strAttSQL.Length > 0 Then
            ' Base64 decoding must come first and URL decoding second, undoing the two encodings
            ' in reverse order.
            strAttSQL = G_objService.SB_Base64Decode(strAttSQL)
            strAttSQL = System.Web.HttpUtility.UrlDecode(strAttSQL)

            Ctllistview1.AttSQL = strAttSQL
        End If

        PrvCheck()

    End Sub

    Private Sub SetParaArr(ByVal strParaArr As String)

        Dim i, iCount As Integer
        Dim strPara As String


        If strParaArr.Length > 0 Then
            strParaArr = G_objService.SB_Base64Decode(strParaArr)
            strParaArr = System.Web.HttpUtility.UrlDecode(strParaArr)

            iCount = G_objService.SB_SeperateGetCount(strParaArr, ",")
            ' The loop numbers items from 1 but BtnPara is zero-based, and an empty item is
            ' skipped so its slot keeps its old value; e.g. items a, empty, c set only BtnPara(0)
            ' and BtnPara(2).
            For i = 1 To iCount
                strPara = G_objService.SB_SeperateGetItem(strParaArr, i, ",")
                If strPara.Length > 0 Then
                    Ctllistview1.BtnPara(i - 1) = strPara
                End If
            Next
        End If
    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
