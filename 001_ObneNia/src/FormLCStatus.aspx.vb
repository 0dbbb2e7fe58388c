' Draws a pie chart of how the storage locations in the configured warehouse are split by status.
' Page_Load calls DrawLCStatus, which sets up the chart control pre and adds the series from
' GetLCStatusDataPre. That function opens an OleDb connection and gets a one-row, five-column
' table of counts from PrcLCStatusPre. It turns each column into a slice named and coloured by
' SetColor through the shared index. Status codes 0, 1, 3 and 4 count into the column with the
' same index, 100 counts into column 2, and any other code is skipped.
Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex.BaseConst
Imports CalvoBex.BaseFunc
Imports CalvoBex
Imports dotnetCHARTING
Imports System.Data.OleDb
Imports System.Drawing.Color
Public Class FormLCStatus
    Inherits WelraVio.SysPageBase
    Dim oSvc As SysServer = New SysServer
    ''' <summary>
    ''' Never assigned in this class, so it stays empty. PrcLCStatusPre appends it directly after
    ''' the warehouse condition, so any text placed here must begin with a connector such as and.
    ''' </summary>
    Public newsql As String = ""
    Public lType As Integer
    Public strTitle As String = ""
#Region " Web 窗体设计器生成的代码 "

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Set during Init, before Load builds the chart.
        MyBase.m_bCheckLogin = False
    End Sub

