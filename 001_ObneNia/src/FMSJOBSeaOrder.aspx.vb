Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing
Imports AWSystemSvr_CBase
Imports AWSystemSvr_CBase.ServiceBase
Imports DorneZo
''' <summary>
''' On first load, checks that every house bill whose ID is listed in MainKey is an import sea bill
''' not yet dispatched, and otherwise alerts and closes the dialog.
''' </summary>
Public Class FMSJOBSeaOrder
    Inherits WelraVio.SysPageBase
    Protected oHBL As New SvcCBPartBill
    Public strMainKey As String

#Region " Web 窗体设计器生成的代码 "
    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动下面的代码行。
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' MainKey is a comma-separated list of bill IDs, such as "12,15"; Request looks in the
        ' query string and the form alike.
        Me.strMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        oHBL.SetService(G_objService)
        If Not Page.IsPostBack Then
            If Len(Me.strMainKey) > 0 Then
                '初始化页面
                Dim iCount As Int32
                Dim i As Int32
                Dim strWrongNo As String
                Dim lIKey As Int32
                iCount = 0
                strWrongNo = ""
                For i = 1 To G_objService.SB_SeperateGetCount(Me.strMainKey, ",")
                    ' Items are numbered from 1, and CInt throws on an item that is not numeric.
                    lIKey = CInt(G_objService.SB_SeperateGetItem(Me.strMainKey, i, ","))
                    ' The one oHBL object is reloaded for each ID, so after the loop it holds the
                    ' last bill.
                    oHBL.LoadFromDB(lIKey)
                    ' This is tested first, so a bill that is already dispatched is reported only
                    ' for that reason, even if it is a sea import.
                    If oHBL.Obj_HBill.ChFlag = 1 Then
                        iCount += 1
                        strWrongNo += "ID为" & lIKey & "，jOBNO为" & oHBL.Obj_HBill.MasterCode & "已有抽单时间,请检查"
                    ElseIf oHBL.Obj_HBill.AirSeaType = 0 And oHBL.Obj_HBill.ImExType = 1 Then

                    Else
                        iCount += 1
                        strWrongNo += "ID为" & lIKey & "，jOBNO为" & oHBL.Obj_HBill.MasterCode & "不是海运进口数据,请检查"
                    End If

                Next
                ' With "12,15" where bill 15 has ChFlag 1, iCount is 1 and the alert names 15;
                ' returning here also skips the caption setup below.
                If iCount > 0 Then
                    Response.Write("<script>alert('ID=" & HttpUtility.JavaScriptStringEncode(strWrongNo) & "'); parent.G_DialogClose();</script>")
                    Exit Sub

                End If


            Else
            End If
        Else
        End If
        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        Me.BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    '抽单:所选分单写入抽单标志与抽单时间
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        For i As Int32 = 1 To G_objService.SB_SeperateGetCount(Me.strMainKey, ",")
            If oHBL.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(Me.strMainKey, i, ","))) Then
                oHBL.Obj_HBill.ChFlag = 1
                oHBL.Obj_HBill.ChDate = dtCDDate.Value
                If Not oHBL.SaveToDB() Then m_strErrorMsg &= oHBL.ErrorMessage
            End If
        Next
        If m_strErrorMsg.Length = 0 Then Response.Write("<script>parent.G_DialogClose();</script>")
    End Sub

End Class
