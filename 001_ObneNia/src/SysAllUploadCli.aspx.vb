''' <summary>
''' Builds a query string in the public field strPara from request values during Load. Each ID
''' parameter is kept only when SB_MyVal gives a positive number, and it is written as that number.
''' MTKeyNo and PicDocumentNo are kept when non-empty after SB_MyTrim and written as trimmed text.
''' Pairs are appended in a fixed order, each with a leading &amp;, and the first &amp; is finally
''' swapped for ?.
''' </summary>
Public Class SysAllUploadCli
    Inherits WelraVio.SysPageBase
    Public strPara As String = ""

    ''' <summary>
    ''' Clears m_bCheckLogin during Init, before the Load handler runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub
    Private Sub SysAllUploadCli_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Values come from Request, so a form field or cookie of the same name is picked up as
        ' well as a query-string value.
        Dim nMTKey As Integer = G_objService.SB_MyVal(Request("ParaMstKey"))
        If nMTKey > 0 Then
            ' A value that SB_MyVal turns into zero or less is left out entirely rather than
            ' passed on.
            strPara = strPara & "&ParaMstKey=" & nMTKey
        End If
        If G_objService.SB_MyVal(Request("ParaSubKey")) > 0 Then
            strPara = strPara & "&ParaSubKey=" & G_objService.SB_MyVal(Request("ParaSubKey"))
        End If
        If G_objService.SB_MyVal(Request("ExpressID")) > 0 Then
            strPara = strPara & "&ExpressID=" & G_objService.SB_MyVal(Request("ExpressID"))
        End If
        If G_objService.SB_MyVal(Request("ConBillID")) > 0 Then
            strPara = strPara & "&ConBillID=" & G_objService.SB_MyVal(Request("ConBillID"))
        End If
        If G_objService.SB_MyVal(Request("HBillID")) > 0 Then
            strPara = strPara & "&HBillID=" & G_objService.SB_MyVal(Request("HBillID"))
        End If
        If G_objService.SB_MyVal(Request("OrderBillID")) > 0 Then
            strPara = strPara & "&OrderBillID=" & G_objService.SB_MyVal(Request("OrderBillID"))
        End If
        If G_objService.SB_MyVal(Request("CarBillID")) > 0 Then
            strPara = strPara & "&CarBillID=" & G_objService.SB_MyVal(Request("CarBillID"))
        End If
        If G_objService.SB_MyVal(Request("ProcessID")) > 0 Then
            strPara = strPara & "&ProcessID=" & G_objService.SB_MyVal(Request("ProcessID"))
        End If
        If G_objService.SB_MyVal(Request("TruckBillID")) > 0 Then
            strPara = strPara & "&TruckBillID=" & G_objService.SB_MyVal(Request("TruckBillID"))
        End If
        If G_objService.SB_MyVal(Request("InMainID")) > 0 Then
            strPara = strPara & "&InMainID=" & G_objService.SB_MyVal(Request("InMainID"))
        End If
        If G_objService.SB_MyVal(Request("InPreMainID")) > 0 Then
            strPara = strPara & "&InPreMainID=" & G_objService.SB_MyVal(Request("InPreMainID"))
        End If
        If G_objService.SB_MyVal(Request("OutMainID")) > 0 Then
            strPara = strPara & "&OutMainID=" & G_objService.SB_MyVal(Request("OutMainID"))
        End If
        If G_objService.SB_MyVal(Request("OutPreMainID")) > 0 Then
            strPara = strPara & "&OutPreMainID=" & G_objService.SB_MyVal(Request("OutPreMainID"))
        End If
        If G_objService.SB_MyTrim(Request("MTKeyNo")).Length > 0 Then
            ' MTKeyNo is kept as text rather than a number, so non-numeric key values pass
            ' through.
            strPara = strPara & "&MTKeyNo=" & G_objService.SB_MyTrim(Request("MTKeyNo"))
        End If
        If G_objService.SB_MyTrim(Request("PicDocumentNo")).Length > 0 Then
            strPara = strPara & "&PicDocumentNo=" & G_objService.SB_MyTrim(Request("PicDocumentNo"))
        End If
        If G_objService.SB_MyVal(Request("PicShowType")) > 0 Then
            strPara = strPara & "&PicShowType=" & G_objService.SB_MyVal(Request("PicShowType"))
        End If
        If G_objService.SB_MyVal(Request("FromType")) > 0 Then
            strPara = strPara & "&FromType=" & G_objService.SB_MyVal(Request("FromType"))
        End If
        If G_objService.SB_MyVal(Request("InnerType")) > 0 Then
            strPara = strPara & "&InnerType=" & G_objService.SB_MyVal(Request("InnerType"))
        End If
        If G_objService.SB_MyVal(Request("OutID1")) > 0 Then
            strPara = strPara & "&OutID1=" & G_objService.SB_MyVal(Request("OutID1"))
        End If
        If G_objService.SB_MyVal(Request("OutID2")) > 0 Then
            strPara = strPara & "&OutID2=" & G_objService.SB_MyVal(Request("OutID2"))
        End If
        If G_objService.SB_MyVal(Request("OutID3")) > 0 Then
            strPara = strPara & "&OutID3=" & G_objService.SB_MyVal(Request("OutID3"))
        End If
        If G_objService.SB_MyVal(Request("OutID4")) > 0 Then
            strPara = strPara & "&OutID4=" & G_objService.SB_MyVal(Request("OutID4"))
        End If
        If G_objService.SB_MyVal(Request("OutID5")) > 0 Then
            strPara = strPara & "&OutID5=" & G_objService.SB_MyVal(Request("OutID5"))
        End If
        If G_objService.SB_MyVal(Request("PicType")) > 0 Then
            strPara = strPara & "&PicType=" & G_objService.SB_MyVal(Request("PicType"))
        End If
        ' strKey is read as a number, so only a positive numeric strKey is forwarded.
        If G_objService.SB_MyVal(Request("strKey")) > 0 Then
            strPara = strPara & "&strKey=" & G_objService.SB_MyVal(Request("strKey"))
        End If
        ' Right drops the leading & of the first pair before ? is added, e.g.
        ' "&ParaMstKey=5&ExpressID=7" becomes "?ParaMstKey=5&ExpressID=7"; with no parameters
        ' strPara stays empty.
        If strPara.Length > 0 Then
            strPara = "?" & Right(strPara, strPara.Length - 1)
        End If
    End Sub
End Class
