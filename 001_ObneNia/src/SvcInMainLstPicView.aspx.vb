Imports CalvoBex
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Data.OleDb
''' <summary>
''' Lists the image attachments of one SvcOrderPic owner chosen by query string, and supplies the
''' helpers that turn stored paths into web URLs.
''' </summary>
Public Class SvcInMainLstPicView
    Inherits WelraVio.SysPageBase
    Public lOBLID As Integer '订单ID
    Public lHBLID As Integer '分单ID
    Public lOutID As Integer '配载ID
    Public lCarBillID As Integer
    ''' <summary>
    ''' Chooses which column filters the pictures; Page_Load handles the values 0 to 8.
    ''' </summary>
    Public lFromType As Integer '来源类型
    ''' <summary>
    ''' Read only when FromType is 7, and then bound as a query parameter.
    ''' </summary>
    Public DateTypeNo As String = "0"

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()

        '已通过SysPageBase.CheckLogin函数检查登录
        Me.m_bCheckLogin = False

    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included, and rebuilds the query from the query string; the
    ''' IDs are Integers, so only numbers reach the SQL text.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strWhere As String = ""
        lFromType = G_objService.SB_MyVal(Request("FromType"))
        lOBLID = G_objService.SB_MyVal(Request("OBLID"))
        lHBLID = G_objService.SB_MyVal(Request("HBLID"))
        lOutID = G_objService.SB_MyVal(Request("OutID"))
        lCarBillID = G_objService.SB_MyVal(Request("CarBillID"))
        DateTypeNo = G_objService.SB_MyTrim(Request("DateTypeNo"))
        ' For example, FromType=2 with OutID=57 gives " SvcOrderPic.OutID1=57"; types 3 to 6 pick
        ' OutID2 to OutID5 with the same OutID value.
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
            ' This text is bound through the positional OLE DB placeholder filled below instead of
            ' being concatenated.
            strWhere = " DateTypeNo=?"
        ElseIf lFromType = 8 Then
            strWhere = " SvcOrderPic.TrkCarBillID=" & lCarBillID
        End If
        Dim dt As New DataTable

        ' Keeps only the rows whose PicFileName ends with one of the listed image extensions.
        Dim strsql As String = "Select * from SvcOrderPic where  " & strWhere & _
                       "   and (PicFileName like '%.gif' or PicFileName like '%.bmp' or PicFileName like '%.jpeg' or PicFileName like '%.psd'or PicFileName like '%.jpg' or PicFileName like '%.png')"
        Using myconn As New OleDbConnection(G_objService.Sys_ConnString(0))
        Try
            myconn.Open()
        Catch ex As Exception
        End Try

        Dim mycmd As New OleDbCommand
        mycmd.Connection = myconn
        mycmd.CommandType = Data.CommandType.Text
        mycmd.CommandText = strsql
        If lFromType = 7 Then
            ' OLE DB binds by position, so the parameter name is ignored; a missing DateTypeNo is
            ' sent as an empty string.
            mycmd.Parameters.AddWithValue("@DateTypeNo", If(DateTypeNo, ""))
        End If

        Dim myda As New OleDbDataAdapter
        myda.SelectCommand = mycmd

        Dim MyDs As New DataSet
        myda.Fill(MyDs, "PicPath")
        myda.Fill(MyDs, "PicFromType")
        DataList1.DataSource = MyDs
        DataList1.DataBind()
        End Using

    End Sub

    ''' <summary>
    ''' Turns backslashes into forward slashes and prefixes system value 10209, so "Pic\a.jpg"
    ''' becomes that prefix plus "Pic/a.jpg".
    ''' </summary>
    Function GetPosition(ByVal path As String) As String
        path = Replace(path, "\", "/")
        Dim webPath As String = G_objService.DB_GetSystemValue(10209) + path
        Return webPath
    End Function

    ''' <summary>
    ''' Does the same conversion, but PicFromType 3 takes its prefix from system value 10214 and
    ''' every other type from 10209.
    ''' </summary>
    Function GetPosition(ByVal path As String, ByVal PicFromType As Integer) As String
        path = Replace(path, "\", "/")
        Dim webPath As String
        If PicFromType = 3 Then
            webPath = G_objService.DB_GetSystemValue(10214) + path
        Else
            webPath = G_objService.DB_GetSystemValue(10209) + path
        End If
        Return webPath
    End Function
    
End Class
