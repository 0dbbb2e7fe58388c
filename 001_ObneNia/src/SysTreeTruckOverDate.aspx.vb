Imports WelraVio.CustomControls
Imports CalvoBex.SysConst
''' <summary>
''' Reads TruckBillID from the request on every load, and on first load with a non-empty ID sets the
''' departure date control to the current time. The save button's label and tooltip are looked up
''' from captions on each load. A server click runs DoSave, then writes a script that alerts,
''' refreshes the dialog and closes it.
''' </summary>
Public Class SysTreeTruckOverDate
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    Public bOK As Boolean = False '标记操作，True，成功，False，失败
    Private strTrukBillID As String

    Public lOK As Integer = 0
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        '在此处放置初始化页的用户代码

        strTrukBillID = G_objService.SB_MyTrim(Request("TruckBillID"))

        If Page.IsPostBack Then
        Else
            ' Without an ID the date control is not set here.
            If strTrukBillID.Length > 0 Then
                dtCarActDepartDate.Value = Now
            End If

        End If

        '按钮标题显示
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        '保存按钮
        DoSave()
        Response.Write("<script>alert('Save Successfully!');G_DialogRefresh();G_DialogClose();</script>")
    End Sub
    '所选拖车单(逗号分隔的ID)写入完成时间
    Private Sub DoSave()
        For Each strID As String In Split(strTrukBillID, ",")
            If G_objService.SB_MyVal(strID) <= 0 Then Continue For
            Dim oCmd As New ADODB.Command
            oCmd.ActiveConnection = G_objService.DBConnection
            oCmd.CommandText = "Update SvcTruckBill Set OverDate=? Where TruckBillID=?"
            oCmd.Parameters.Append(oCmd.CreateParameter("OverDate", ADODB.DataTypeEnum.adDate, , , dtCarActDepartDate.Value))
            oCmd.Parameters.Append(oCmd.CreateParameter("TruckBillID", ADODB.DataTypeEnum.adInteger, , , CInt(G_objService.SB_MyVal(strID))))
            oCmd.Execute()
        Next
        bOK = True
        lOK = 1
    End Sub
End Class
