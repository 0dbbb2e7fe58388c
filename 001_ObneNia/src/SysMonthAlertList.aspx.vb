' Lists month send entries for one group: Page_Load filters the list by the request's MonthGrpIdx
' through AttSQL, then PrvCheck applies the form privilege check to the list.
Partial Class SysMonthAlertList
    Inherits WelraVio.SysPageBase
    Public lMonthGrpIdx As Integer

    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSQL As String

        lMonthGrpIdx = G_objService.SB_MyVal(Request("MonthGrpIdx"))
        strSQL = " And SysMonthSend.MonthGrpIdx=" & lMonthGrpIdx
        Ctllistview1.AttSQL = strSQL
        PrvCheck()
    End Sub

    Private Sub PrvCheck()
        PageChkPrvForm(Ctllistview1.FormIndex, Nothing, Ctllistview1)
    End Sub
End Class
