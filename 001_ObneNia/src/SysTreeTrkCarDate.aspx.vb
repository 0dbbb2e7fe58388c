Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex

''' <summary>
''' Dialog page for entering a truck bill's actual departure date: Page_Load reads the bill ID and
''' seeds the date, and the save button runs DoSave and then closes the dialog by script.
''' </summary>
Public Class SysTreeTrkCarDate
    Inherits WelraVio.SysPageBase
    Private designerPlaceholderDeclaration As System.Object
    Public bOK As Boolean = False '更新是否成功
    Private lTrkBillID As Integer = -1
    Private lBadType As Integer = -1

    Public strTrkCarBillID As String = ""
    Public lOK As Integer = 0

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        '
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        strTrkCarBillID = SB_MyTrim(Request("TrkCarBillID"))


        ' Only the first load with a non-empty bill ID defaults the date to now; postbacks keep
        ' whatever the user entered.
        If Not IsPostBack Then
            If strTrkCarBillID.Length > 0 Then
                dtCarActDepartDate.Value = Now
            End If

        End If


        BtnSave.Value = DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = DB_GetFieldCaption(7004009)

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
        ' Written after DoSave returns without an exception; no result of DoSave is checked before
        ' the success message is shown.
        Response.Write("<script>alert('Save Successfully!');G_DialogRefresh();G_DialogClose();</script>")

    End Sub
    '所选车次(逗号分隔的ID)写入实际发车时间
    Private Sub DoSave()
        For Each strID As String In Split(strTrkCarBillID, ",")
            If G_objService.SB_MyVal(strID) <= 0 Then Continue For
            Dim oCmd As New ADODB.Command
            oCmd.ActiveConnection = G_objService.DBConnection
            oCmd.CommandText = "Update TrkCarBill Set CarActDepartDate=? Where TrkCarBillID=?"
            oCmd.Parameters.Append(oCmd.CreateParameter("CarActDepartDate", ADODB.DataTypeEnum.adDate, , , dtCarActDepartDate.Value))
            oCmd.Parameters.Append(oCmd.CreateParameter("TrkCarBillID", ADODB.DataTypeEnum.adInteger, , , CInt(G_objService.SB_MyVal(strID))))
            oCmd.Execute()
        Next
        bOK = True
        lOK = 1
    End Sub
End Class
