' Lists the picture files attached to an order, house bill, outbound stage or date type, chosen by
' the FromType query value, and binds them to a data list. Page_Init turns off the login check.
' Page_Load builds and runs the query. GetPosition turns each stored path into a display address.
Imports System
Imports System.Data.OleDb
Imports System.Web
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports ObneNia.AWConst
Imports WelraVio
Imports Fennoza.AWBaseClass.CtlBase
Imports Fennoza.AWBaseClass.WebSvrBase
Imports Fennoza.AWTruckMain
Public Class TMSPicOrderShow
    Inherits SysPageBase
    Public lOBLID As New Integer
    Public lHBLID As New Integer
    Public lOutID As New Integer
    Public lFromType As New Integer
    Public DateTypeNo As New String("0")
    Private Sub InitializeComponent()
    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        '
        InitializeComponent()
        m_bCheckLogin = False
    End Sub

    Protected Overloads Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strWhere As New String("")
        Dim PicCommand As OleDbCommand
        Dim sqlstr As String
        ' FromType picks the column to match: 0 is the order bill, 1 the house bill, 2 to 6 the
        ' OutID1 to OutID5 columns with the OutID value, and 7 the DateTypeNo text.
        lFromType = G_objService.SB_MyVal(Request("FromType"))
        lOBLID = G_objService.SB_MyVal(Request("OBLID"))
        lHBLID = G_objService.SB_MyVal(Request("HBLID"))
        lOutID = G_objService.SB_MyVal(Request("OutID"))
        DateTypeNo = G_objService.SB_MyTrim(Request("DateTypeNo"))

        ' The IDs for 0 to 6 are integers from SB_MyVal and are joined into the SQL as numbers;
        ' only the text value for 7 goes in through a parameter.
        If lFromType = 0 Then
            strWhere = " SvcOrderPic.OrderBillID=" & lOBLID
        ElseIf lFromType = 1 Then
            strWhere = " SvcOrderPic.HBillID=" & lHBLID
        ElseIf lFromType = 2 Then
            strWhere = " SvcOrderPic.OutID1=" & lOutID
        ElseIf lFromType = 3 Then
            strWhere = " SvcOrderPic.OutID2=" & lOutID
        ElseIf lFromType = 4 Then
            strWhere = " SvcOrderPic.OutID3=" & lOutID
        ElseIf lFromType = 5 Then
            strWhere = " SvcOrderPic.OutID4=" & lOutID
        ElseIf lFromType = 6 Then
            strWhere = " SvcOrderPic.OutID5=" & lOutID
        ElseIf lFromType = 7 Then
            'T板车
            strWhere = " DateTypeNo=?"

        End If
        Dim dt As New DataTable()
        ' Only rows whose file name ends in a listed image extension are returned, for example
        ' a.jpg but not a.pdf.
        sqlstr = "Select * from SvcOrderPic where  " & strWhere & "   and (PicFileName like '%.gif' or PicFileName like '%.bmp' or PicFileName like '%.jpeg' or PicFileName like '%.psd'or PicFileName like '%.jpg' or PicFileName like '%.png')"


        Using PicConn As New OleDbConnection(G_objService.Sys_ConnString(0))
        Try
            PicConn.Open()
        Catch ex As Exception

        End Try
        PicCommand = New OleDbCommand
        PicCommand.Connection = PicConn
        PicCommand.CommandType = CommandType.Text
        PicCommand.CommandText = sqlstr
        If lFromType = 7 Then
            ' OLE DB binds parameters by position to the single ?, and a missing DateTypeNo is
            ' sent as an empty string.
            PicCommand.Parameters.AddWithValue("DateTypeNo", If(DateTypeNo, ""))
        End If
        Dim ad_pic As New OleDbDataAdapter
        ad_pic.SelectCommand = PicCommand
        Dim ds_pic As New DataSet
        ad_pic.Fill(ds_pic, "PicPath")
        DataList1.DataSource = ds_pic
        DataList1.DataBind()
        End Using
    End Sub
    Public Function GetPosition(ByVal path As String) As String
        ' Backslashes become forward slashes, so a stored path pics\a.jpg comes back as pics/a.jpg
        ' after the system value prefix.
        path = Replace(path, "\", "/")
        Dim str As String = G_objService.DB_GetSystemValue(10209) & path
        Return str
    End Function
End Class
