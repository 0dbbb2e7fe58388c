' Renders one warehouse as a background image overlaid with positioned location blocks, which a
' stock search can narrow. Page_Load reads FatherNo, SelectType and KeyWords, and turns SelectType
' 1 or 2 into an extra LocationNo IN subquery held in strAttSQL. It then loads the warehouse row
' for its image and parent number. Each valid location under FatherNo becomes a styled div
' appended to strHTML. Locations whose pallet has detail rows also get a tooltip div in
' strDisHtml, paired with the block by a shared counter.
Imports System.Drawing.Color
Imports CalvoBex.AWFun
Imports CalvoBex.MTTable
Imports dotnetCHARTING
Imports System.Data.OleDb
Imports AWSysWeb.ClientScript
Imports System.IO
Imports ADODB

Public Class VisualLocation
    Inherits WelraVio.SysPageBase

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN:  Web 窗体设计器所必需的方法调用
        '不要使用代码编辑器修改它。
        InitializeComponent()
        m_bCheckLogin = False

    End Sub

#End Region
    ''' <summary>
    ''' Warehouse number taken from the FatherNo query value; it selects the warehouse row and
    ''' filters MTLocation.
    ''' </summary>
    Public strFatherNo As String
    Public pic_t As String = ""
    Public pic_l As String = ""
    Public pic_w As String = ""
    Public pic_h As String = ""
    Public strHTML As String = ""
    Public strDisHtml As String = ""
    Public strWareHouseNo As String = ""
    Public strImg As String = ""
    Public lSelectType As Integer
    Public strKeyWords As String = ""
    ''' <summary>
    ''' Starts empty, so any SelectType other than 1 or 2 adds no extra condition to the location
    ''' query.
    ''' </summary>
    Public strAttSQL As String = ""

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSql As String = ""
        Dim rsLocList As ADODB.Recordset
        Dim rsWareHouse As ADODB.Recordset
        Dim strPicPath As String
        Dim i As Integer
        Dim pic_color As String

        strFatherNo = G_objService.SB_MyTrim(Me.Request("FatherNo"))

        lSelectType = G_objService.SB_MyVal(Me.Request("SelectType"))
        strKeyWords = G_objService.SB_MyTrim(Me.Request("KeyWords"))
        '获取属性查询的对接SQL
        If lSelectType = 1 Then
            ' SelectType 1 keeps locations whose pallet holds an item with KeyWords as its cargo
            ' number, where both the item quantity and the pallet-detail quantity still exceed
            ' what has gone out.
            Dim strLocNo As String
            strLocNo = ""
            strLocNo = "Select MTLocation.LocationNo from WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInItem.InItemID=WMSPalletDtl.InItemID "
            strLocNo = strLocNo & "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
            strLocNo = strLocNo & "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 and "
            ' Single quotes are doubled so the keyword stays inside the SQL string literal.
            strLocNo = strLocNo & "WMSInItem.InItemCargoNo='" & Replace(strKeyWords, "'", "''") & "' "
            strAttSQL = strAttSQL & " and LocationNo in (" & strLocNo & ")"
        ElseIf lSelectType = 2 Then
            Dim strLocNo As String
            strLocNo = ""
            ' SelectType 2 matches on the customer number instead, and also requires the in-main
            ' quantity to exceed what has gone out.
            strLocNo = "Select MTLocation.LocationNo from MTObject,WMSInMain,WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInMain.InCustomerNo=MTObject.ObjectNo "
            strLocNo = strLocNo & "and WMSInMain.InMainID=WMSInItem.InMainID And WMSInItem.InItemID=WMSPalletDtl.InItemID "
            strLocNo = strLocNo & "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
            strLocNo = strLocNo & "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
            strLocNo = strLocNo & "and (WMSInMain.InMainQty-WMSInMain.InMainOutQty)>0 and WMSInMain.InCustomerNo='" & Replace(strKeyWords, "'", "''") & "' "
            strAttSQL = strAttSQL & " and LocationNo in (" & strLocNo & ")"
        End If

        ' Only the first matching warehouse row is read; if none is found, strPicPath stays empty
        ' and strWareHouseNo keeps its empty default.
        rsWareHouse = G_objService.DB_ExecSelectSQL("Select * from MTWareHouse where WareHouseNo='" & Replace(strFatherNo, "'", "''") & "'", False)
        strPicPath = ""
        If rsWareHouse.EOF = False Then
            strPicPath = G_objService.SB_MyTrim(rsWareHouse.Fields("PicPath1").Value)
            ' strWareHouseNo takes this warehouse's own FatherNo, one level above the page's
            ' FatherNo.
            strWareHouseNo = G_objService.SB_MyTrim(rsWareHouse.Fields("FatherNo").Value)
        End If
        ' An empty PicPath1 falls back to the default bg.jpg; both images use the client map named
        ' Map.
        If strPicPath.Length > 0 Then
            strImg = "<img src='" & strPicPath & "'  border='0' usemap='#Map' />"
        Else
            strImg = "<img src='../SysBase/Images/WareHouse/bg.jpg'  border='0' usemap='#Map' />"
        End If

        ' strAttSQL is appended last, so its leading "and" joins onto the ValidFlag and FatherNo
        ' conditions.
        strSql = "Select * from MTLocation where ValidFlag=1  and FatherNo='" & Replace(strFatherNo, "'", "''") & "'" & strAttSQL

        rsLocList = G_objService.DB_ExecSelectSQL(strSql, False)
        ' Escaped once here and reused in every pallet link below.
        Dim strFatherNoArg As String = Uri.EscapeDataString(If(strFatherNo, ""))
        i = 0
        ' Set only once, before the loop.
        pic_color = "#99FFFF"
        While rsLocList.EOF = False

            ' i starts at 1 for the first location; the tooltip id lishistory plus i and the
            ' omover/omout arguments use the same value, so they pair up.
            i = i + 1
            pic_t = G_objService.SB_MyTrim(rsLocList.Fields("LCTop").Value)
            pic_l = G_objService.SB_MyTrim(rsLocList.Fields("LCLeft").Value)
            pic_w = G_objService.SB_MyTrim(rsLocList.Fields("LCLen").Value)
            ' LCLen is used as the block width and LCWid as its height.
            pic_h = G_objService.SB_MyTrim(rsLocList.Fields("LCWid").Value)

            Dim strDisLeft As Integer
            ' Places the tooltip just past the block's right edge: LCLeft 100 with LCLen 40 gives
            ' 140px.
            strDisLeft = G_objService.SB_MyVal(rsLocList.Fields("LCLeft").Value) + G_objService.SB_MyVal(rsLocList.Fields("LCLen").Value)
            Dim strCustomer As String = ""      '客户名称
            Dim strMatName As String = ""       '品名
            Dim strInMDate As String = ""       '入库日期
            Dim strQtyBox As String = ""        '库存包数
            Dim strPiecesRemain As String = ""  '库存件数
            strsql = ""
            strsql = "Select MTObject.ObjectNameC,MTMaterial.MaterialNameC,WMSInMain.InMainDate,WMSPalletDtl.PalletInCount,WMSPalletDtl.PackageQty,WMSPalletDtl.OutPcsQty,"
            strsql = strsql & "WMSPalletDtl.OutPkgQty from WMSPallet,WMSPalletDtl,WMSInItem,WMSInMain,MTMaterial,MTObject where WMSInItem.InItemID=WMSPalletDtl.InItemID "
            strsql = strsql & "and WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.InCustomerNo=MTObject.ObjectNo "
            ' Pallet details are fetched separately for each location, keyed by its PalletID
            ' converted through SB_MyVal.
            strsql = strsql & "And WMSInItem.InItemCargoNo = MTMaterial.MaterialNo And WMSPallet.PalletID=" & G_objService.SB_MyVal(rsLocList.Fields("PalletID").Value).ToString
            Dim rs As ADODB.Recordset
            rs = G_objService.DB_ExecSelectSQL(strsql, False)
            ' Exactly one detail row fills the fields directly. Otherwise each row is appended
            ' after a slash, so two rows give "/A/B", and no rows leave every field empty.
            If rs.EOF = False And rs.RecordCount = 1 Then
                strCustomer = rs.Fields("ObjectNameC").Value.ToString
                strMatName = rs.Fields("MaterialNameC").Value.ToString
                strInMDate = rs.Fields("InMainDate").Value.ToString
                ' Remaining pieces are PalletInCount minus OutPcsQty and remaining boxes are
                ' PackageQty minus OutPkgQty; for example, 50 in and 20 out leaves 30.
                strPiecesRemain = (rs.Fields("PalletInCount").Value - rs.Fields("OutPcsQty").Value).ToString
                strQtyBox = (rs.Fields("PackageQty").Value - rs.Fields("OutPkgQty").Value).ToString
            Else
                While rs.EOF = False
                    strCustomer = strCustomer & "/" & rs.Fields("ObjectNameC").Value.ToString
                    strMatName = strMatName & "/" & rs.Fields("MaterialNameC").Value.ToString
                    strInMDate = strInMDate & "/" & rs.Fields("InMainDate").Value.ToString
                    strPiecesRemain = strPiecesRemain & "/" & (rs.Fields("PalletInCount").Value - rs.Fields("OutPcsQty").Value).ToString
                    strQtyBox = strQtyBox & "/" & (rs.Fields("PackageQty").Value - rs.Fields("OutPkgQty").Value).ToString
                    rs.MoveNext()
                End While
            End If
            ' A tooltip is emitted only when detail rows were found, because strPiecesRemain is
            ' empty otherwise.
            If strPiecesRemain.Length > 0 Then
                strDisHtml = strDisHtml & "<div class='STYLE1' id='lishistory" & i.ToString & "' style='left:" & strDisLeft.ToString & "px; top:" & pic_t & "px; '>客户名称：" & strCustomer & "</br>品名：" & strMatName & "</br>入库时间：" & strInMDate & "</br>库存箱数：" & strQtyBox & "</br>库存PCS：" & strPiecesRemain & "</div>"
            End If

            ' An LCStatus outside 0, 1, 3, 4 and 100 leaves pic_color unchanged, so the block
            ' keeps the previous location's color, or #99FFFF for the first location.
            Select Case CInt(G_objService.SB_MyVal(rsLocList.Fields("LCStatus").Value))
                Case 0
                    pic_color = "#00FF00"
                Case 1
                    pic_color = "#FE2E64"
                Case 3
                    pic_color = "#848484"
                Case 4
                    pic_color = "#FF0000"
                Case 100
                    pic_color = "#FFFF00"
            End Select

            ' There are four block variants: a PalletID above 0 wraps the code in a link to
            ' VisualPallet.aspx, and having detail rows adds the hover handlers that show and hide
            ' tooltip i.
            If G_objService.SB_MyVal(rsLocList.Fields("PalletID").Value) > 0 Then
                If strPiecesRemain.Length > 0 Then
                    strHTML = strHTML & "<div class='STYLE2' onmouseover ='omover(" & i.ToString & ");' onmouseout ='omout(" & i.ToString & ");' style='width:" & pic_w & "px; height:" & pic_h & "px; background-color:" & pic_color & "; left:" & pic_l & "px; top:" & pic_t & "px; line-height:" & pic_h & "px;'><a href='VisualPallet.aspx?FatherNo=" & strFatherNoArg & "&PalletID=" & G_objService.SB_MyTrim(rsLocList.Fields("PalletID").Value).ToString & "' onclick='omover(" & i.ToString & ")'>" & G_objService.SB_MyTrim(rsLocList.Fields("StandarCode").Value) & "</a></div>"
                Else
                    strHTML = strHTML & "<div class='STYLE2' style='width:" & pic_w & "px; height:" & pic_h & "px; background-color:" & pic_color & "; left:" & pic_l & "px; top:" & pic_t & "px; line-height:" & pic_h & "px;'><a href='VisualPallet.aspx?FatherNo=" & strFatherNoArg & "&PalletID=" & G_objService.SB_MyTrim(rsLocList.Fields("PalletID").Value).ToString & "' onclick='omover(" & i.ToString & ")'>" & G_objService.SB_MyTrim(rsLocList.Fields("StandarCode").Value) & "</a></div>"
                End If
            Else
                If strPiecesRemain.Length > 0 Then
                    strHTML = strHTML & "<div class='STYLE2' onmouseover ='omover(" & i.ToString & ");' onmouseout ='omout(" & i.ToString & ");' style='width:" & pic_w & "px; height:" & pic_h & "px; background-color:" & pic_color & "; left:" & pic_l & "px; top:" & pic_t & "px; line-height:" & pic_h & "px;'>" & G_objService.SB_MyTrim(rsLocList.Fields("StandarCode").Value) & "</div>"
                Else
                    strHTML = strHTML & "<div class='STYLE2' style='width:" & pic_w & "px; height:" & pic_h & "px; background-color:" & pic_color & "; left:" & pic_l & "px; top:" & pic_t & "px; line-height:" & pic_h & "px;'>" & G_objService.SB_MyTrim(rsLocList.Fields("StandarCode").Value) & "</div>"
                End If
            End If
            ' Advances to the next location; without this the loop would never reach EOF.
            rsLocList.MoveNext()
        End While

    End Sub

    ''' <summary>
    ''' Builds a link back to this page for another FatherNo, with path appended as given.
    ''' </summary>
    Function GetPosition(ByVal path As String) As String
        Return "VisualLocation.aspx" & "?FatherNo=" & path
    End Function

End Class