#End Region
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''输出到seCharts控件中
        '*****************************************************************************
        DrawLCStatus(newsql)

    End Sub
    '**************************************************************************************
    ''***************************库位统计状况***********************************
    Sub DrawLCStatus(ByVal drawsql_pre As String)
        'Set the properties of the chart control
        pre.ImageFormat = ImageFormat.Png

        'Optional: Set the temp directory 
        pre.TempDirectory = "ChartImages"

        'Set the width of the chart
        pre.Width = Unit.Pixel(500)
        ' This chart is 500 by 300 pixels.
        pre.Height = Unit.Pixel(300)

        pre.Type = ChartType.Pies
        pre.Series.Type = SeriesType.Pies

        pre.DefaultSeries.Type = SeriesType.Pie
        pre.Series.Name = "Average"

        pre.SeriesCollection.Add(GetLCStatusDataPre(drawsql_pre))

        'Set the Default development values
        pre.DefaultSeries.DefaultElement.ShowValue = True
        pre.ShadingEffect = True
        pre.Use3D = False
        pre.DefaultSeries.DefaultElement.Transparency = 20
        pre.PieLabelMode = PieLabelMode.Outside

    End Sub

    ''' <summary>
    ''' Returns one series of exactly five slices, one per status column. The connection is closed
    ''' in Finally before the return.
    ''' </summary>
    Function GetLCStatusDataPre(ByVal getsql_pre As String) As SeriesCollection
        Dim i As Integer

        Dim scMain As SeriesCollection
        Dim sBloodPessurePre As Series
        Dim oElement As Element

        strTitle = G_objService.SB_MyTrim(Request("Title"))
        'Getdata
        Dim oConnString As String = oSvc.Sys_ConnString(0)           'Web类型
        ''写入调试信息
        oSvc.Sys_WriteDebug("DBExecSQL-Conn", oConnString)
        Dim oConn As OleDbConnection
        oConn = New OleDbConnection(oConnString)
        oConn.Open()
        ' The connection is opened before Try, so Finally closes it even if the query or a
        ' conversion throws.
        Try
        Dim dtLorBackPre As DataTable
        dtLorBackPre = New DataTable
        scMain = New SeriesCollection
        sBloodPessurePre = New Series()
        sBloodPessurePre.Name = strTitle
        sBloodPessurePre.DefaultElement.Color = Color.Red
        dtLorBackPre = PrcLCStatusPre(oConn, getsql_pre, 0)
        ' Always reads five columns of row 0. PrcLCStatusPre always adds that row, so an empty
        ' warehouse gives five zero slices.
        For i = 0 To 4
            oElement = New Element()
            oElement.YValue = Convert.ToDouble(dtLorBackPre.Rows(0).Item(i))
            ' The loop index is also the column index, so slice i gets the name of status column
            ' i.
            SetColor(oElement, i)
            sBloodPessurePre.Elements.Add(oElement)
        Next
        scMain.Add(sBloodPessurePre)
        Finally
            oConn.Close()
        End Try

        'Return the populated collection back to the pie chart
        Return scMain

    End Function
    '***************************************************************
    Function PrcLCStatusPre(ByVal oConn_pre As OleDbConnection, ByVal addsql_pre As String, ByVal lType As Integer) As DataTable
        ' Builds a one-row table of location counts per status by reading LCStatus row by row from
        ' the open connection.
        Dim dtAlarm As DataTable
        dtAlarm = New DataTable
        ''''''''''''''''''''''''''''''''''''''''''
        Dim status As Double
        ''''''''''''''''''''''''''''''''''''''''''
        dtAlarm.Columns.Add("M_1", System.Type.GetType("System.Double"))
        dtAlarm.Columns.Add("M_2", System.Type.GetType("System.Double"))
        dtAlarm.Columns.Add("M_3", System.Type.GetType("System.Double"))
        dtAlarm.Columns.Add("M_4", System.Type.GetType("System.Double"))
        dtAlarm.Columns.Add("M_5", System.Type.GetType("System.Double"))
        Dim dr1 As DataRow
        Dim oCmd_pre As OleDbCommand
        Dim oDr_pre As OleDbDataReader
        ' The warehouse number comes from parameter 110 of LG_GetParaStr, and addsql_pre is
        ' appended as it is.
        Dim lcstr_pre As String = "Select LCStatus from MTLocation Where WareHouseNo='" & G_objService.LG_GetParaStr(110) & "'" & addsql_pre

        oCmd_pre = New OleDbCommand(lcstr_pre, oConn_pre)
        oDr_pre = oCmd_pre.ExecuteReader()

        ' All five counters start at 0, so the increments below begin from a number and unseen
        ' statuses report zero.
        dr1 = dtAlarm.NewRow()
        dr1(0) = 0
        dr1(1) = 0
        dr1(2) = 0
        dr1(3) = 0
        dr1(4) = 0
        status = -1
        Dim i As Integer = 0
        Do While (oDr_pre.Read())
            status = Convert.ToDouble(oDr_pre.GetValue(0))
            If (status = 0) Then
                i = 0
            ElseIf (status = 1) Then
                i = 1
            ElseIf (status = 3) Then
                i = 3
            ElseIf (status = 4) Then
                i = 4
            ElseIf (status = 100) Then
                ' Code 100 is counted in column 2. For example, statuses 0, 0, 1, 100 and 7 give
                ' counts 2, 1, 1, 0, 0, and the 7 is skipped by Continue Do.
                i = 2
            Else
                Continue Do
            End If
            dr1(i) = dr1(i) + 1
        Loop
        ' The row is added only after the loop, once all counts are complete. The reader is closed
        ' before returning so the connection can be reused.
        dtAlarm.Rows.Add(dr1)
        oDr_pre.Close()
        Return dtAlarm

    End Function

    ''****************************************************
    Public Sub SetColor(ByVal set_element As Element, ByVal set_int As Integer)
        ' The order of names and colours must match the column order in PrcLCStatusPre. Any index
        ' other than 0 to 4 leaves the element unchanged.
        Select Case set_int
            Case 0
                set_element.Name = "可用库位"
                set_element.Color = System.Drawing.Color.FromArgb(0, 255, 0)
            Case 1
                set_element.Name = "已用库位"
                set_element.Color = System.Drawing.Color.FromArgb(254, 46, 100)
            Case 2
                set_element.Name = "已配库位"
                set_element.Color = System.Drawing.Color.FromArgb(255, 255, 0)
            Case 3
                set_element.Name = "保留库位"
                set_element.Color = System.Drawing.Color.FromArgb(132, 132, 132)
            Case 4
                set_element.Name = "损坏库位"
                set_element.Color = System.Drawing.Color.FromArgb(255, 0, 0)
        End Select
    End Sub
End Class
