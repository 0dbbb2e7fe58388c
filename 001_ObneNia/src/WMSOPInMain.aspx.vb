' Draws a warehouse floor map from database rows. Page_Load reads the warehouse named by the
' FatherNo query value and picks its background image. It then turns each location of that
' warehouse into an absolutely positioned coloured box in strHTML, plus a hidden detail panel in
' strDisHtml. A running index ties each box's omover/omout calls to its panel. The search button
' binds the pallets of one inbound order code to DataList1. The change button keeps TextBox1 in
' session "LC1" and redirects using strWareHouseNo, which Page_Load has already filled on the same
' request.
Imports ADODB
Imports System.Data.OleDb
Imports System.Web.UI

Partial Public Class WMSOPInMain
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Warehouse number from the query string, used in both the warehouse lookup and the location
    ''' query.
    ''' </summary>
    Public strFatherNo As String
    ''' <summary>
    ''' Position and size strings of the location being rendered, overwritten on every loop pass.
    ''' </summary>
    Public pic_t As String = ""
    Public pic_l As String = ""
    Public pic_w As String = ""
    Public pic_h As String = ""
    ''' <summary>
    ''' Accumulates one box div per location.
    ''' </summary>
    Public strHTML As String = ""
    ''' <summary>
    ''' Accumulates one hidden hover panel per location, in the same order as strHTML.
    ''' </summary>
    Public strDisHtml As String = ""
    ''' <summary>
    ''' Filled from the warehouse row's FatherNo column and used in the ImgBtnChange redirect; stays
    ''' empty if no warehouse row matches.
    ''' </summary>
    Public strWareHouseNo As String = ""
    Public strImg As String = ""
    ''' <summary>
    ''' 1 filters locations by cargo number, 2 by customer number, and any other value applies no
    ''' filter.
    ''' </summary>
    Public lSelectType As Integer
    Public strKeyWords As String = ""
    ''' <summary>
    ''' Extra condition appended to the location query; it stays empty unless SelectType is 1 or 2.
    ''' </summary>
    Public strAttSQL As String = ""
    ''' <summary>
    ''' Counts the pallet rows found by the last search.
    ''' </summary>
    Public xuhao As Integer = 0

    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '该调用是 Web 窗体设计器所必需的。
        InitializeComponent()
        m_bCheckLogin = False '本行必须,否则不能通过
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rsTmp As Recordset

        Dim strSQL As String = ""
        Dim lRecCount As Integer
        Dim strLQBjColor As String
        Dim lLeft As Integer
        Dim dsTmp As Recordset
        Dim strImgPath As String
        Dim strCustName As String = ""
        Dim strMatName As String = ""
        Dim strInMainDate As String = ""
        Dim strPalletQty As String = ""
        Dim strBoxQty As String = ""
        Dim strSQL1 As String
        Dim rsWareHouse As Recordset


        strFatherNo = G_objService.SB_MyTrim(Request("FatherNo"))
        lSelectType = G_objService.SB_MyVal(Request("SelectType"))
        strKeyWords = G_objService.SB_MyTrim(Request("KeyWords"))

        ' Both filters keep only locations whose pallet still holds stock at both the inbound item
        ' level and the pallet detail level. Doubling single quotes keeps the keyword inside the
        ' SQL literal.
        If (lSelectType = 1) Then
            strSQL1 = ""
            strSQL1 = "Select MTLocation.LocationNo from WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInItem.InItemID=WMSPalletDtl.InItemID "
            strSQL1 = strSQL1 & "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
            strSQL1 = strSQL1 & "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 and "
            strSQL1 = strSQL1 & "WMSInItem.InItemCargoNo='" & Replace(strKeyWords, "'", "''") & "' "
            strAttSQL = strAttSQL & " and LocationNo in (" & strSQL1 & ")"
        ElseIf (lSelectType = 2) Then
            strSQL1 = ""
            strSQL1 = "Select MTLocation.LocationNo from MTObject,WMSInMain,WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInMain.InCustomerNo=MTObject.ObjectNo "
            strSQL1 = strSQL1 & "and WMSInMain.InMainID=WMSInItem.InMainID And WMSInItem.InItemID=WMSPalletDtl.InItemID "
            strSQL1 = strSQL1 & "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
            strSQL1 = strSQL1 & "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
            ' The customer filter also requires the whole inbound order to have unshipped quantity
            ' left.
            strSQL1 = strSQL1 & "and (WMSInMain.InMainQty-WMSInMain.InMainOutQty)>0 and WMSInMain.InCustomerNo='" & Replace(strKeyWords, "'", "''") & "' "
            strAttSQL = strAttSQL & " and LocationNo in (" & strSQL1 & ")"
        End If

        ' If no row matches, strImgPath stays empty and the default background below is used.
        rsWareHouse = G_objService.DB_ExecSelectSQL("Select * from MTWareHouse where WareHouseNo='" & Replace(strFatherNo, "'", "''") & "'", False)

        strImgPath = ""
        If Not rsWareHouse.EOF Then
            strImgPath = G_objService.SB_MyTrim(rsWareHouse.Fields("PicPath1").Value)
            strWareHouseNo = G_objService.SB_MyTrim(rsWareHouse.Fields("FatherNo").Value)
        End If

        If strImgPath.Length > 0 Then
            strImg = "<img src='" & strImgPath & "'  border='0' usemap='#Map' />"
        Else
            strImg = "<img src='../SysBase/Images/WareHouse/bg.jpg'  border='0' usemap='#Map' />"
        End If

        ' strAttSQL begins with " and", so it can follow the FatherNo condition directly.
        strSQL = "Select * from MTLocation where  FatherNo='" & Replace(strFatherNo, "'", "''") & "'" & strAttSQL

        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        lRecCount = 0
        strLQBjColor = "#99FFFF"

        Do While Not rsTmp.EOF
            ' The index starts at 1 and is shared by the box and its panel, so box 3 opens the
            ' panel with id lishistory3.
            lRecCount = lRecCount + 1
            pic_t = G_objService.SB_MyTrim(rsTmp.Fields("LCTop").Value)
            pic_l = G_objService.SB_MyTrim(rsTmp.Fields("LCLeft").Value)
            pic_w = G_objService.SB_MyTrim(rsTmp.Fields("LCLen").Value)
            pic_h = G_objService.SB_MyTrim(rsTmp.Fields("LCWid").Value)

            ' Places the panel at the box's right edge: LCLeft 100 plus LCLen 40 gives 140px.
            lLeft = G_objService.SB_MyVal(rsTmp.Fields("LCLeft").Value) + G_objService.SB_MyVal(rsTmp.Fields("LCLen").Value)

            strCustName = ""
            strMatName = ""
            strInMainDate = ""
            strPalletQty = ""
            strBoxQty = ""

            strSQL1 = ""
            strSQL1 = "Select MTObject.ObjectNameC,MTMaterial.MaterialNameC,WMSInMain.InMainDate,WMSPalletDtl.PalletInCount,WMSPalletDtl.PackageQty,WMSPalletDtl.OutPcsQty,"
            strSQL1 = strSQL1 & "WMSPalletDtl.OutPkgQty from WMSPallet,WMSPalletDtl,WMSInItem,WMSInMain,MTMaterial,MTObject where WMSInItem.InItemID=WMSPalletDtl.InItemID "
            strSQL1 = strSQL1 & "and WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.InCustomerNo=MTObject.ObjectNo "
            ' Fetches every detail line on this location's pallet, together with its customer,
            ' material and inbound date.
            strSQL1 = strSQL1 & "And WMSInItem.InItemCargoNo = MTMaterial.MaterialNo And WMSPallet.PalletID=" & G_objService.SB_MyTrim(rsTmp.Fields("PalletID").Value)

            dsTmp = G_objService.DB_ExecSelectSQL(strSQL1, False)

            ' One row gives plain values. Several rows are joined with a leading "/" each, so two
            ' customers read "/A/B". Zero rows leave every field empty.
            If (Not dsTmp.EOF) And (dsTmp.RecordCount = 1) Then
                strCustName = dsTmp.Fields("ObjectNameC").Value.ToString
                strMatName = dsTmp.Fields("MaterialNameC").Value.ToString
                strInMainDate = dsTmp.Fields("InMainDate").Value.ToString
                ' Remaining pieces are those put in minus those shipped out, for example 50 − 20 =
                ' 30.
                strPalletQty = (dsTmp.Fields("PalletInCount").Value - dsTmp.Fields("OutPcsQty").Value).ToString
                strBoxQty = (dsTmp.Fields("PackageQty").Value - dsTmp.Fields("OutPkgQty").Value).ToString

            Else
                Do While Not dsTmp.EOF
                    strCustName = strCustName & "/" & dsTmp.Fields("ObjectNameC").Value.ToString
                    strMatName = strMatName & "/" & dsTmp.Fields("MaterialNameC").Value.ToString
                    strInMainDate = strInMainDate & "/" & dsTmp.Fields("InMainDate").Value.ToString
                    strPalletQty = strPalletQty & "/" & (dsTmp.Fields("PalletInCount").Value - dsTmp.Fields("OutPcsQty").Value).ToString
                    strBoxQty = strBoxQty & "/" & (dsTmp.Fields("PackageQty").Value - dsTmp.Fields("OutPkgQty").Value).ToString
                    dsTmp.MoveNext()

                Loop
            End If

            strDisHtml = strDisHtml & "<div id='lishistory" & lRecCount.ToString & "' style='display:none;text-align:left; position:absolute;left:" & lLeft.ToString & "px; top:" & pic_t & "px; background-color:white;;border:solid 1px blue'>客户名称：" & strCustName & "</br>品名：" & strMatName & "</br>入库时间：" & strInMainDate & "</br>库存箱数：" & strBoxQty & "</br>库存PCS：" & strPalletQty & "</div>"

            ' The colour is not reset per location. A status outside the listed cases, such as 2,
            ' keeps the previous box's colour, or #99FFFF for the first box.
            Select Case CInt(G_objService.SB_MyVal(rsTmp.Fields("LCStatus").Value))
                Case 0
                    strLQBjColor = "#00FF00"
                Case 1
                    strLQBjColor = "#FE2E64"
                Case 3
                    strLQBjColor = "#848484"
                Case 4
                    strLQBjColor = "#FF0000"
                Case 100
                    strLQBjColor = "#FFFF00"
            End Select

            ' A line-height equal to the box height centres the StandarCode text vertically.
            strHTML = strHTML + "<div onmouseover ='omover(" & lRecCount.ToString & ");' onmouseout ='omout(" & lRecCount.ToString & ");' style='font-size:x-small; width:" & pic_w & "px; height:" & pic_h & "px; background-color:" & strLQBjColor & "; position:absolute;left:" & pic_l & "px; top:" & pic_t & "px; color:Black;border:solid 1px blue;text-align:center;line-height:" & pic_h & "px;'>" & G_objService.SB_MyTrim(rsTmp.Fields("StandarCode").Value) & "</div>"
            rsTmp.MoveNext()
        Loop

        ' Restoring only on first load keeps a value the user edited before a postback.
        If Not IsPostBack Then
            TextBox1.Text = Session("LC1")
        End If
    End Sub

    Protected Sub ImgBtnSearch_Click(sender As Object, e As ImageClickEventArgs) Handles ImgBtnSearch.Click
        Dim strSQL As String = ""
        Dim rsTmp As Recordset
        Dim OleDbComm As OleDbCommand
        Dim OleConn As OleDbConnection
        Dim OleDbData As OleDbDataAdapter
        Dim ds As New DataSet()
        Dim TmpTable As DataTable = New DataTable

        strSQL = ""
        ' Looks up the pallets belonging to the inbound order whose code was typed in.
        strSQL = "Select WMSPallet.* from WMSInMain,WMSPallet where WMSInMain.InMainID=WMSPallet.InMainID and WMSInMain.InMainCode='" & Replace(txtKeyWords.Text, "'", "''") & "' "

        Session("KeyWords") = txtKeyWords.Text

        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' Only counts the rows. The same SQL runs again through OleDb to produce a bindable
        ' DataSet.
        Do While Not rsTmp.EOF

            xuhao = xuhao + 1
            rsTmp.MoveNext()
        Loop

        OleConn = New OleDbConnection(G_objService.Sys_ConnString(0))
        Try
            OleConn.Open()
        Catch ex As Exception
        End Try

        OleDbComm = New OleDbCommand
        OleDbComm.Connection = OleConn
        OleDbComm.CommandType = CommandType.Text
        OleDbComm.CommandText = strSQL
        OleDbData = New OleDbDataAdapter
        OleDbData.SelectCommand = OleDbComm
        Try
            ' The Finally block closes the connection even when Fill throws.
            OleDbData.Fill(ds, "PicPath")
        Finally
            OleConn.Close()
        End Try

        ' Binds the whole DataSet, whose only table is the one filled above.
        DataList1.DataSource = ds
        DataList1.DataBind()

        ' An empty display value shows the ShowAD element.
        ShowAD.Attributes.Add("style", "display:")


    End Sub

    Public Function GetPosition(ByVal path As String) As String
        ' Builds a link to VisualLocation.aspx with the given path as its FatherNo value.
        Dim strPosition As String = "VisualLocation.aspx?FatherNo=" + path
        Return strPosition

    End Function

    Protected Sub ImgBtnChange_Click(sender As Object, e As ImageClickEventArgs) Handles ImgBtnChange.Click
        ' The saved text is put back into TextBox1 the next time this page loads without a
        ' postback.
        Session("LC1") = TextBox1.Text
        Response.Redirect("CurrWareHouseAll.aspx?FatherNo=" & strWareHouseNo & "&Type=10")
    End Sub

    Public Function ResetS() As Boolean
        ' Clears the value restored into TextBox1. It always returns True.
        Session("LC1") = ""
        Return True
    End Function
End Class
