Imports Fennoza.AWFinMain

Partial Public Class TMSInvoiceNum
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Joins the typed account code and up to three number ranges into one slash-separated string,
    ''' then writes it to the AccountCode column of the SvcInvoice row keyed by lInvoiceID. All work
    ''' happens in the save button's server click: it reads the six number controls, expands each
    ''' range number by number, runs the update through G_objService, and writes the result text
    ''' straight into the response.
    ''' </summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Form2 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtAccountCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmInvoiceFrom As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents numInvoiceTo As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmInvoiceFrom1 As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents numInvoiceTo1 As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmInvoiceFrom2 As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents numInvoiceTo2 As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Key of the SvcInvoice row that the update targets.
    ''' </summary>
    Dim lInvoiceID As Integer = 0      '排分单ＩＤ

    Dim strAccountCode As String = ""
    ''' <summary>
    ''' Used only for its ErrorMessage when the update fails.
    ''' </summary>
    Dim oInvo As SvcInvoice = New SvcInvoice()

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oInvo.SetService(G_objService)
        lInvoiceID = m_lKeyID
        If Not IsPostBack AndAlso oInvo.LoadFromDB(lInvoiceID) Then txtAccountCode.Value = oInvo.AccountCode
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim ni As Integer = 0
        Dim n2 As Integer = 0
        Dim n3 As Integer = 0
        Dim T1 As Integer = 0
        Dim T2 As Integer = 0
        Dim T3 As Integer = 0
        ni = CInt(nmInvoiceFrom.Value)
        n2 = CInt(numInvoiceTo.Value)
        T1 = CInt(nmInvoiceFrom1.Value)
        T2 = CInt(numInvoiceTo1.Value)
        n3 = CInt(nmInvoiceFrom2.Value)
        T3 = CInt(numInvoiceTo2.Value)
        strAccountCode = txtAccountCode.Value
        Dim I1 As Integer = -1
        Dim i2 As Integer = -1
        Dim I3 As Integer = -1
        ' A range counts only when both ends are above zero. I1 is the count minus one, and if To
        ' is below From, or the range does not count, the range is skipped.
        If ni > 0 And n2 > 0 Then
            I1 = n2 - ni
        End If
        If T1 > 0 And T2 > 0 Then
            i2 = T2 - T1
        End If
        If n3 > 0 And T3 > 0 Then
            I3 = T3 - n3
        End If
        If I1 >= 0 Then
            ' The loop is inclusive: From 5 and To 7 give I1 = 2 and append 5, 6 and 7. After code
            ' A1 this makes A1/5/6/7; with no code it makes 5/6/7.
            For ii As Integer = 0 To I1
                If strAccountCode.Length <= 0 Then
                    If ii = 0 Then
                        strAccountCode = CStr(ni)
                    Else
                        strAccountCode = strAccountCode & "/" & ni
                    End If
                Else
                    strAccountCode = strAccountCode & "/" & ni
                End If
                ni = ni + 1
            Next
        End If

        ' Appends in the same way as the first range, after whatever the first range produced.
        If i2 >= 0 Then
            For ii As Integer = 0 To i2
                If strAccountCode.Length > 0 Then
                    strAccountCode = strAccountCode & "/" & T1
                Else
                    If ii = 0 Then
                        strAccountCode = CStr(T1)
                    Else
                        strAccountCode = strAccountCode & "/" & T1
                    End If
                End If
                T1 = T1 + 1
            Next
        End If

        ' This range is prepended instead when text exists. With A1 and range 3 to 5, passes give 3/A1,
        ' then 4/3/A1, then 5/4/3/A1. With empty text they give 3, 3/4, 3/4/5.
        If I3 >= 0 Then
            Dim bNoCode As Boolean = (strAccountCode.Length <= 0)
            For ii As Integer = 0 To I3
                If bNoCode Then
                    If ii = 0 Then
                        strAccountCode = CStr(n3)
                    Else
                        strAccountCode = strAccountCode & "/" & n3
                    End If
                Else
                    strAccountCode = n3 & "/" & strAccountCode
                End If
                n3 = n3 + 1
            Next
        End If

        ' Single quotes are doubled so the joined text stays inside the SQL string literal.
        Dim sSQL As String = "Update SvcInvoice set AccountCode='" & Replace(strAccountCode, "'", "''") & "' Where InvoiceID=" & lInvoiceID
        If G_objService.DB_ExecUpdateSQL(sSQL, False) = False Then
            m_strErrorMsg = "Load Data Error!" + oInvo.ErrorMessage
            Response.Write(m_strErrorMsg)
        Else
            m_strErrorMsg = "保存成功！"
            Response.Write(m_strErrorMsg)
        End If
    End Sub
End Class
