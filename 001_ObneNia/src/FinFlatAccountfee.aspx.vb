Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class FinFlatAccountfee
    Inherits WelraVio.SysPageBase

    Public lFromType As Integer
    Public lOBLID As Integer
    Public lHBLID As Integer
    Public lTruckBillID As Integer
    Public lInMainID As Integer
    Public lOutMainID As Integer
    Public strAttSQL As String = ""
    Public lAccountID As Integer

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        strAttSQL = G_objService.SB_Base64Decode(G_objService.SB_MyTrim(Request.QueryString("AttSQL")))

        Dim strSQL As String, dtSysinfo As DataTable, lAccSetTime As Long, dtAccSetTime As Date, strDayNo As String
        ' Setting 10801 holds a year and month in its first four and last two characters; row 0 is
        ' read without a check, so a missing row throws.
        strSQL = "select SetValue from SystemSet where SetIndex=10801"
        dtSysinfo = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' Builds the first day of that month and adds one, so a December setting rolls into
        ' January of the next year before formatting as yyyyMM.
        dtAccSetTime = DateAdd(DateInterval.Month, 1, CDate(Left(dtSysinfo.Rows(0)("SetValue").ToString, 4) & "-" & Right(dtSysinfo.Rows(0)("SetValue").ToString, 2) & "-01"))
        strDayNo = dtAccSetTime.ToString("yyyyMM")


        ' Limits vouchers to that following month by year and month.
        strAttSQL = " and year(finvoucher.voucherdate)='" & Left(strDayNo, 4) & "' and month(finvoucher.voucherdate)='" & Right(strDayNo, 2) & "' "

        Ctllistview1.AttSQL = strAttSQL
        CtlLVYF.IsMultiGrid = True
        CtlLVYF.AttSQL = strAttSQL

        ' Both lists' privilege filters are appended after the lists have received the plain month
        ' filter.
        strAttSQL = strAttSQL & Ctllistview1.ListPrvAttSQL & CtlLVYF.ListPrvAttSQL

        Ctllistview1.DoNewUpdate = PrvButtonExcept(Ctllistview1.DoNewUpdate, 512)
        CtlLVYF.DoNewUpdate = PrvButtonExcept(CtlLVYF.DoNewUpdate, 512)

    End Sub

    Private Function ChangeText(ByVal txtText As String) As Boolean

    End Function

End Class
