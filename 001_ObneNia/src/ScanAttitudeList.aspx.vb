' Lists the order process records of the driver given by the UID parameter, optionally narrowed to
' one order bill. It adds an image column whose link opens ScanAttitudeRec for a row. The link
' runs through the CargoWebAgent JavaScript bridge.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpContext
Imports CalvoBex
Imports CalvoBex.Exception
Imports CalvoBex.PublicVariable
Imports CalvoBex.PublicFun
Imports AWSvcMain
Imports WelraVio.PageBase
Public Class ScanAttitudeList
    Inherits WelraVio.SysPageBase

    Public oOBL As SvcCBWholeBill = New SvcCBWholeBill
    Public strOrderBillCode As String
    Public lTruckBillID As Integer
    Public lOrderBillID As Integer
    Public strUID As String = ""
    Public bSaveOK As Boolean = False
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Clears the base class's m_bCheckLogin flag during Init, before Load runs.
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objRequest As System.Web.HttpRequest = Request
        lOrderBillID = CInt(G_objService.SB_MyVal(objRequest("OrderBillID")))
        strUID = G_objService.SB_MyTrim(objRequest("UID"))
        Dim strURLDomain As String = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)
        Dim strUrl As String
        Dim strShowAdd As String
        If Not IsPostBack Then
            If lOrderBillID > 0 Then
                ' A positive OrderBillID narrows the filter to that bill. Otherwise every record
                ' for the driver is shown. Single quotes in UID are doubled so the value stays
                ' inside its SQL literal.
                Ctllistview1.AttSQL = " and  (SvcOrderProcess.OrderBillID='" & lOrderBillID & "' and  SvcOrderProcess.DriverPersonNo='" & Replace(strUID, "'", "''") & "' )  "
            Else
                Ctllistview1.AttSQL = " and  SvcOrderProcess.DriverPersonNo='" & Replace(strUID, "'", "''") & "' "
            End If
        Else
        End If
        ' @COL(0)@ and @COL(1)@ stand for the row's process ID and bill ID in the link. UID is
        ' escaped so it survives in the query string.
        strUrl = strURLDomain & "/WMSHandle/ScanAttitudeRec.aspx?OrderProcessID=@COL(0)@&OrderBillID=@COL(1)@&UID=" & Uri.EscapeDataString(strUID) & ""
        strShowAdd = "javascript:CargoWebAgent.AndroidShowPage(48,""" & strUrl & ""","""")"
        ' The link is attached to column 7 of the list control, with the page's existing label
        ' "添加条形码" as the column text.
        Ctllistview1.ImageColAdd(7, "../SysBase/Images/WareHouse/InsertBarCode.png", strShowAdd, "添加条形码", "", "_blank")
    End Sub
End Class
