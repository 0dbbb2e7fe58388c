''' <summary>
''' Lists online sessions from the application-wide G_Running table. Page_Load copies that table,
''' drops its last column and rewrites two columns with elapsed-time text. It then binds the copy to
''' the list view.
''' </summary>
Public Class SysRunningInfo
    Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        '
        InitializeComponent()
    End Sub
    Public strValue As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Ctllistview1.CaptionString = "用户名[1800/0],登陆时间[2400/2],在线时间[1500/2],最后一次操作时间[2400/2],间隔时间[1500/2],HostAddress[1000/2],HostName[1500/2],IP地址[1500/2],操作系统[1200/2],浏览器[1000/2]"
        Dim RsTemp As DataTable
        RsTemp = Application("G_Running")
        ' Working on a copy means the shared application table keeps its original columns and
        ' values.
        Dim RsTemp2 As DataTable = RsTemp.Copy
        RsTemp2.Columns.RemoveAt(RsTemp2.Columns.Count - 1)
        Dim lInterval As Integer
        Dim I As Integer
        Dim strTmp As String
        For I = 0 To RsTemp2.Rows.Count - 1
            ' The minutes since the time in column 1 become text in column 2. Under 60 gives, for
            ' example, "45分钟"; otherwise hours and minutes are shown, so 135 gives "02小时:15分钟". A
            ' value of 100000 or more shows "0".
            lInterval = DateDiff(DateInterval.Minute, G_objService.DB_MyDate(RsTemp2.Rows(I).Item(1)), Now)
            If lInterval < 100000 Then
                If lInterval < 60 Then
                    strTmp = CStr(lInterval) & "分钟"
                Else
                    strTmp = Format(Int(lInterval / 60), "00") & "小时:" & Format(lInterval Mod 60, "00") & "分钟"
                End If
            Else
                strTmp = "0"
            End If
            RsTemp2.Rows(I).Item(2) = strTmp

            ' The same conversion turns the time in column 3 into text in column 4.
            lInterval = DateDiff(DateInterval.Minute, G_objService.DB_MyDate(RsTemp2.Rows(I).Item(3)), Now)
            If lInterval < 100000 Then
                If lInterval < 60 Then
                    strTmp = CStr(lInterval) & "分钟"
                Else
                    strTmp = Format(Int(lInterval / 60), "00") & "小时:" & Format(lInterval Mod 60, "00") & "分钟"
                End If
            Else
                strTmp = "0"
            End If
            RsTemp2.Rows(I).Item(4) = strTmp
        Next
        Ctllistview1.SetData(RsTemp2, False)
    End Sub

End Class
