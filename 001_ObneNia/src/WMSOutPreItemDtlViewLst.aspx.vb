Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WelraVio

''' <summary>
''' Shows one forecast line's details, selected by MainID, in two tabs. Ctllistview1 is filtered on
''' WMSOutPreItemDtl and Ctllistview2 on WMSInItemDtl. After setup, PrvCheck locks the form when the
''' line's OutMainID is set.
''' </summary>
Public Class WMSOutPreItemDtlViewLst
    Inherits SysPageBase
    Public MainID As Integer = -1
    Public lOutPreID As Integer

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是设计器所必需的。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MainID = G_objService.SB_MyVal(Request("MainID"))
        ' Both lists are switched off when MainID is missing.
        If MainID > 0 Then
            Ctllistview1.AttSQL = " And WMSOutPreItemDtl.OutPreItemID=" & MainID
            Ctllistview2.AttSQL = " And WMSInItemDtl.OutPreItemID=" & MainID
        Else
            Ctllistview1.Running = False
            Ctllistview2.Running = False
        End If
        Ctllistview2.IsMultiGrid = True
        Ctllistview1.DoNewUpdate = &H10 Or &H100 Or &H200
        Ctllistview2.DoNewUpdate = &H10 Or &H100 Or &H200

        ' 创建一个包括 GridView 的选项卡
        CtlTabExt1.AddTabDIV(G_objService.DB_GetFieldCaption(50000035), "Tab0")
        CtlTabExt1.AddTabDIV(G_objService.DB_GetFieldCaption(50000048), "Tab1")

        PrvCheck()
    End Sub

    Private Sub PrvCheck()
        Dim oRs As ADODB.Recordset
        ' The header is joined to the line so that the line's OutMainID comes back.
        oRs = G_objService.DB_ExecSelectSQL("Select WMSOutPreItem.OutMainID FROM WMSOutPreMain,WMSOutPreItem WHERE WMSOutPreMain.OutPreMainID=WMSOutPreItem.OutPreMainID  and OutPreItemID='" & MainID & "'",
                                            False)
        '如果已经发货，则锁定
        If oRs.EOF = False Then
            ' Any positive OutMainID locks the form; no row, or a value not above 0, leaves the
            ' page editable.
            If G_objService.SB_MyTrim(oRs.Fields("OutMainID").Value) > 0 Then
                PageLockForm()
            End If
        End If
    End Sub
End Class
