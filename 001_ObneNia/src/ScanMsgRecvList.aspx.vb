' Lists the messages addressed to the person named by the UID query value, and gives each row an
' image link that opens that message's record page through the Android host's JavaScript bridge.
' Page_Init sets m_bCheckLogin to False before loading. The list filter is set only on the first
' request, while the image column is added on every request.
Imports CalvoBex.CompConst
Imports CalvoBex.DBConst
Imports System.Web
Imports CalvoBex.MyString
Imports CalvoBex.CRVTool
Imports CalvoBex.Encrypt


Partial Public Class ScanMsgRecvList
    Inherits WelraVio.SysPageBase
    Public strUID As String = ""
    Public bSaveOK As Boolean = False

    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strRecordURL As String
        Dim strImageAction As String
        Dim strURLBase As String

        strUID = G_objService.SB_MyTrim(Request("UID"))
        strURLBase = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)

        If Page.IsPostBack = False Then
            ' Doubling single quotes keeps the UID inside the SQL literal, so O'Neil becomes
            ' O''Neil.
            Ctllistview1.AttSQL = " and  MsgToPerson.ToPersonNo='" & Replace(strUID, "'", "''") & "' "
        Else
        End If

        ' The @COL(0)@ and @COL(1)@ tokens are left for the list view to fill per row as
        ' ToPersonID and MessageID. UrlEncode leaves apostrophes as they are, so they become %27
        ' and cannot close the quoted strings.
        strRecordURL = "" & strURLBase & "/WMSHandle/ScanMsgRecvRec.aspx?ToPersonID=@COL(0)@&MessageID=@COL(1)@&UID=" & HttpUtility.UrlEncode(strUID).Replace("'", "%27") & ""
        ' In VB a doubled quote writes one quote character, so the script call reads
        ' AndroidShowPage(53,"url","").
        strImageAction = "javascript:CargoWebAgent.AndroidShowPage(53,""" & strRecordURL & ""","""")"
        Ctllistview1.ImageColAdd(2, "../SysBase/Images/WareHouse/yuedu.png", strImageAction, "添加条形码", "", "_blank")

    End Sub

End Class
